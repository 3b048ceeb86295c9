' Stand-in for Excel, the host program that Bancos drives through
' CreateObject("Excel.Application") (PlanillaServicioFennobex, ExportarDatosPlanilla) and through
' the Microsoft.Office.Interop.Excel types that ExportarDatosPlanilla declares. There is no Excel
' here (and no COM under Mono): Microsoft.VisualBasic's CreateObject finds the class below by its
' ProgId in the assemblies beside the program. A plain stand-in with only the members the callers
' use: it keeps the cells the code writes and saves them to the named file (.xls as Excel 97-2003,
' anything else as .xlsx), and opens a workbook file to read its sheets and cells, through the
' NuGet package NPOI. Nothing is shown on screen (Visible is only kept).
Imports System.IO
Imports NPOI.SS.UserModel

<System.Runtime.InteropServices.ProgId("Excel.Application")> _
Public Class Application
    Private libros As Workbooks
    Private alertas As Boolean = True
    Private visto As Boolean

    Public Sub New()
        libros = New Workbooks(Me)
    End Sub

    Public ReadOnly Property Workbooks() As Workbooks
        Get
            Return libros
        End Get
    End Property

    ' The sheets of the workbook last added or opened.
    Public ReadOnly Property Worksheets() As Sheets
        Get
            Return libros.Activo.Worksheets
        End Get
    End Property

    Public ReadOnly Property Sheets() As Sheets
        Get
            Return libros.Activo.Worksheets
        End Get
    End Property

    Public Property DisplayAlerts() As Boolean
        Get
            Return alertas
        End Get
        Set(ByVal value As Boolean)
            alertas = value
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            Return visto
        End Get
        Set(ByVal value As Boolean)
            visto = value
        End Set
    End Property

    ' Closes every workbook without saving.
    Public Sub Quit()
        libros.Close()
    End Sub
End Class

Public Class Workbooks
    Private aplicacion As Application
    Private lista As New List(Of Workbook)

    Friend Sub New(ByVal aplicacion As Application)
        Me.aplicacion = aplicacion
    End Sub

    ' A new workbook with one empty sheet, "Hoja1".
    Public Function Add() As Workbook
        Dim libro As New Workbook(aplicacion)
        libro.Worksheets.Agregar("Hoja1")
        lista.Add(libro)
        Return libro
    End Function

    Public Function Open(ByVal Filename As String) As Workbook
        Dim libro As New Workbook(aplicacion)
        libro.Leer(Filename)
        lista.Add(libro)
        Return libro
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return lista.Count
        End Get
    End Property

    Friend ReadOnly Property Activo() As Workbook
        Get
            If lista.Count = 0 Then Throw New InvalidOperationException("No hay ningún libro abierto.")
            Return lista(lista.Count - 1)
        End Get
    End Property

    Public Sub Close()
        lista.Clear()
    End Sub
End Class

Public Class Workbook
    Private aplicacionExcel As Application
    Private hojas As Sheets

    Friend Sub New(ByVal aplicacion As Application)
        aplicacionExcel = aplicacion
        hojas = New Sheets(Me)
    End Sub

    Public ReadOnly Property Application() As Application
        Get
            Return aplicacionExcel
        End Get
    End Property

    Public ReadOnly Property Worksheets() As Sheets
        Get
            Return hojas
        End Get
    End Property

    ' Writes every sheet and the cells that hold a value.
    Public Sub SaveAs(ByVal Filename As String)
        Dim libro As IWorkbook
        If Path.GetExtension(Filename).ToLowerInvariant() = ".xls" Then
            libro = New NPOI.HSSF.UserModel.HSSFWorkbook()
        Else
            libro = New NPOI.XSSF.UserModel.XSSFWorkbook()
        End If
        Dim formatoFecha As ICellStyle = libro.CreateCellStyle()
        formatoFecha.DataFormat = libro.CreateDataFormat().GetFormat("dd/mm/yyyy")
        For i As Integer = 1 To hojas.Count
            Dim hoja As Worksheet = hojas(i)
            Dim destino As ISheet = libro.CreateSheet(hoja.Name)
            For Each celda As KeyValuePair(Of Point, Object) In hoja.Celdas
                Dim fila As IRow = If(destino.GetRow(celda.Key.Y - 1), destino.CreateRow(celda.Key.Y - 1))
                Dim salida As ICell = fila.CreateCell(celda.Key.X - 1)
                Dim valor As Object = celda.Value
                If TypeOf valor Is Boolean Then
                    salida.SetCellValue(CBool(valor))
                ElseIf TypeOf valor Is Date Then
                    salida.SetCellValue(CDate(valor))
                    salida.CellStyle = formatoFecha
                ElseIf TypeOf valor Is String OrElse TypeOf valor Is Char Then
                    salida.SetCellValue(CStr(valor))
                ElseIf IsNumeric(valor) Then
                    salida.SetCellValue(Convert.ToDouble(valor))
                Else
                    salida.SetCellValue(Convert.ToString(valor))
                End If
            Next
        Next
        Using archivo As New FileStream(Filename, FileMode.Create, FileAccess.Write)
            libro.Write(archivo)
        End Using
    End Sub

    Friend Sub Leer(ByVal Filename As String)
        Dim libro As IWorkbook
        Using archivo As New FileStream(Filename, FileMode.Open, FileAccess.Read)
            libro = WorkbookFactory.Create(archivo)
        End Using
        For i As Integer = 0 To libro.NumberOfSheets - 1
            Dim origen As ISheet = libro.GetSheetAt(i)
            Dim hoja As Worksheet = hojas.Agregar(origen.SheetName)
            For Each fila As IRow In origen
                For Each celda As ICell In fila.Cells
                    Dim valor As Object = ValorDe(celda, celda.CellType)
                    If Not valor Is Nothing Then hoja.Celdas(New Point(celda.ColumnIndex + 1, celda.RowIndex + 1)) = valor
                Next
            Next
        Next
    End Sub

    Private Shared Function ValorDe(ByVal celda As ICell, ByVal tipo As CellType) As Object
        Select Case tipo
            Case CellType.Numeric
                If DateUtil.IsCellDateFormatted(celda) Then Return celda.DateCellValue
                Return celda.NumericCellValue
            Case CellType.String
                Return celda.StringCellValue
            Case CellType.Boolean
                Return celda.BooleanCellValue
            Case CellType.Formula
                Return ValorDe(celda, celda.CachedFormulaResultType)
        End Select
        Return Nothing
    End Function
