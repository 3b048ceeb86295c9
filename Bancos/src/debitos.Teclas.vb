Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Funcion.Funcion
Imports Reportes

Partial Public Class debitos
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' This fires on both checking and unchecking the radio button. While saving is enabled and the
    ''' button's Tag is nonzero, the Tag value is copied into TxtMoneda3 and passed to
    ''' TxtMoneda3.TextoSQL. Otherwise the second rate field is left as it is. Because And is used
    ''' rather than AndAlso, both conditions are always evaluated.
    ''' </summary>
    Private Sub rbCotizacion2Venta_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbcotizacion2venta.CheckedChanged
        If cmdGrabar.Enabled = True And rbcotizacion2venta.Tag <> 0 Then
            TxtMoneda3.Text = rbcotizacion2venta.Tag
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        End If
    End Sub

    ''' <summary>
    ''' Up and Down arrows move focus along a fixed order that is separate from the Enter order in
    ''' the KeyPress handlers: TextBox14, TextBox5, TextBox2, TextBox15 down to TextBox3, then from
    ''' TextBox4 through TxtMoneda2, TxtMoneda3, TxtMoneda1, TextBox16, TextBox7, TextBox8,
    ''' TextBox10, TextBox11 and TextBox12 to TextBox17. Up from TextBox14 wraps round to TextBox12.
    ''' Any other key falls through unchanged.
    ''' </summary>
    Private Sub TextBox14_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox14.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox12.Focus()
            Case Keys.Down
                TextBox5.Focus()
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox14.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox15.Focus()
        End Select
    End Sub
    Private Sub TextBox15_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox15.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TxtMoneda2.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
            Case Keys.Down
                TxtMoneda3.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda2.Focus()
            Case Keys.Down
                TxtMoneda1.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
            Case Keys.Down
                TextBox16.Focus()
        End Select
    End Sub

    Private Sub TextBox16_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox16.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
            Case Keys.Down
                TextBox7.Focus()
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox16.Focus()
            Case Keys.Down
                TextBox8.Focus()
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
            Case Keys.Down
                TextBox10.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' From TextBox9 the arrows go to TextBox8 and TextBox10. TextBox8's own Down goes straight to
    ''' TextBox10, so arrow keys reach TextBox9 only through Up from TextBox10.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
            Case Keys.Down
                TextBox10.Focus()
        End Select
    End Sub

    Private Sub TextBox10_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TextBox11.Focus()
        End Select
    End Sub

    Private Sub TextBox11_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox11.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
            Case Keys.Down
                TextBox12.Focus()
        End Select
    End Sub

    Private Sub TextBox12_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox12.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox11.Focus()
            Case Keys.Down
                ' Down from TextBox12 leaves this chain for TextBox17.
                TextBox17.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Each KeyPress handler below uses the same keystroke filter. The typed character becomes its
    ''' code; if it is not in StringCadena the code is set to 0 and e.Handled = True keeps it out of
    ''' the box. Enter moves focus forward only if StringCadena contains the carriage return. The
    ''' '*' test runs after the filter, so the bank search opens only when StringCadena itself
    ''' contains '*'. The '*' is then swallowed rather than typed.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object
        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
        End If
        If KeyAscii = 42 Then
            'Multiplicar
            KeyAscii = 0
            Buscar_Banco()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The typed bank number is resolved to its CODBANCO and stored in TextBox14.Tag. The TextBox5,
    ''' TextBox15 and TextBox3 validations all build their filters from that Tag, so the bank must
    ''' be validated before those fields. The dependent-code check receives cmdGrabar and Label16,
    ''' and its return value goes straight to Mensaje.
    ''' </summary>
    Private Sub TextBox14_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Validated
        TextBox14.Tag = sentFuncion.Validar_Tabla("CODBANCO",
                                    "BANCO", "NUMBANCO", TextBox14.Text, EmpCodigo)


        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar,
                                   TextBox14, Label16, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))

    End Sub

    ''' <summary>
    ''' Same filter as TextBox14. '*' opens the account search instead, and Enter moves to TextBox2.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
        End If
        If KeyAscii = 42 Then
            'Multiplicar
            KeyAscii = 0
            Buscar_Cuenta()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' This runs only while saving is enabled and the account text is not blank. The account is
    ''' looked up within the company and the bank code in TextBox14.Tag; Val turns an empty or
    ''' non-numeric Tag into 0. A result equal to 0 is taken to mean the account does not belong to
    ''' that bank. Focus then returns and the currency and description fields are not refreshed.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        If cmdGrabar.Enabled = True And TextBox5.Text.Trim <> "" Then

            TextBox6.Text = sentFuncion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", _
                                              "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & Val(TextBox14.Tag))
            If TextBox6.Text = 0 Then
                Mensaje("La Cuenta no coincide con el Banco")
                TextBox5.Focus()
                Exit Sub
            End If
            'Presentar numero de moneda
            TextBox13.Text = sentFuncion.Validar_Tabla("CODMONEDA", _
                               "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo)
            ' The labels are filled from three lookups: the account description, the bank name
            ' from the code that TextBox6 just received, and the currency name from the CODMONEDA
            ' placed in TextBox13. TextBox13 must therefore be set before the last lookup.
            Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", _
                            "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo)
            Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", _
                          "BANCO", "CODBANCO", TextBox6.Text, EmpCodigo)
            Label17.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", _
                         "MONEDA", "CODMONEDA", TextBox13.Text, EmpCodigo)


        End If
    End Sub

    ''' <summary>
    ''' Same filter. '*' opens the debit-type search, and Enter moves to TextBox15.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox15.Focus()
            End If
        End If
        If KeyAscii = 42 Then
            'Multiplicar
            KeyAscii = 0
            Buscar_TipoDebito()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If


    End Sub
    ''' <summary>
    ''' The debit-type code is checked against TIPODEBITO and the result is reported through Mensaje
    ''' and Label15. Unlike the bank and cheque-type fields, no code is kept in a Tag here.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label15,
                "CODTIPODEBITO", "TIPODEBITO", "DESTIPODEBITO", "NUMTIPODEBITO", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Same filter. '*' opens the cheque-type search, and Enter moves to the number in TextBox3.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object
        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
        End If
        If KeyAscii = 42 Then
            'Multiplicar
            KeyAscii = 0
            Buscar_TipoCheque()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' This drives cheque numbering. With saving enabled and a cheque type entered, it stores the
    ''' CODTIPOCHEQUE in TextBox15.Tag. It then reads CHEQUERA rows filtered by account text,
    ''' company, bank Tag and cheque-type Tag, so TextBox14 and TextBox5 must already hold valid
    ''' values.
    ''' </summary>
    Private Sub TextBox15_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox15.Validated
        If cmdGrabar.Enabled = True Then
            If TextBox15.Text <> "" Then

                TextBox15.Tag = sentFuncion.Validar_Tabla("CODTIPOCHEQUE",
                                    "TIPOCHEQUE", "NUMTIPOCHEQUE", TextBox15.Text, EmpCodigo)

                Nombre_Reporte = ""
                Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox15, Label21,
                            "CODTIPOCHEQUE", "TIPOCHEQUE", "DESTIPOCHEQUE", "NUMTIPOCHEQUE", EmpCodigo))
                ' Nombre_Reporte is cleared and then set from the chequera's NOMREPORT. It
                ' therefore follows the latest bank, account and cheque type chosen.
                Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA",
                       "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & TextBox14.Tag & "" & "  and CODTIPOCHEQUE = " & TextBox15.Tag & "")

                ' When the save button's caption is "&Grabar Mod.", the number already in TextBox3
                ' is kept and no new number is proposed. Otherwise RANGO2, the end of the range,
                ' is read, and ULTIMONUMERO+1 becomes the proposed number.
                If cmdGrabar.Text <> "&Grabar Mod." Then
                    'Visualizar el Proximo Numero de Boleta
                    Dim Rango2 As String
                    Rango2 = sentFuncion.Descripcion_Tabla("RANGO2", "CHEQUERA",
                           "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & TextBox14.Tag & "" & "  and CODTIPOCHEQUE = " & TextBox15.Tag & "")
                    TextBox3.Text = sentFuncion.Descripcion_Tabla("ULTIMONUMERO+1", "CHEQUERA",
                      "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & TextBox14.Tag & "" & "  and CODTIPOCHEQUE = " & TextBox15.Tag & "")
                    ' Worked example: RANGO2 = 500 with ULTIMONUMERO = 499 proposes 500; the
                    ' difference is 0, so a last-number warning is shown. ULTIMONUMERO = 500
                    ' proposes 501; the difference is -1, so the out-of-sequence message appears
                    ' and focus returns to TextBox15. Val reads blank text as 0, so if both
                    ' lookups return empty text the difference is 0 and the last-number warning
                    ' also appears.
                    If Val(Rango2) - Val(TextBox3.Text) = 0 Then
                        Mensaje("Ultima Numero de Esta chequera. Actualice en Chequera")
                    End If
                    If Val(Rango2) - Val(TextBox3.Text) < 0 Then
                        Mensaje("Numero de Cheque Fuera de Secuencia")
                        TextBox15.Focus()
                    End If
                End If

                ' A blank TextBox3 means no chequera number was filled in. In "&Grabar Mod." mode
                ' this tests whatever number the field already holds.
                If TextBox3.Text = "" Then
                    Mensaje("Esta Cuenta no esta definida en Chequera")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the other fields, but with no '*' search; Enter moves to the date in
    ''' TextBox4.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The typed boleta or cheque number is checked against DEBITOS for this company, bank Tag and
    ''' account. Single quotes in the account are doubled so the text stays a single SQL string
    ''' literal. A nonzero code means the number is already used. Both outcomes only show a message;
    ''' neither returns focus.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated

        If cmdGrabar.Enabled = True Then
            If sentFuncion.Validar_Tabla("CODDEBITO", _
                                "DEBITOS", "NUMBOLETA", TextBox3.Text, EmpCodigo & "  and CODBANCO = " & TextBox14.Tag & "" & "  and NUMCUENTA = '" & Replace(TextBox5.Text, "'", "''") & "'") <> 0 Then

                Mensaje("Nro. de Boleta ya existe!!")
                Exit Sub
            Else
                Mensaje("Nro. de Boleta/cheque NUEVA!!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only '/', digits, Backspace and Enter pass this date filter. Enter jumps to TxtMoneda1 and
    ''' skips the two rate fields that the arrow keys visit.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = "/0123456789" & Chr(Keys.Back) & Chr(Keys.Return)
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda1.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
        ' Slashes are inserted automatically. The length is measured before the pressed key is
        ' added. Typing 1 and 2 gives "12"; on '3' a "/" is appended and the '3' lands after it,
        ' giving "12/3". Later, "12/34" plus '5' becomes "12/34/5". Backspace, Enter, rejected
        ' keys and a typed '/' add nothing.
        If KeyAscii <> 8 And KeyAscii <> 0 And KeyAscii <> 13 And e.KeyChar <> "/" And (TextBox4.Text.Trim.Length = 2 Or TextBox4.Text.Trim.Length = 5) Then
            TextBox4.AppendText("/")
        End If
    End Sub

    ''' <summary>
    ''' With saving enabled, a blank date becomes the current date and time. A parsable date is
    ''' rewritten through CDate in the current culture's format. An invalid date shows a message and
    ''' takes focus back.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        If cmdGrabar.Enabled = True Then
            If TextBox4.Text.Trim = "" Then
                TextBox4.Text = Now
            Else
                If IsDate(TextBox4.Text) Then
                    TextBox4.Text = CDate(TextBox4.Text)
                Else
                    Mensaje("La fecha introducida no es válida")
                    TextBox4.Focus()
                End If
            End If
        End If
        ' Outside "&Grabar Mod." mode, MonedaCotizacion runs whether or not cmdGrabar is enabled,
        ' and even after an invalid date. It sees whatever text TextBox4 ends up holding.
        If cmdGrabar.Text <> "&Grabar Mod." Then
            MonedaCotizacion()
        End If
    End Sub

    ''' <summary>
    ''' Same filter. Enter moves from TxtMoneda2 to TxtMoneda3, and from there to TxtMoneda1.
    ''' </summary>
    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda3.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only a message is shown and focus is not returned. Text.Length counts spaces, so an entry
    ''' made only of spaces passes this check.
    ''' </summary>
    Private Sub TxtMoneda2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda2.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda2.Text.Length = 0 Then
                Mensaje("La cotización1 no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda1.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same blank check as the first rate, with its own message.
    ''' </summary>
    Private Sub TxtMoneda3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda3.Text.Length = 0 Then
                Mensaje("La cotización2 no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object
        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox16.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The amount gets the same blank check: it shows a message only and does not move focus back.
    ''' </summary>
    Private Sub TxtMoneda1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda1.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda1.Text.Length = 0 Then
                Mensaje("El importe no puede quedar en blanco....")
            End If
        End If


    End Sub

    ''' <summary>
    ''' TextBox16 combines the general filter with the same slash insertion as TextBox4. A slash is
    ''' inserted only for keys StringCadena accepts, and a '/' can be typed by hand only if
    ''' StringCadena contains it.
    ''' </summary>
    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox7.Focus()
            End If
        End If
        If KeyAscii <> 8 And KeyAscii <> 0 And KeyAscii <> 13 And e.KeyChar <> "/" And (TextBox16.Text.Trim.Length = 2 Or TextBox16.Text.Trim.Length = 5) Then
            TextBox16.AppendText("/")
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' This normalises the date the same way as TextBox4, but no rate lookup follows.
    ''' </summary>
    Private Sub TextBox16_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox16.Validated
        If cmdGrabar.Enabled = True Then
            If TextBox16.Text.Trim = "" Then
                TextBox16.Text = Now

            Else
                If IsDate(TextBox16.Text) Then
                    TextBox16.Text = CDate(TextBox16.Text)
                Else
                    Mensaje("La fecha introducida no es válida")
                    TextBox16.Focus()
                End If
            End If
        End If


    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox8.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter skips TextBox9 and goes straight to TextBox10; Enter in TextBox9 also goes to
    ''' TextBox10.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox11.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox12.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' In this last field, Enter sends focus to TxtFocus while saving is enabled, and otherwise to
    ''' cmdNuevo.
    ''' </summary>
    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Cadena As Object

        Cadena = StringCadena
        If InStr(CType(Cadena, String), Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If cmdGrabar.Enabled = True Then
                    TxtFocus.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' This opens the modal bank search. The table and column names are passed through the shared
    ''' CodigoBus, NumCodigoBus, DescripcionBus and NombretablaBus values, which are assigned before
    ''' ShowDialog. On OK the chosen code goes into TextBox14.Tag, the same place
    ''' TextBox14_Validated stores it. A code of 0 leaves the bank number and Label16 untouched.
    ''' Dispose is called because a form shown with ShowDialog is not disposed when it closes.
    ''' </summary>
    Public Sub Buscar_Banco()

        Dim busq As New BuscarProducto
        busq.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        busq.ShowDialog()

        If busq.DialogResult = DialogResult.OK Then
            Dim resultado As Parametros
            resultado = busq.ResultadoBusqueda
            TextBox14.Tag = resultado.CodBuscar
            If TextBox14.Tag <> 0 Then
                TextBox14.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox14.Tag, EmpCodigo)
                Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox14.Tag, EmpCodigo)
            End If
        End If
        busq.Dispose()
    End Sub

    ''' <summary>
    ''' This handler is wired to debi.Click. Printing goes ahead only when Val reads TextBox20 as 1.
    ''' Any other value, including blank text, shows a message and moves focus to cmdNuevo.
    ''' </summary>
    Private Sub CmdImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debi.Click
        If Val(TextBox20.Text) = 1 Then
            ImprimirCheque()
        Else

            Mensaje("El Tipo de documento no es cheque")
            cmdNuevo.Focus()
        End If
    End Sub

End Class
