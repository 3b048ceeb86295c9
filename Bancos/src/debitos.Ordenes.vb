' Implements the payment-order part of the debitos form. It checks a typed order number against
' the chosen supplier, the currency and the orders already in the detail, works out that order's
' remaining balance, and offers a lookup list. It also loads a supplier's existing orders into the
' grid and totals them. The detordenpago table, the supplier code in TextBox17.Tag, the form
' currency code in TextBox13 and the TxtMoneda amount boxes are shared by all of these routines.
' cargarOrdenes fills the entry controls row by row, and only then refreshes the grid, the total
' and the new detail line.
Option Strict Off
Option Explicit On
Partial Public Class debitos
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' TxtMoneda6 and TxtMoneda7 both receive the cheque amount already applied to the order, and
    ''' TxtMoneda6 is the one parsed into sumaaPagar.
    ''' </summary>
    Friend WithEvents TxtMoneda6 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda7 As TxtMoneda.TxtMoneda
    ''' <summary>
    ''' TxtMoneda9 mirrors the remaining balance shown in TxtMoneda4, and is set to "0" whenever an
    ''' order is rejected as already paid.
    ''' </summary>
    Friend WithEvents TxtMoneda9 As TxtMoneda.TxtMoneda


    ' MODIFICACIONES EN DETALLE
    Dim candecimales As Integer

