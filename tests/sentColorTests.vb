Imports Xunit

' sentColor.frmColor: the colours of a company.
Public Class sentColorTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Color_se_inserta_modifica_recorre_y_borra()
        Dim colores As New sentColor.frmColor
        Assert.True(colores.Insertar("C1201", "ROJO", 1, 92))
        Assert.True(colores.Modificar("C1201", "ROJO OSCURO", 1, 92))
        Dim codigos = colores.DsRecorrerCodigo(92).Tables(0).Rows
        Assert.Equal(1, codigos.Count)
        Assert.Equal("C1201", codigos(0)("NUMCOLOR"))
        Assert.Equal("ROJO OSCURO", colores.DsRecorrerDescripcion("C1201", 92).Tables(0).Rows(0)("DesColor"))
        ' A colour that does not fit its column leaves no row.
        Assert.False(colores.Insertar("C1202", New String("A"c, 61), 1, 92))
        ' The same code in another company stays when this company's is deleted.
        Assert.True(colores.Insertar("C1201", "ROJO", 1, 93))
        Assert.True(colores.Eliminar("C1201", 92))
        Assert.Equal("0", f.CONTADOR("*", "COLOR", "CODEMPRESA = 92"))
        Assert.Equal("1", f.CONTADOR("*", "COLOR", "CODEMPRESA = 93"))
        Assert.True(colores.Eliminar("C1201", 93))
        Assert.Equal("0", f.CONTADOR("*", "COLOR", "CODEMPRESA = 93"))
    End Sub
End Class
