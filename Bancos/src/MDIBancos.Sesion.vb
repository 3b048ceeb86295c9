Imports System.Reflection

''' <summary>
''' The main window's own start and session: it builds its layout, shows who is working (user,
''' company, branch) and the version, keeps the clock, frees memory after "Memoria", changes the
''' company through the sign-in and closes the program; and it opens Movimientos › Depósitos.
''' </summary>
Partial Public Class MDIBancos
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Disposes the timers with the window, so that they stop when it closes.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub MDIBancos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MostrarSesion()
    End Sub

    ''' <summary>
    ''' The session values the sign-in set, in the labels of the menu bar.
    ''' </summary>
    Private Sub MostrarSesion()
        lblEmpresa.Text = EmpDescripcion
        lblDatosSucursal.Text = SucDescripcion
        lblUsuario.Text = UsuDescripcion
        lblVersion.Text = "Versión " & [Assembly].GetExecutingAssembly.GetName.Version.ToString
    End Sub

    ''' <summary>
    ''' The clock: today's date and the time.
    ''' </summary>
    Private Sub Hora_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Hora.Tick
        Label1.Text = Now.ToLongDateString
        Label2.Text = Now.ToLongTimeString
    End Sub

    ''' <summary>
    ''' What Procesos › Memoria starts: once the minimized window has given back its memory, the
    ''' unused objects are collected and the window comes back, maximized as it opens.
    ''' </summary>
    Private Sub TimerOptimizar_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerOptimizar.Tick
        TimerOptimizar.Enabled = False
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Me.WindowState = FormWindowState.Maximized
    End Sub

    ''' <summary>
    ''' Bancos › Cambiar de Empresa: closes the open screens and asks the sign-in again; when it
    ''' passes, the session is that of the company chosen and the labels show it.
    ''' </summary>
    Private Sub CambiarDeEmpresaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CambiarDeEmpresaToolStripMenuItem.Click
        For Each hijo As Form In Me.MdiChildren
            hijo.Close()
        Next
        Dim ingreso As New Inicio
        If ingreso.ShowDialog(Me) = DialogResult.OK Then
            MostrarSesion()
        End If
        ingreso.Dispose()
    End Sub

    ''' <summary>
    ''' Bancos › Salir: closes the main window, which ends the program.
    ''' </summary>
    Private Sub SalirToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Movimientos › Depósitos: the deposit screen, with its eight navigation and edit buttons.
    ''' No cash box opens it here (numeroCaja stays empty), so its cash box is typed: Nuevo then
    ''' leaves TextBox7 empty and shows the user in TextBox18, and Grabar refuses it empty
    ''' ("Ingrese un Cajero").
    ''' </summary>
    Private Sub DepósitosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DepósitosToolStripMenuItem.Click
        Dim depositos As New CreditosEgresos
        ModuloCodigo = "Depósitos"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            depositos.TextBox7.ReadOnly = False
            AbreForm(depositos)
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", depositos.cmdAnterior, depositos.cmdPrimero, depositos.cmdSiguiente, depositos.cmdUltimo, depositos.cmdEliminar, depositos.cmdBuscar, depositos.cmdNuevo, depositos.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If
        End If
    End Sub

End Class
