Imports Xunit

' Bancos › Módulos (MDIBancos.VerificarModulos) for company 1 and user admin: a module key of the
' menu missing from MODULOS is registered again, under the system BANCOS, with the code the menu's
' keys have; the system, already there, is not added twice.
Public Class MDIBancosTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Modulos_registra_las_claves_del_menu_que_faltan()
        Principal.EmpCodigo = 1
        Principal.UsuCodigo = 1
        Principal.NumSistemas = "BANCOS"
        Assert.True(f.Insertar("DELETE FROM MODULOS WHERE CODMODULO IN (17, 29)"))
        Try
            ' Disposed, so that its clock (Hora) stops.
            Using ventana As New MDIBancos
                ventana.VerificarModulos()
            End Using
            Assert.Equal({"Módulos verificados: 2 agregados"}, Mensajes)
            Assert.Equal("Moneda 1 1", f.ExecuteScalar("SELECT RTRIM(DESMODULO) + ' ' + CONVERT(VARCHAR(5), CODSISTEMAS) + ' ' + CONVERT(VARCHAR(5), USUARIO) FROM MODULOS WHERE CODMODULO = 17"))
            Assert.Equal("Tipo de Comprobante 1 1", f.ExecuteScalar("SELECT RTRIM(DESMODULO) + ' ' + CONVERT(VARCHAR(5), CODSISTEMAS) + ' ' + CONVERT(VARCHAR(5), USUARIO) FROM MODULOS WHERE CODMODULO = 29"))
            Assert.Equal("40", f.ExecuteScalar("SELECT COUNT(*) FROM MODULOS WHERE CODSISTEMAS = 1"))
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM SISTEMAS WHERE NUMSISTEMAS = 'BANCOS' AND CODEMPRESA = 1"))
            ' Entering the menu item works again.
            Assert.NotEqual(0L, f.Entrar_OpciondeMenu(1, "Tipo de Comprobante", 1, "BANCOS"))
        Finally
            ' The first rows as Bancos.sql has them, whatever happened.
            f.Insertar("DELETE FROM MODULOS WHERE CODMODULO IN (17, 29) " &
                       "INSERT INTO MODULOS (CODMODULO, CODSISTEMAS, CODEMPRESA, DESMODULO, USUARIO, FECGRA) VALUES (17, 1, 1, 'Moneda', 1, GETDATE()) " &
                       "INSERT INTO MODULOS (CODMODULO, CODSISTEMAS, CODEMPRESA, DESMODULO, USUARIO, FECGRA) VALUES (29, 1, 1, 'Tipo de Comprobante', 1, GETDATE())")
        End Try
    End Sub
End Class
