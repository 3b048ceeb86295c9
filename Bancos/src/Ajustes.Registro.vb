' Records product adjustment vouchers: a header with branch, voucher type, number, date, currency,
' two exchange rates, concept and adjustment type, plus detail lines of product, quantity, last
' cost and line total. Toolbar buttons call Nuevo, Modificar, Grabar, Cancelar and Eliminar, and
' the caption of cmdGrabar doubles as the save mode that Grabar reads. Primero, Anterior,
' Siguiente and Ultimo move a BindingContext position over dsRecorrer, then rebind the header
' through AsignarDataBinds and reload the lines through CargarDetalle. The CargarDatos flag makes
' the next navigation reload dsRecorrer, and txtFocus.Text holds a command word ("linea" or
' "agregarNuevoDetalle()") set just before focus moves to txtFocus. Pressing '*' in the type,
' currency or product box opens a search dialog, and Enter and the arrow keys walk the detail
' fields in a fixed cycle.
Imports Funcion.Funcion
Partial Public Class Ajustes
    Inherits System.Windows.Forms.Form
    '___________________FUNCIONES DE LOS BOTONES DE LA BARRA HERRAMIENTAS___________________/
    Private Sub Nuevo()
        ' Validar_Tabla is called with the column NUMSUCURSAL, the table SUCURSAL, the key column
        ' CODSUCURSAL and the current SucCodigo; the Tag keeps the code itself, so saving does not
        ' depend on the displayed text.
        TextBox2.Text = sentFuncion.Validar_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", SucCodigo, EmpCodigo)
        TextBox2.Tag = SucCodigo
        Label1.Text = SucDescripcion
        ConceptoPredeterminado()
        ' The date is filled only when the box is empty, so a date already entered for a previous
        ' voucher is kept.
        If TextBox5.Text = "" Then
            TextBox5.Text = funFecha()
        End If
        limpiarDetalle()
        TextBox3.Focus()
        ' The detail table and grid style are rebuilt and the grid is rebound from myDataSet, so
        ' no lines from the voucher shown before stay in view.
        MakeTable()
        MakeDataStyle()
        myDataSet = New DataSet("detAjustes")
        Me.dgDetalle.DataSource = myDataSet.Tables("detAjustes")
        MonedaPredeterminada()
        ' Same command word the Nuevo2 toolbar click writes before it moves focus to txtFocus.
        txtFocus.Text = "agregarNuevoDetalle()"
        TextBox3.Text = ""
        TextBox4.Text = ""
        TxtMoneda12.Text = ""
        Label20.Text = ""
        DeshabilitarBotones()
        ' Grabar inserts only while the caption is exactly "&Grabar" and modifies only while it is
        ' "&GrabarMod.", so this text must match those literals, hotkey ampersand included.
        cmdGrabar.Text = "&Grabar"
    End Sub

    ''' <summary>
    ''' Only a Yes answer switches the form into modify mode; the dialog is disposed whichever
    ''' button was pressed.
    ''' </summary>
    Private Sub Modificar()
        Dim frm As New frmMensaje
        frm.lblMensaje.Text = "Desea modificar el Comprobante"
        frm.ShowDialog()
        If frm.DialogResult = System.Windows.Forms.DialogResult.Yes Then
            DeshabilitarBotones()
            cmdGrabar.Text = "&GrabarMod."
            TextBox1.Focus()
        End If
        frm.Dispose()
    End Sub

    Private Sub Grabar()
        ' Checks run in order: concept, currency, both rates, detail lines, adjustment type. The
        ' first failure shows a message, focuses its field and saves nothing. A Tag that was never
        ' set is Nothing, which VB compares equal to 0, so it fails the same way.
        If TextBox7.Tag = 0 Then
            Mensaje("Debe cargar un concepto")
            TextBox7.Focus()
            Exit Sub
        End If
        If TextBox6.Tag = 0 Then
            Mensaje("No ha seleccionado una moneda para este Comprobante")
            TextBox6.Focus()
            Exit Sub
        End If
        If TxtMoneda1.Text = "" Then
            Mensaje("No ha cargado una Cotización1")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If TxtMoneda2.Text = "" Then
            Mensaje("No ha cargado una Cotización2")
            TxtMoneda2.Focus()
            Exit Sub
        End If

        ' Only the last row is examined: with 3 rows whose last CodProducto is 0, the voucher is
        ' rejected even if the earlier rows hold products.
        Dim vl As Integer = detAjustes.Rows.Count
        If vl = 0 OrElse detAjustes.Rows(vl - 1)("CodProducto") = 0 Then
            Mensaje("El comprobante número " & Me.TextBox4.Text & " no contiene lineas de Detalle ")
            Exit Sub
        End If
        ' The nested tests reject the save only when neither radio button is checked.
        If RadioButton1.Checked = False Then
            If RadioButton2.Checked = False Then
                Mensaje("Seleccione al tipo de ajuste")
                RadioButton1.Focus()
                Exit Sub
            End If
        End If

        ' TextoSQL is applied to each amount box before saving; the insert and modify calls then
        ' pass TxtMonedaBase of boxes 1, 2 and 12 rather than their Text.
        Me.TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        Me.TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        Me.TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        Me.TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        Me.TxtMoneda6.TextoSQL(TxtMoneda6.Text)
        Me.TxtMoneda12.TextoSQL(TxtMoneda12.Text)
        'Grabamos cúando estamos agregando
        If cmdGrabar.Text = "&Grabar" Then
            ' The insert passes 1 as its first argument and detAjustes as its lines, and returns
            ' the new voucher code into TextBox1; a returned 0 means nothing was stored.
            TextBox1.Text = sentAjustes.insertar(1, TextBox6.Tag, UsuCodigo, EmpCodigo, SucCodigo, TextBox3.Tag, TextBox4.Text, TextBox5.Text, TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, TextBox7.Tag, TextBox13.Text, TxtMoneda12.TxtMonedaBase, detAjustes)
            If TextBox1.Text = 0 Then
                Mensaje("El registro no se ha grabado, vuelva a intentarlo")
            Else
                Mensaje("Registro grabado correctamente")
            End If
        End If
        'Grabamos cuando estamos modificando
        If cmdGrabar.Text = "&GrabarMod." Then
            ' The update is keyed by the code in TextBox1 and reports success as a Boolean.
            If Not sentAjustes.Modificar(TextBox1.Text, TextBox6.Tag, UsuCodigo, EmpCodigo, SucCodigo, TextBox3.Tag, TextBox4.Text, TextBox5.Text, TxtMoneda1.TxtMonedaBase, TxtMoneda2.TxtMonedaBase, TextBox7.Tag, TextBox13.Text, TxtMoneda12.TxtMonedaBase, detAjustes) Then
                Mensaje("El registro no se ha modificado, vuelva a intentarlo")
            Else
                Mensaje("Registro modificado correctamente")
            End If
            ' Clearing the caption means that neither save branch can run again until Nuevo or
            ' Modificar sets it.
            cmdGrabar.Text = ""
        End If
        'Habilitamos la botoneria y deshabilitamos los Text para modificar los datos
        HabilitarBotones()
    End Sub

    ''' <summary>
    ''' Cancelar empties the detail rows and all fields but leaves the cmdGrabar caption as it was.
    ''' </summary>
    Private Sub Cancelar()
        detAjustes.Clear()
        limpiarDetalle()
        limpiar()
        'Habilitamos la botoneria y deshabilitamos los Text para modificar los datos
        HabilitarBotones()
    End Sub

    Private Sub Eliminar()
        Dim frm As New frmMensaje
        frm.lblMensaje.Text = "Desea eliminar el Comprobante"
        frm.ShowDialog()
        If frm.DialogResult = System.Windows.Forms.DialogResult.Yes Then
            ' CLng raises an exception when TextBox1 is empty or not numeric. The branch, the
            ' detail table and the adjustment type are passed along with the code.
            If sentAjustes.eliminar(CLng(TextBox1.Text), SucCodigo, detAjustes, TextBox13.Text) Then
                Mensaje("Registro eliminado correctamente")
                ' Forces the next navigation to reload dsRecorrer, so the deleted voucher drops
                ' out of the record set.
                CargarDatos = True
                limpiar()
                limpiarDetalle()
                cmdNuevo.Select()
                MakeTable()
                MakeDataStyle()
                myDataSet = New DataSet("detAjustes")
                Me.dgDetalle.DataSource = myDataSet.Tables("detAjustes")
            Else
                Mensaje("El registro no se ha eliminado")
            End If
        End If
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Each navigation method follows the same order: reset EstadoDetalle, reload if flagged, move
    ''' the position, rebind the header and reload the lines. AsignarDataBinds must run after the
    ''' move because it reads the code of the new current row.
    ''' </summary>
    Public Sub Primero()
        EstadoDetalle = 0
        VerificarDatos()
        Me.BindingContext(dsRecorrer, "Table").Position = 0
        AsignarDataBinds(dsRecorrer)
        CargarDetalle()
    End Sub

    Public Sub Siguiente()
        EstadoDetalle = 0
        VerificarDatos()
        ' The CurrencyManager clamps Position to the existing rows, so Siguiente on the last
        ' record and Anterior on the first stay where they are.
        Me.BindingContext(dsRecorrer, "Table").Position += 1
        AsignarDataBinds(dsRecorrer)
        CargarDetalle()
    End Sub

    Public Sub Anterior()
        EstadoDetalle = 0
        VerificarDatos()
        Me.BindingContext(dsRecorrer, "Table").Position -= 1
        AsignarDataBinds(dsRecorrer)
        CargarDetalle()
    End Sub

    Public Sub Ultimo()
        EstadoDetalle = 0
        VerificarDatos()
        ' With 10 records, Count - 1 puts the position at 9, the last row.
        Me.BindingContext(dsRecorrer, "Table").Position = Me.BindingContext(dsRecorrer, "Table").Count - 1
        AsignarDataBinds(dsRecorrer)
        CargarDetalle()
    End Sub

    ''' <summary>
    ''' dsRecorrer is reloaded only when CargarDatos is set, and the flag is then cleared. The grid
    ''' points at dsRecorrer briefly, until CargarDetalle rebinds it to the detail table.
    ''' </summary>
    Public Sub VerificarDatos()
        If CargarDatos Then
            dsRecorrer.Clear()
            dsRecorrer = sentAjustes.DsRecorrerCodigo(EmpCodigo)
            dgDetalle.DataSource = dsRecorrer
            AsignarDataBinds(dsRecorrer)
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Each binding collection is cleared first because binding the same property of a control
    ''' twice raises an ArgumentException.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal dslocal As DataSet)
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox6.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox13.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda12.DataBindings.Clear()
        Label20.DataBindings.Clear()
        Label29.DataBindings.Clear()

        ' TextBox1 takes CODAJUSTE from the current row, and that text then keys
        ' DsRecorrerDescripcion. Val of an empty text gives 0. The other header boxes bind to this
        ' second dataset, which carries the descriptive columns.
        TextBox1.DataBindings.Add(New Binding("Text", dslocal, "Table.CODAJUSTE"))
        dsMoverAjustes.Dispose()
        dsMoverAjustes.Clear()
        dsMoverAjustes = sentAjustes.DsRecorrerDescripcion(Val(TextBox1.Text.Trim), EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.NUMSUCURSAL"))
        TextBox2.DataBindings.Add(New Binding("Tag", dsMoverAjustes, "Table.CODSUCURSAL"))
        TextBox3.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.NUMTIPOCOMPRO"))
        TextBox3.DataBindings.Add(New Binding("Tag", dsMoverAjustes, "Table.CODCOMPROBANTE"))
        Label20.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.DESCOMPROBANTE"))
        TextBox4.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.NUMAJUSTE"))
        TextBox5.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.FECHAAJUSTE"))
        ' The currency box binds only its Tag; its Text is not set from the record.
        TextBox6.DataBindings.Add(New Binding("Tag", dsMoverAjustes, "Table.CODMONEDA"))
        TextBox7.DataBindings.Add(New Binding("Tag", dsMoverAjustes, "Table.CODconcepto"))
        TextBox7.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.NUMconcepto"))
        Label29.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.DESconcepto"))
        TxtMoneda1.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.COTIZACION1"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.COTIZACION2"))
        TextBox13.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.TIPOAJUSTE"))
        TxtMoneda12.DataBindings.Add(New Binding("Text", dsMoverAjustes, "Table.TOTALCOSTOAJUSTE"))

        ' The bindings have already copied the current row's values into Text. Clearing them keeps
        ' those values but detaches the boxes, so the TextoSQL calls below act on plain text
        ' rather than on bound properties.
        Me.TxtMoneda1.DataBindings.Clear()
        Me.TxtMoneda2.DataBindings.Clear()
        Me.TxtMoneda12.DataBindings.Clear()

        Me.TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        Me.TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        Me.TxtMoneda12.TextoSQL(TxtMoneda12.Text)
    End Sub

    ''' <summary>
    ''' The detail reader is walked one row at a time. Each row is loaded into the entry fields,
    ''' MakeDataSet is called, and the fields are cleared for the next row. The Finally block closes
    ''' the reader and rebinds the grid even if a read fails.
    ''' </summary>
    Public Sub CargarDetalle()
        myDataSet = New DataSet
        MakeTable()
        limpiarDetalle()
        dr = sentAjustes.drDetalle(TextBox1.Text)
        Try
            While dr.Read
                TextBox9.Text = dr.Item("codigobarra")
                TextBox10.Text = dr.Item("desproducto")
                TxtMoneda3.Text = dr.Item("cantidadAJUSTE")
                TxtMoneda4.Text = dr.Item("costoultimo")
                TextBox10.Tag = dr.Item("codmoneda")

                ' TxtMoneda18 receives the same last cost, and boxes 19 to 21 are zeroed before
                ' CotizacionMonedaProducto runs for this line.
                TxtMoneda18.Text = dr.Item("costoultimo")
                TxtMoneda19.Text = 0
                TxtMoneda20.Text = 0
                TxtMoneda21.Text = 0

                ' Bindings are dropped so that the values assigned from the reader are not
                ' replaced by a data source.
                TxtMoneda3.DataBindings.Clear()
                TxtMoneda4.DataBindings.Clear()
                TxtMoneda6.DataBindings.Clear()

                Me.TxtMoneda3.TextoSQL(TxtMoneda3.Text)
                Me.TxtMoneda4.TextoSQL(TxtMoneda4.Text)
                ' Line total is cost times quantity: cost 12.5 and quantity 4 give 50. Val reads
                ' only a leading number with a period as the decimal separator, so these base
                ' values must use that form.
                TxtMoneda6.Text = Val(TxtMoneda4.TxtMonedaBase) * Val(TxtMoneda3.TxtMonedaBase)
                Me.TxtMoneda6.TextoSQL(TxtMoneda6.Text)
                CotizacionMonedaProducto()

                MakeDataSet()
                limpiarDetalle()
            End While
        Finally
            dr.Close()
            MakeDataStyle()
            dgDetalle.DataSource = myDataSet.Tables("detAjustes")
        End Try
        sentAjustes.drDetalle((TextBox1.Text)).Close()
    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub

    Private Sub cmdPrimero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub

    Private Sub Volcar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        ' Same command word that Enter in TxtMoneda6 writes before it focuses txtFocus.
        txtFocus.Text = "linea"
        txtFocus.Focus()
    End Sub

    Private Sub Zoom2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Zoom2.Click
    End Sub

    Private Sub Copiar2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Copiar2.Click
    End Sub

    '___________________DETALLE DE LAS FUNCIONES DE LOS BOTONES DE LA BARRA HERRAMIENTAS___________________/
    Private Sub EliminarDetalle()
        If Linea = 0 Then Exit Sub
        Dim frm As New frmMensaje
        frm.lblMensaje.Text = "Desea eliminar el detalle del comprobante"
        frm.ShowDialog()
        If frm.DialogResult = System.Windows.Forms.DialogResult.Yes Then
            Dim dsLocal As New DataSet
            Dim row As Integer
            row = Linea - 1
            detAjustes.Rows(row).Delete()
            For row = 0 To detAjustes.Rows.Count - 1
                detAjustes.Rows(row).Item("Lin") = row + 1
            Next
            MakeDataStyle()
            dgDetalle.DataSource = myDataSet.Tables("detAjustes")
            limpiarDetalle()
            EstadoDetalle = 0
            ' Totals are recomputed after the line is removed and the grid is rebound.
            MakeTotales()
        End If
        frm.Dispose()
    End Sub

    'Métodos para efectos gráficos en la ToolStripMenu
    Private Sub Nuevo1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Nuevo1.MouseMove
        ' Hovering swaps each toolbar item for its "2" twin, and leaving the twin swaps them back.
        ' The Click handlers are attached to the "2" items, which are visible only while hovered.
        Nuevo1.Visible = False
        Nuevo2.Visible = True
    End Sub

    Private Sub Nuevo2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nuevo2.MouseLeave
        Nuevo1.Visible = True
        Nuevo2.Visible = False
    End Sub

    Private Sub Zoom1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Zoom1.MouseMove
        Zoom1.Visible = False
        Zoom2.Visible = True
    End Sub

    Private Sub Zoom2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Zoom2.MouseLeave
        Zoom1.Visible = True
        Zoom2.Visible = False
    End Sub

    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    Private Sub TextBox9_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.GotFocus
        ' Each of the five detail fields calls MoverLinea with True when it gains focus and with
        ' False when it loses it.
        MoverLinea(sender, True)
    End Sub

    Private Sub TextBox10_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.GotFocus
        MoverLinea(sender, True)
    End Sub

    Private Sub txtmoneda3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.GotFocus
        MoverLinea(sender, True)
    End Sub

    Private Sub txtmoneda4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda4.GotFocus
        MoverLinea(sender, True)
    End Sub

    Private Sub txtmoneda6_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda6.GotFocus
        MoverLinea(sender, True)
    End Sub

    Private Sub TextBox9_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.LostFocus
        MoverLinea(sender, False)
    End Sub

    Private Sub TextBox10_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.LostFocus
        MoverLinea(sender, False)
    End Sub

    Private Sub txtmoneda3_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.LostFocus
        MoverLinea(sender, False)
    End Sub

    Private Sub txtmoneda4_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda4.LostFocus
        MoverLinea(sender, False)
    End Sub

    Private Sub txtmoneda6_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda6.LostFocus
        MoverLinea(sender, False)
    End Sub

    Private Sub Nuevo2_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nuevo2.Click
        txtFocus.Text = "agregarNuevoDetalle()"
        txtFocus.Focus()
    End Sub

    Private Sub Volcar2_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click
        txtFocus.Text = "linea"
        txtFocus.Focus()
    End Sub

    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarDetalle()
    End Sub

    '__________________________________funciones graduales de busqueda:

    Public Sub buscar_tabla(ByVal nombre_tabla As String, ByVal campo_para_busqueda As String, ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String)
        ' The table, code, number and description column names are stored in the shared CodigoBus,
        ' NumCodigoBus, DescripcionBus and NombretablaBus before the dialog opens. The only result
        ' is campo_clave_tablas, which is reset to 0 first, so a cancelled search leaves 0.
        Dim campo_seleccionado As String
        campo_seleccionado = campo_para_busqueda
        Dim frmBuscaProducto As New BuscarProducto
        Dim funcion As New Funcion.Funcion

        campo_clave_tablas = 0

        CodigoBus = nombre_campo_codigo
        NumCodigoBus = nombre_campo_numcodigo
        DescripcionBus = campo_seleccionado
        NombretablaBus = nombre_tabla

        frmBuscaProducto.Text = nombre_tabla
        frmBuscaProducto.ShowDialog()
        If frmBuscaProducto.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim ParamResultado As Parametros = frmBuscaProducto.ResultadoBusqueda
            campo_clave_tablas = ParamResultado.CodBuscar
        End If
        frmBuscaProducto.Dispose()

    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        ' Key 13 is Enter and 42 is '*'. Enter moves to the voucher number, and '*' opens a lookup
        ' on TIPOCOMPROBANTE and binds the box to the NUMCODIGO column fetched for the chosen
        ' code.
        Dim keyascii As Short = Asc(e.KeyChar)

        If keyascii = 13 Then TextBox4.Focus()

        If keyascii = 42 Then
            Dim ds0658 As New DataSet
            buscar_tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO")
            TextBox3.DataBindings.Clear()
            ds0658.Dispose()
            ds0658.Clear()
            ' After a cancelled search the fetch is made with code 0.
            ds0658 = sentFuncion.DsRecorrerTabla("NUMTIPOCOMPRO", "TIPOCOMPROBANTE", "CODCOMPROBANTE", Val(campo_clave_tablas), EmpCodigo)
            TextBox3.DataBindings.Add(New Binding("Text", ds0658, "Table.NUMCODIGO"))
            TextBox3.Text = TextBox3.Text.Trim()
            ' Marking the key handled keeps the '*' out of the box's text.
            e.Handled = True
        End If
        If keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyascii As Short = Asc(e.KeyChar)
        If keyascii = 13 Then TextBox5.Focus()
        If keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim keyascii As Short = Asc(e.KeyChar)
        If keyascii = 13 Then
            RadioButton1.Focus()
        End If
        If keyascii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Currency counterpart of the voucher-type lookup. Enter moves on to the first exchange rate.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyascii As Short = Asc(e.KeyChar)

        If keyascii = 42 Then
            Dim ds0668 As New DataSet
            buscar_tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA")
            TextBox6.DataBindings.Clear()
            ds0668.Dispose()
            ds0668.Clear()
            ds0668 = sentFuncion.DsRecorrerTabla("NUMMONEDA", "MONEDA", "CODMONEDA", Val(campo_clave_tablas), EmpCodigo)
            TextBox6.DataBindings.Add(New Binding("Text", ds0668, "Table.NUMCODIGO"))
            TextBox6.Text = TextBox6.Text.Trim()
            e.Handled = True
        End If

        If keyascii = 13 Then TxtMoneda1.Focus()

        If keyascii = 0 Then e.Handled = True

    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim keyascii As Short = Asc(e.KeyChar)

        If keyascii = 42 Then
            ' The product search opens only while cmdGrabar is enabled, but the '*' is swallowed
            ' either way.
            If cmdGrabar.Enabled = True Then
                Dim ds0667 As New DataSet
                buscar_tabla("PRODUCTOS", "DESPRODUCTO", "CODPRODUCTO", "CODIGOBARRA")
                TextBox9.DataBindings.Clear()
                ds0667.Dispose()
                ds0667.Clear()
                ds0667 = sentFuncion.DsRecorrerTabla("CODIGOBARRA", "PRODUCTOS", "CODPRODUCTO", Val(campo_clave_tablas), EmpCodigo)
                TextBox9.DataBindings.Add(New Binding("Text", ds0667, "Table.NUMCODIGO"))
                TextBox9.Text = TextBox9.Text.Trim()
                e.Handled = True
            End If
            e.Handled = True
        End If

        If keyascii = 13 Then TxtMoneda3.Focus()

        If keyascii = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' The arrow keys cycle TextBox9, TxtMoneda3, TxtMoneda4, TxtMoneda6 and back to TextBox9, with
    ''' Up reversing the order. Enter follows the same forward order.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda6.Focus()
            Case Keys.Down
                TxtMoneda3.Focus()
        End Select
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim keyascii As Short = Asc(e.KeyChar)

        If keyascii = 13 Then TxtMoneda3.Focus()

        If keyascii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' The description box sits outside the cycle: Up returns to the barcode box and Down goes to
    ''' the quantity box.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TxtMoneda3.Focus()
        End Select
    End Sub

    Private Sub txtmoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim keyascii As Short = Asc(e.KeyChar)
        If keyascii = 13 Then
            TxtMoneda4.Focus()
        End If
        If keyascii = 0 Then e.Handled = True
    End Sub

    Private Sub txtmoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TxtMoneda4.Focus()
        End Select
    End Sub

    Private Sub txtmoneda4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda4.KeyPress
        Dim keyascii As Short = Asc(e.KeyChar)

        If keyascii = 13 Then TxtMoneda6.Focus()

        If keyascii = 0 Then e.Handled = True

    End Sub

    Private Sub txtmoneda4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
            Case Keys.Down
                TxtMoneda6.Focus()
        End Select
    End Sub

    Private Sub txtmoneda6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda6.KeyPress

        Dim keyascii As Short = Asc(e.KeyChar)

        ' Enter on the last detail field hands over to txtFocus with the "linea" command word
        ' instead of moving to another field.
        If keyascii = 13 Then
            txtFocus.Text = "linea"
            txtFocus.Focus()
        End If

        If keyascii = 0 Then e.Handled = True

    End Sub

    Private Sub txtmoneda6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda4.Focus()
            ' Down from the line total wraps to the barcode box, closing the cycle.
            Case Keys.Down
                TextBox9.Focus()
        End Select
    End Sub
End Class
