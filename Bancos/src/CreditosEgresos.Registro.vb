Partial Public Class CreditosEgresos
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Grabar only reads this flag, and passes it unchanged to each of its three save calls:
    ''' Insertar, ModificarDeposito and Modificar.
    ''' </summary>
    Private genera As Boolean

    ''' <summary>
    ''' When TextBox18 is visible, this label's text, a space and TextBox18's text make up the saldo
    ''' string that Grabar sends to Insertar.
    ''' </summary>
    Friend WithEvents Label26 As System.Windows.Forms.Label

    ''' <summary>
    ''' The checks run top to bottom, and the first one that fails shows its message, focuses its
    ''' box and leaves without saving. The caption of cmdGrabar then picks the mode: "&amp;Grabar"
    ''' inserts, and "&amp;Grabar Mod." modifies through one of two routes. Either way, a run that
    ''' gets past the save ends by unlocking the boxes and resetting the buttons.
    ''' </summary>
    Sub Grabar()
        Dim saldo As String
        Dim Buscar As String

        ' The count of egress types with this exact description must not be 0. Val of "0", or of
        ' an empty answer, gives 0 and stops the save. The same type's code is read again as
        ' codTipoEgreso when a deposit is modified through Modificar.
        If Val(sentFuncion.Descripcion_Tabla("COUNT(codtipoegreso)", "tipoegreso", "destipoegreso", "DEPOSITO DE RECAUDACIONES", EmpCodigo)) = 0 Then
            Mensaje("Debe crear el tipo de egreso 'DEPOSITO DE RECAUDACIONES'", WinPopup1)
            Exit Sub
        End If

        If TextBox9.Text.Trim = "" Then
            Mensaje("Ingrese un Banco", WinPopup1)
            TextBox9.Focus()
            Exit Sub
        End If

        If TextBox6.Text.Trim = "" Then
            Mensaje("Ingrese una Cuenta", WinPopup1)
            TextBox6.Focus()
            Exit Sub
        End If

        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese un Tipo de Crédito", WinPopup1)
            TextBox2.Focus()
            Exit Sub
        End If

        ' The cashier is required only while TextBox18 is visible. That same visibility decides
        ' whether saldo is filled below. This check compares the text without trimming it.
        If TextBox18.Visible = True Then
            If TextBox7.Text = "" Then
                Mensaje("Ingrese un Cajero", WinPopup1)
                TextBox7.Focus()
                Exit Sub
            End If
        End If

        If TextBox3.Text.Trim = "" Then
            Mensaje("Ingrese Número de Depósito", WinPopup1)
            TextBox3.Focus()
            Exit Sub
        End If

        If TextBox5.Text.Trim = "" Then
            Mensaje("Ingrese una Moneda", WinPopup1)
            TextBox5.Focus()
            Exit Sub
        End If

        If TextBox4.Text.Trim = "" Then
            Mensaje("Ingrese una Fecha", WinPopup1)
            TextBox4.Focus()
            Exit Sub
        End If

        ' Empty amounts are set to "0" so that the next check can compare both as text. For
        ' example, TxtMoneda2 "" and TxtMoneda3 "" both become "0", so "Ingrese un Importe" is
        ' shown and TxtMoneda3 is focused.
        If TxtMoneda2.Text.Trim = "" Then
            TxtMoneda2.Text = "0"
        End If

        If TxtMoneda3.Text.Trim = "" Then
            TxtMoneda3.Text = "0"
        End If

        If TxtMoneda2.Text.Trim = "0" And TxtMoneda3.Text.Trim = "0" Then
            Mensaje("Ingrese un Importe", WinPopup1)
            TxtMoneda3.Focus()
            Exit Sub
        End If

        ' Both rates must be present. Their base values go to every save call together with the
        ' two amounts.
        If TxtMoneda4.Text.Trim = "" Then
            Mensaje("Debe cargar Cotización1", WinPopup1)
            TxtMoneda4.Focus()
            Exit Sub
        End If

        If TxtMoneda5.Text.Trim = "" Then
            Mensaje("Debe cargar Cotización2", WinPopup1)
            TxtMoneda5.Focus()
            Exit Sub
        End If

        ' saldo stays empty unless TextBox18 is shown. A label text of "A" and a box text of "150"
        ' give "A 150".
        saldo = ""
        If TextBox18.Visible = True Then
            saldo = Label26.Text + " " + TextBox18.Text
        End If

        If cmdGrabar.Text = "&Grabar" Then
            ' TextBox3 goes through CLng, so the deposit number must be numeric text. The amounts
            ' and rates go as TxtMonedaBase, and the cheque and banknote tables go along with the
            ' deposit.
            If sentCreditos.Insertar(TextBox6.Text, TextBox12.Text, CLng(TextBox5.Tag), _
                                        CLng(TextBox9.Tag), CLng(TextBox2.Tag), _
                                        CLng(TextBox3.Text), _
                                        TextBox4.Text, TextBox7.Text, _
                                        TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, _
                                        TxtMoneda4.TxtMonedaBase, TxtMoneda5.TxtMonedaBase, _
                                        UsuCodigo, EmpCodigo, TextBox10.Text, _
                                        SucCodigo, dtCheque, dtBilletes, lblNumeroCaja.Text, lblDescobrador.Text, genera, saldo) Then

                Mensaje("Registro guardado correctamente", WinPopup1)
            Else
                ' Leaving here skips the unlocking and the reset further down, so the entry stays
                ' on screen as it was typed.
                Mensaje("El registro no se ha guardado", WinPopup1)
                Exit Sub
            End If
        End If

        ' Buscar holds the CODCREDITO found in DEPOSITORECIBIDO for the credit in TextBox1, or "0"
        ' when there is none. Both branches below act only when the caption is "&Grabar Mod.", so
        ' after an insert this lookup changes nothing.
        Buscar = sentFuncion.Validar_Tabla("CODCREDITO", "DEPOSITORECIBIDO", "CODCREDITO", CStr(CLng(Val(TextBox1.Text))), EmpCodigo)
        ' Only a level-1 user modifying a deposit that is in DEPOSITORECIBIDO goes through
        ' ModificarDeposito, which receives neither the cheque and banknote tables nor the egress
        ' text. Every other modify goes through Modificar.
        If UsuNivel = 1 And Buscar <> "0" Then

            If cmdGrabar.Text = "&Grabar Mod." Then
                Dim ID_Transaccion As Int64
                ' The credit's stored CODEGRESO is passed along with the changes.
                ID_Transaccion = sentFuncion.Descripcion_Tabla("CODEGRESO", "CREDITOS", "CODCREDITO", CStr(CLng(Val(TextBox1.Text))), EmpCodigo)

                If sentCreditos.ModificarDeposito(TextBox1.Text, TextBox12.Text, TextBox6.Text, CLng(TextBox5.Tag), _
                                           CLng(TextBox9.Tag), CLng(TextBox2.Tag), _
                                           CLng(TextBox3.Text), _
                                           TextBox4.Text, TextBox7.Text, _
                                           TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, _
                                           TxtMoneda4.TxtMonedaBase, TxtMoneda5.TxtMonedaBase, UsuCodigo, _
                                           EmpCodigo, TextBox10.Text, SucCodigo, ID_Transaccion, genera) Then
                    Mensaje("Registro Modificado", WinPopup1)

                Else
                    Mensaje("Registro No se Modifico", WinPopup1)
                End If
            End If

        Else

            If cmdGrabar.Text = "&Grabar Mod." Then
                Dim ID_Transaccion As Int64
                Dim numCaja As String

                Dim mensajeEgreso As String
                ' For example, deposit 120, a numeroCaja of "3" and cashier "X" give "EGRESO
                ' GENERADO DEL DEPOSITO NRO. 120 DE LA CAJA 3 POR EL CAJERO X". The text uses
                ' Me.numeroCaja, while numCaja below is looked up from lblNumeroCaja.
                mensajeEgreso = "EGRESO GENERADO DEL DEPOSITO NRO. " + TextBox3.Text + " DE LA CAJA " + Me.numeroCaja + " POR EL CAJERO " + lblDescobrador.Text

                Dim codTipoEgreso As String
                codTipoEgreso = sentFuncion.Descripcion_Tabla("codtipoegreso", "tipoegreso", "destipoegreso", "DEPOSITO DE RECAUDACIONES", EmpCodigo)

                ' numCaja is the caja row's numcaja whose numerocaja equals the number shown in
                ' lblNumeroCaja.
                numCaja = sentFuncion.Descripcion_Tabla("numcaja", "caja", "numerocaja", lblNumeroCaja.Text, EmpCodigo)

                ID_Transaccion = sentFuncion.Descripcion_Tabla("CODEGRESO", "CREDITOS", "CODCREDITO", CStr(CLng(Val(TextBox1.Text))), EmpCodigo)
                If sentCreditos.Modificar(TextBox1.Text, TextBox12.Text, TextBox6.Text, CLng(TextBox5.Tag), _
                                           CLng(TextBox9.Tag), CLng(TextBox2.Tag), _
                                           CLng(TextBox3.Text), _
                                           TextBox4.Text, TextBox7.Text, _
                                           TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, _
                                           TxtMoneda4.TxtMonedaBase, TxtMoneda5.TxtMonedaBase, UsuCodigo, _
                                           EmpCodigo, TextBox10.Text, SucCodigo, dtCheque, dtBilletes, ID_Transaccion, genera, _
                                           mensajeEgreso, numCaja, codTipoEgreso) Then
                    Mensaje("Registro Modificado", WinPopup1)

                Else
                    Mensaje("Registro No se Modifico", WinPopup1)
                End If
            End If

        End If

        ' The same boxes are unlocked after any save that gets this far. TxtMoneda2 is in this
        ' list but not in Cancelar's.
        TextBox1.ReadOnly = False
        TextBox3.ReadOnly = False
        TextBox5.ReadOnly = False
        TextBox6.ReadOnly = False
        TextBox9.ReadOnly = False
        TextBox14.ReadOnly = False
        TextBox16.ReadOnly = False
        TextBox17.ReadOnly = False
        TxtMoneda2.ReadOnly = False
        TxtMoneda1.ReadOnly = False

        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True

        ' After a modify, the caption goes back to "&Grabar" and the record stays on screen. After
        ' an insert, the screen is cleared, VerificarDatos runs, and the last row of ds is shown.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            ' With no banknote rows, the link to the cash boxes is disabled.
            If dtBilletes.Rows.Count = 0 Then
                'desabilita el link de cash boxes por defecto
                LinkLabel1.Enabled = False
            End If
        Else
            Limpiar()
            VerificarDatos()
            BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)

        End If

    End Sub

    ''' <summary>
    ''' Ends an entry or an edit the way Grabar does, without saving. A modify keeps the record on
    ''' screen; a new entry is cleared.
    ''' </summary>
    Sub Cancelar()

        TextBox1.ReadOnly = False
        TextBox3.ReadOnly = False
        TextBox5.ReadOnly = False
        TextBox6.ReadOnly = False
        TextBox9.ReadOnly = False
        TextBox14.ReadOnly = False
        TextBox16.ReadOnly = False
        TextBox17.ReadOnly = False
        TxtMoneda1.ReadOnly = False

        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True

        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
            If dtBilletes.Rows.Count = 0 Then
                'desabilita el link de cash boxes por defecto
                LinkLabel1.Enabled = False
            End If
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    ''' <summary>
    ''' The delete needs, in order: that a user other than level 1 is the cashier's own user; that
    ''' the credit did not come from Cobro Tarjetas; that the code is not zero; that the credit is
    ''' not in DEPOSITORECIBIDO; and a confirmation.
    ''' </summary>
    Sub Eliminar()

        If UsuNivel <> 1 Then
            ' TextBox7.Tag holds the cashier code that AsignarDataBindsBuscar looked up, and the
            ' user linked to that cashier in COBRADOR must be the one logged in.
            If UsuCodigo <> sentFuncion.Validar_Tabla("USUARIO", "COBRADOR", "CODCOBRADOR", TextBox7.Tag, EmpCodigo) Then
                MsgBox("Loguearse con el cajero " + Label24.Text + " para poder eliminar este deposito")
                Exit Sub
            End If
        End If

        ' Maximo over COBROTARJETAS rows with this CODCREDITO gives more than 0 when a card
        ' collection produced the credit. This query runs before the zero check, so an empty
        ' TextBox1 asks for CODCREDITO = 0.
        If sentFuncion.Maximo("CODCREDITO", "COBROTARJETAS WHERE CODCREDITO = " + CStr(CLng(Val(TextBox1.Text))) + " ") > 0 Then
            Mensaje("Este Egreso no puede ser eliminado porque fue generado por Cobro Tarjetas", WinPopup1)
            Exit Sub
        End If

        If Val(TextBox1.Text) = 0 Then Exit Sub

        If sentFuncion.Validar_Tabla("CODCREDITO", "DEPOSITORECIBIDO", "CODCREDITO", CStr(CLng(Val(TextBox1.Text))), EmpCodigo) <> 0 Then
            Mensaje("Este Movimiento es parte de una cobranza!!", WinPopup1)
            Exit Sub
        End If

        ' The confirmation form is disposed after the answer, whatever the answer is.
        Dim Msg As New frmMensaje

        Msg.lblMensaje.Text = "Esta seguro de eliminar el Nro de Depósito& " & TextBox3.Text & "?"
        Msg.ShowDialog()

        If Msg.DialogResult = DialogResult.Yes Then
            ' Unlike Grabar, the amounts and rates go as their shown Text rather than as
            ' TxtMonedaBase, and the codes are taken with Val.
            If sentCreditos.Eliminar(TextBox1.Text, _
                                     SucCodigo, _
                                     Val(TextBox2.Tag), _
                                     RTrim(TextBox3.Text), _
                                     RTrim(TextBox10.Text), _
                                     Val(TextBox5.Tag), _
                                     TxtMoneda4.Text, TxtMoneda5.Text, _
                                     RTrim(TextBox6.Text), _
                                     TxtMoneda2.Text, TxtMoneda3.Text, Val(TextBox9.Tag), TextBox4.Text, UsuCodigo, EmpCodigo) Then

                Limpiar()
                CargarDatos = True
                VerificarDatos()

                Mensaje("Registro Eliminado", WinPopup1)
            Else
                Mensaje("Registro no fue Eliminado", WinPopup1)
            End If
        End If
        Msg.Dispose()

    End Sub

    ''' <summary>
    ''' Each move runs VerificarDatos, moves the Table position of ds, and shows the row there
    ''' through AsignarDataBinds.
    ''' </summary>
    Sub Primero()
        VerificarDatos()
        BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub

    Sub Anterior()
        VerificarDatos()
        ' The currency manager keeps Position inside the rows, so Anterior on the first row stays
        ' on it.
        BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub

    Sub Siguiente()
        VerificarDatos()
        BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub

    Sub Ultimo()
        VerificarDatos()
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub

    Private Sub Buscar()
        ' Only credits whose CODEGRESO is not null are listed, shown by account with the deposit
        ' number and the date in format 103 (dd/mm/yyyy). A key of 0 means nothing was chosen.
        MdBuscador.Buscar_Tabla("CREDITOS", "NUMCUENTA", "CODCREDITO", "CONVERT(VARCHAR(25),NUMDEPOSITO)", "Buscar Crédito", " CODEGRESO IS NOT NULL and codempresa = ", "", "", "CONVERT(VARCHAR(10),FECHA,103)", "Fecha", "", "", "", "", "", "", "")
        If MdBuscador.Campo_clave_tablas <> 0 Then
            TextBox1.Text = MdBuscador.Campo_clave_tablas
            AsignarDataBindsBuscar(MdBuscador.Campo_clave_tablas)
        End If
    End Sub

    ''' <summary>
    ''' Shows the deposit at the current position of ds (the deposits of DsRecorrerCodigoGeneraEgreso).
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        ' With no rows in ds, nothing changes on screen.
        If BindingContext(ds, "Table").Count = 0 Then Exit Sub
        TextBox1.Text = CType(BindingContext(ds, "Table").Current, DataRowView)("CODCREDITO")
        AsignarDataBindsBuscar(TextBox1.Text)
    End Sub

    ''' <summary>
    ''' Shows the deposit whose code is given: its data, the cashier of the cash box it names, its
    ''' cheques and its banknote breakdown.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)
        ' Each call reads the deposit again and copies its values into the boxes, with no
        ' bindings. When no row comes back, the previous values stay.
        Dim DsMover As DataSet = sentCreditos.DsRecorrerDescripcion(parametro_busqueda, EmpCodigo)
        If DsMover.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim fila As DataRow = DsMover.Tables(0).Rows(0)

        TextBox1.Text = parametro_busqueda
        TextBox9.Tag = fila("CODBANCO")
        TextBox9.Text = fila("NUMBANCO").ToString
        Label14.Text = fila("DESBANCO").ToString
        TextBox6.Text = fila("NUMCUENTA").ToString
        Label7.Text = fila("DESCRIPCION").ToString
        TextBox5.Tag = fila("CODMONEDA")
        TextBox5.Text = fila("NUMMONEDA").ToString
        Label12.Text = fila("DESMONEDA").ToString
        TextBox2.Tag = fila("CODTIPOCREDITO")
        TextBox2.Text = fila("NUMTIPOCREDITO").ToString
        Label13.Text = fila("DESTIPOCREDITO").ToString
        TextBox3.Text = fila("NUMDEPOSITO").ToString
        TextBox4.Text = fila("FECHA").ToString
        TextBox12.Text = fila("FECHAVENTA").ToString
        TextBox11.Text = fila("FECHACONCILIACION").ToString
        TextBox10.Text = fila("DETALLE").ToString
        TextBox7.Text = fila("NUMCEDULA").ToString
        ' TextBox7 shows NUMCEDULA, and that value is looked up as a numerocaja in caja to get the
        ' cashier code. Label24 then shows that cashier's name.
        TextBox7.Tag = sentFuncion.Validar_Tabla("codcobrador", "caja", "numerocaja", TextBox7.Text, EmpCodigo)
        Label24.Text = sentFuncion.Descripcion_Tabla("descobrador", "cobrador", "codcobrador", TextBox7.Tag, EmpCodigo)

        ' DecimalMoneda runs after TextBox5 holds the deposit's currency and before the amounts
        ' are loaded.
        DecimalMoneda()
        TxtMoneda2.TextoSQL(fila("IMPORTE"))
        TxtMoneda3.TextoSQL(fila("EFECTIVO"))
        TxtMoneda4.TextoSQL(fila("COTIZACION1"))
        TxtMoneda5.TextoSQL(fila("COTIZACION2"))

        ' The cheques and banknotes come last. Grabar and Cancelar check dtBilletes to decide
        ' whether LinkLabel1 is disabled.
        CargarCheque()
        CargarBilletes()
    End Sub

    ''' <summary>
    ''' The shared search variables are set before the dialog opens. The list is limited to the bank
    ''' in TextBox9.Tag, and the where clause ends in "CODEMPRESA = " for the company to be added.
    ''' Both the code and the number are NumCuenta, so Tag holds the account number, "" when none.
    ''' </summary>
    Sub Buscar_Cuenta()

        Dim buscarProducto As New BuscarProducto

        CodigoBus = "NumCuenta"
        NumCodigoBus = "NumCuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        buscarProducto.sentencia_where = " CODBANCO = " & TextBox9.Tag & " and CODEMPRESA = "
        buscarProducto.Text = "CUENTABANCARIA"
        buscarProducto.ShowDialog()

        If buscarProducto.DialogResult = System.Windows.Forms.DialogResult.OK Then

            Dim res As Parametros
            res = buscarProducto.ResultadoBusqueda
            TextBox6.Tag = res.CodBuscar

            If TextBox6.Tag <> "" Then
                TextBox6.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Tag, EmpCodigo)
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Tag, EmpCodigo)
            End If

        End If
        buscarProducto.Dispose()
    End Sub

    ''' <summary>
    ''' The bank search works the same way with the BANCO columns. A chosen code of 0 leaves the
    ''' number and the name as they were.
    ''' </summary>
    Sub Buscar_Banco()

        Dim buscarProducto As New BuscarProducto

        CodigoBus = "CODBANCO"
        NumCodigoBus = "NUMBANCO"
        DescripcionBus = "DESBANCO"
        NombretablaBus = "BANCO"
        buscarProducto.Text = "BANCOS"
        buscarProducto.ShowDialog()

        If buscarProducto.DialogResult = System.Windows.Forms.DialogResult.OK Then

            Dim res As Parametros
            res = buscarProducto.ResultadoBusqueda
            TextBox9.Tag = res.CodBuscar

            If TextBox9.Tag <> 0 Then
                TextBox9.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox9.Tag, EmpCodigo)
                Label14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox9.Tag, EmpCodigo)
            End If

        End If
        buscarProducto.Dispose()
    End Sub

    ''' <summary>
    ''' The currency search loads its rows through Cargar_Datos instead of the shared variables. The
    ''' chosen code is used without a zero check.
    ''' </summary>
    Sub Buscar_Moneda()
        Dim buscarProducto As New BuscarProducto
        buscarProducto.Text = "MONEDA"

        buscarProducto.Cargar_Datos(sentFuncion.Buscar("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, 0))
        buscarProducto.ShowDialog()

        If buscarProducto.DialogResult = System.Windows.Forms.DialogResult.OK Then

            Dim res As Parametros
            res = buscarProducto.ResultadoBusqueda
            TextBox5.Tag = res.CodBuscar
            TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
            Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
        End If
        buscarProducto.Dispose()
    End Sub

    ''' <summary>
    ''' The search fills the code, the number and the description of the credit type straight from
    ''' the chosen code.
    ''' </summary>
    Sub Buscar_TipoCredito()

        Dim buscarProducto As New BuscarProducto

        CodigoBus = "CODTIPOCREDITO"
        NumCodigoBus = "NUMTIPOCREDITO"
        DescripcionBus = "DESTIPOCREDITO"
        NombretablaBus = "TIPOCREDITO"
        buscarProducto.Text = "TIPOCREDITO"
        buscarProducto.ShowDialog()
        If buscarProducto.DialogResult = System.Windows.Forms.DialogResult.OK Then

            Dim res As Parametros
            res = buscarProducto.ResultadoBusqueda

            TextBox2.Tag = res.CodBuscar
            TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", TextBox2.Tag, EmpCodigo)
            Label13.Text = sentFuncion.Descripcion_Tabla("DESTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", TextBox2.Tag, EmpCodigo)

        End If
        buscarProducto.Dispose()
    End Sub

#Region "Cabecera: '*' busca, al salir se valida"

    ''' <summary>
    ''' Key 42 is "*". Setting Handled keeps the asterisk out of the box before the search opens.
    ''' </summary>
    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 42 Then
            e.Handled = True
            Buscar_Banco()
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 42 Then
            e.Handled = True
            Buscar_Cuenta()
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 42 Then
            e.Handled = True
            Buscar_Moneda()
            ' Picking a currency updates the decimals of the amounts at once.
            DecimalMoneda()
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 42 Then
            e.Handled = True
            Buscar_TipoCredito()
        End If
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox9.Validated
        ' The bank check runs only while cmdGrabar is enabled, and its message, if any, goes to
        ' WinPopup1.
        If cmdGrabar.Enabled = True Then
            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox9, Label14, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo), WinPopup1)
        End If
    End Sub

    ''' <summary>
    ''' The account brings its currency, and with it the decimals of the amounts.
    ''' </summary>
    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox6.Validated
        ' An empty description means the account number was not found, so the box is cleared.
        ' Otherwise the account's CODMONEDA replaces the currency shown.
        If cmdGrabar.Enabled = True And TextBox6.Text.Trim <> "" Then
            Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text.Trim, EmpCodigo)
            If Label7.Text = "" Then
                Mensaje("Codigo No Existe!!!", WinPopup1)
                TextBox6.Text = ""
            Else
                TextBox5.Tag = sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text.Trim, EmpCodigo)
                TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
                Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
                DecimalMoneda()
            End If
        End If
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox5.Validated
        If cmdGrabar.Enabled = True Then
            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox5, Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo), WinPopup1)
            DecimalMoneda()
        End If
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox2.Validated
        If cmdGrabar.Enabled = True Then
            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label13, "CODTIPOCREDITO", "TIPOCREDITO", "DESTIPOCREDITO", "NUMTIPOCREDITO", EmpCodigo), WinPopup1)
        End If
    End Sub

#End Region

End Class
