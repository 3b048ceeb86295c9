Imports System.Reflection
Imports Xunit

' sentAdecuacion.Adecuacion: the report templates (one ADECUACION row per column), their lines
' (DETADECUACION) and the accounts of each line (DET2ADECUACION) that TalnoTec.Informes reads.
Public Class sentAdecuacionTests
    ''' <summary>
    ''' xUnit builds a new instance of the test class for every Fact, so each test gets its own
    ''' Adecuacion and, with it, its own private connection field for Conexion to inspect.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly adecuacion As New sentAdecuacion.Adecuacion

    ' The state of the connection behind the last reader returned: the callers close the reader
    ' only, and that must close its connection too.
    Private Function Conexion() As ConnectionState
        ' Reads the private instance field cnn by reflection and casts it to SqlConnection; if
        ' Adecuacion renames that field, GetField returns Nothing and this line throws instead of
        ' reporting a state.
        Return CType(GetType(sentAdecuacion.Adecuacion).GetField("cnn", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(adecuacion), SqlClient.SqlConnection).State
    End Function

    <Fact>
    Public Sub Plantilla_se_inserta_recorre_titula_modifica_y_borra()
        ' Company 92 is the test company, and each test leaves no template there; the count of
        ' exactly one row below depends on that.
        Dim codigo = adecuacion.Insertar("BALANCE 1201", 2, 1, 92)
        Assert.NotEqual(0, codigo)
        Dim codigos = adecuacion.DsRecorrerCodigo(92).Tables(0).Rows
        Assert.Equal(1, codigos.Count)
        Assert.Equal(codigo, CInt(codigos(0)(0)))
        Dim fila = adecuacion.DsRecorrerDescripcion(codigo).Tables(0).Rows(0)
        Assert.Equal("BALANCE 1201", fila("DesAdecuacion"))
        Assert.Equal(2, CInt(fila("ColAdecuacion")))
        Assert.Equal(1, adecuacion.ComBoBoxAdecuacion(92).Tables(0).Rows.Count)
        Dim titulos As New DataTable
        titulos.Columns.Add("Descripcion")
        titulos.Rows.Add("ACTUAL")
        titulos.Rows.Add("ANTERIOR")
        ' The titles go in as rows of a one-column DataTable named Descripcion and come back from
        ' DesColumnas in the DESCRIPCION field.
        Assert.True(adecuacion.ModificarColumnas(codigo, 1, 92, titulos))
        Dim leidos As New List(Of String)
        Dim dr = adecuacion.DesColumnas(codigo)
        While dr.Read()
            leidos.Add(dr("DESCRIPCION"))
        End While
        dr.Close()
        Assert.Equal(ConnectionState.Closed, Conexion())
        ' The titles are sorted before the comparison because the order DesColumnas returns them
        ' in is not checked.
        leidos.Sort()
        Assert.Equal(New String() {"ACTUAL", "ANTERIOR"}, leidos.ToArray())
        ' Modificar saves the template anew with the columns given.
        Assert.True(adecuacion.Modificar(codigo, "BALANCE GENERAL", 3, 1, 92))
        ' The code is read again rather than reused because a template saved anew need not keep
        ' its old code; taking row 0 works only while the company has this single template.
        codigo = CInt(adecuacion.DsRecorrerCodigo(92).Tables(0).Rows(0)(0))
        fila = adecuacion.DsRecorrerDescripcion(codigo).Tables(0).Rows(0)
        Assert.Equal("BALANCE GENERAL", fila("DesAdecuacion"))
        Assert.Equal(3, CInt(fila("ColAdecuacion")))
        Assert.True(adecuacion.Eliminar(codigo))
        ' CONTADOR gives the count as a string, so zero is compared as "0".
        Assert.Equal("0", f.CONTADOR("*", "ADECUACION", "CODEMPRESA = 92"))
    End Sub

    ' A description longer than the table takes: the template is not saved anew, and Modificar
    ' says so.
    <Fact>
    Public Sub Modificar_que_no_guarda_la_plantilla_devuelve_False()
        Dim codigo = adecuacion.Insertar("BALANCE 1202", 2, 1, 92)
        Assert.False(adecuacion.Modificar(codigo, New String("X"c, 61), 2, 1, 92))
        ' No ADECUACION row remains for company 92 after the failed Modificar, so this test needs
        ' no Eliminar to leave the company empty.
        Assert.Equal("0", f.CONTADOR("*", "ADECUACION", "CODEMPRESA = 92"))
    End Sub

    <Fact>
    Public Sub Lineas_y_cuentas_se_graban_juntas_y_una_a_una()
        Dim codigo = adecuacion.Insertar("RESULTADOS 1202", 2, 1, 92)
        Dim lineas As New DataTable
        lineas.Columns.Add("Codigo", GetType(Long))
        lineas.Columns.Add("Descripcion")
        lineas.Columns.Add("Simbolo")
        lineas.Rows.Add(1, "INGRESOS", "+")
        lineas.Rows.Add(2, "EGRESOS", "-")
        Dim cuentas As New DataTable
        For Each columna In New String() {"Codigo", "Columna", "Cuenta", "Saldo", "Descripcion", "Simbolo"}
            cuentas.Columns.Add(columna)
        Next
        cuentas.Rows.Add("1", "1", "4.1", "Actual", "VENTAS", "+")
        cuentas.Rows.Add("2", "2", "5.1", "Anterior", "COMPRAS", "-")
        Assert.True(adecuacion.Grabar(codigo, 2, lineas, cuentas))
        Dim dr = adecuacion.DetAdecuacion(codigo)
        Dim leidas As New List(Of String)
        While dr.Read()
            leidas.Add(dr("Linea") & " " & dr("Descripcion") & " " & dr("Simbolo") & " " & dr("ColAdecuacion"))
        End While
        dr.Close()
        Assert.Equal(ConnectionState.Closed, Conexion())
        leidas.Sort()
        Assert.Equal(New String() {"1 INGRESOS + 2", "2 EGRESOS - 2"}, leidas.ToArray())
        ' The arguments 2 and 2 match only the second account row, whose Codigo and Columna are
        ' both 2, so one row is read and the next Read returns False.
        dr = adecuacion.DetAdecuacion2(codigo, 2, 2)
        Assert.True(dr.Read())
        Assert.Equal("5.1 Anterior COMPRAS -", dr("Cuenta") & " " & dr("Saldo") & " " & dr("Descripcion") & " " & dr("Simbolo"))
        Assert.False(dr.Read())
        dr.Close()
        Assert.Equal(ConnectionState.Closed, Conexion())
        ' A save that fails on its last line keeps the lines that were there.
        lineas.Rows.Add(3, New String("X"c, 61), "+")
        Assert.False(adecuacion.Grabar(codigo, 2, lineas, cuentas))
        ' The counts 4 and 2 are the ones the successful Grabar left, so the failed call changed
        ' neither table's count.
        Assert.Equal("4", f.CONTADOR("*", "DETADECUACION", "CODADECUACION = " & codigo))
        Assert.Equal("2", f.CONTADOR("*", "DET2ADECUACION", "CODADECUACION = " & codigo))
        ' One line and one account at a time.
        Assert.Equal(3L, adecuacion.DetAdecuacionInsertar(3, codigo, 1, "RESULTADO", ""))
        Assert.True(adecuacion.DetAdecuacionModificar(3, codigo, 1, "RESULTADO NETO", "="))
        Assert.Equal(1L, adecuacion.DetAdecuacion2Insertar(1, 3, codigo, 1, "4.1", "Variacion", "VENTAS", "+"))
        Assert.True(adecuacion.DetAdecuacion2Modificar(1, 3, codigo, 1, "4.2", "Actual", "OTRAS VENTAS", "+"))
        dr = adecuacion.DetAdecuacion(codigo, 1)
        leidas.Clear()
        While dr.Read()
            leidas.Add(dr("Linea") & " " & dr("Descripcion") & " " & dr("Simbolo"))
        End While
        dr.Close()
        leidas.Sort()
        Assert.Equal(New String() {"1 INGRESOS +", "2 EGRESOS -", "3 RESULTADO NETO ="}, leidas.ToArray())
        dr = adecuacion.DetAdecuacion2DescripcionTotal(codigo)
        leidas.Clear()
        While dr.Read()
            leidas.Add(dr("Linea") & " " & dr("Cuenta") & " " & dr("Saldo"))
        End While
        dr.Close()
        Assert.Equal(ConnectionState.Closed, Conexion())
        leidas.Sort()
        ' There are three accounts: the two from Grabar plus the one inserted, which now shows its
        ' modified values 4.2 and Actual.
        Assert.Equal(New String() {"1 4.1 Actual", "2 5.1 Anterior", "3 4.2 Actual"}, leidas.ToArray())
        Assert.True(adecuacion.DetAdecuacion2Eliminar(1, 1, codigo, 1))
        Assert.True(adecuacion.DetAdecuacionEliminar(3, codigo, 1))
        Assert.Equal("1", f.CONTADOR("*", "DET2ADECUACION", "CODADECUACION = " & codigo))
        Assert.Equal("4", f.CONTADOR("*", "DETADECUACION", "CODADECUACION = " & codigo))
        Assert.True(adecuacion.Eliminar(codigo))
        ' Deleting the template also leaves no DETADECUACION or DET2ADECUACION rows for its code.
        Assert.Equal("0", f.CONTADOR("*", "DETADECUACION", "CODADECUACION = " & codigo))
        Assert.Equal("0", f.CONTADOR("*", "DET2ADECUACION", "CODADECUACION = " & codigo))
    End Sub
End Class
