''' <summary>
''' "Listado de Cheques Emitidos por Proveedor": a range of suppliers, the dates of issue and the
''' currency and rate of ChequesEmitidos's filter, for the cheques that paid the suppliers' payment
''' orders, TalnoTec.Informes.InfChequesXProveedor. Its first two boxes, the bank and the account
''' on ChequesEmitidos, are the first and the last supplier here.
''' </summary>
Public Class ChequesEmitidosXProveedor
    Inherits ChequesEmitidos

    Public Overrides Sub texto()
        MyBase.texto()
        Label1.Text = "Desde Proveedor"
        Label13.Text = "Hasta Proveedor"
    End Sub

    ''' <summary>
    ''' The supplier boxes (from, to): "*" opens the search of suppliers, Enter goes on.
    ''' </summary>
    Private Sub Proveedor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            If sender Is TextBox1 Then TextBox2.Focus() Else Fecha1.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("PROVEEDOR", "RTRIM(NOMBRE) + ' ' + RTRIM(APELLIDO)", "CODPROVEEDOR", "NUMPROVEEDOR", "Buscar Proveedor", "", "", "", "", "", "", "", "", "", "", "", "")
            If Not Campo_clave_tablas = 0 Then
                CType(sender, TextBox).Text = Campo_numero_tablas
                If sender Is TextBox1 Then Label18.Text = Campo_descripcion_tablas Else Label30.Text = Campo_descripcion_tablas
            End If
            e.Handled = True
        End If
    End Sub
    Protected Overrides Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Proveedor_KeyPress(sender, e)
    End Sub
    Protected Overrides Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Proveedor_KeyPress(sender, e)
    End Sub
    Protected Overrides Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        Mensaje(funcion.descripcion_rango(TextBox1, Label18, "NUMPROVEEDOR", "PROVEEDOR", "RTRIM(NOMBRE) + ' ' + RTRIM(APELLIDO)", EmpCodigo))
    End Sub
    Protected Overrides Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
        Mensaje(funcion.descripcion_rango(TextBox2, Label30, "NUMPROVEEDOR", "PROVEEDOR", "RTRIM(NOMBRE) + ' ' + RTRIM(APELLIDO)", EmpCodigo))
        Mensaje(funcion.validacion_rango_informe(TextBox1, TextBox2))
    End Sub

    ''' <summary>
    ''' The order of the dates is checked only when both are filled in, and equal dates pass.
    ''' </summary>
    Public Overrides Function Validaciones() As Boolean
        If Not Fecha1.FechaCadena = "" And Not Fecha2.FechaCadena = "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Each clause starts with " AND ": the range of suppliers (PRO, by NUMPROVEEDOR, quotes
    ''' doubled) and the dates of issue of the cheques (D), either end open.
    ''' </summary>
    Protected Overrides Sub ArmarCondicion()
        condiciones = ""
        If Not TextBox1.Text.Length = 0 Then
            condiciones = condiciones & " AND PRO.NUMPROVEEDOR >= '" & TextBox1.Text.Replace("'", "''") & "' "
        End If
        If Not TextBox2.Text.Length = 0 Then
            condiciones = condiciones & " AND PRO.NUMPROVEEDOR <= '" & TextBox2.Text.Replace("'", "''") & "' "
        End If
        If Not Fecha1.FechaCadena = "" Then
            condiciones = condiciones & " AND D.FECHA >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) "
        End If
        If Not Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND D.FECHA <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If
    End Sub

    ''' <summary>
    ''' Shows the report InfChequesXProveedor.rpt in a VerInformes window, with the data that
    ''' TalnoTec.Informes.InfChequesXProveedor builds for the filter on screen (on the layout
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
        reporte.Load(path & "\InfChequesXProveedor.rpt")
        reporte.SetDataSource(sentInf.InfChequesXProveedor(path & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox1.Text, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, condiciones, TextBox1.Text, TextBox2.Text, Label18.Text, Label30.Text, CStr(Val(TextBox19.Tag)), Label12.Text, TextBox19.Text, TxtMoneda1.Text, candecimales))
        frm = New VerInformes
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

End Class
