' Declares the controls of the debitos form as Friend WithEvents fields in one part of a partial
' class. Because every part compiles into one type, any part may attach handlers to these fields
' with Handles clauses. Option Strict Off allows late binding and implicit narrowing conversions
' in this file.
Option Strict Off
Option Explicit On
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Reportes.MonedaALetras
Imports System.Data.OleDb
Partial Public Class debitos
	Inherits System.Windows.Forms.Form
#Region "Declaraciones Windows Form Designer "
	''' <summary>
	''' Friend makes each control reachable from any code in the same assembly, not only from the
	''' form. Through WithEvents, assigning a new control to a field moves its Handles-clause
	''' subscriptions to the new instance, and a field left Nothing raises no events.
	''' </summary>
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents TxtMoneda1 As TxtMoneda.TxtMoneda
	Friend WithEvents TxtMoneda2 As TxtMoneda.TxtMoneda
	Friend WithEvents TxtMoneda3 As TxtMoneda.TxtMoneda
	Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
	Friend WithEvents Label16 As System.Windows.Forms.Label
	Friend WithEvents Label17 As System.Windows.Forms.Label
	Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
	Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Windows Forms makes radio buttons mutually exclusive only within their parent container.
    ''' Whether these two pairs exclude each other therefore depends on the control each button is
    ''' added to.
    ''' </summary>
    Friend WithEvents rbcotizacion1venta As System.Windows.Forms.RadioButton
    Friend WithEvents rbcotizacion1compra As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbcotizacion2venta As System.Windows.Forms.RadioButton
    Friend WithEvents rbcotizacion2compra As System.Windows.Forms.RadioButton
	Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
	Friend WithEvents Label18 As System.Windows.Forms.Label
	Friend WithEvents Label19 As System.Windows.Forms.Label
	Friend WithEvents debi As System.Windows.Forms.Button
	Friend WithEvents Label20 As System.Windows.Forms.Label
	Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
	Friend WithEvents Label21 As System.Windows.Forms.Label
	Friend WithEvents Label22 As System.Windows.Forms.Label
	Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Label23 As System.Windows.Forms.Label
	Friend WithEvents Label24 As System.Windows.Forms.Label
	Friend WithEvents TxtFocus As System.Windows.Forms.TextBox
	''' <summary>
	''' DataGrid is the older Windows Forms grid, distinct from DataGridView, and its binding and
	''' styling API differs from the newer control.
	''' </summary>
	Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
	Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
	Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
	Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
	Friend WithEvents Linea1 As System.Windows.Forms.Label
	Friend WithEvents Linea2 As System.Windows.Forms.Label
	Friend WithEvents Linea3 As System.Windows.Forms.Label
	Friend WithEvents Linea4 As System.Windows.Forms.Label
	Friend WithEvents Linea5 As System.Windows.Forms.Label
	Friend WithEvents Linea6 As System.Windows.Forms.Label
	Friend WithEvents Label25 As System.Windows.Forms.Label
	Friend WithEvents Label26 As System.Windows.Forms.Label
	Friend WithEvents Label27 As System.Windows.Forms.Label
	Friend WithEvents TxtMoneda4 As TxtMoneda.TxtMoneda
	Friend WithEvents TxtMoneda5 As TxtMoneda.TxtMoneda
	Friend WithEvents TextBox20 As System.Windows.Forms.TextBox
	Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
	Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
#End Region

End Class
