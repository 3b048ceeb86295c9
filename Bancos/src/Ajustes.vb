' Declares the state of the Ajustes Windows Forms window: helper objects from the Funcion and
' SentAjustes libraries, datasets and detail tables, two DataGrid controls with events, and text
' boxes and labels. The constructor runs InitializeComponent, and Dispose frees the component
' container before the base form cleans up.
Imports System.Data.SqlClient
Imports MetroFramework
Imports vb = Microsoft.VisualBasic
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Imports clases_generales
Imports BD
Imports Funcion

Partial Public Class Ajustes
    Inherits System.Windows.Forms.Form
    Private sentFuncion As New Funcion.Funcion
    Private sentfuncion2 As New Funcion.Cadenas
    Private sentAjustes As New SentAjustes.Ajustes
    ''' <summary>
    ''' Declared As Object, so members reached through it are resolved at run time, not checked when
    ''' compiling.
    ''' </summary>
    Dim myDataSet As Object = New DataSet("myDataSet")
    Dim myDataSet2 As Object = New DataSet("myDataSet2")
    Dim detAjustes As New DataTable("AjustesDetalle")
    Dim detcobranza As New DataTable("CobranzaDetalle")
    Dim campo_clave_tablas As String
    Dim CargarFormaPago As Integer
    Dim porcentaje_Iva As Decimal
    Dim Color1 As String
    Dim Color2 As String
    Dim Linea As Integer
    Dim Linea_2 As Integer
    Dim EstadoDetalle As Integer
    Dim EstadoDetalle2 As Integer
    Dim CargarDatos As Boolean = True
    Dim dsRecorrer As New DataSet
    Dim dsMoverAjustes As New DataSet
    Dim dr As SqlDataReader
    Private WithEvents myDataGrid As DataGrid
    Private WithEvents mydatagrid2 As DataGrid
    Dim TablesAlreadyAdded As Boolean
    Dim codmoneda As Long
    Dim tipocliente As Long
    Dim precioAJUSTElista As Decimal
    Dim VencimientoFactura As Integer
    Dim PorcientoDescuento As String
    Dim ControlLimite As Integer
    Dim cuentacuota As Long
    Dim fechaPV As String
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are freed only on an explicit dispose, when disposing is True.
        If disposing Then
            ' The Nothing check keeps Dispose from failing when the container was never created.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs in both cases, so the base Form always releases its own resources last.
        MyBase.Dispose(disposing)
    End Sub
End Class
