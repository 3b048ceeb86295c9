Imports Xunit

' SentTabla.SentTabla: the collection types (COBRO), each of a product line (LINEA).
Public Class SentTablaTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Tipo_de_cobro_se_inserta_modifica_recorre_y_borra()
        Dim tabla As New SentTabla.SentTabla
        Assert.True(f.Insertar("INSERT INTO LINEA (CODLINEA, CODEMPRESA, NUMLINEA, DESLINEA) VALUES (1201, 92, 'L1201', 'LINEA 1201')"))
        Assert.True(tabla.Insertar("C1201", "CONTADO", "1201", 1, 92))
        ' Company 92 holds only this type, so the single row gives its CODCOBRO.
        Dim codigos = tabla.DsRecorrerCodigo(92).Tables(0).Rows
        Assert.Equal(1, codigos.Count)
        Dim codigo = CLng(codigos(0)("CODCOBRO"))
        ' Modificar finds the row by the type number "C1201", not by its code.
        Assert.True(tabla.Modificar("C1201", "CONTADO EFECTIVO", "1201", 1, 92))
        Dim fila = tabla.DsRecorrerDescripcion(codigo, 92).Tables(0).Rows(0)
        Assert.Equal("CONTADO EFECTIVO", fila("DESCOBRO"))
        Assert.Equal("LINEA 1201", fila("DESLINEA"))
        ' A type that does not fit its column leaves no row.
        Assert.False(tabla.Insertar(New String("C"c, 21), "NO CABE", "1201", 1, 92))
        ' Eliminar takes the numeric code; the count of 0 confirms it, and the line is removed
        ' afterwards.
        Assert.True(tabla.Eliminar(codigo))
        Assert.Equal("0", f.CONTADOR("*", "COBRO", "CODEMPRESA = 92"))
        Assert.True(f.Insertar("DELETE FROM LINEA WHERE CODLINEA = 1201"))
    End Sub
End Class
