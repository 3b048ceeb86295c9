Imports System.Windows.Forms

' What a screen test does as the user: find a control by its name, press a button, type into a box
' and leave it (so its Validated runs), and read the rows of a table of the report on show.
Public Module Pantalla

    Public Function Control(ByVal ventana As Form, ByVal nombre As String) As System.Windows.Forms.Control
        Return ventana.Controls.Find(nombre, True)(0)
    End Function

    Public Sub Pulsar(ByVal ventana As Form, ByVal boton As String)
        CType(Control(ventana, boton), Button).PerformClick()
    End Sub

    Public Sub Escribir(ByVal ventana As Form, ByVal caja As String, ByVal texto As String, ByVal siguiente As String)
        Control(ventana, caja).Focus()
        Control(ventana, caja).Text = texto
        Control(ventana, siguiente).Focus()
    End Sub

    ' The rows of a table (Cabecera, Detalle, ...) as the open report window (VerInformes) shows
    ' them, one grid per table; Nothing when no report window is open.
    Public Function Informe(ByVal tabla As String) As DataTable
        Dim ventana As VerInformes = Application.OpenForms.OfType(Of VerInformes)().LastOrDefault()
        If ventana Is Nothing Then Return Nothing
        For Each pagina As TabPage In ventana.Controls.Find("MyCrystalReportViewer1", True)(0).Controls.OfType(Of TabControl)().Single().TabPages
            If pagina.Text.StartsWith(tabla & " (") Then Return CType(pagina.Controls.OfType(Of DataGridView)().Single().DataSource, DataTable)
        Next
        Return Nothing
    End Function

    ' Closes the report windows left open.
    Public Sub CerrarInformes()
        For Each ventana As VerInformes In Application.OpenForms.OfType(Of VerInformes)().ToList()
            ventana.Close()
        Next
    End Sub
End Module
