''' <summary>
''' "Distribución de Cheques Emitidos" (Informes › Cheques › Emitidos): ChequesEmitidos's filter
''' (bank, account, dates of issue, currency and rate) and a range of cheque types, for
''' TalnoTec.Informes.InfDistriCheques.
''' </summary>
Public Class RangoDistriCheques
    Inherits ChequesEmitidos

    Public Overrides Sub Limpiar()
        MyBase.Limpiar()
        TextBox3.Text = ""
        TextBox4.Text = ""
        Label4.Text = ""
        Label6.Text = ""
    End Sub

    ''' <summary>
    ''' ChequesEmitidos's conditions and the range of cheque types, by their code (NUMTIPOCHEQUE),
    ''' either end open.
    ''' </summary>
    Protected Overrides Sub ArmarCondicion()
        MyBase.ArmarCondicion()
        If Not TextBox3.Text.Length = 0 Then
            condiciones = condiciones & " AND TC.NUMTIPOCHEQUE >= '" & TextBox3.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox4.Text.Length = 0 Then
            condiciones = condiciones & " AND TC.NUMTIPOCHEQUE <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
    End Sub

    ''' <summary>
    ''' The cheque-type boxes: "*" opens the search of types, Enter goes on.
    ''' </summary>
    Private Sub TipoCheque_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress, TextBox4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            If sender Is TextBox3 Then TextBox4.Focus() Else cmdActualiza.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("TIPOCHEQUE", "DESTIPOCHEQUE", "CODTIPOCHEQUE", "NUMTIPOCHEQUE", "Buscar Tipo de Cheque", "", "", "", "", "", "", "", "", "", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                CType(sender, TextBox).Text = Campo_numero_tablas
                If sender Is TextBox3 Then Label4.Text = Campo_descripcion_tablas Else Label6.Text = Campo_descripcion_tablas
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label4, "NUMTIPOCHEQUE", "TIPOCHEQUE", "DESTIPOCHEQUE", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label6, "NUMTIPOCHEQUE", "TIPOCHEQUE", "DESTIPOCHEQUE", EmpCodigo))
        Mensaje(funcion.validacion_rango_informe(TextBox3, TextBox4))
    End Sub

    ''' <summary>
    ''' Shows the report InfDistriCheques.rpt in a VerInformes window, with the data that
    ''' TalnoTec.Informes.InfDistriCheques builds for the filter on screen (on the layout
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
        reporte.Load(path & "\InfDistriCheques.rpt")
        reporte.SetDataSource(sentInf.InfDistriCheques(path & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox1.Text, TextBox2.Text, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, condiciones, CLng(Val(TextBox19.Tag)), Label12.Text, TextBox19.Text, TxtMoneda1.Text, candecimales, Label30.Text, Label30.Text, TextBox3.Text, Label4.Text, TextBox4.Text, Label6.Text))
        frm = New VerInformes
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

End Class
