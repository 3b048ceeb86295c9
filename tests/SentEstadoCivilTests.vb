Imports Xunit

' SentEstadoCivil.EstadoCivil as the EstadoCivil form calls it: code and description as the text
' boxes hold them, the key as TextBox1's text. It writes no audit.
Public Class SentEstadoCivilTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly estados As New SentEstadoCivil.EstadoCivil

    <Fact>
    Public Sub Estado_civil_se_inserta_recorre_modifica_y_borra()
        ' An insert that the table refuses leaves no row.
        Assert.False(estados.Insertar("1101", New String("X"c, 61), 1, 1))
        Assert.Equal("0", f.CONTADOR("CODCIVIL", "ESTADOCIVIL", "NUMCIVIL = '1101'"))
        Assert.True(estados.Insertar("1101", "CASADO", 1, 1))
        Dim codigo = f.Descripcion_Tabla("CODCIVIL", "ESTADOCIVIL", "NUMCIVIL", "1101", 1)
        Assert.Single(estados.DsRecorrerCodigo(1).Tables(0).Select("codCivil = " & codigo))
        Assert.True(estados.Modificar("1101", "CASADA", 1, 1))
        Dim fila = estados.DsRecorrerDescripcion(Val(codigo), 1).Tables(0).Rows(0)
        Assert.Equal("1101", fila("NUMCivil"))
        Assert.Equal("CASADA", fila("DESCivil"))
        Assert.True(estados.Eliminar(codigo))
        Assert.Equal("0", f.CONTADOR("CODCIVIL", "ESTADOCIVIL", "NUMCIVIL = '1101'"))
    End Sub
End Class
