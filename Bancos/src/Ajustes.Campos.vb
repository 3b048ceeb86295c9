Option Explicit On
Imports vb = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class Ajustes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only while the save button is enabled, i.e. while the form is being edited. The code is
    ''' upper-cased before lookup, and the key returned by Validar_Tabla is kept in the Tag; 0 is
    ''' treated as "not found". TextBox4_Validated later reads this Tag, so this field must be
    ''' validated first.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If cmdGrabar.Enabled Then
            TextBox3.Text = TextBox3.Text.ToUpper()
            Label20.Text = ""
            ' The company code is passed as the last argument, so the lookup is limited to the
            ' current company's records.
            TextBox3.Tag = sentFuncion.Validar_Tabla("CODCOMPROBANTE", "TIPOCOMPROBANTE", "NUMTIPOCOMPRO", TextBox3.Text, Principal.EmpCodigo)
            If TextBox3.Tag = 0 Then
                Mensaje("Codigo no existe...Verifique!!!")
                TextBox3.Focus()
            Else
                ' The description label is filled only after a successful lookup; on failure it
                ' stays blank because it was cleared above.
                Label20.Text = sentFuncion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "NUMTIPOCOMPRO", TextBox3.Text, Principal.EmpCodigo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks for a duplicate only when creating a new record (button caption "&amp;Grabar"), not
    ''' when modifying one.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim Existe As Long
        Dim CodComprobante As Long
        If cmdGrabar.Enabled Then
            If cmdGrabar.Text = "&Grabar" Then
                CodComprobante = TextBox3.Tag
                ' The filter string appends "AND CODCOMPROBANTE = n" to the company code, so a
                ' number counts as taken only within the voucher type chosen in TextBox3. If
                ' TextBox3 was never validated, its Tag has no voucher key and the filter is not
                ' limited by type.
                Existe = sentFuncion.Validar_Tabla("CODAJUSTE", "Ajuste", "NUMAJUSTE", TextBox4.Text, Principal.EmpCodigo & " AND CODCOMPROBANTE = " & CodComprobante & " ")
                If Existe > 0 Then
                    Mensaje("Comprobante de Ajustes ya Existe")
                    TextBox4.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the default concept and binds its number to TextBox7, its key to TextBox7.Tag and its
    ''' description to Label29. Bindings are cleared first so repeated calls do not add a second
    ''' binding to the same property.
    ''' </summary>
    Private Sub ConceptoPredeterminado()
        Try
            Dim ds3 As DataSet = New DataSet
            ds3 = sentFuncion.Predeterminado("CODCONCEPTO", "NUMCONCEPTO", "DESCONCEPTO", "CONCEPTO", Principal.EmpCodigo)
            TextBox7.DataBindings.Clear()
            Label29.DataBindings.Clear()
            Label29.DataBindings.Add(New Binding("Text", ds3, "Table.DESCONCEPTO"))
            TextBox7.DataBindings.Add(New Binding("Text", ds3, "Table.NUMCONCEPTO"))
            TextBox7.DataBindings.Add(New Binding("Tag", ds3, "Table.CODCONCEPTO"))
        Catch
        Finally
            If TextBox7.Text = "" Then
                Mensaje("No existe un concepto predeterminado, por favor ingrese uno")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as ConceptoPredeterminado, for the currency. After binding it copies the key
    ''' into codmoneda and then loads the exchange rates, so MonedaCotizacion always sees the
    ''' default currency just set in TextBox6.Tag.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim ds3 As DataSet = New DataSet
            ds3 = sentFuncion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", Principal.EmpCodigo)
            TextBox6.DataBindings.Clear()
            TextBox6.DataBindings.Add(New Binding("Text", ds3, "Table.NUMMONEDA"))
            TextBox6.DataBindings.Add(New Binding("Tag", ds3, "Table.CODMONEDA"))
            codmoneda = TextBox6.Tag
            MonedaCotizacion()
        Catch
        Finally
            If TextBox6.Text = "" Then
                Mensaje("No existe una moneda predeterminada, por favor ingrese una")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Loads the exchange rates for the currency in TextBox6.Tag on the date in TextBox5 and puts
    ''' them into TxtMoneda1 and TxtMoneda2. TextoSQL is re-applied to the bound text. If either
    ''' rate comes back empty, the user is told no rate exists for that date.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim ds3 As DataSet = New DataSet
            ' CLng on the Tag throws if no currency has been chosen. The exception is caught, and
            ' the Finally block then reports the missing rate.
            ds3 = sentFuncion.Moneda_Cotizacion(Principal.EmpCodigo, CLng(TextBox6.Tag), TextBox5.Text)
            TxtMoneda1.DataBindings.Clear()
            TxtMoneda2.DataBindings.Clear()
            TxtMoneda1.DataBindings.Add(New Binding("Text", ds3, "Table.Cotizacion1venta"))
            TxtMoneda2.DataBindings.Add(New Binding("Text", ds3, "Table.Cotizacion2venta"))
            TxtMoneda1.TextoSQL(TxtMoneda1.Text)
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        Catch
        Finally
            If TxtMoneda1.Text.Length = 0 Or TxtMoneda2.Text.Length = 0 Then
                Mensaje("No existe una cotización cargada para la fecha " & TextBox5.Text & " , por favor ingrese una")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation on Delete, but only shows a message; no row is removed from detAjustes
    ''' here.
    ''' </summary>
    Private Sub dgDetalle_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgDetalle.KeyDown
        If e.KeyCode = Keys.Delete Then
            If MsgBox("Desea eliminar la linea del Detalle?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Mensaje("Borrando")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the mouse position to a grid row, keeps the first column's value in Linea and selects
    ''' that row before CargarLinea runs. Clicks outside any data row give a row of -1; the
    ''' resulting exception is caught and the handler just exits.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Dim myDg As DataGrid
        Dim myHti As DataGrid.HitTestInfo
        Try
            myDg = CType(sender, DataGrid)
            myHti = myDg.HitTest(e.X, e.Y)
            Linea = dgDetalle.Item(myHti.Row, 0)
            dgDetalle.Select(myHti.Row)

            CargarLinea()
        Catch
            Exit Sub
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Sums the "Total" column of every detail row and writes the result through TextoSQL. An empty
    ''' table gives 0. Rows are read with i - 1 because the loop counts from 1.
    ''' </summary>
    Private Sub MakeTotales()
        Dim i As Integer
        Dim Subtotal As Decimal = 0
        For i = 1 To detAjustes.Rows.Count
            Subtotal = Subtotal + detAjustes.Rows(i - 1)("Total")
        Next
        TxtMoneda12.TextoSQL(Subtotal)
    End Sub

    ''' <summary>
    ''' Looks up a product by barcode in the current company, fills its data and converts its cost
    ''' into the document currency. Empty input is ignored. An unknown code clears the description,
    ''' shows a message and returns focus to the field.
    ''' </summary>
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        Dim codprod As Long
        If TextBox9.Text.Length = 0 Then Exit Sub

        codprod = sentFuncion.Validar_Tabla("CODPRODUCTO", "PRODUCTOS", "CODIGOBARRA", TextBox9.Text, Principal.EmpCodigo) 'Valido por codigo
        TextBox10.Text = "" 'la descrip del producto
        TextBox10.Tag = 0 'el cod del producto
        If codprod <> 0 Then
            Dim ds As DataSet = New DataSet
            TextBox9.Tag = codprod
            TextBox10.DataBindings.Clear()
            TxtMoneda4.DataBindings.Clear() 'precio de costo del prod. en la moneda original
            TxtMoneda6.DataBindings.Clear() 'cant * precio
            TxtMoneda18.DataBindings.Clear() 'precio de cost. en mone original
            TxtMoneda19.DataBindings.Clear() 'por. iva
            TxtMoneda20.DataBindings.Clear() 'coho iva
            TxtMoneda21.DataBindings.Clear() 'descuento
            ' The fresh DataSet is discarded and replaced by the query result below. Only the
            ' later assignment matters.
            ds.Dispose()
            ds.Clear()

            ' The query receives the branch, tipocliente and the document currency key, in
            ' addition to the product and company codes.
            ds = sentAjustes.Productos_Datos(codprod, Principal.EmpCodigo, Principal.SucCodigo, tipocliente, CLng(TextBox6.Tag))
            TextBox10.DataBindings.Add(New Binding("Text", ds, "Table.DESPRODUCTO"))
            ' TextBox10.Tag receives the product's own currency key, which is compared below with
            ' the document currency in TextBox6.Tag.
            TextBox10.DataBindings.Add(New Binding("Tag", ds, "Table.CODMONEDA"))
            TxtMoneda4.DataBindings.Add(New Binding("Text", ds, "Table.ULTIMOCOSTO"))
            TxtMoneda18.DataBindings.Add(New Binding("Text", ds, "Table.ULTIMOCOSTO")) 'precio de costo del prod. en la moneda original
            TxtMoneda19.DataBindings.Add(New Binding("Text", ds, "Table.PORCENTAJEIVA"))
            TxtMoneda20.DataBindings.Add(New Binding("Text", ds, "Table.COHEFICIENTEIVA"))
            TxtMoneda21.DataBindings.Add(New Binding("Text", ds, "Table.PORCENTAJEDESCUENTO"))

            ' Detaching the bindings right after the values arrive leaves the fetched text in
            ' place. The cost in TxtMoneda4 can then be overwritten by the conversion below
            ' without writing back into the DataSet.
            TxtMoneda4.DataBindings.Clear()
            TxtMoneda6.DataBindings.Clear()
            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
            TxtMoneda18.TextoSQL(TxtMoneda18.Text)
            TxtMoneda19.TextoSQL(TxtMoneda19.Text)
            TxtMoneda20.TextoSQL(TxtMoneda20.Text)
            TxtMoneda21.TextoSQL(TxtMoneda21.Text)

            'si el cli es nuevo se muestra el precio de la lista de precios
            precioAJUSTElista = CDec(TxtMoneda4.Text)

            codmoneda = TextBox6.Tag
            ' Fills TxtMoneda15 with the rate of the product's currency for the document date. It
            ' must run after TextBox10.Tag has been bound.
            CotizacionMonedaProducto()
            'la cot del prod contra el euro T15 al producto T10

            If TextBox10.Tag <> TextBox6.Tag Then
                Dim coti_prod_eur As Decimal 'T4
                Dim coti_moneda_prod As Decimal 'T15 moneda del producto con respecto al EUR
                Dim coti_moneda_mopred As Decimal 'T1 moneda predetrminada
                Dim res As Decimal

                coti_prod_eur = TxtMoneda4.Text
                ' Both rates must exist for the date. Otherwise the cost stays unconverted and the
                ' handler stops.
                If TxtMoneda15.Text.Length = 0 Or TxtMoneda1.Text.Length = 0 Then
                    Mensaje("No existe una cotización cargada para la fecha " & TextBox5.Text & " , por favor ingrese una")
                    Exit Sub
                End If
                coti_moneda_prod = TxtMoneda15.Text
                coti_moneda_mopred = TxtMoneda1.Text
                ' A zero rate for the document currency would make the division below fail, so it
                ' is rejected with the same message.
                If coti_moneda_mopred = 0 Then
                    Mensaje("No existe una cotización cargada para la fecha " & TextBox5.Text & " , por favor ingrese una")
                    Exit Sub
                End If

                res = 0
                ' Converted cost = cost × product-currency rate ÷ document-currency rate. For
                ' example, cost 10, product rate 2 and document rate 4 give 10 × 2 / 4 = 5.
                res = coti_prod_eur * coti_moneda_prod
                res = res / coti_moneda_mopred

                TxtMoneda4.Text = res
                TxtMoneda4.TextoSQL(TxtMoneda4.Text)

                'T4  en euros
                'T15 y T1
                'Si moneda predet es euro ,T15 vale 1 y T 1 vale 1.0799 , T15 es G$ y T 1 vale EUR (producto es en guaranies y la moneda es euro)

                'q tipo de moneda es el producto , y me fijo con respeto al euro

            End If

        Else
            Mensaje("El codigo de producto no existe")
            TextBox9.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Reads the rate of the product's currency (TextBox10.Tag) for the date in TextBox5 into
    ''' TxtMoneda15. The binding is added and at once removed, which keeps only the fetched value in
    ''' the text. Unlike MonedaCotizacion, this method has no Try, so lookup errors reach the
    ''' caller.
    ''' </summary>
    Private Sub CotizacionMonedaProducto()
        Dim ds3 As DataSet = New DataSet

        'TextBox6.Tag moneda predetermienada
        'TextBox10.Tag moneda del producto

        ds3 = sentFuncion.Moneda_Cotizacion(Principal.EmpCodigo, CLng(TextBox10.Tag), TextBox5.Text)
        TxtMoneda15.DataBindings.Clear()
        TxtMoneda15.DataBindings.Add(New Binding("Text", ds3, "Table.Cotizacion1venta"))
        TxtMoneda15.DataBindings.Clear()
        TxtMoneda15.TextoSQL(TxtMoneda15.Text)

    End Sub

    ''' <summary>
    ''' Recomputes the line amount as quantity × unit price into TxtMoneda6, both when creating
    ''' ("&amp;Grabar") and when modifying ("&amp;GrabarMod."). Empty fields are set to 0 first so
    ''' the conversion to Decimal succeeds. For example, 3 × 12.50 gives 37.50.
    ''' </summary>
    Private Sub txtmoneda4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda4.Validated
        Dim Cant As Decimal
        Dim Precio As Decimal
        If cmdGrabar.Enabled Then
            If cmdGrabar.Text = "&Grabar" Or cmdGrabar.Text = "&GrabarMod." Then
                If TxtMoneda3.Text.Length = 0 Then TxtMoneda3.Text = 0
                If TxtMoneda4.Text.Length = 0 Then TxtMoneda4.Text = 0

                Cant = TxtMoneda3.Text
                Precio = TxtMoneda4.Text
                TxtMoneda6.TextoSQL(Cant * Precio)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Up and Down arrows move between header fields. Up on the first field stays on it.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox4.Focus()
        End Select

    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox5.Focus()

        End Select

    End Sub
    ''' <summary>
    ''' Accepts any text that IsDate can parse and rewrites it in the normalised form that CDate
    ''' produces through the String conversion. Text that does not parse is left as typed, with a
    ''' message.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Dim texto As String
        If cmdGrabar.Enabled Then


            If TextBox5.Text = "" Then
                Mensaje("La fecha del comprobante no puede quedar en blanco")
                TextBox5.Focus()
            End If

            If IsDate(TextBox5.Text) Then
                texto = CDate(TextBox5.Text)
                TextBox5.Text = texto
                Exit Sub
            Else
                Mensaje("La fecha introducida no es válida")
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter moves focus on. A "*" opens the concept search through buscar_tabla and then reloads
    ''' TextBox7 using the key that the search left in campo_clave_tablas. e.Handled stops the "*"
    ''' from being typed into the box.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            txtFocus.Focus()
        End If

        If KeyAscii = 42 Then
            Dim ds As DataSet = New DataSet
            buscar_tabla("concepto", "DESconcepto", "CODconcepto", "NUMconcepto")
            TextBox7.DataBindings.Clear()
            ds.Dispose()
            ds.Clear()
            ' Val turns campo_clave_tablas into a number, so surrounding spaces or trailing text
            ' are dropped before the key is used in the query.
            ds = sentFuncion.DsRecorrerTabla("NUMconcepto", "concepto", "NUMconcepto", CStr(Val(campo_clave_tablas)), Principal.EmpCodigo)
            TextBox7.DataBindings.Add(New Binding("Text", ds, "Table.NUMCODIGO"))
            ' Setting Text also updates the bound value, since the binding added just above is
            ' still attached.
            TextBox7.Text = TextBox7.Text.Trim()
            e.Handled = True
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                RadioButton1.Focus()
            Case Keys.Down
                txtFocus.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Checks the concept only when creating a new record. The key goes into the Tag, and 0 is
    ''' treated as not found.
    ''' </summary>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        If cmdGrabar.Enabled Then
            If cmdGrabar.Text = "&Grabar" Then
                TextBox7.Text = TextBox7.Text.ToUpper()
                Label29.Text = ""
                TextBox7.Tag = sentFuncion.Validar_Tabla("CODCONCEPTO", "CONCEPTO", "NUMCONCEPTO", TextBox7.Text, Principal.EmpCodigo)
                If TextBox7.Tag = 0 Then
                    Mensaje("Codigo no existe...Verifique!!!")
                    TextBox7.Focus()
                Else
                    Label29.Text = sentFuncion.Descripcion_Tabla("DESCONCEPTO", "CONCEPTO", "NUMCONCEPTO", TextBox7.Text, Principal.EmpCodigo)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' TextBox13 stores the choice between the two radio buttons: 1 for RadioButton1, 0 for
    ''' RadioButton2. It is written only while editing.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If cmdGrabar.Enabled Then
            If RadioButton1.Checked Then
                TextBox13.Text = 1
            Else
                TextBox13.Text = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the RadioButton1 handler. Because each button's unchecked branch writes the
    ''' opposite value, both handlers agree on TextBox13 after a switch.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If cmdGrabar.Enabled Then
            If RadioButton2.Checked Then
                TextBox13.Text = 0
            Else
                TextBox13.Text = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drives the radio buttons from TextBox13, for example when a record is loaded into it. Only
    ''' the value 1 selects RadioButton1; 0, empty or any other value selects RadioButton2.
    ''' </summary>
    Private Sub TextBox13_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox13.TextChanged
        If Val(TextBox13.Text.Trim) = 1 Then
            RadioButton1.Checked = True
            RadioButton2.Checked = False
        Else
            RadioButton1.Checked = False
            RadioButton2.Checked = True
        End If
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
            Case Keys.Down
                RadioButton1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Enter on either radio button jumps to the concept field, the next step in the header.
    ''' </summary>
    Private Sub RadioButton1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RadioButton1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            TextBox7.Focus()
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub RadioButton2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RadioButton2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            TextBox7.Focus()
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys step through the header in order: date, RadioButton1, RadioButton2, concept.
    ''' </summary>
    Private Sub RadioButton1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RadioButton1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up

                TextBox5.Focus()
            Case Keys.Down
                RadioButton2.Focus()
        End Select
    End Sub

    Private Sub RadioButton2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RadioButton2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                RadioButton1.Focus()
            Case Keys.Down
                TextBox7.Focus()
        End Select
    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
