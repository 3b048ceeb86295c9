Imports BD.BD

Partial Public Class Creditos
    Inherits System.Windows.Forms.Form

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdNuevo As System.Windows.Forms.Button
    Friend WithEvents cmdGrabar As System.Windows.Forms.Button
    Friend WithEvents WinPopup1 As WinPopup.WinPopup
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda2 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda3 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda4 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda5 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda1 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents Volcar1 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar1 As System.Windows.Forms.PictureBox
    Friend WithEvents dgCheque As System.Windows.Forms.DataGrid
    Friend WithEvents Volcar2 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar2 As System.Windows.Forms.PictureBox
    Friend WithEvents TxtMoneda6 As TxtMoneda.TxtMoneda
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

    Dim sentCreditos As SentCreditos.SentCreditos
    Dim sentFuncion As Funcion.Funcion

    '**************************
    Dim dtCheque As DataTable
    Dim dtBilletes As DataTable
    Dim i As Integer
    Dim canDecimales As Integer
    '******************

    Private Sub DatosCheque()
        Dim dtCheque As New DataTable("DATOSCHEQUE")
        dtCheque.Rows.Clear()
        Try
            dtCheque = sentCreditos.DsRecorrerDatosCheque(Val(TextBox13.Tag), RTrim(TextBox15.Text.Trim))
        Catch ex As Exception
        End Try
        TxtMoneda1.TxtMonedaDecimales = canDecimales
        TxtMoneda1.Text = dtCheque.Rows.Item(0)("IMPORTE")
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TextBox17.Text = dtCheque.Rows.Item(0)("LIBRADOR")
        TextBox16.Text = dtCheque.Rows.Item(0)("VENCIMIENTO")
        TextBox15.Tag = dtCheque.Rows.Item(0)("CODCHEQUE")
    End Sub

    Private Sub CargarCheque()
        Dim dt As New DataTable("CHEQUES")
        dt.Rows.Clear()
        dt = sentCreditos.DsRecorrerCheque(Val(TextBox1.Text))
        dtCheque.Rows.Clear()
        MakeTableCheque()
        Dim i As Integer
        Try
            For i = 0 To dt.Rows.Count - 1 Step +1
                MakeDatasetCheque(dt.Rows.Item(i).Item("CODCHEQUE"), dt.Rows.Item(i).Item("CODBANCO"), dt.Rows.Item(i).Item("DESBANCO"), dt.Rows.Item(i).Item("NUMCHEQUE"), dt.Rows.Item(i).Item("LIBRADOR"), dt.Rows.Item(i).Item("VENCIMIENTO"), dt.Rows.Item(i).Item("IMPORTE"))
            Next
        Catch msg As Exception
            MsgBox(msg.ToString)
        Finally
            dt.Dispose()
        End Try
        MostrarDataGrid()
    End Sub

    Private Sub AgregarNuevoDetalle()

        TextBox13.Text = ""
        TextBox13.Tag = 0
        TextBox14.Text = ""
        TextBox15.Text = ""
        TextBox15.Tag = 0
        TextBox16.Text = ""
        TextBox17.Text = ""
        TxtMoneda1.Text = ""
        TextBox13.Focus()

    End Sub

    Private Sub dgCheque_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If cmdGrabar.Enabled = False Then
            cmdNuevo.Focus()
        Else
            Try
                Try
                    dgCheque.Select(dgCheque.CurrentRowIndex)
                Catch msg As Exception

                End Try
            Finally
                TextBox13.Focus()
            End Try
        End If



    End Sub

    Private Sub totales()

        Dim total1 As Decimal
        For i = 0 To dtCheque.Rows.Count - 1 Step +1

            total1 = total1 + CDec(dtCheque.Rows.Item(i)("IMPORTE"))

        Next
        TxtMoneda2.Text = total1
        TxtMoneda2.TextoSQL(total1)
    End Sub

    Private Sub AgregarDetalle()


        If TextBox13.Text = "" Then
            Mensaje("Ingrese un Banco", WinPopup1)
            TextBox13.Focus()
        Else
            If TextBox15.Text = "" Then
                Mensaje("Ingrese un Número de Cheque", WinPopup1)
                TextBox15.Focus()
            Else

                For i = 0 To dtCheque.Rows.Count - 1 Step +1
                    If dtCheque.Rows.Item(i)("CODBANCO") = TextBox13.Tag And dtCheque.Rows.Item(i)("NUMCHEQUE") = TextBox15.Text Then
                        Mensaje("El Cheque ya pertenece al detalle", WinPopup1)
                        TextBox13.Text = ""
                        TextBox13.Tag = 0
                        TextBox14.Text = ""
                        TextBox15.Text = ""
                        TextBox15.Tag = 0
                        TextBox16.Text = ""
                        TextBox17.Text = ""
                        TxtMoneda1.Text = ""
                        Exit Sub
                    End If

                Next
                MakeDatasetCheque(Val(TextBox15.Tag), Val(TextBox13.Tag), TextBox14.Text, TextBox15.Text, TextBox17.Text, TextBox16.Text, TxtMoneda1.Text)
                totales()

            End If
        End If

    End Sub

    Public Sub DecimalMoneda()
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox5.Tag), EmpCodigo) = "0" Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If

        TxtMoneda1.TxtMonedaDecimales = canDecimales
        TxtMoneda2.TxtMonedaDecimales = canDecimales
        TxtMoneda3.TxtMonedaDecimales = canDecimales
        TxtMoneda4.TxtMonedaDecimales = canDecimales
        TxtMoneda5.TxtMonedaDecimales = canDecimales
        TxtMoneda6.TxtMonedaDecimales = canDecimales

    End Sub

    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Volcar2.Focus()
        End If
    End Sub


    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim teclas As Object

        teclas = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "

        If InStr(teclas, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If TextBox13.Text.Trim = "" Then
                    cmdGrabar.Focus()
                Else

                    TextBox15.Focus()
                End If
            End If
        End If

        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas = 0 Then
                TextBox13.Tag = 0
                TextBox13.Text = ""
                TextBox14.Text = ""

            Else

                TextBox13.Tag = Campo_clave_tablas
                TextBox13.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                TextBox14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)

            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim teclas As Object
        teclas = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "

        If InStr(teclas, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda1.Focus()
            End If
        End If

        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_Tabla("CHEQUERECIBIDO C " & _
                        "INNER JOIN BANCO B ON C.CODBANCO = B.CODBANCO " &
                        "INNER JOIN ESTADOCHEQUE ECH ON C.CODESTADO = ECH.CODESTADO ", "B.DESBANCO", "NUMCHEQUE", "NUMCHEQUE", "Buscar Cheque", _
                        " C.CODEMPRESA =  " & EmpCodigo & _
                        " AND C.CODBANCO =  " & Val(TextBox13.Tag) & "  AND C.CODMONEDA =  " & Val(TextBox5.Tag) & " AND C.FECHAVCTO <= CAST('" & TextBox4.Text.Trim.Replace("'", "''") & "' AS DATETIME) " & _
                        " AND ((ECH.NUMESTADO = '0' AND C.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH  WHERE C.CODBANCO = CH.CODBANCO AND C.NUMCHEQUE = CH.NUMCHEQUE)) " &
                        "OR ECH.NUMESTADO = '2') " & _
                        " UNION ALL " & _
                        " SELECT CCH.NUMCHEQUE AS CODIGO, RTRIM(CCH.NUMCHEQUE) AS NUMCODIGO, RTRIM(BB.DESBANCO) AS DESCRIPCION " & _
                        " FROM CAJACHEQUESRECIBIDOS CCH " &
                        "  INNER JOIN BANCO BB ON CCH.CODBANCO =  BB.CODBANCO " &
                        " INNER JOIN ESTADOCHEQUE ECH ON CCH.CODESTADO = ECH.CODESTADO " &
                        " WHERE CCH.CODBANCO =  " & Val(TextBox13.Tag) & " AND CCH.CODMONEDA =  " & Val(TextBox5.Tag) & " " &
                        " AND CCH.FECHAVCTO <= CAST('" & TextBox4.Text.Trim.Replace("'", "''") & "' AS DATETIME) " &
                        " AND (((ECH.NUMESTADO = '0' or ech.numestado = '1') AND CCH.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH  WHERE CCH.CODBANCO = CH.CODBANCO AND CCH.NUMCHEQUE = CH.NUMCHEQUE))" &
                        "/* OR ECH.NUMESTADO = '1'*/) " &
                        " AND CCH.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")


            If Campo_clave_tablas = "0" Then
                TextBox15.Tag = 0
                TextBox15.Text = ""
            Else
                TextBox15.Tag = Campo_clave_tablas
                TextBox15.Text = Campo_numero_tablas
                DatosCheque()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox13_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox15.Focus()

            Case Keys.Down
                TextBox15.Focus()

        End Select
    End Sub

    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox13.Focus()


            Case Keys.Down
                TextBox13.Focus()

        End Select
    End Sub

    Private Sub TextBox15_Validated(ByVal sender As Object, ByVal e As EventArgs)
        If cmdGrabar.Enabled = True Then
            If TextBox15.Text.Trim <> "" Then

                Dim b As Long = funcion.Validar_Tabla("C.CODBANCO", "CHEQUERECIBIDO C INNER JOIN ESTADOCHEQUE E ON C.CODESTADO = E.CODESTADO ", " ((E.NUMESTADO = '0' AND C.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH  WHERE C.CODBANCO = CH.CODBANCO AND C.NUMCHEQUE = CH.NUMCHEQUE)) OR E.NUMESTADO = '2') AND RTRIM(C.NUMCHEQUE) = '" & TextBox15.Text.Trim.Replace("'", "''") & "'" & _
                                    " AND C.CODMONEDA = " & Val(TextBox5.Tag) & "  AND C.FECHAVCTO <= CAST('" & TextBox4.Text.Trim.Replace("'", "''") & "' AS DATETIME) AND CODBANCO", Val(TextBox13.Tag), EmpCodigo)

                Dim C As Long = funcion.Validar_Tabla("C.CODBANCO", "CAJACHEQUESRECIBIDOS C INNER JOIN ESTADOCHEQUE E ON C.CODESTADO = E.CODESTADO ",
                                                      " (((E.NUMESTADO = '0' or e.numestado = '1') AND C.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH  WHERE C.CODBANCO = CH.CODBANCO AND C.NUMCHEQUE = CH.NUMCHEQUE)) " &
                                                      "/*OR E.NUMESTADO = '1'*/) AND RTRIM(C.NUMCHEQUE) = '" & TextBox15.Text.Trim.Replace("'", "''") & "'" &
                                                      " AND C.CODMONEDA = " & Val(TextBox5.Tag) & "  AND C.FECHAVCTO <= CAST('" & TextBox4.Text.Trim.Replace("'", "''") & "' AS DATETIME) AND CODBANCO", Val(TextBox13.Tag), EmpCodigo)



                If Val(b) = 0 And Val(C) = 0 Then
                    Mensaje("Cheque no existe", WinPopup1)
                    TextBox15.Text = ""
                    TextBox15.Focus()
                    Exit Sub
                Else
                    DatosCheque()
                End If

            Else
                TxtMoneda1.Text = ""
                TextBox16.Text = ""
                TextBox17.Text = ""
                TxtMoneda1.Text = ""

            End If
        End If

    End Sub

    Private Sub TextBox13_Validated(ByVal sender As Object, ByVal e As EventArgs)
        Dim a2 As New Label
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox13, a2, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo), WinPopup1)
        TextBox14.Text = a2.Text
    End Sub

    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave1(ByVal sender As Object, ByVal e As System.EventArgs)
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_MouseLeave1(ByVal sender As Object, ByVal e As System.EventArgs)
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    Private Sub Borrar2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If cmdGrabar.Enabled = True Then
            EliminarLinea()
        End If
    End Sub

    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If cmdGrabar.Enabled = True Then
            AgregarDetalle()
        End If
    End Sub

    Private Sub EliminarLinea()
        If cmdGrabar.Enabled = True Then
            Try
                If dgCheque.IsSelected(dgCheque.CurrentRowIndex) = False Then
                    Mensaje("Seleccione una Detalle", WinPopup1)
                Else
                    dtCheque.Rows.Item(dgCheque.CurrentRowIndex).Delete()
                    AgregarNuevoDetalle()
                    totales()
                    MostrarDataGrid()
                End If
            Catch ex As Exception
                Mensaje("Seleccione un Detalle", WinPopup1)
            End Try
        End If
    End Sub

    Private Sub cmdCargarOrdenes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If cmdGrabar.Enabled = True Then
            CargarChequesSinDepositar()
        End If
    End Sub

    Private Sub CargarChequesSinDepositar()
        Dim dt As New DataTable("CHEQUES") 'dt=datatable
        dt.Rows.Clear()
        Dim i As Integer
        Dim CondR As String = " AND CHR.FECHAVCTO <= CAST('" & TextBox4.Text.Trim.Replace("'", "''") & "' AS DATETIME) "

        dt = sentCreditos.DsRecorrerDatosChequeSinDepositar(Val(EmpCodigo), CondR)
        dtCheque.Rows.Clear()
        Try
            For i = 0 To dt.Rows.Count - 1 Step +1
                TxtMoneda1.Text = dt.Rows.Item(i).Item("IMPORTE")
                TxtMoneda1.TextoSQL(TxtMoneda1.Text)
                MakeDatasetCheque(dt.Rows.Item(i).Item("CODCHEQUE"), dt.Rows.Item(i).Item("CODBANCO"), dt.Rows.Item(i).Item("DESBANCO"), dt.Rows.Item(i).Item("NUMCHEQUE"), dt.Rows.Item(i).Item("LIBRADOR"), dt.Rows.Item(i).Item("VENCIMIENTO"), TxtMoneda1.Text)
                totales()

            Next
        Catch msg As Exception

            MsgBox(msg.ToString)
        Finally
            dt.Dispose()
        End Try

    End Sub

    Private Sub Volcar2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If cmdGrabar.Enabled = True Then
            AgregarDetalle()
        End If
    End Sub

    Private Sub MakeTableBilletes()


        dtBilletes = New DataTable("dtBilletes")
        dtBilletes.Clear()

        Dim dc0 As New DataColumn("LIN", GetType(System.Int64))
        Dim dc1 As New DataColumn("CODDESGLOSE", GetType(System.Int64))
        Dim dc2 As New DataColumn("CODMONEDA", GetType(System.Int64))
        Dim dc3 As New DataColumn("CODBILLETE", GetType(System.Int64))
        Dim dc4 As New DataColumn("BILLETE", GetType(System.String))
        Dim dc5 As New DataColumn("VALOR", GetType(System.String))
        Dim dc6 As New DataColumn("CANTIDAD", GetType(System.Int64))
        Dim dc7 As New DataColumn("IMPORTE", GetType(System.String))


        dtBilletes.Columns.Add(dc0)
        dtBilletes.Columns.Add(dc1)
        dtBilletes.Columns.Add(dc2)
        dtBilletes.Columns.Add(dc3)
        dtBilletes.Columns.Add(dc4)
        dtBilletes.Columns.Add(dc5)
        dtBilletes.Columns.Add(dc6)
        dtBilletes.Columns.Add(dc7)
    End Sub

    Private Sub Billetes()
        Dim frm As New DesgloseBilletes()
        frm.canDecimales = canDecimales
        frm.Moneda = Val(TextBox5.Tag)
        frm.Codigo = Val(TextBox1.Text)
        frm.DtDatos = dtBilletes

        If cmdGrabar.Enabled = True Then
            frm.modificar = 1
            If frm.ShowDialog = DialogResult.OK Then
                dtBilletes = frm.dtBilletes
            End If
            totalesBilletes()
        Else
            frm.modificar = 0
            frm.ShowDialog()
        End If
        TxtMoneda3.Focus()
        frm.Dispose()
    End Sub

    Private Sub totalesBilletes()

        Dim total1 As Decimal
        For i = 0 To dtBilletes.Rows.Count - 1 Step +1
            total1 = total1 + CDec(dtBilletes.Rows.Item(i)("IMPORTE"))
        Next
        TxtMoneda3.Text = total1
        TxtMoneda3.TextoSQL(total1)
    End Sub

    Private Sub CargarBilletes()
        MakeTableBilletes()
        dtBilletes = sentCreditos.DsRecorrerBilletes(Val(TextBox1.Text))
        If dtBilletes.Rows.Count = 0 Then
            LinkLabel1.Enabled = False
        Else
            LinkLabel1.Enabled = True
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Billetes()
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TextBox15_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
