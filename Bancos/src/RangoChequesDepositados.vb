''' <summary>
''' "Detalle de Depósitos Realizados" (Informes › Depósitos › Detalle): ChequesEmitidos's filter
''' (bank, account, dates of deposit, currency and rate) and a range of credit types, for the
''' deposits with the cheques each took, TalnoTec.Informes.InfRangoChequesDepositados.
''' </summary>
Public Class RangoChequesDepositados
    Inherits ChequesEmitidos

    Public Overrides Sub Limpiar()
        MyBase.Limpiar()
        TextBox3.Text = ""
        TextBox4.Text = ""
        Label4.Text = ""
        Label6.Text = ""
    End Sub

    ''' <summary>
    ''' ChequesEmitidos's conditions on the deposits (alias C, CREDITOS) instead of the cheques, and
    ''' the range of credit types. Each clause starts with " AND "; the bank filter uses the code in
    ''' Tag rather than the typed number, and quotes in the account are doubled.
    ''' </summary>
    Protected Overrides Sub ArmarCondicion()
        condiciones = ""
        If Not TextBox1.Text.Length = 0 Then
            condiciones = condiciones & " AND C.CODBANCO =  " & TextBox1.Tag & " "
        End If
        If Not TextBox2.Text.Length = 0 Then
            condiciones = condiciones & " AND C.NUMCUENTA = '" & TextBox2.Text.Replace("'", "''") & "'"
        End If
        If Not Fecha1.FechaCadena = "" And Not Fecha2.FechaCadena = "" Then
            ' Both ends are inclusive and cover whole days, from 00:00:00 on the first day to
            ' 23:59:59 on the last. How CAST reads FechaCadena depends on the server's date format
            ' setting.
            condiciones = condiciones & " AND C.FECHA >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) AND C.FECHA <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If
        If Not Fecha1.FechaCadena = "" And Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND C.FECHA >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) "
        End If
        If Fecha1.FechaCadena = "" And Not Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND C.FECHA <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If
        ' The range of credit types, by their code (NUMTIPOCREDITO), either end open.
        If Not TextBox3.Text.Length = 0 Then
            condiciones = condiciones & " AND TC.NUMTIPOCREDITO >= '" & TextBox3.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox4.Text.Length = 0 Then
            condiciones = condiciones & " AND TC.NUMTIPOCREDITO <= '" & TextBox4.Text.Replace("'", "''") & "' "
        End If
    End Sub

    ''' <summary>
    ''' The credit-type boxes: "*" opens the search of types, Enter goes on.
    ''' </summary>
    Private Sub TipoCredito_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress, TextBox4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            If sender Is TextBox3 Then TextBox4.Focus() Else cmdActualiza.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("TIPOCREDITO", "DESTIPOCREDITO", "CODTIPOCREDITO", "NUMTIPOCREDITO", "Buscar Tipo de Crédito", "", "", "", "", "", "", "", "", "", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                CType(sender, TextBox).Text = Campo_numero_tablas
                If sender Is TextBox3 Then Label4.Text = Campo_descripcion_tablas Else Label6.Text = Campo_descripcion_tablas
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.descripcion_rango(TextBox3, Label4, "NUMTIPOCREDITO", "TIPOCREDITO", "DESTIPOCREDITO", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(funcion.descripcion_rango(TextBox4, Label6, "NUMTIPOCREDITO", "TIPOCREDITO", "DESTIPOCREDITO", EmpCodigo))
        Mensaje(funcion.validacion_rango_informe(TextBox3, TextBox4))
    End Sub

    ''' <summary>
    ''' Shows the report InfRangoChequesDepositados.rpt in a VerInformes window, with the data that
    ''' TalnoTec.Informes.InfRangoChequesDepositados builds for the filter on screen (on the layout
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
        reporte.Load(path & "\InfRangoChequesDepositados.rpt")
        reporte.SetDataSource(sentInf.InfRangoChequesDepositados(path & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox1.Text, TextBox2.Text, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.Text, CLng(Val(TextBox19.Tag)), TextBox19.Text, Label12.Text, candecimales, condiciones, Label30.Text, Label30.Text, TextBox3.Text, TextBox4.Text))
        frm = New VerInformes
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

End Class
