Imports System.Reflection
Imports Xunit

' sentTipoGasto.TipoGasto: the expense types of a company, one of them the default (PRIORIDAD 1),
' and the detail lines of each type.
Public Class sentTipoGastoTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly gastos As New sentTipoGasto.TipoGasto

    <Fact>
    Public Sub Tipo_de_gasto_se_inserta_modifica_recorre_y_borra_con_un_solo_predeterminado()
        ' Insertar returns the new type's numeric code as a Long, or 0 when the row cannot be
        ' saved. The third argument, 1, is what ends up as PRIORIDAD 1.
        Dim codigo = gastos.Insertar("G1201", "VIATICOS", 1, 1, 92)
        Assert.NotEqual(0L, codigo)
        ' The new default takes the flag from the old one.
        Dim otro = gastos.Insertar("G1202", "COMBUSTIBLE", 1, 1, 92)
        Assert.Equal("0", f.Descripcion_Tabla("PRIORIDAD", "TIPOGASTO", "CODTIPOGASTO", codigo, 92))
        ' Modificar with flag 1 moves the default back: the type inserted second drops to
        ' PRIORIDAD 0, and this one reads 1 below.
        Assert.True(gastos.Modificar("G1201", "VIATICOS AL EXTERIOR", 1, 1, 92))
        Assert.Equal("0", f.Descripcion_Tabla("PRIORIDAD", "TIPOGASTO", "CODTIPOGASTO", otro, 92))
        Assert.Equal(2, gastos.DsRecorrerCodigo(92).Tables(0).Rows.Count)
        Dim fila = gastos.DsRecorrerDescripcion(codigo, 92).Tables(0).Rows(0)
        Assert.Equal("VIATICOS AL EXTERIOR", fila("DESTIPOGASTO"))
        Assert.Equal(1, CInt(fila("PRIORIDAD")))
        ' A type that does not fit its column gives 0 and leaves no row.
        Assert.Equal(0L, gastos.Insertar(New String("G"c, 21), "NO CABE", 0, 1, 92))
        Assert.True(gastos.Eliminar(codigo))
        Assert.True(gastos.Eliminar(otro))
        Assert.Equal("0", f.CONTADOR("*", "TIPOGASTO", "CODEMPRESA = 92"))
    End Sub

    <Fact>
    Public Sub Lineas_de_un_tipo_de_gasto_se_graban_una_a_una_y_desde_la_grilla()
        ' This type is inserted with flag 0, so the test does not depend on which type is the
        ' default.
        Dim codigo = gastos.Insertar("G1203", "SERVICIOS", 0, 1, 92)
        Assert.NotEqual(0L, gastos.InsertarDet(codigo, "D1", "LUZ", 1, 92))
        Assert.True(gastos.ModificarDet(codigo, "D1", "ENERGIA ELECTRICA", 1, 92))
        Dim detalle = gastos.DsRecorrerCodigoDet(92, codigo).Tables(0).Rows
        Assert.Equal(1, detalle.Count)
        ' CODTIPOGASTODET is the line's own key, separate from its number D1;
        ' DsRecorrerDescripcionDet and EliminarDet both take that key.
        Dim linea = CLng(detalle(0)("CODTIPOGASTODET"))
        Assert.Equal("ENERGIA ELECTRICA", gastos.DsRecorrerDescripcionDet(linea, 92).Tables(0).Rows(0)("DESTIPOGASTODET"))
        ' The grid: D1 is changed, D2 and D3 are new.
        Dim grilla As New DataTable
        grilla.Columns.Add("Codigo")
        grilla.Columns.Add("Descripcion")
        grilla.Rows.Add("D1", "ANDE")
        grilla.Rows.Add("D2", "AGUA")
        grilla.Rows.Add("D3", "TELEFONO")
        ' GrabarColumnas matches grid rows to existing lines by number. D1 keeps its key, because
        ' reading by linea later still finds it, while D2 and D3 become new lines.
        Assert.True(gastos.GrabarColumnas(codigo, 1, 92, grilla))
        Dim lineas As New List(Of String)
        Dim dr = gastos.DescripcionDet(codigo)
        While dr.Read()
            lineas.Add(dr("NUMTIPOGASTODET") & " " & dr("DESTIPOGASTODET"))
        End While
        dr.Close()
        ' The same reflection on the private cnn field checks that closing the reader also closed
        ' the type's connection.
        Assert.Equal(ConnectionState.Closed, CType(GetType(sentTipoGasto.TipoGasto).GetField("cnn", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(gastos), SqlClient.SqlConnection).State)
        lineas.Sort()
        Assert.Equal(New String() {"D1 ANDE", "D2 AGUA", "D3 TELEFONO"}, lineas.ToArray())
        ' One grid row that does not fit rolls back the whole grid.
        grilla.Rows(0)("Descripcion") = "ANDE CENTRAL"
        grilla.Rows.Add("D4", New String("X"c, 61))
        Assert.False(gastos.GrabarColumnas(codigo, 1, 92, grilla))
        ' D1 still reads ANDE rather than ANDE CENTRAL, and the count stays at 3 without D4, so a
        ' failing grid row changes nothing.
        Assert.Equal("ANDE", gastos.DsRecorrerDescripcionDet(linea, 92).Tables(0).Rows(0)("DESTIPOGASTODET"))
        Assert.Equal("3", f.CONTADOR("*", "TIPOGASTODET", "CODTIPOGASTO = " & codigo))
        Assert.True(gastos.EliminarDet(linea))
        Assert.Equal("2", f.CONTADOR("*", "TIPOGASTODET", "CODTIPOGASTO = " & codigo))
        ' The remaining lines, D2 and D3, are removed with a plain DELETE run through
        ' Funcion.Insertar before the type itself is deleted.
        Assert.True(f.Insertar("DELETE FROM TIPOGASTODET WHERE CODTIPOGASTO = " & codigo))
        Assert.True(gastos.Eliminar(codigo))
    End Sub
End Class
