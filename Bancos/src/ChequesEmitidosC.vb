''' <summary>
''' "Listado de Cheques Emitidos por Concepto": ChequesEmitidos's filter (bank, account, dates of
''' issue, currency and rate) for the cheques with the concepts of the payment orders they pay,
''' TalnoTec.Informes.InfChequesEmitidosC. Only the report differs from ChequesEmitidos.
''' </summary>
Public Class ChequesEmitidosC
    Inherits ChequesEmitidos

    ''' <summary>
    ''' Shows the report InfChequesEmitidosC.rpt in a VerInformes window, with the data that
    ''' TalnoTec.Informes.InfChequesEmitidosC builds for the filter on screen (on the layout
    ''' DsBalance.xsd beside the program).
    ''' </summary>
    Public Overrides Sub InformeChequesEmitidos()
        Dim path As String
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        path = objSistema.AppPath(False)
        ' As the cheque print does: a program folder ending in "bin" keeps its files one level up.
        If path.Length >= 3 AndAlso path.Substring(path.Length - 3, 3) = "bin" Then
            path = path.Substring(0, path.Length - 4)
        End If
        reporte = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        reporte.Load(path & "\InfChequesEmitidosC.rpt")
        reporte.SetDataSource(sentInf.InfChequesEmitidosC(path & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox1.Text, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, CLng(Val(TextBox19.Tag)), TxtMoneda1.Text, condiciones, candecimales, Label12.Text, Label30.Text))
        frm = New VerInformes
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

End Class
