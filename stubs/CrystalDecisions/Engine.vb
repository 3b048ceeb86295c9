' Stand-in for Crystal Reports' report engine, CrystalDecisions.CrystalReports.Engine (not served
' by any registry here). A plain stand-in: it keeps the DataSet that the program's own code
' computed for a report (SetDataSource) and hands it to the viewer, which shows its tables in a
' grid, or prints it as plain text (PrintToPrinter) on the printer named in PrintOptions. There is
' no .rpt layout engine: Load only remembers the layout's file name, so a missing .rpt does not
' stop the data from being shown or printed.
Imports System.Drawing.Printing

Namespace CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Inherits System.ComponentModel.Component

        Private archivo As String = ""
        Private conjunto As DataSet
        Private opciones As New PrintOptions()
        Private definicion As New ReportDefinition()

        Public Sub Load(ByVal filename As String)
            archivo = If(filename, "")
        End Sub

        Public Sub SetDataSource(ByVal dataSet As DataSet)
            conjunto = dataSet
        End Sub

        ' Unloads the report: its layout's name and its data are let go.
        Public Sub Close()
            archivo = ""
            conjunto = Nothing
        End Sub

        Public ReadOnly Property PrintOptions() As PrintOptions
            Get
                Return opciones
            End Get
        End Property

        Public ReadOnly Property ReportDefinition() As ReportDefinition
            Get
                Return definicion
            End Get
        End Property

        ' The data and the title that the viewer shows.
        Friend ReadOnly Property Datos() As DataSet
            Get
                Return conjunto
            End Get
        End Property

        Friend Overridable ReadOnly Property Titulo() As String
            Get
                If archivo <> "" Then Return System.IO.Path.GetFileNameWithoutExtension(archivo.Replace("\"c, "/"c))
                Return Me.GetType().Name
            End Get
        End Property

        ' Prints the report's tables as text: one block per row, "column: value" for every column
        ' that has a value. Page numbers start at 1; 0 for both prints every page.
        Public Sub PrintToPrinter(ByVal nCopies As Integer, ByVal collated As Boolean, ByVal startPageN As Integer, ByVal endPageN As Integer)
            ' Mono fails on a printer that is not installed, so the name is checked first.
            Dim impresora As String = opciones.PrinterName
            If impresora = "" Then impresora = New PrinterSettings().PrinterName
            Dim instalada As Boolean = False
            For Each nombre As String In PrinterSettings.InstalledPrinters
                If String.Equals(nombre, impresora, StringComparison.OrdinalIgnoreCase) Then instalada = True
            Next
            If Not instalada Then Throw New InvalidOperationException("La impresora '" & impresora & "' no está instalada.")
            Dim lineas As List(Of String) = LineasDeTexto()
            Dim siguiente As Integer = 0
            Dim pagina As Integer = 0
            Using documento As New PrintDocument()
                documento.DocumentName = Titulo
                documento.PrinterSettings.PrinterName = impresora
                documento.PrinterSettings.Copies = CShort(Math.Max(1, nCopies))
                documento.PrinterSettings.Collate = collated
                Dim m As CrystalDecisions.Shared.PageMargins = opciones.PageMargins
                ' Twips (1/1440 inch) to hundredths of an inch.
                documento.DefaultPageSettings.Margins = New Margins(m.leftMargin * 100 \ 1440, m.rightMargin * 100 \ 1440, m.topMargin * 100 \ 1440, m.bottomMargin * 100 \ 1440)
                AddHandler documento.PrintPage, _
                    Sub(sender As Object, e As PrintPageEventArgs)
                        pagina += 1
                        Using letra As New Font(FontFamily.GenericMonospace, 9)
                            Dim alto As Single = letra.GetHeight(e.Graphics)
                            Dim y As Single = e.MarginBounds.Top
                            Dim imprime As Boolean = startPageN <= 0 OrElse (pagina >= startPageN AndAlso (endPageN <= 0 OrElse pagina <= endPageN))
                            While siguiente < lineas.Count AndAlso y + alto <= e.MarginBounds.Bottom
                                If imprime Then e.Graphics.DrawString(lineas(siguiente), letra, Brushes.Black, e.MarginBounds.Left, y)
                                y += alto
                                siguiente += 1
                            End While
                        End Using
                        e.HasMorePages = siguiente < lineas.Count AndAlso (endPageN <= 0 OrElse pagina < endPageN)
                    End Sub
                documento.Print()
            End Using
        End Sub

        Private Function LineasDeTexto() As List(Of String)
            Dim lineas As New List(Of String)
            lineas.Add(Titulo)
            lineas.Add("")
            If conjunto Is Nothing Then Return lineas
            For Each tabla As DataTable In conjunto.Tables
                If tabla.Rows.Count = 0 Then Continue For
                lineas.Add(tabla.TableName)
                For Each fila As DataRow In tabla.Rows
                    For Each columna As DataColumn In tabla.Columns
                        Dim valor As Object = fila(columna)
                        If Not IsDBNull(valor) AndAlso Convert.ToString(valor) <> "" Then
                            lineas.Add("  " & columna.ColumnName & ": " & Convert.ToString(valor))
                        End If
                    Next
                    lineas.Add("")
                Next
            Next
            Return lineas
        End Function
    End Class

    ' A report class compiled with its layout (Cheques): it names the embedded .rpt.
    Public Class ReportClass
        Inherits ReportDocument

        Private nombre As String = ""
        Private nombreCompleto As String = ""
        Private generador As Boolean

        Public Overridable Property ResourceName() As String
            Get
                Return nombre
            End Get
            Set(ByVal value As String)
                nombre = value
            End Set
        End Property

        Public Overridable Property FullResourceName() As String
            Get
                Return nombreCompleto
            End Get
            Set(ByVal value As String)
                nombreCompleto = value
            End Set
        End Property

        Public Overridable Property NewGenerator() As Boolean
            Get
                Return generador
            End Get
            Set(ByVal value As Boolean)
                generador = value
            End Set
        End Property

        Friend Overrides ReadOnly Property Titulo() As String
            Get
                If ResourceName <> "" Then Return System.IO.Path.GetFileNameWithoutExtension(ResourceName)
                Return MyBase.Titulo
            End Get
        End Property
    End Class

    Public Class PrintOptions
        Private margenes As CrystalDecisions.Shared.PageMargins
        Private impresora As String = ""

        Public ReadOnly Property PageMargins() As CrystalDecisions.Shared.PageMargins
            Get
                Return margenes
            End Get
        End Property

        Public Sub ApplyPageMargins(ByVal margins As CrystalDecisions.Shared.PageMargins)
            margenes = margins
        End Sub

        Public Property PrinterName() As String
            Get
                Return impresora
            End Get
            Set(ByVal value As String)
                impresora = If(value, "")
            End Set
        End Property
    End Class

    ' The bands of a report, top to bottom; Cheques' layouts read five of them by position.
    Public Class ReportDefinition
        Private lista As New Sections()

        Public ReadOnly Property Sections() As Sections
            Get
                Return lista
            End Get
        End Property
    End Class

    Public Class Sections
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of Section)

        Friend Sub New()
            ' Report header, page header, details, page footer, report footer.
            MyBase.New(New List(Of Section) From {New Section(), New Section(), New Section(), New Section(), New Section()})
        End Sub
    End Class

    Public Class Section
        Friend Sub New()
        End Sub
    End Class

End Namespace
