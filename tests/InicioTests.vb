Imports System.Windows.Forms
Imports Xunit

' The program's start (Principal.Main) and its sign-in (Inicio) under Xvfb: the seeded user admin
' of company 1 signs in and MDIBancos opens with the session shown; a wrong password or an empty
' user is refused with a message and sets nothing.
Public Class InicioTests
    Inherits CierraMensajes
    Implements IDisposable

    ' The session as it was, put back at the end: other tests read these values.
    Private ReadOnly sesion As Object() = {Principal.UsuCodigo, Principal.UsuDescripcion, Principal.UsuNivel, Principal.EmpCodigo, Principal.EmpDescripcion, Principal.SucCodigo, Principal.SucDescripcion, Principal.IpMaquina, Principal.MDI}

    Private Sub Terminar() Implements IDisposable.Dispose
        Principal.UsuCodigo = sesion(0) : Principal.UsuDescripcion = sesion(1) : Principal.UsuNivel = sesion(2)
        Principal.EmpCodigo = sesion(3) : Principal.EmpDescripcion = sesion(4)
        Principal.SucCodigo = sesion(5) : Principal.SucDescripcion = sesion(6) : Principal.IpMaquina = sesion(7)
        Principal.MDI = sesion(8)
        MyBase.Dispose()
    End Sub

    <Fact>
    Public Sub Main_pide_el_ingreso_y_abre_MDIBancos_con_la_sesion_del_usuario()
        Principal.EmpCodigo = 0
        Principal.UsuCodigo = 0
        Dim rotulos As String = Nothing
        ' The user signs in, reads the main window and closes it, which ends the program.
        Respondiendo(Of MDIBancos)(Sub(ventana)
                                       rotulos = Control(ventana, "lblEmpresa").Text & " | " & Control(ventana, "lblDatosSucursal").Text & " | " & Control(ventana, "lblUsuario").Text
                                       ventana.Close()
                                   End Sub,
                                   Sub() Respondiendo(Of Inicio)(Sub(ingreso)
                                                                     Caja(ingreso, "txtUsuario").Text = "admin"
                                                                     Caja(ingreso, "txtPassword").Text = "admin"
                                                                     Pulsar(ingreso, "cmdAceptar")
                                                                 End Sub,
                                                                 AddressOf Principal.Main))

        Assert.Empty(Mensajes)
        Assert.IsType(Of MDIBancos)(Principal.MDI)
        Assert.Equal("EMPRESA PRINCIPAL | 1 CASA CENTRAL | admin", rotulos)
        Assert.Equal(1L, Principal.EmpCodigo)
        Assert.Equal(1L, Principal.SucCodigo)
        Assert.Equal(1L, Principal.UsuCodigo)
        Assert.Equal(1, Principal.UsuNivel)
        Assert.Equal("BANCOS", Principal.NumSistemas)
        Assert.NotEqual("", Principal.IpMaquina)
    End Sub

    <Fact>
    Public Sub Una_contrasena_equivocada_o_un_usuario_vacio_no_entran()
        Principal.EmpCodigo = 0
        Principal.UsuCodigo = 0
        Using ingreso As New Inicio
            ingreso.Show()
            Assert.Equal("EMPRESA PRINCIPAL", Control(ingreso, "cboEmpresa").Text)
            Caja(ingreso, "txtUsuario").Text = "admin"
            Caja(ingreso, "txtPassword").Text = "otra"
            Pulsar(ingreso, "cmdAceptar")
            ' The server compares without case; the password is compared as typed.
            Caja(ingreso, "txtPassword").Text = "ADMIN"
            Pulsar(ingreso, "cmdAceptar")
            Caja(ingreso, "txtUsuario").Text = "  "
            Caja(ingreso, "txtPassword").Text = "admin"
            Pulsar(ingreso, "cmdAceptar")

            Assert.Equal({"Usuario o contraseña incorrectos", "Usuario o contraseña incorrectos", "Ingrese el usuario"}, Mensajes)
            Assert.True(ingreso.Visible)
            Assert.Equal(DialogResult.None, ingreso.DialogResult)
            Assert.Equal(0L, Principal.UsuCodigo)
            Assert.Equal(0L, Principal.EmpCodigo)
        End Using
    End Sub
End Class