#Region "EVENTOS NUEVOS"

    ''' <summary>
    ''' Runs only while cmdGrabar is enabled and the order box is not blank. It checks the order and
    ''' then fills TxtMoneda4 with the balance still payable, TxtMoneda8 with that balance in the
    ''' form currency, and TextBox22 with the order's currency code.
    ''' </summary>
    Private Sub TextBox19_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.Validated
        Dim instruccion As String
        Dim moneda As Long
        Dim moneda1 As Long
        Dim proveedor As Long
        Dim proveedor1 As Long
        Dim codcompra As String
        Dim codcompra1 As String
        Dim resultado As String
        Dim resultado1 As String
        Dim SaldoOrdenPago, sumaaPagar, SaldoRetencion As Decimal
        Dim decimalespordefecto As Integer
        Dim codOrden As Long
        Dim nroCompra As Long
        Dim codCotiz As Long
        Dim numCotiz As String
        Dim modPago As Integer
        Dim cotizpordefecto As Decimal

        If cmdGrabar.Enabled = True Then
            If RTrim(TextBox19.Text) <> "" Then
                ' The order number found is kept in Tag, and a result of 0 is treated as a missing
                ' order. Later lookups key on Val(Tag), though some of them use the typed text
                ' instead.
                TextBox19.Tag = sentFuncion.Validar_Tabla("NROORDEN", "ORDENPAGO", "NROORDEN", TextBox19.Text, EmpCodigo)
                If TextBox19.Tag = 0 Then
                    Mensaje("Este número de orden de pago no existe")
                    TxtMoneda4.Text = ""
                    TxtMoneda8.Text = ""
                    TextBox22.Text = ""
                Else
                    'buscar proveedor de la orden de pago.
                    proveedor = sentFuncion.Validar_Tabla("CODPROVEEDOR", "ORDENPAGO", "NROORDEN", Val(TextBox19.Tag), EmpCodigo)
                    ' The order's supplier must equal the supplier code in TextBox17.Tag.
                    ' Otherwise the else branch clears only the order number.
                    If proveedor = Val(TextBox17.Tag) Then
                        codcompra = sentFuncion.Descripcion_Tabla("CODCOMPRA", "ORDENPAGO", "NROORDEN", Val(TextBox19.Tag), EmpCodigo)
                        resultado = sentFuncion.Descripcion_Tabla("CODCOMPRA", "FACTURAPAGAR", "CODCOMPRA", Val(codcompra), EmpCodigo)
                        ' These checks run only when the detail already has rows, and the new
                        ' order is compared only with the first one (row 0).
                        If detordenpago.Rows.Count > 0 Then
                            codOrden = detordenpago.Rows(0).Item("NRORDEN")

                            moneda1 = sentFuncion.Descripcion_Tabla("CODMONEDA", "ORDENPAGO", "NROORDEN", codOrden, EmpCodigo)

                            ' Example: the first detail order is in currency 2 and the new order
                            ' is in currency 1. The message is shown and focus returns with the
                            ' typed number kept.
                            If Val(sentFuncion.Descripcion_Tabla("CODMONEDA", "ORDENPAGO", "NROORDEN", TextBox19.Text, EmpCodigo)) = moneda1 Then
                                If TextBox17.Tag <> detordenpago.Rows(0).Item("CODPROVEEDOR") Then
                                    codcompra1 = sentFuncion.Descripcion_Tabla("CODCOMPRA", "ORDENPAGO", "NROORDEN", Val(codOrden), EmpCodigo)
                                    resultado1 = sentFuncion.Descripcion_Tabla("CODCOMPRA", "FACTURAPAGAR", "CODCOMPRA", Val(codcompra1), EmpCodigo)
                                    ' Rejects the new order when it or the first detail order has
                                    ' a payable-invoice row. The other branch rejects it when it has
                                    ' one and the first detail order has none, with a message that
                                    ' depends on whether the supplier matches the first row.
                                    If Val(resultado) > 0 Or Val(resultado1) > 0 Then
                                        Mensaje("Solo si las ordenes de Pago corresponden a facturas Contado se puede ingresar distintos Poveedores")
                                        TextBox19.Text = ""
                                        TextBox17.Text = ""
                                        TextBox18.Text = ""
                                        TextBox17.Focus()
                                        Return
                                    End If
                                Else
                                    codcompra1 = sentFuncion.Descripcion_Tabla("CODCOMPRA", "ORDENPAGO", "NROORDEN", Val(codOrden), EmpCodigo)
                                    resultado1 = sentFuncion.Descripcion_Tabla("CODCOMPRA", "FACTURAPAGAR", "CODCOMPRA", Val(codcompra1), EmpCodigo)
                                    ' Example: the supplier matches, the new order's purchase has
                                    ' payable-invoice rows (resultado > 0) and the first order's
                                    ' has none (resultado1 = 0). The order is rejected and the
                                    ' supplier fields are cleared.
                                    If Val(resultado) > 0 And Val(resultado1) = 0 Then
                                        Mensaje("La orden de Pago debe corresponder al mismo tipo de factura que la anterior")
                                        TextBox19.Text = ""
                                        TextBox17.Text = ""
                                        TextBox18.Text = ""
                                        TextBox17.Focus()
                                        Return
                                    End If
                                End If
                            Else
                                Mensaje("La moneda debe ser igual a la Orden anterior")
                                TextBox19.Focus()
                                Return
                            End If
                        End If

                        'nuevo cod
                        nroCompra = sentFuncion.Descripcion_Tabla("CODCOMPRA", "ORDENPAGO", "NROORDEN", TextBox19.Tag, EmpCodigo)
                        modPago = CInt(sentFuncion.Validar_Tabla("MODALIDADPAGO", "COMPRAS", "CODCOMPRA", nroCompra, EmpCodigo))
                        numCotiz = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Val(TextBox13.Text), EmpCodigo)

                        ' When modPago is 1, the balance is the sum of SALDOCUOTA for the purchase
                        ' and cotizpordefecto is 1. In every other case it comes from
                        ' SaldoFacturaNUEVO for the order and cotizpordefecto is 0.
                        If modPago = 1 Then

                            ' In this branch the currency is looked up by purchase code rather
                            ' than by order number.
                            codCotiz = sentFuncion.Validar_Tabla("CODMONEDA", "ORDENPAGO", "CODCOMPRA", nroCompra, EmpCodigo)
                            resultado = sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", codCotiz, EmpCodigo)
                            ' A DECIMALES value of 1 gives CANDECIMALESIMPORTE places, and any
                            ' other value gives whole numbers. decimalespordefecto also sets the
                            ' rounding of the remaining balance further down.
                            If Val(resultado) = 1 Then
                                TxtMoneda4.TxtMonedaDecimales = CStr(CANDECIMALESIMPORTE)
                                TxtMoneda9.TxtMonedaDecimales = CStr(CANDECIMALESIMPORTE)
                                decimalespordefecto = CANDECIMALESIMPORTE
                            Else
                                TxtMoneda4.TxtMonedaDecimales = CStr(0)
                                TxtMoneda9.TxtMonedaDecimales = CStr(0)
                                decimalespordefecto = 0
                            End If

                            TxtMoneda4.Text = sentFuncion.Descripcion_Tabla("sum(SALDOCUOTA)", "FACTURAPAGAR", "CODCOMPRA", nroCompra, EmpCodigo)
                            cotizpordefecto = 1
                            ' TextoSQL is applied again after each direct Text assignment, which
                            ' is the pattern used throughout this file.
                            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
                        Else

                            codCotiz = sentFuncion.Validar_Tabla("CODMONEDA", "ORDENPAGO", "NROORDEN", TextBox19.Text, EmpCodigo)
                            resultado = sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", codCotiz, EmpCodigo)
                            If Val(resultado) = 1 Then
                                TxtMoneda4.TxtMonedaDecimales = CStr(CANDECIMALESIMPORTE)
                                TxtMoneda9.TxtMonedaDecimales = CStr(CANDECIMALESIMPORTE)
                                decimalespordefecto = CANDECIMALESIMPORTE
                            Else
                                TxtMoneda4.TxtMonedaDecimales = CStr(0)
                                TxtMoneda9.TxtMonedaDecimales = CStr(0)
                                decimalespordefecto = 0
                            End If

                            TxtMoneda4.Text = sentDebitos.SaldoFacturaNUEVO(Val(TextBox19.Tag), EmpCodigo)
                            cotizpordefecto = 0
                            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
                        End If

                        ' The gross balance is captured here before TxtMoneda4 is overwritten with
                        ' the net remaining amount.
                        SaldoOrdenPago = CDec(TxtMoneda4.Text)
                        'fin cod


                        moneda = sentFuncion.Validar_Tabla("CODMONEDA", "ORDENPAGO", "NROORDEN", Val(TextBox19.Tag), EmpCodigo)
                        ' TextBox22 shows the currency code of the order itself, which can differ
                        ' from the form currency in TextBox13.
                        TextBox22.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", moneda, EmpCodigo)
                        resultado = sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", moneda, EmpCodigo)
                        If Val(resultado) = 1 Then
                            TxtMoneda6.TxtMonedaDecimales = CStr(CANDECIMALESIMPORTE)
                            TxtMoneda7.TxtMonedaDecimales = CStr(CANDECIMALESIMPORTE)
                        Else
                            TxtMoneda6.TxtMonedaDecimales = CStr(0)
                            TxtMoneda7.TxtMonedaDecimales = CStr(0)
                        End If

                        ' Amount already paid by cheque for this order, passing the order number
                        ' and the value of TextBox1.
                        TxtMoneda7.Text = sentDebitos.SaldoOrdenPagoCheque(Val(TextBox19.Text), Val(TextBox1.Text), EmpCodigo)
                        TxtMoneda6.Text = TxtMoneda7.Text

                        ' TxtMoneda5 receives the retention and invoice amount, which is
                        ' subtracted together with the cheques.
                        TxtMoneda5.Text = sentDebitos.SaldoPagoRetenFacturaNUEVO(Val(TextBox19.Tag), EmpCodigo)

                        TxtMoneda6.TextoSQL(TxtMoneda6.Text)
                        TxtMoneda5.TextoSQL(TxtMoneda5.Text)

                        sumaaPagar = CDec(TxtMoneda6.Text) 'cheques
                        SaldoRetencion = CDec(TxtMoneda5.Text) 'factpagar

                        ' Only the cheque amount is compared with the balance, and retention is
                        ' left out of this test. Example: balance 1000, cheques 300, retention 50
                        ' and 2 decimals give 650.00. Cheques of 1200 take the "ya fue Cancelada"
                        ' branch instead.
                        If sumaaPagar <= SaldoOrdenPago Then
                            TxtMoneda4.Text = Math.Round(SaldoOrdenPago - (sumaaPagar + SaldoRetencion), decimalespordefecto)
                            TxtMoneda9.Text = TxtMoneda4.Text
                            TxtMoneda9.TextoSQL(TxtMoneda9.Text)
                            ' Both cotizpordefecto blocks act the same way. A remaining amount of
                            ' exactly zero, for example 1000 - (950 + 50), rejects the order and
                            ' clears the amounts.
                            If cotizpordefecto = 0 Then
                                If (CDbl(TxtMoneda4.Text)) = 0 Then
                                    Mensaje("Esta Orden de pago ya fue afectada con un cheque")
                                    TxtMoneda4.Text = ""
                                    TxtMoneda8.Text = ""
                                    TextBox22.Text = ""
                                    TxtMoneda9.Text = "0"
                                    TextBox19.Focus()
                                End If
                                TxtMoneda4.TextoSQL(TxtMoneda4.Text)
                            End If
                            If cotizpordefecto = 1 Then
                                If CDbl(TxtMoneda4.Text) = 0 Then
                                    Mensaje("Esta Orden de pago ya fue afectada con un cheque")
                                    TxtMoneda4.Text = ""
                                    TxtMoneda8.Text = ""
                                    TextBox22.Text = ""
                                    TxtMoneda9.Text = "0"
                                    TextBox19.Focus()
                                End If
                                TxtMoneda4.TextoSQL(TxtMoneda4.Text)
                            End If

                            ' The conversion runs only when cmdGrabar is still enabled after the
                            ' balance checks.
                            If cmdGrabar.Enabled = True Then
                                ' Cotizacion de moneda de la compra
                                Dim cotizmuneda As String
                                cotizmuneda = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Val(TextBox13.Text), EmpCodigo)
                                ' Cotizacion de moneda de la factura pagar
                                Dim cotizmuneda1 As String
                                Dim codcotizmuneda1 As String
                                codcotizmuneda1 = sentFuncion.Validar_Tabla("CODMONEDA", "ORDENPAGO", "NROORDEN", Val(TextBox19.Text), EmpCodigo)
                                cotizmuneda1 = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", moneda, EmpCodigo)
                                ' Conversion applies only when the form currency code differs from
                                ' the order's currency code. If the form currency's NUMMONEDA is
                                ' "GS" and the order's differs, the amount is multiplied by
                                ' TxtMoneda3, for example 100 × 7000 = 700000. In other cases it
                                ' is divided by TxtMoneda2, and a zero there makes the Decimal
                                ' division throw.
                                If (Val(TextBox13.Text)) <> codcotizmuneda1 Then
                                    If cotizmuneda.Trim = "GS" And cotizmuneda1.Trim <> cotizmuneda.Trim Then
                                        SaldoOrdenPago = CDec(TxtMoneda4.Text)
                                        sumaaPagar = CDec(TxtMoneda3.Text)
                                        TxtMoneda8.TextoSQL(Math.Round(SaldoOrdenPago * sumaaPagar, candecimales))
                                    Else
                                        SaldoOrdenPago = CDec(TxtMoneda4.Text)
                                        sumaaPagar = CDec(TxtMoneda2.Text)
                                        TxtMoneda8.TextoSQL(Math.Round(SaldoOrdenPago / sumaaPagar, candecimales))
                                    End If
                                Else
                                    ' Same currency, so no rate is applied and the converted
                                    ' amount equals the remaining balance.
                                    TxtMoneda8.Text = TxtMoneda4.Text
                                End If
                            End If
                        Else
                            Mensaje("Esta Orden de pago ya fue Cancelada")
                            TxtMoneda4.Text = ""
                            TxtMoneda8.Text = ""
                            TextBox22.Text = ""
                            TxtMoneda9.Text = "0"
                            TextBox19.Focus()
                        End If
                    Else
                        Mensaje("Orden de Pago no corresponde al Proveedor ingresado")
                        TextBox19.Text = ""
                        TextBox19.Focus()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enter (13) moves on to the amount box. An asterisk (42) opens the order lookup instead of
    ''' typing the character.
    ''' </summary>
    Private Sub TextBox19_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox19.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TxtMoneda4.Focus()
        End If
        If KeyAscii = 42 Then
            ' With detail rows present, the list is limited to the first row's currency and to the
            ' supplier. Without rows, only the supplier limits it. ISNULL(...,1) keeps orders
            ' whose purchase has no FACTURAPAGAR rows, while a summed SALDOCUOTA of 0 or less
            ' hides them.
            If detordenpago.Rows.Count > 0 Then
                Dim codOrden As Long = detordenpago.Rows(0).Item("NRORDEN")
                Dim moneda As Long = sentFuncion.Descripcion_Tabla("CODMONEDA", "ORDENPAGO", "NROORDEN", codOrden, EmpCodigo)
                Buscar_Tabla("ORDENPAGO OP INNER JOIN COMPRAS C ON OP.CODCOMPRA = C.CODCOMPRA LEFT OUTER JOIN FACTURAPAGAR FP ON C.CODCOMPRA = FP.CODCOMPRA ", "CONVERT(VARCHAR(10),FECORDEN,103)", "DISTINCT OP.NROORDEN", "CONVERT(VARCHAR(18),OP.NROORDEN)", "Buscar Orden de Pago", _
             "OP.CODMONEDA = " & moneda & " AND OP.CODPROVEEDOR = " & Val(TextBox17.Tag) & _
             "  AND ISNULL((SELECT SUM(SALDOCUOTA) FROM FACTURAPAGAR WHERE CODCOMPRA = OP.CODCOMPRA),1) > 0 AND OP.CODEMPRESA = ", "", "", _
             "RTRIM(OP.CONCEPTO)", "Concepto", "", "", "", "", "", "", "")
            Else
                Buscar_Tabla("ORDENPAGO OP INNER JOIN COMPRAS C ON OP.CODCOMPRA = C.CODCOMPRA LEFT OUTER JOIN FACTURAPAGAR FP ON C.CODCOMPRA = FP.CODCOMPRA ", "CONVERT(VARCHAR(10),FECORDEN,103)", "DISTINCT OP.NROORDEN", "CONVERT(VARCHAR(18),OP.NROORDEN)", "Buscar Orden de Pago", _
                                 "OP.CODPROVEEDOR = " & Val(TextBox17.Tag) & _
                                 "  AND ISNULL((SELECT SUM(SALDOCUOTA) FROM FACTURAPAGAR WHERE CODCOMPRA = OP.CODCOMPRA),1) > 0 AND OP.CODEMPRESA = ", "", "", _
                                 "RTRIM(OP.CONCEPTO)", "Concepto", "", "", "", "", "", "", "")

            End If
            ' Campo_clave_tablas holds the lookup's selection, and 0 means nothing was chosen. A
            ' chosen key is replaced by the NROORDEN read back from ORDENPAGO.
            If Campo_clave_tablas = 0 Then
                TextBox19.Text = ""
            Else

                TextBox19.Text = Campo_clave_tablas
                TextBox19.Text = sentFuncion.Descripcion_Tabla("NROORDEN", "ORDENPAGO", "NROORDEN", Campo_clave_tablas, EmpCodigo)


            End If
            ' Setting KeyAscii to 0 marks the keystroke as handled, so the asterisk never reaches
            ' the text box.
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Accepts only characters found in StringCadena. Enter must itself be in StringCadena to reach
    ''' the focus branch, which sets TxtFocus to "linea" and focuses it.
    ''' </summary>
    Private Sub TextBox20_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Rpta As Object
        Rpta = StringCadena
        Rpta = StringCadena
        ' InStr returns 0 when the character is absent from StringCadena, and the key is then
        ' swallowed.
        If InStr(Rpta, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtFocus.Text = "linea"
                TxtFocus.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The Up and Down arrows move focus to TextBox19 and TextBox17 respectively.
    ''' </summary>
    Private Sub TxtMoneda4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda4.KeyDown
        If e.KeyCode = Keys.Up Then
            TextBox19.Focus()
        ElseIf e.KeyCode = Keys.Down Then

            TextBox17.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Same character filter as TextBox20: unlisted characters are dropped, and Enter sends focus
    ''' to TxtFocus marked "linea".
    ''' </summary>
    Private Sub TxtMoneda4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtFocus.Text = "linea"
                TxtFocus.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Loads the orders for supplier TextBox12.Tag, currency TextBox13 and the text of TextBox4.
    ''' Each row is copied into the entry controls and MakeDataset is called while they hold that
    ''' row. The grid, the total and a fresh detail line are refreshed only after the loop.
    ''' </summary>
    Private Sub cargarOrdenes()
        Dim DsOrdenDetalle As New DataTable
        Dim i, j, k As Integer


        DsOrdenDetalle.Rows.Clear()

        ' The DataTable created above is replaced by the one returned from DsOrdenes.
        DsOrdenDetalle = sentDebitos.DsOrdenes(Val(TextBox12.Tag), Val(TextBox13.Text), EmpCodigo, TextBox4.Text.Trim)


        ' Decimals for TxtMoneda4 and TxtMoneda8 are set once from the form currency, not from
        ' each row's own currency.
        If sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox13.Text), EmpCodigo) = 1 Then
            TxtMoneda4.TxtMonedaDecimales = CStr(CANDECIMALESIMPORTE)
            TxtMoneda8.TxtMonedaDecimales = CStr(CANDECIMALESIMPORTE)
        Else
            TxtMoneda4.TxtMonedaDecimales = CStr(0)
            TxtMoneda8.TxtMonedaDecimales = CStr(0)
        End If
        ' Each iteration overwrites the same controls, so after the loop they show the last loaded
        ' order.
        For i = 0 To DsOrdenDetalle.Rows.Count - 1
            TextBox17.Text = sentFuncion.Descripcion_Tabla("NUMPROVEEDOR", "PROVEEDOR", "CODPROVEEDOR", Val(TextBox12.Tag), EmpCodigo)
            TextBox18.Text = TextBox12.Text
            TextBox19.Text = DsOrdenDetalle.Rows(i).Item("NROORDEN")
            TextBox22.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", DsOrdenDetalle.Rows(i).Item("CODMONEDA"), EmpCodigo)
            TxtMoneda4.Text = DsOrdenDetalle.Rows(i).Item("IMPORTE")
            TxtMoneda8.Text = DsOrdenDetalle.Rows(i).Item("IMPORTE")
            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
            TxtMoneda8.TextoSQL(TxtMoneda8.Text)


            EstadoDetalle = 0

            ' MODIFICACIONES EN DETALLE
            Dim c_filas As Integer = 0
            ' Duplicate check against detordenpago by order number. Example: if order 15 is
            ' already in the detail, c_filas is 1 and no second row is made.
            For j = 0 To detordenpago.Rows.Count - 1
                If detordenpago.Rows(j).Item("NRORDEN") = TextBox19.Text.Trim Then
                    c_filas = c_filas + 1
                End If
            Next
            If c_filas = 0 Then
                MakeDataset()
            End If

        Next

        MakeDataStyle()
        ' With rows present, the grid binds to detordenpago and the current cell moves to the last
        ' row, for example cell (2,0) for three rows. An empty table clears the styles and unbinds
        ' the grid.
        If detordenpago.Rows.Count <> 0 Then
            DataGrid1.DataSource = detordenpago
            Dim a As Integer = detordenpago.Rows.Count - 1
            Dim celda As New DataGridCell(a, 0)
            DataGrid1.CurrentCell = celda
        Else
            DataGrid1.TableStyles.Clear()
            DataGrid1.DataSource = Nothing
        End If

        totales()
        agregarNuevoDetalle()
    End Sub


    ''' <summary>
    ''' Sums IMPORTE over every detail row into TxtMoneda1. An empty table gives 0, and rows of 100
    ''' and 250.5 give 350.5.
    ''' </summary>
    Sub totales()
        Dim totalOper As Decimal
        Dim i As Integer

        For i = 0 To detordenpago.Rows.Count - 1

            totalOper = totalOper + detordenpago.Rows(i).Item("IMPORTE")
        Next

        TxtMoneda1.Text = CStr(totalOper)
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
    End Sub

#End Region
End Class
