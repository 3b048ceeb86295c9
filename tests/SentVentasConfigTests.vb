Imports Xunit

' SentVentasConfig.frmVentasConfig: the sales settings of a company; one of them controls the
' credit limit (CONTROLLIMITE 1).
Public Class SentVentasConfigTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Configuracion_se_inserta_modifica_recorre_y_borra()
        Dim config As New SentVentasConfig.frmVentasConfig
        Assert.True(config.Insertar(30, 10, "1", "0", "1", 1, 92))
        Dim codigo = CStr(config.DsRecorrerCodigo(92).Tables(0).Rows(0)("CodConfig"))
        ' The second one that controls the limit takes that flag from the first.
        Assert.True(config.Insertar(60, 5, "1", "1", "0", 1, 92))
        Assert.Equal("0", f.Descripcion_Tabla("CONTROLLIMITE", "VENTASCONFIG", "CODCONFIG", codigo, 92))
        Assert.True(config.Modificar(CLng(codigo), 45, 15, "1", "1", "0", 1, 92))
        Dim fila = config.DsRecorrerDescripcion(codigo, 92).Tables(0).Rows(0)
        Assert.Equal("45", fila("VencimientoFactura"))
        Assert.Equal(15D, CDec(fila("PorcientoDescuento")))
        Assert.Equal("1 1 0", fila("controllimite") & " " & fila("Modificaprecio") & " " & fila("stocknegativo"))
        ' A flag that is not a number is rolled back.
        Assert.False(config.Modificar(CLng(codigo), 90, 15, "S", "1", "0", 1, 92))
        Assert.Equal("45", f.Descripcion_Tabla("VENCIMIENTOFACTURA", "VENTASCONFIG", "CODCONFIG", codigo, 92))
        For Each fila In config.DsRecorrerCodigo(92).Tables(0).Rows
            Assert.True(config.Eliminar(fila("CodConfig")))
        Next
        Assert.Equal("0", f.CONTADOR("*", "VENTASCONFIG", "CODEMPRESA = 92"))
    End Sub
End Class
