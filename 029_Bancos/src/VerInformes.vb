''' <summary>
''' The report window: the caller puts its report (a ReportDocument whose data its own code
''' computed) into MyCrystalReportViewer1.ReportSource and shows the window. TextBox1, out of
''' sight, keeps the keyboard for it (the callers focus it): Escape closes the window.
''' </summary>
Public Class VerInformes

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
