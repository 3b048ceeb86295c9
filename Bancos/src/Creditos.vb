Imports BD.BD

Partial Public Class CreditosEgresos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Volcar1/Volcar2 and Borrar1/Borrar2 are image pairs that swap on hover; only Volcar2 and
    ''' Borrar2 have Click handlers, so a click adds or deletes a cheque line only after the pointer
    ''' has brought the second image into view.
    ''' </summary>
    Friend WithEvents Volcar1 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar1 As System.Windows.Forms.PictureBox
    Friend WithEvents dgCheque As System.Windows.Forms.DataGrid
    Friend WithEvents Volcar2 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar2 As System.Windows.Forms.PictureBox

    '**************************
    Dim i As Integer
    ''' <summary>
    ''' Set by DecimalMoneda: 0 when the currency's DECIMALES lookup returns "0", otherwise
    ''' CANDECIMALESIMPORTE. It is applied to every money box and handed to DesgloseBilletes.
    ''' </summary>
    Dim canDecimales As Integer
    '******************

    Private Sub DatosCheque()
        ' Fills the amount, drawer and due-date boxes for the cheque given by the bank key in
        ' TextBox13.Tag and the number in TextBox15. This local table receives the query result,
        ' so the dtCheque table shown in the grid is left untouched.
        Dim dtCheque As New DataTable("DATOSCHEQUE")
        dtCheque.Rows.Clear()
        Try
            ' On a query error the full exception text is shown and the entry boxes keep their
            ' previous values.
            dtCheque = sentCreditos.DsRecorrerDatosCheque(Val(TextBox13.Tag), RTrim(TextBox15.Text.Trim))
        Catch ex As Exception
            MsgBox(ex.ToString)
            Exit Sub
        End Try
        If dtCheque.Rows.Count = 0 Then
            Mensaje("Cheque no existe", WinPopup1)
            Exit Sub
        End If
        ' The currency's decimal count is applied to the amount box before the amount is written
        ' into it.
        TxtMoneda1.TxtMonedaDecimales = canDecimales
        TxtMoneda1.Text = dtCheque.Rows.Item(0)("IMPORTE")
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TextBox17.Text = dtCheque.Rows.Item(0)("LIBRADOR")
        TextBox16.Text = dtCheque.Rows.Item(0)("VENCIMIENTO")
        ' The CODCHEQUE key replaces whatever the search left in the Tag; AgregarDetalle passes
        ' Val(TextBox15.Tag) as the line's codcheque.
        TextBox15.Tag = dtCheque.Rows.Item(0)("CODCHEQUE")
    End Sub

    ''' <summary>
    ''' Rebuilds the cheque detail of the record numbered in TextBox1. dtCheque must already exist,
    ''' because its rows are cleared before MakeTableCheque swaps in a new table.
    ''' </summary>
    Private Sub CargarCheque()
        Dim dt As New DataTable("CHEQUES")
        dt.Rows.Clear()
        dt = sentCreditos.DsRecorrerCheque(Val(TextBox1.Text))
        dtCheque.Rows.Clear()
        MakeTableCheque()
        Dim i As Integer
        Try
            ' If a row fails, the rows copied before it stay in the list, the error is shown, and
            ' the grid is still rebound after the Finally block.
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

    ''' <summary>
    ''' Empties the entry boxes and resets both Tags to 0, so a bank or cheque key from the previous
    ''' line cannot be reused by AgregarDetalle.
    ''' </summary>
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

    ''' <summary>
    ''' In view mode (save disabled), focus goes to cmdNuevo. In edit mode, the clicked row is
    ''' highlighted so that EliminarLinea's IsSelected check can pass; any error from selecting is
    ''' ignored, and the Finally still moves focus to the bank box.
    ''' </summary>
    Private Sub dgCheque_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgCheque.MouseUp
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

    ''' <summary>
    ''' Sums the IMPORTE strings with CDec and starts from 0, so an empty list shows 0. Example:
    ''' amounts "1500.50" and "200" give 1700.50 in TxtMoneda2.
    ''' </summary>
    Private Sub totales()

        Dim total1 As Decimal
        For i = 0 To dtCheque.Rows.Count - 1 Step +1

            total1 = total1 + CDec(dtCheque.Rows.Item(i)("IMPORTE"))

        Next
        TxtMoneda2.Text = total1
        TxtMoneda2.TextoSQL(total1)
    End Sub

    ''' <summary>
    ''' A bank must be entered first, then a cheque number. A cheque is a duplicate when it has the
    ''' same bank key and the exact same number string. Bank 3 with "00123" already listed rejects
    ''' bank 3 with "00123" again, but accepts bank 4 with "00123", and "123" also passes as a
    ''' different string.
    ''' </summary>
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
                    ' The bank is matched by its key in TextBox13.Tag, not by the displayed bank
                    ' number.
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
                ' The entry boxes are not cleared after a successful add; the total is recomputed
                ' from the whole list.
                MakeDatasetCheque(Val(TextBox15.Tag), Val(TextBox13.Tag), TextBox14.Text, TextBox15.Text, TextBox17.Text, TextBox16.Text, TxtMoneda1.Text)
                totales()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Looks up the DECIMALES field for the currency key in TextBox5.Tag and the current company,
    ''' then gives all six money boxes the same precision. Any value other than "0" selects
    ''' CANDECIMALESIMPORTE.
    ''' </summary>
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

    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TxtMoneda1.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter moves focus to Volcar2, whose GotFocus handler adds the line, so a cheque can be
        ' added from the keyboard alone.
        If KeyAscii = 13 Then
            Volcar2.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Accepts only the listed letters, digits, symbols, backspace, Enter and space. Enter on an
    ''' empty bank box jumps to cmdGrabar to end entry; otherwise it moves on to the cheque number.
    ''' </summary>
    Private Sub TextBox13_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox13.KeyPress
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

        ' '*' is on the allowed list only so it reaches this branch; it opens the bank search
        ' instead of being typed. A result of 0 clears the bank, and any other result fills the
        ' key, the bank number and the description.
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

        ' KeyAscii is a local copy, so the key is blocked only through e.Handled; this covers both
        ' rejected characters and the search asterisk.
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Enter moves on to the amount box. '*' opens a cheque search that joins two sources with
    ''' UNION ALL.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox15.KeyPress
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
            ' Both parts of the search filter by the chosen bank, the currency in TextBox5.Tag,
            ' and a due date on or before the date in TextBox4, with single quotes doubled. From
            ' CHEQUERECIBIDO, it offers state '0' cheques not already in CREDITOSCHEQUE plus any
            ' state '2' cheque. From CAJACHEQUESRECIBIDOS, it offers state '0' or '1' cheques not
            ' already in CREDITOSCHEQUE.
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
                ' The Tag holds the search key only until DatosCheque replaces it with CODCHEQUE;
                ' DatosCheque finds the cheque by the number text.
                TextBox15.Tag = Campo_clave_tablas
                TextBox15.Text = Campo_numero_tablas
                DatosCheque()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down both jump between the bank box and the cheque number box.
    ''' </summary>
    Private Sub TextBox13_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox13.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox15.Focus()

            Case Keys.Down
                TextBox15.Focus()

        End Select
    End Sub

    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TextBox15.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox13.Focus()


            Case Keys.Down
                TextBox13.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Runs only in edit mode. A typed number is checked against the same two sources and state
    ''' rules as the '*' search, comparing the trimmed number with RTRIM of the stored one. If
    ''' neither source returns a bank, the number is cleared and focus stays in the box.
    ''' </summary>
    Private Sub TextBox15_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox15.Validated
        If cmdGrabar.Enabled = True Then
            If TextBox15.Text.Trim <> "" Then

                Dim b As Long = funcion.Validar_Tabla("C.CODBANCO", "CHEQUERECIBIDO C INNER JOIN ESTADOCHEQUE E ON C.CODESTADO = E.CODESTADO ", " ((E.NUMESTADO = '0' AND C.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH  WHERE C.CODBANCO = CH.CODBANCO AND C.NUMCHEQUE = CH.NUMCHEQUE)) OR E.NUMESTADO = '2') AND RTRIM(C.NUMCHEQUE) = '" & TextBox15.Text.Trim.Replace("'", "''") & "'" & _
                                    " AND C.CODMONEDA = " & Val(TextBox5.Tag) & "  AND C.FECHAVCTO <= CAST('" & TextBox4.Text.Trim.Replace("'", "''") & "' AS DATETIME) AND CODBANCO", Val(TextBox13.Tag), EmpCodigo)

                ' The condition ends with "AND CODBANCO", so Validar_Tabla's value argument, the
                ' bank key, completes it. Example: a cheque found only in the cash-box table gives
                ' b = 0 and C non-zero, so its data is loaded.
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
                ' An empty number clears the amount, due date and drawer, but leaves the bank as
                ' it is.
                TxtMoneda1.Text = ""
                TextBox16.Text = ""
                TextBox17.Text = ""
                TxtMoneda1.Text = ""

            End If
        End If

    End Sub

    ''' <summary>
    ''' a2 is a scratch Label passed to the helper together with TextBox13; whatever text it holds
    ''' afterwards becomes the bank description, and the helper's returned string is shown as a
    ''' popup.
    ''' </summary>
    Private Sub TextBox13_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox13.Validated
        Dim a2 As New Label
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox13, a2, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo), WinPopup1)
        TextBox14.Text = a2.Text
    End Sub

    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_MouseLeave1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    Private Sub Borrar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        If cmdGrabar.Enabled = True Then
            EliminarLinea()
        End If
    End Sub

    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        If cmdGrabar.Enabled = True Then
            AgregarDetalle()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the table row at the grid's current index only when that row is highlighted (see
    ''' dgCheque_MouseUp). Sorting is disabled in MakeStyleCheque, so the grid index matches the
    ''' table index. Any exception shows the same "select a line" message.
    ''' </summary>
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

    ''' <summary>
    ''' In edit mode, replaces the whole detail with the undeposited cheques.
    ''' </summary>
    Private Sub cmdCargarOrdenes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If cmdGrabar.Enabled = True Then
            CargarChequesSinDepositar()
        End If
    End Sub

    ''' <summary>
    ''' Clears the list and zeroes the total first, so an empty result leaves an empty list showing
    ''' 0. Only cheques due on or before the date in TextBox4 are requested, for the current
    ''' company.
    ''' </summary>
    Private Sub CargarChequesSinDepositar()
        Dim dt As New DataTable("CHEQUES") 'dt=datatable
        dt.Rows.Clear()
        Dim i As Integer
        Dim CondR As String = " AND CHR.FECHAVCTO <= CAST('" & TextBox4.Text.Trim.Replace("'", "''") & "' AS DATETIME) "

        dt = sentCreditos.DsRecorrerDatosChequeSinDepositar(Val(EmpCodigo), CondR)
        dtCheque.Rows.Clear()
        totales()
        Try
            For i = 0 To dt.Rows.Count - 1 Step +1
                ' Each amount passes through TxtMoneda1, and the box's resulting text is what gets
                ' stored. The box keeps the last cheque's amount afterwards.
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

    ''' <summary>
    ''' Focus arrives here from Enter in the amount box as well as from Tab, and either way adds the
    ''' line in edit mode.
    ''' </summary>
    Private Sub Volcar2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.GotFocus
        If cmdGrabar.Enabled = True Then
            AgregarDetalle()
        End If
    End Sub

    ''' <summary>
    ''' The deposit's cheques (dtCheque), one row a cheque as MakeDatasetCheque adds it; the grid
    ''' shows the new table.
    ''' </summary>
    Private Sub MakeTableCheque()
        ' A new instance replaces the old one, so the grid must be rebound; the name "CHEQUES"
        ' matches the MappingName in MakeStyleCheque, which lets that style apply.
        dtCheque = New DataTable("CHEQUES")
        dtCheque.Clear()

        Dim dc0 As New DataColumn("CODCHEQUE", GetType(System.Int64))
        Dim dc1 As New DataColumn("CODBANCO", GetType(System.Int64))
        Dim dc2 As New DataColumn("DESBANCO", GetType(System.String))
        Dim dc3 As New DataColumn("NUMCHEQUE", GetType(System.String))
        Dim dc4 As New DataColumn("LIBRADOR", GetType(System.String))
        Dim dc5 As New DataColumn("VENCIMIENTO", GetType(System.String))
        ' VENCIMIENTO and IMPORTE are kept as text; totales converts IMPORTE with CDec each time
        ' it sums.
        Dim dc6 As New DataColumn("IMPORTE", GetType(System.String))

        dtCheque.Columns.Add(dc0)
        dtCheque.Columns.Add(dc1)
        dtCheque.Columns.Add(dc2)
        dtCheque.Columns.Add(dc3)
        dtCheque.Columns.Add(dc4)
        dtCheque.Columns.Add(dc5)
        dtCheque.Columns.Add(dc6)
        MostrarDataGrid()
    End Sub

    ''' <summary>
    ''' Adds one cheque to dtCheque. CODCHEQUE says where it was received (1 CHEQUERECIBIDO, 2
    ''' CAJACHEQUESRECIBIDOS); the amount is kept as the form shows it.
    ''' </summary>
    Private Sub MakeDatasetCheque(ByVal codcheque As Long, ByVal codbanco As Long, ByVal desbanco As String, ByVal numcheque As String, ByVal librador As String, ByVal vencimiento As String, ByVal importe As String)
        Dim fila As DataRow = dtCheque.NewRow()
        fila("CODCHEQUE") = codcheque
        fila("CODBANCO") = codbanco
        fila("DESBANCO") = desbanco
        fila("NUMCHEQUE") = numcheque
        fila("LIBRADOR") = librador
        fila("VENCIMIENTO") = vencimiento
        fila("IMPORTE") = importe
        dtCheque.Rows.Add(fila)
    End Sub

    ''' <summary>
    ''' The columns of the cheque grid, their widths shared out across the grid (the form calls it
    ''' again whenever it is resized).
    ''' </summary>
    Private Sub MakeStyleCheque()
        Dim TextCol As DataGridTextBoxColumn
        Dim TsCheque As New DataGridTableStyle
        ' The usable width is the grid's client width minus 50, but never below 400. Example: a
        ' width of 850 gives 800, so the columns get 200, 120, 120, 120 and 240, which adds up to
        ' all of it; a width of 300 still uses 400.
        Dim ancho As Integer = Math.Max(dgCheque.ClientSize.Width - 50, 400)

        TsCheque.MappingName = "CHEQUES"
        TsCheque.AlternatingBackColor = Color.LightGray

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "DESBANCO"
        TextCol.HeaderText = "Banco"
        TextCol.Width = ancho * 0.25
        TextCol.ReadOnly = True
        TsCheque.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "NUMCHEQUE"
        TextCol.HeaderText = "Cheque Nº"
        TextCol.Width = ancho * 0.15
        TextCol.ReadOnly = True
        TsCheque.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "VENCIMIENTO"
        TextCol.HeaderText = "Vencimiento"
        TextCol.Width = ancho * 0.15
        TextCol.ReadOnly = True
        TsCheque.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "IMPORTE"
        TextCol.HeaderText = "Importe"
        TextCol.Width = ancho * 0.15
        TextCol.Alignment = HorizontalAlignment.Right
        TextCol.ReadOnly = True
        TsCheque.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "LIBRADOR"
        TextCol.HeaderText = "Librador"
        TextCol.Width = ancho * 0.3
        TextCol.ReadOnly = True
        TsCheque.GridColumnStyles.Add(TextCol)

        TsCheque.SelectionBackColor = Color.SteelBlue
        TsCheque.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8, System.Drawing.FontStyle.Bold)
        ' With sorting off, the grid's row order stays equal to dtCheque's row order, which
        ' EliminarLinea relies on.
        TsCheque.AllowSorting = False

        ' Clearing first makes each resize call replace the style instead of adding a second style
        ' for the same table name.
        dgCheque.TableStyles.Clear()
        dgCheque.TableStyles.Add(TsCheque)
        dgCheque.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Must be called again whenever dtCheque is replaced by a new instance.
    ''' </summary>
    Private Sub MostrarDataGrid()
        dgCheque.DataSource = dtCheque
    End Sub

    ''' <summary>
    ''' Builds an empty banknote breakdown table; CargarBilletes replaces it at once with the query
    ''' result.
    ''' </summary>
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

    ''' <summary>
    ''' Passes the decimals, currency, record number and current breakdown table to
    ''' DesgloseBilletes. In edit mode, the returned table is kept only on OK, and TxtMoneda3 is
    ''' recomputed either way. In view mode, the dialog opens with modificar = 0 and nothing is
    ''' taken back.
    ''' </summary>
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
        ' The dialog is disposed only after its table has been read back.
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Sums the breakdown's IMPORTE strings into TxtMoneda3, the same way totales does for the
    ''' cheques; an empty breakdown shows 0.
    ''' </summary>
    Private Sub totalesBilletes()

        Dim total1 As Decimal
        For i = 0 To dtBilletes.Rows.Count - 1 Step +1
            total1 = total1 + CDec(dtBilletes.Rows.Item(i)("IMPORTE"))
        Next
        TxtMoneda3.Text = total1
        TxtMoneda3.TextoSQL(total1)
    End Sub

    ''' <summary>
    ''' The breakdown link is enabled only when the record has banknote rows.
    ''' </summary>
    Private Sub CargarBilletes()
        MakeTableBilletes()
        dtBilletes = sentCreditos.DsRecorrerBilletes(Val(TextBox1.Text))
        If dtBilletes.Rows.Count = 0 Then
            LinkLabel1.Enabled = False
        Else
            LinkLabel1.Enabled = True
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Billetes()
    End Sub

    Private Sub TextBox14_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox14.TextChanged

    End Sub

    Private Sub TextBox15_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox15.TextChanged

    End Sub
End Class