End Class

' The sheets of a workbook, numbered from 1 or named.
Public Class Sheets
    Private libro As Workbook
    Private lista As New List(Of Worksheet)

    Friend Sub New(ByVal libro As Workbook)
        Me.libro = libro
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Object) As Object
        Get
            If TypeOf Index Is String Then
                For Each hoja As Worksheet In lista
                    If String.Equals(hoja.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return hoja
                Next
                Throw New ArgumentException("No existe la hoja " & CStr(Index) & ".")
            End If
            Return lista(CInt(Index) - 1)
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return lista.Count
        End Get
    End Property

    Friend Function Agregar(ByVal nombre As String) As Worksheet
        Dim hoja As New Worksheet(libro, nombre)
        lista.Add(hoja)
        Return hoja
    End Function
End Class

Public Class Worksheet
    Private libro As Workbook
    Private nombre As String
    Private rango As Range
    Friend ReadOnly Celdas As New Dictionary(Of Point, Object)

    Friend Sub New(ByVal libro As Workbook, ByVal nombre As String)
        Me.libro = libro
        Me.nombre = nombre
        rango = New Range(Me, 0, 0)
    End Sub

    Public Property Name() As String
        Get
            Return nombre
        End Get
        Set(ByVal value As String)
            nombre = value
        End Set
    End Property

    ' All the cells; Cells(row, column) is one of them (both from 1).
    Public ReadOnly Property Cells() As Range
        Get
            Return rango
        End Get
    End Property

    Public ReadOnly Property Application() As Application
        Get
            Return libro.Application
        End Get
    End Property

    ' Saves the workbook the sheet belongs to.
    Public Sub SaveAs(ByVal Filename As String)
        libro.SaveAs(Filename)
    End Sub

    ' Selecting a sheet changes nothing that the callers read.
    Public Sub [Select]()
    End Sub
End Class

' A cell, or (row 0, column 0) all the cells of a sheet.
Public Class Range
    Private hoja As Worksheet
    Private fila As Integer
    Private columna As Integer

    Friend Sub New(ByVal hoja As Worksheet, ByVal fila As Integer, ByVal columna As Integer)
        Me.hoja = hoja
        Me.fila = fila
        Me.columna = columna
    End Sub

    ' Reading gives the cell; assigning sets its value (hoja.Cells(1, 1) = "Fecha").
    Default Public Property Item(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Object
        Get
            Return New Range(hoja, CInt(RowIndex), CInt(ColumnIndex))
        End Get
        Set(ByVal value As Object)
            Dim celda As New Range(hoja, CInt(RowIndex), CInt(ColumnIndex))
            If TypeOf value Is Range Then value = DirectCast(value, Range).Value
            celda.Value = value
        End Set
    End Property

    Public Property Value() As Object
        Get
            Dim valor As Object = Nothing
            hoja.Celdas.TryGetValue(New Point(columna, fila), valor)
            Return valor
        End Get
        Set(ByVal value As Object)
            If fila < 1 OrElse columna < 1 Then Throw New InvalidOperationException("Solo se asigna el valor de una celda.")
            Dim clave As New Point(columna, fila)
            If value Is Nothing OrElse IsDBNull(value) OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                hoja.Celdas.Remove(clave)
            Else
                hoja.Celdas(clave) = value
            End If
        End Set
    End Property
End Class
