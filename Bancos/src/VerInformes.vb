''' <summary>
''' The report window: the caller puts its report (a ReportDocument whose data its own code
''' computed) into MyCrystalReportViewer1.ReportSource and shows the window. TextBox1, out of
''' sight, keeps the keyboard for it (the callers focus it): Escape closes the window.
''' </summary>
Public Class VerInformes

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Shows informe, as the report on show (reporte), maximized in a new report window, with the
    ''' data that datos computes from the report schema it is given: DsBalance.xsd beside the
    ''' program, or one folder up when it runs from a "bin" folder (as InformeLibroBancos does).
    ''' </summary>
    Public Shared Sub Mostrar(ByVal informe As CrystalDecisions.CrystalReports.Engine.ReportDocument, ByVal datos As Func(Of String, DataSet))
        Dim ruta As String = New Funcion.Sistema().AppPath(False)
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        reporte = informe
        reporte.SetDataSource(datos(ruta & "\DsBalance.xsd"))
        Dim ventana As New VerInformes
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

End Class
