' Handles the MDI window's cheque menu entries, each opening a child screen behind the same
' two-step check. A handler first stores the screen's module code in the shared ModuloCodigo. It
' then asks sentFuncion.Entrar_OpciondeMenu whether the current user, company and system may enter
' that screen, and stops with an access-denied message when not. Otherwise it opens the screen
' through AbreForm and passes the screen's buttons, with the same user, company and system values,
' to a sentFuncion permission routine, warning when that routine reports no permission. A memory
' menu entry minimizes the window and starts a timer.
Imports Funcion.Funcion
Imports vbWindowsUI.MetroForm
Imports MetroFramework
Imports MetroFramework.Components
Imports MetroFramework.Forms
Imports MetroFramework.Interfaces

Partial Public Class MDIBancos
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click

        ' The screen is built before the access check, so a denied user still creates an instance
        ' that is never shown.
        Dim form As New ChequesEmitidosXProveedor
        ' ModuloCodigo is shared with the rest of the MDI form and is overwritten on every menu
        ' click, denied ones included; it must be set before both sentFuncion calls, which receive
        ' it.
        ModuloCodigo = "ChequesEmitidosXProveedor"
        Dim Constante As Long
        Constante = sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas)
        ' A result of zero means no access; exiting here keeps AbreForm from ever displaying the
        ' screen.
        If Constante = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        Me.AbreForm(form)
        ' Permissions are applied only after the screen is open, and report screens hand over just
        ' cmdActualiza. A False result only shows a warning; the screen stays open.
        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", form.cmdActualiza, EmpCodigo) = False Then MsgBox("Usuario no tiene Permiso", vbInformation, "Error")

    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click

        Dim form As New ChequesEmitidosC
        ModuloCodigo = "ChequesEmitidosC"
        Dim Constante As Long
        Constante = sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas)
        If Constante = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        Me.AbreForm(form)
        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", form.cmdActualiza, EmpCodigo) = False Then MsgBox("Usuario no tiene Permiso", vbInformation, "Error")

    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click

        Dim form As New ChequesEmitidos
        ModuloCodigo = "ChequesEmitidos"
        Dim Constante As Long
        Constante = sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas)
        If Constante = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        Me.AbreForm(form)
        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", form.cmdActualiza, EmpCodigo) = False Then MsgBox("Usuario no tiene Permiso", vbInformation, "Error")
    End Sub

    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click

        Dim form As New RangoDistriCheques
        ModuloCodigo = "RangoDistriCheques"
        Dim Constante As Long
        Constante = sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas)
        If Constante = 0 Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
            Exit Sub
        End If
        Me.AbreForm(form)
        If sentFuncion.Otorgarpermisos_reportes(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", form.cmdActualiza, EmpCodigo) = False Then MsgBox("Usuario no tiene Permiso", vbInformation, "Error")

    End Sub


    Private Sub Refresh1_Tick(sender As Object, e As EventArgs)

    End Sub

    Private Sub MemoriaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MemoriaToolStripMenuItem.Click
        ' The window is minimized first; the work tied to TimerOptimizar runs in that timer's Tick
        ' handler, not here.
        Me.WindowState = FormWindowState.Minimized

        TimerOptimizar.Enabled = True
    End Sub

    Private Sub MovimientosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MovimientosToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Abre ventana de Chequeras
    ''' </summary>
    Private Sub ChequeraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ChequeraToolStripMenuItem.Click
        Dim chequera As New Chequera
        ModuloCodigo = "Chequera"

        ' Same access check as the report handlers, written as a comparison with False and an
        ' If/Else instead of an early Exit Sub.
        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(chequera)
            ' Data-entry screens use Otorgarpermisos_sin_reporte, which takes eight buttons in a
            ' fixed order: Anterior, Primero, Siguiente, Ultimo, Eliminar, Buscar, Nuevo,
            ' Modificar. Keep that order when wiring another screen.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", chequera.cmdAnterior, chequera.cmdPrimero, chequera.cmdSiguiente, chequera.cmdUltimo, chequera.cmdEliminar, chequera.cmdBuscar, chequera.cmdNuevo, chequera.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Abre ventana de Formato de Cheque
    ''' </summary>
    Private Sub FormatoDeChequeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FormatoDeChequeToolStripMenuItem.Click
        Dim formato As New FormatoCheque
        ' The screen has no Nuevo nor Eliminar (a layout is only modified): new local buttons fill
        ' their slots, as for the screens without buttons.
        Dim btnEliminar As New Button
        Dim btnNuevo As New Button
        ' Unlike the other handlers, this module code is not the screen's class name and contains
        ' spaces.
        ModuloCodigo = "Formato de Cheque"

        If (sentFuncion.Entrar_OpciondeMenu(UsuCodigo, ModuloCodigo, EmpCodigo, NumSistemas) = False) Then
            MsgBox("Acceso Denegado", MsgBoxStyle.Critical, "Control de Acceso")
        Else
            AbreForm(formato)
            ' The local buttons are never added to the screen, so whatever the routine sets on
            ' them has no visible effect.
            If Not sentFuncion.Otorgarpermisos_sin_reporte(ModuloCodigo, NumSistemas, UsuCodigo, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", formato.cmdAnterior, formato.cmdPrimero, formato.cmdSiguiente, formato.cmdUltimo, btnEliminar, formato.cmdBuscar, btnNuevo, formato.cmdModificar, EmpCodigo) Then
                MsgBox("Usuario no tiene Permiso", MsgBoxStyle.Information, "Error")
            End If

        End If
    End Sub


End Class
