''' <summary>
''' Picks the bank statement to import: an Excel workbook and one of its sheets. Aceptar reads
''' the sheet (through Excel, as PlanillaServicioFennobex does) into dtExtractoCuenta: the first
''' row gives the column names (Codoperacion, comprobante, Fecha_mov, tipo_mov, importeC, importeD
''' for PlanillaOrdenTrabajoExcel2), each following row up to the first empty one gives a row.
''' Cancelled, dtExtractoCuenta stays empty.
''' </summary>
Public Class PlanillaOrdenTrabajo

    Public dtExtractoCuenta As New DataTable("ExtractoCuenta")

    Private Sub cmdUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUbicacion.Click
        Dim Archivos As New OpenFileDialog
        Archivos.Title = "Seleccione el Archivo de origen...."
        Archivos.Filter = "Todos los Archivos de Microsoft Excel(*.xls)|*.xls|(*.xlsx)|*.xlsx"
        If Archivos.ShowDialog() = DialogResult.OK Then
            TextBox1.Text = Archivos.FileName
            ComboBox1.Items.Clear()
            Dim Libro As Object = CreateObject("Excel.Application")
            Libro.DisplayAlerts = False
            Libro.Workbooks.Open(TextBox1.Text)
            For i As Integer = 1 To Libro.Worksheets.Count
                ComboBox1.Items.Add(Libro.Worksheets(i).Name)
            Next
            Libro.Quit()
            If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
        End If
        Archivos.Dispose()
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        If TextBox1.Text = "" Then
            Mensaje("Ingrese la Ubicación del Archivo")
            Return
        End If
        If ComboBox1.Text = "" Then
            Mensaje("Ingrese el nombre de la Hoja de la Planilla")
            Return
        End If
        dtExtractoCuenta = LeerHoja(TextBox1.Text, ComboBox1.Text)
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The sheet as a table: row 1 names the columns (up to the first empty cell), and the rows
    ''' below, up to the first one with no value at all, are the data.
    ''' </summary>
    Private Function LeerHoja(ByVal PathLibro As String, ByVal NombreHoja As String) As DataTable
        Dim tabla As New DataTable("ExtractoCuenta")
        Dim Libro As Object = CreateObject("Excel.Application")
        Try
            Libro.DisplayAlerts = False
            Libro.Workbooks.Open(PathLibro)
            Dim Hoja As Object = Libro.Worksheets(NombreHoja)
            Dim columna As Integer = 1
            While Not Hoja.Cells(1, columna).Value Is Nothing
                tabla.Columns.Add(CStr(Hoja.Cells(1, columna).Value).Trim, GetType(Object))
                columna += 1
            End While
            Dim fila As Integer = 2
            Do
                Dim valores(tabla.Columns.Count - 1) As Object
                Dim vacia As Boolean = True
                For columna = 1 To tabla.Columns.Count
                    valores(columna - 1) = Hoja.Cells(fila, columna).Value
                    If valores(columna - 1) Is Nothing Then
                        valores(columna - 1) = DBNull.Value
                    Else
                        vacia = False
                    End If
                Next
                If vacia Then Exit Do
                tabla.Rows.Add(valores)
                fila += 1
            Loop
        Finally
            Libro.Quit()
        End Try
        Return tabla
    End Function

End Class
