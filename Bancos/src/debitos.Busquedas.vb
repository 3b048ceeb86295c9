Imports Funcion.Cadenas
Imports Reportes.Recursos

Partial Public Class debitos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lets the user pick a bank account in the BuscarProducto dialog and fills the account, bank
    ''' and currency fields from the choice. The search table and column names are set in CodigoBus,
    ''' NumCodigoBus, DescripcionBus and NombretablaBus before ShowDialog. F is disposed whatever
    ''' the dialog returns.
    ''' </summary>
    Public Sub Buscar_Cuenta()
        Dim F As New BuscarProducto
        'Cargando parametros de busqueda del comprobante
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        'Cargando la sentencia que se desea ejecutar;
        F.sentencia_where = " CODBANCO = " & TextBox14.Tag & " and CODEMPRESA = "
        F.Text = "CUENTABANCARIA"
        F.ShowDialog()
        If F.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim parametrobuscar As Parametros
            parametrobuscar = F.ResultadoBusqueda
            TextBox5.Tag = parametrobuscar.CodBuscar
            ' A cancelled dialog or an empty code leaves every field as it was. The chosen account
            ' key stays in TextBox5.Tag for the lookups below.
            If TextBox5.Tag <> "" Then
                TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Tag, EmpCodigo)
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Tag, EmpCodigo)
                ' Each lookup feeds the next. The bank code read here by account number is the key
                ' for the bank name on the next line, and the currency code two lines down keys
                ' the currency name, so these lines must keep this order.
                TextBox6.Text = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo)
                Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox6.Text, EmpCodigo)
                TextBox13.Text = sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo)
                Label17.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox13.Text, EmpCodigo)
            End If
        End If
        F.Dispose()
    End Sub
    ''' <summary>
    ''' Same search flow as Buscar_Cuenta, for the debit type. The chosen code goes to TextBox2.Tag,
    ''' its number to TextBox2 and its description to Label15.
    ''' </summary>
    Public Sub Buscar_TipoDebito()
        Dim F As New BuscarProducto
        'Cargando parametros de busqueda del comprobante
        CodigoBus = "CODTipoDebito"
        NumCodigoBus = "NUMTipoDebito"
        DescripcionBus = "DESTipoDebito"
        NombretablaBus = "TIPODEBITO"
        'Cargando la sentencia que se desea ejecutar;
        F.Text = "TIPODEBITO"
        F.ShowDialog()
        If F.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim parametrobuscar As Parametros
            parametrobuscar = F.ResultadoBusqueda
            TextBox2.Tag = parametrobuscar.CodBuscar
            ' A code of 0 keeps the debit type already shown.
            If TextBox2.Tag <> 0 Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", TextBox2.Tag, EmpCodigo)

                Label15.Text = sentFuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", TextBox2.Tag, EmpCodigo)
            End If
        End If
        F.Dispose()
    End Sub
    ''' <summary>
    ''' Loads the debit at ds's current position into the form. TextBox1 is bound to ds's CODDEBITO,
    ''' so it shows that position's code. The code then fetches the full record into DsMover, and
    ''' the first row of DsMover fills the fields through bindings that are removed again once read.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)

        ' Old bindings are removed first, because adding a second binding for the same property of
        ' a control throws.
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox15.DataBindings.Clear()
        TextBox16.DataBindings.Clear()
        TextBox20.DataBindings.Clear()
        TextBox21.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()
        Label21.DataBindings.Clear()
        CheckBox1.DataBindings.Clear()

        TextBox13.DataBindings.Clear()
        ' Only the debit code comes from ds. The rest of the record is fetched by that code below.
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODDEBITO"))

        ' With no debit in ds, TextBox1 stays empty and the method stops, leaving the other fields
        ' unbound with whatever text they held.
        If Me.TextBox1.Text.Trim.Length = 0 Then Exit Sub
        DsMover.Dispose()
        DsMover.Clear()
        ' Val turns the code text into a number. Text that is not numeric gives 0.
        DsMover = sentDebitos.DsRecorrerDescripcion(Val(Me.TextBox1.Text), EmpCodigo)


        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBOLETA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA"))


        ' The bound date text is cut to 10 characters with Truncar, only when a date came back.
        If Me.TextBox4.Text.Trim.Length > 0 Then Me.TextBox4.Text = Global.Funcion.Cadenas.Truncar(Me.TextBox4.Text, 10)


        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPODEBITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPODEBITO"))
        Label15.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPODEBITO"))
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))
        TextBox8.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBRE"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.APELLIDO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.AUTORIZADO"))
        TextBox11.DataBindings.Add(New Binding("Text", DsMover, "Table.CIAUTORIZADO"))
        TextBox12.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBREBENE"))
        TextBox14.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox14.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox15.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCHEQUE"))
        ' The cheque type number is looked up from the code just bound to Tag, so this line must
        ' follow that binding.
        TextBox15.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", TextBox15.Tag, EmpCodigo)
        TextBox16.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAVENCIMIENTO"))
        TextBox20.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPRIMECHEQUE"))
        TextBox21.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHACONCILIACION"))
        ' The due date goes through CDate and back to text, which rewrites it in date form. A
        ' blank is skipped, but a non-date text makes CDate throw.
        If Trim(Me.TextBox16.Text) <> "" Then Me.TextBox16.Text = CDate(Me.TextBox16.Text)

        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))
        Label16.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        Label17.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        Label21.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCHEQUE"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))
        TextBox13.DataBindings.Add(New Binding("Text", DsMover, "Table.CODMONEDA"))
        CheckBox1.DataBindings.Add(New Binding("Tag", DsMover, "Table.ANULADO"))

        ' numMoneda keeps the currency number for the grid's converted-amount header. It is read
        ' while TextBox13 still holds the bound currency code.
        numMoneda = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox13.Text, EmpCodigo)

        ' ANULADO arrives in the Tag. Only a value of 1 ticks the box, and anything else clears
        ' it.
        If CheckBox1.Tag = 1 Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

        ' Unbinding leaves the values already shown as plain text. Later edits are therefore not
        ' written into DsMover, and the next load can bind again without clashes.
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()

        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox20.DataBindings.Clear()
        TextBox21.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()
        Label21.DataBindings.Clear()
        CheckBox1.DataBindings.Clear()

        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)

        ' The cheque report name, voucher code (univo) and decimals flag (decmal) are looked up
        ' only when IMPRIMECHEQUE is 1, so a debit that prints no cheque keeps an empty report
        ' name. ImprimirCheque passes univo to the printer lookup, PrintReport loads
        ' Nombre_Reporte plus ".rpt", and ImpCheque turns decmal 0 into a cheque without decimals.
        Nombre_Reporte = ""
        ' Val("1") gives 1. Empty or non-numeric text gives 0, which skips the cheque lookups.
        If Val(Me.TextBox20.Text) = 1 Then
            decmal = 0
            univo = 0
            ' The extra conditions ride on the company argument. The report is chosen by account,
            ' company, bank and cheque type, while the voucher code below is chosen by account,
            ' company and bank only.
            Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", TextBox5.Text, EmpCodigo & _
                                                "  and CODBANCO = " & TextBox14.Tag & "" & "  and CODTIPOCHEQUE = " & TextBox15.Tag & "")
            univo = sentFuncion.Descripcion_Tabla("CODCOMPROBANTE", "CHEQUERA", _
                                      "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & TextBox14.Tag & "")
            decmal = sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Me.TextBox13.Text, EmpCodigo)
        End If
    End Sub
    ''' <summary>
    ''' Loads the debit whose code is given as text, without using ds. TextBox1 is not bound here,
    ''' and numMoneda and CheckBox1 are not updated. The cheque lookups run while the fields are
    ''' still bound, before the bindings are removed.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)

        TextBox5.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()


        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox15.DataBindings.Clear()
        TextBox16.DataBindings.Clear()
        TextBox20.DataBindings.Clear()
        TextBox21.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()

        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()
        Label21.DataBindings.Clear()
        TextBox13.DataBindings.Clear()
        DsMover.Dispose()
        DsMover.Clear()
        ' Val gives 0 for a non-numeric parameter, and the lookup runs with that code.
        DsMover = sentDebitos.DsRecorrerDescripcion(Val(parametro_busqueda), EmpCodigo)

        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBOLETA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA"))

        If Me.TextBox4.Text.Trim.Length > 0 Then Me.TextBox4.Text = Global.Funcion.Cadenas.Truncar(Me.TextBox4.Text, 10)

        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))

        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPODEBITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPODEBITO"))
        Label15.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPODEBITO"))
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))
        TextBox8.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBRE"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.APELLIDO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.AUTORIZADO"))
        TextBox11.DataBindings.Add(New Binding("Text", DsMover, "Table.CIAUTORIZADO"))
        TextBox12.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBREBENE"))
        TextBox14.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox14.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox20.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPRIMECHEQUE"))
        TextBox21.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHACONCILIACION"))

        TextBox15.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCHEQUE"))
        TextBox15.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", TextBox15.Tag, EmpCodigo)
        TextBox16.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAVENCIMIENTO"))


        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))
        Label16.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        Label17.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))
        Label21.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCHEQUE"))
        TextBox13.DataBindings.Add(New Binding("Text", DsMover, "Table.CODMONEDA"))

        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        Nombre_Reporte = ""
        ' Same cheque lookups as in AsignarDataBinds. They read TextBox5, TextBox14.Tag,
        ' TextBox15.Tag and TextBox13 while these still show the bound record.
        If Val(Me.TextBox20.Text) = 1 Then
            decmal = 0
            univo = 0

            Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", TextBox5.Text, EmpCodigo & _
                                                "  and CODBANCO = " & TextBox14.Tag & "" & "  and CODTIPOCHEQUE = " & TextBox15.Tag & "")
            univo = sentFuncion.Descripcion_Tabla("CODCOMPROBANTE", "CHEQUERA", _
                                      "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & TextBox14.Tag & "")
            decmal = sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Me.TextBox13.Text, EmpCodigo)
        End If
        TextBox1.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()

        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox20.DataBindings.Clear()
        TextBox21.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()

    End Sub


    ''' <summary>
    ''' Up and Down move through the header fields: Up goes to the cheque type, Down to the date.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox15.Focus()
            Case Keys.Down
                TextBox4.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' While the save button reads "&amp;Grabar", every entry into the date field overwrites it
    ''' with today's date in short format.
    ''' </summary>
    Private Sub TextBox4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.GotFocus
        If Me.cmdGrabar.Text = "&Grabar" Then
            Me.TextBox4.Text = Date.Today.ToShortDateString
        End If
    End Sub

    ''' <summary>
    ''' Opens the debit listing in its own report window.
    ''' </summary>
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Call InformeDebitos()
    End Sub
    ''' <summary>
    ''' Fetches the exchange rates for the debit's currency (TextBox13) and date (TextBox4) and
    ''' keeps each of the four rates in a radio button's Tag. While saving is enabled, it copies the
    ''' selling rates into TxtMoneda2 and TxtMoneda3.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim ds_cotizacion As New DataSet

            ' The date is passed as typed. A bad date or any error here jumps to the empty Catch,
            ' and the Finally check still runs.
            ds_cotizacion = sentFuncion.Moneda_Cotizacion(EmpCodigo, Me.TextBox13.Text, TextBox4.Text) 'solo cargo las cotizaciones del dia
            TxtMoneda3.DataBindings.Clear()
            TxtMoneda2.DataBindings.Clear()
            rbcotizacion1compra.DataBindings.Clear()
            rbcotizacion1venta.DataBindings.Clear()
            rbcotizacion2compra.DataBindings.Clear()
            rbcotizacion2venta.DataBindings.Clear()
            ' Each Tag takes its column's value from the first row of the returned table.
            rbcotizacion1compra.DataBindings.Add(New Binding("Tag", ds_cotizacion, "Table.Cotizacion1Compra"))
            rbcotizacion1venta.DataBindings.Add(New Binding("Tag", ds_cotizacion, "Table.Cotizacion1Venta"))
            rbcotizacion2compra.DataBindings.Add(New Binding("Tag", ds_cotizacion, "Table.Cotizacion2Compra"))
            rbcotizacion2venta.DataBindings.Add(New Binding("Tag", ds_cotizacion, "Table.Cotizacion2Venta"))

            ' New and modify modes both select the selling rates. In modify mode this replaces the
            ' stored rates with the ones for the date. Checking rbcotizacion1venta also fires its
            ' CheckedChanged handler, which writes the same rate to TxtMoneda2.
            If Me.cmdGrabar.Enabled And Me.cmdGrabar.Text = "&Grabar" Then
                rbcotizacion1venta.Checked = True
                TxtMoneda2.Text = rbcotizacion1venta.Tag
                rbcotizacion2venta.Checked = True
                TxtMoneda3.Text = rbcotizacion2venta.Tag
            End If
            If Me.cmdGrabar.Enabled And Me.cmdGrabar.Text = "&Grabar Mod." Then
                rbcotizacion1venta.Checked = True
                rbcotizacion2venta.Checked = True
                TxtMoneda2.Text = rbcotizacion1venta.Tag
                TxtMoneda3.Text = rbcotizacion2venta.Tag
            End If
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)

        Catch
        Finally
            ' Only in new mode: if any of the four tags compares equal to 0, the user is asked to
            ' enter rates and both rate boxes are set to 0. Or evaluates all four tests.
            If Me.cmdGrabar.Enabled And Me.cmdGrabar.Text = "&Grabar" Then

                If rbcotizacion1compra.Tag = 0 Or rbcotizacion2compra.Tag = 0 _
                Or rbcotizacion1venta.Tag = 0 Or rbcotizacion2venta.Tag = 0 Then
                    Mensaje("No existe una cotización cargada para la fecha " & TextBox4.Text & " , por favor ingrese una")
                    TxtMoneda3.Text = "0"
                    TxtMoneda2.Text = "0"
                    TxtMoneda3.TextoSQL(TxtMoneda3.Text)
                    TxtMoneda2.TextoSQL(TxtMoneda2.Text)
                End If
            End If

        End Try
    End Sub


    ''' <summary>
    ''' CheckedChanged fires on unchecking as well as checking, and Checked is not tested here, so a
    ''' button losing its check also copies its rate. A tag of 0 or a disabled save button leaves
    ''' TxtMoneda2 as it was.
    ''' </summary>
    Private Sub rbCotizacion1Compra_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbcotizacion1compra.CheckedChanged
        If Me.cmdGrabar.Enabled And rbcotizacion1compra.Tag <> 0 Then
            TxtMoneda2.Text = rbcotizacion1compra.Tag
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the buying handler. The first selling rate goes into TxtMoneda2.
    ''' </summary>
    Private Sub rbCotizacion1Venta_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbcotizacion1venta.CheckedChanged
        If Me.cmdGrabar.Enabled And rbcotizacion1venta.Tag <> 0 Then
            TxtMoneda2.Text = rbcotizacion1venta.Tag
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the second rate. Its buying value goes into TxtMoneda3.
    ''' </summary>
    Private Sub rbCotizacion2Compra_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbcotizacion2compra.CheckedChanged
        If Me.cmdGrabar.Enabled And rbcotizacion2compra.Tag <> 0 Then
            TxtMoneda3.Text = rbcotizacion2compra.Tag
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        End If
    End Sub


End Class
