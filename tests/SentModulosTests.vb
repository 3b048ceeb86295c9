Imports Xunit

' SentModulos.Modulos: the modules of a system.
Public Class SentModulosTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Modulo_se_inserta_modifica_recorre_y_borra()
        Dim modulos As New SentModulos.Modulos
        ' System 1201 is created in company 92 so the module can show its DESSISTEMAS and the
        ' counts see only this test's rows.
        Assert.True(f.Insertar("INSERT INTO SISTEMAS (CODSISTEMAS, CODEMPRESA, NUMSISTEMAS, DESSISTEMAS) VALUES (1201, 92, 'S1201', 'SISTEMA 1201')"))
        ' Insertar takes the system as text, and Modificar takes it as a number.
        Assert.True(modulos.Insertar("MODULO 1201", "1201", 1, 92))
        ' Company 92 holds only this module, so the single row gives its key.
        Dim codigos = modulos.DsRecorrerCodigo(92).Tables(0).Rows
        Assert.Equal(1, codigos.Count)
        Dim codigo = CLng(codigos(0)("CODMODULO"))
        Assert.True(modulos.Modificar(codigo, "MODULO MODIFICADO", 1201, 1))
        Dim fila = modulos.DsRecorrerDescripcion(codigo, 92).Tables(0).Rows(0)
        Assert.Equal("MODULO MODIFICADO", fila("DESMODULO"))
        Assert.Equal("SISTEMA 1201", fila("DESSISTEMAS"))
        ' A change that does not fit its column is rolled back.
        Assert.False(modulos.Modificar(codigo, New String("M"c, 41), 1201, 1))
        ' The description is still the one saved before, so the 41-character change kept nothing.
        Assert.Equal("MODULO MODIFICADO", f.Descripcion_Tabla("DESMODULO", "MODULOS", "CODMODULO", codigo, 92))
        Assert.True(modulos.Eliminar(codigo))
        ' A count of 0 for company 92 shows the delete; the system is removed after its module.
        Assert.Equal("0", f.CONTADOR("*", "MODULOS", "CODEMPRESA = 92"))
        Assert.True(f.Insertar("DELETE FROM SISTEMAS WHERE CODSISTEMAS = 1201"))
    End Sub
End Class
