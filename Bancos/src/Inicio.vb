Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

''' <summary>
''' The sign-in, before MDIBancos opens and again from Bancos › Cambiar de Empresa: the company (as
''' Funcion.Empresa lists them), the user and the password, checked against USUARIO through
''' Funcion.usuario. Only a user of that company whose password matches passes: then the session
''' values are set (user, company and its main branch, system, workstation) and the dialog closes
''' with OK. An empty field or a wrong user or password is refused with a message and the dialog
''' stays; Cancelar (or Escape) closes it with Cancel and changes nothing.
''' </summary>
Public Class Inicio
    Dim sentFuncion As New Funcion.Funcion

    Private Sub Inicio_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Empresa shows its own message and gives Nothing when the server cannot be reached.
        Dim empresas As DataSet = sentFuncion.Empresa()
        If empresas Is Nothing Then Exit Sub
        cboEmpresa.DisplayMember = "NOMBRE"
        cboEmpresa.ValueMember = "CODIGO"
        cboEmpresa.DataSource = empresas.Tables(0)
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        If cboEmpresa.SelectedIndex < 0 Then
            MsgBox("Seleccione la empresa", MsgBoxStyle.Exclamation, "Ingreso al Sistema")
            cboEmpresa.Focus()
            Exit Sub
        End If
        If Trim(txtUsuario.Text) = "" Then
            MsgBox("Ingrese el usuario", MsgBoxStyle.Exclamation, "Ingreso al Sistema")
            txtUsuario.Focus()
            Exit Sub
        End If
        If txtPassword.Text = "" Then
            MsgBox("Ingrese la contraseña", MsgBoxStyle.Exclamation, "Ingreso al Sistema")
            txtPassword.Focus()
            Exit Sub
        End If

        Dim empresa As Long = CLng(cboEmpresa.SelectedValue)
        Dim dr As System.Data.SqlClient.SqlDataReader
        Try
            dr = sentFuncion.usuario(Trim(txtUsuario.Text), txtPassword.Text, empresa)
        Catch ex As Exception
            MsgBox("No se pudo realizar la Conexión." & vbCrLf & "Verifique el Servidor.", MsgBoxStyle.Critical, "Acceso")
            Exit Sub
        End Try
        Try
            ' The query compares as the server's collation does (without case); the password it
            ' gives back is compared here as typed.
            If Not dr.Read() OrElse CStr(dr("password")) <> txtPassword.Text Then
                MsgBox("Usuario o contraseña incorrectos", MsgBoxStyle.Critical, "Acceso Denegado")
                txtPassword.Text = ""
                txtPassword.Focus()
                Exit Sub
            End If
            UsuCodigo = CLng(dr("codigo"))
            UsuDescripcion = CStr(dr("usuario"))
            UsuNivel = If(IsDBNull(dr("nivel")), 0, CInt(dr("nivel")))
        Finally
            dr.Close()
        End Try

        EmpCodigo = empresa
        EmpDescripcion = cboEmpresa.Text
        ' The company's main branch: the first that belongs to no other.
        Dim sucursales As DataTable = sentFuncion.Sucursal(empresa).Tables(0)
        If sucursales.Rows.Count > 0 Then
            SucCodigo = CLng(sucursales.Rows(0)("Codigo"))
            SucDescripcion = CStr(sucursales.Rows(0)("Nombre"))
        Else
            SucCodigo = 0
            SucDescripcion = ""
        End If
        NumSistemas = "BANCOS"
        IpMaquina = DireccionDeEstaMaquina()

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' This machine's address, as the Pc screen keys its DETPC printer rows ("Ip/Nro.Máquina"):
    ''' the first IPv4 address of a network interface that is not down, other than the loopback, or
    ''' 127.0.0.1 when there is none.
    ''' </summary>
    Private Function DireccionDeEstaMaquina() As String
        Try
            For Each interfaz As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
                If interfaz.OperationalStatus = OperationalStatus.Down Then Continue For
                For Each direccion As UnicastIPAddressInformation In interfaz.GetIPProperties().UnicastAddresses
                    If direccion.Address.AddressFamily = AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(direccion.Address) Then
                        Return direccion.Address.ToString()
                    End If
                Next
            Next
        Catch ex As NetworkInformationException
        End Try
        Return IPAddress.Loopback.ToString()
    End Function

End Class
