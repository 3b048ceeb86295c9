' Declares the fields of one part of the MDIBancos form: three helper objects, an address string,
' and WithEvents references to its menu items, labels, panel, timers, popups and menu providers.
' Each helper is built once by its field initializer when the form is created, so every member of
' the form shares the same instance for the form's lifetime.
Imports MetroFramework
Imports MetroFramework.Forms

Imports BD
Imports Funcion
Imports TalnoTec

Partial Public Class MDIBancos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' VB names are case-insensitive, so inside this class "talnoTec" binds to this field
    ''' rather than to the imported TalnoTec namespace. Types from that namespace must be
    ''' written with a Global prefix here.
    ''' </summary>
    Private talnoTec As New Informes
    Private Direccion As String
    ''' <summary>
    ''' Like talnoTec and sentFuncion, this is created with the form rather than on demand, so it is
    ''' never Nothing while the form exists.
    ''' </summary>
    Private sentSistema As New Sistema

    ''' <summary>
    ''' WithEvents lets any method with a Handles clause on these fields receive their events, and
    ''' assigning a different object to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents tlpMenu As TableLayoutPanel
    Friend WithEvents lblVersion As MetroFormCustomControls.CustomControl1
    Friend WithEvents lblUsuario As MetroFormCustomControls.CustomControl1
    Friend WithEvents lblDatosSucursal As MetroFormCustomControls.CustomControl1
    Friend WithEvents ToolStripMenuItem13 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem15 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As ToolStripMenuItem
    Friend WithEvents UtilidadesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ActualizaciónChequesDiferídosToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents ConciliaciónDeChequesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ConciliaciónDeDepósitosToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents DesconciliacionDeChequesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DesconciliacionDeCreditosToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AyudaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AcercaDeToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so the Tick handlers of the four timers
    ''' here can update controls directly but freeze the form while they run.
    ''' </summary>
    Friend WithEvents Timer2 As Timer

    ''' <summary>
    ''' The type is written with its namespace because the imported Funcion namespace and this type
    ''' share one name.
    ''' </summary>
    Private sentFuncion As New Funcion.Funcion
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TimerOptimizar As System.Windows.Forms.Timer
    Friend WithEvents WinPopup1 As WinPopup.WinPopup
    Friend WithEvents VsNetMenuProvider1 As vbWindowsUI.VSNetMenuProvider
    Friend WithEvents VsNetMenuProvider2 As vbWindowsUI.VSNetMenuProvider
    Friend WithEvents Hora As System.Windows.Forms.Timer
    Friend WithEvents VsNetMenuProvider3 As vbWindowsUI.VSNetMenuProvider
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents WinPopup2 As WinPopup.WinPopup
End Class
