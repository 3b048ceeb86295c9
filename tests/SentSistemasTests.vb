Imports Xunit

' SentSistemas.Sistemas: the systems whose modules the users get rights on.
Public Class SentSistemasTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Sistema_se_inserta_modifica_recorre_y_borra()
        Dim sistemas As New SentSistemas.Sistemas
        Assert.True(sistemas.Insertar("S1201", "SISTEMA 1201", 1, 92))
        Dim codigos = sistemas.DsRecorrerCodigo(92).Tables(0).Rows
        Assert.Equal(1, codigos.Count)
        Dim codigo = CLng(codigos(0)("CODSISTEMAS"))
        Assert.True(sistemas.Modificar("S1201", "SISTEMA MODIFICADO", 1, 92))
        Dim fila = sistemas.DsRecorrerDescripcion(codigo, 92).Tables(0).Rows(0)
        Assert.Equal("S1201", fila("NUMSISTEMAS"))
        Assert.Equal("SISTEMA MODIFICADO", fila("DESSISTEMAS"))
        ' A key that does not fit its column leaves no row.
        Assert.False(sistemas.Insertar(New String("S"c, 21), "NO CABE", 1, 92))
        Assert.True(sistemas.Eliminar(codigo))
        Assert.Equal("0", f.CONTADOR("*", "SISTEMAS", "CODEMPRESA = 92"))
    End Sub
End Class
