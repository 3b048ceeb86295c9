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

    Private Shared Function Caja(ByVal ventana As Form, ByVal nombre As String) As Control
        Return ventana.Controls.Find(nombre, True)(0)
    End Function

    <Fact>
    Public Sub Main_pide_el_ingreso_y_abre_MDIBancos_con_la_sesion_del_usuario()
        Principal.EmpCodigo = 0
        Principal.UsuCodigo = 0
        Principal.MDI = Nothing
        Dim rotulos As String = Nothing
        Dim vueltas As Integer = 0
        ' The user's hands: fills the sign-in when it shows, then reads the main window and closes
        ' it, which ends the program (after 30 s, whatever is open is closed).
        Dim usuario As New Timer With {.Interval = 100}
        AddHandler usuario.Tick, Sub()
                                     vueltas += 1
                                     Dim ingreso As Inicio = Application.OpenForms.OfType(Of Inicio)().FirstOrDefault(Function(x) x.Visible)
                                     If ingreso IsNot Nothing Then
                                         If vueltas > 300 Then ingreso.Close() : Return
                                         Caja(ingreso, "txtUsuario").Text = "admin"
                                         Caja(ingreso, "txtPassword").Text = "admin"
                                         CType(Caja(ingreso, "cmdAceptar"), Button).PerformClick()
                                         Return
                                     End If
                                     If Principal.MDI IsNot Nothing AndAlso Principal.MDI.Visible Then
                                         usuario.Stop()
                                         rotulos = Caja(Principal.MDI, "lblEmpresa").Text & " | " & Caja(Principal.MDI, "lblDatosSucursal").Text & " | " & Caja(Principal.MDI, "lblUsuario").Text
                                         Principal.MDI.Close()
                                     ElseIf vueltas > 300 AndAlso Principal.MDI IsNot Nothing Then
                                         Principal.MDI.Close()
                                     End If
                                 End Sub
        usuario.Start()
        Try
            Principal.Main()
        Finally
            usuario.Dispose()
        End Try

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
            Assert.Equal("EMPRESA PRINCIPAL", Caja(ingreso, "cboEmpresa").Text)
            Caja(ingreso, "txtUsuario").Text = "admin"
            Caja(ingreso, "txtPassword").Text = "otra"
            CType(Caja(ingreso, "cmdAceptar"), Button).PerformClick()
            ' The server compares without case; the password is compared as typed.
            Caja(ingreso, "txtPassword").Text = "ADMIN"
            CType(Caja(ingreso, "cmdAceptar"), Button).PerformClick()
            Caja(ingreso, "txtUsuario").Text = "  "
            Caja(ingreso, "txtPassword").Text = "admin"
            CType(Caja(ingreso, "cmdAceptar"), Button).PerformClick()

            Assert.Equal({"Usuario o contraseña incorrectos", "Usuario o contraseña incorrectos", "Ingrese el usuario"}, Mensajes)
            Assert.True(ingreso.Visible)
            Assert.Equal(DialogResult.None, ingreso.DialogResult)
            Assert.Equal(0L, Principal.UsuCodigo)
            Assert.Equal(0L, Principal.EmpCodigo)
        End Using
    End Sub
End Class
