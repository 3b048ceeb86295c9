' Part of a Windows Forms screen that records bank debits, each with a header (bank, account,
' movement type, slip or cheque number, date, amounts, exchange rates) and a grid of payment-order
' lines held in detordenpago. The toolbar buttons route to Nuevo, Modificar, Grabar, Cancelar,
' Eliminar, Buscar and the four navigation methods, which move the binding position and then
' reload the header and detail. A click on the grid copies one line into the edit fields and sets
' Linea and EstadoDetalle; MakeDataset then either overwrites that line or appends a new one,
' converting the amount into the other currency on the way. The caption of cmdGrabar serves as the
' mode flag: "&Grabar" means insert and "&Grabar Mod." means update. Grabar, Cancelar and
' validaciones each branch on it.
Partial Public Class debitos
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Writes the edited line back into detordenpago, filling IMPORTE from IMPORTEPAGO through an
    ''' exchange rate. EstadoDetalle = 2 means "overwrite row Linea"; any other value means "append
    ''' a row".
    ''' </summary>
    Private Sub MakeDataset()

        'Carga de Datos
        Dim MonedaCotizaEn As String
        Dim Cotiza As Decimal

        ' The conversion runs only while the save button is enabled; otherwise only the amount gap
        ' below is filled.
        If Me.cmdGrabar.Enabled Then

            MonedaCotizaEn = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Val(TextBox13.Text), Bancos.Principal.EmpCodigo)
            Dim MonInt As Long
            ' MonInt is the currency code of payment order TextBox19, compared below with the
            ' currency code typed in TextBox13.
            MonInt = sentFuncion.Validar_Tabla("CODMONEDA", "ORDENPAGO", "NROORDEN", Val(TextBox19.Text), Bancos.Principal.EmpCodigo)

            Dim LMonedaPacto As String

            LMonedaPacto = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", MonInt, Bancos.Principal.EmpCodigo)
            ' Puts the order date into TextBox16 as dd/mm/yyyy (SQL Server style 103); Grabar
            ' later compares it with the debit date.
            TextBox16.Text = sentFuncion.ExecuteScalar("SELECT CONVERT(VARCHAR,FECORDEN ,(103)) AS FECHA  FROM ORDENPAGO WHERE NROORDEN = " & Val(TextBox19.Text) & " ")

            ' Equal currency codes need no conversion, so IMPORTE receives the same text as
            ' IMPORTEPAGO.
            If Val(TextBox13.Text) <> MonInt Then
                Dim Cotizacion As String
                ' Multiplies when the entered currency is "GS" and the order's currency differs,
                ' and divides otherwise, rounding to candecimales. For example, an amount of 100
                ' with TxtMoneda3 = 7000 gives 700000; an amount of 700000 with TxtMoneda2 = 7000
                ' gives 100.
                If MonedaCotizaEn.Trim = "GS" And LMonedaPacto.Trim <> MonedaCotizaEn.Trim Then
                    Cotizacion = Me.TxtMoneda4.Text
                    Cotiza = System.Math.Round(CDec(Cotizacion) * CDec(Me.TxtMoneda3.Text), Me.candecimales)
                    Me.TxtMoneda8.TextoSQL(Cotiza)
                Else
                    Cotizacion = Me.TxtMoneda4.Text
                    ' The Decimal division throws if TxtMoneda2 is zero, and CDec throws on
                    ' non-numeric text; MakeDataset has no handler, so the exception reaches its
                    ' caller.
                    Cotiza = System.Math.Round(CDec(Cotizacion) / CDec(Me.TxtMoneda2.Text), Me.candecimales)
                    Me.TxtMoneda8.TextoSQL(Cotiza)

                End If

            Else
                Me.TxtMoneda8.Text = Me.TxtMoneda4.Text
            End If

        Else
            ' With saving disabled, an amount of "0" is taken from the converted field, so the
            ' line is not stored with a zero IMPORTEPAGO.
            If Me.TxtMoneda4.Text = "0" Then
                Me.TxtMoneda4.Text = Me.TxtMoneda8.Text
            End If
        End If
        If EstadoDetalle = 2 Then
            ' Linea is 1-based (MouseUp stores Row + 1), hence Linea - 1 as the row index.
            Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("NumProveedor") = Me.TextBox17.Text.Trim
            Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("DESPROVEEDOR") = Me.TextBox18.Text.Trim
            Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("NRORDEN") = Me.TextBox19.Text.Trim
            Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("NUMMONEDA") = Me.TextBox22.Text.Trim
            Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("IMPORTEPAGO") = Me.TxtMoneda4.Text
            Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("IMPORTE") = Me.TxtMoneda8.Text
            ' CODPROVEEDOR is looked up from the provider number, with quotes doubled because the
            ' value becomes part of a SQL literal.
            Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("CODPROVEEDOR") = sentFuncion.Validar_Tabla("CODPROVEEDOR", "PROVEEDOR", "NUMPROVEEDOR", Me.TextBox17.Text.Replace("'", "''"), Bancos.Principal.EmpCodigo)
            ' Resetting both values makes the next call append instead of overwriting the same row
            ' again.
            Linea = 0
            EstadoDetalle = 0
        Else
            ' i is one more than the row count before the add, so Rows(i - 1) is the row just
            ' added. With 3 rows, i = 4 and the new row sits at index 3.
            i = Me.detordenpago.Rows.Count + 1
            newRow1 = Me.detordenpago.NewRow


            ' Add the new row to the DataTable.
            Me.detordenpago.Rows.Add(newRow1)

            Me.detordenpago.Rows(i - 1)("NumProveedor") = Me.TextBox17.Text.Trim
            Me.detordenpago.Rows(i - 1)("DESPROVEEDOR") = Me.TextBox18.Text.Trim
            Me.detordenpago.Rows(i - 1)("NRORDEN") = Me.TextBox19.Text.Trim
            Me.detordenpago.Rows(i - 1)("NUMMONEDA") = Me.TextBox22.Text.Trim
            Me.detordenpago.Rows(i - 1)("IMPORTEPAGO") = Me.TxtMoneda4.Text
            Me.detordenpago.Rows(i - 1)("IMPORTE") = Me.TxtMoneda8.Text
            Me.detordenpago.Rows(i - 1)("CODPROVEEDOR") = sentFuncion.Validar_Tabla("CODPROVEEDOR", "PROVEEDOR", "NUMPROVEEDOR", Me.TextBox17.Text.Replace("'", "''"), Bancos.Principal.EmpCodigo)


        End If
    End Sub
    ''' <summary>
    ''' Defines the grid's columns. Their order (provider, description, order number, currency,
    ''' amount, converted amount) is the order DataGrid1_MouseUp relies on when it reads cells 0 to
    ''' 5.
    ''' </summary>
    Private Sub MakeDataStyle()

        Dim myStyle As New DataGridTableStyle
        ' A table style applies only to a DataTable whose name matches this MappingName.
        myStyle.MappingName = "detOrdenPago"
        myStyle.AlternatingBackColor = System.Drawing.Color.LightGray
        myStyle.SelectionBackColor = System.Drawing.Color.PaleTurquoise

        Dim col As New DataGridTextBoxColumn
        col = New DataGridTextBoxColumn
        col.MappingName = "NumProveedor"
        col.HeaderText = "Provee"
        col.Width = 80
        myStyle.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "desProveedor"
        col.HeaderText = "Descrip"
        col.Width = 184
        myStyle.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "Nrorden"
        col.HeaderText = "No O Pago"
        col.Width = 96
        myStyle.GridColumnStyles.Add(col)


        col = New DataGridTextBoxColumn
        col.MappingName = "NUMMONEDA"
        col.HeaderText = "Moneda"
        col.Width = 55
        myStyle.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "IMPORTEPAGO"
        col.HeaderText = "Importe"
        col.Width = 100
        myStyle.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "IMPORTE"
        ' The header captures numMoneda when this method runs, so later changes to that value do
        ' not reach the header until the style is rebuilt.
        col.HeaderText = "Importe en " & numMoneda
        col.Width = 100
        myStyle.GridColumnStyles.Add(col)

        ' This assignment replaces the PaleTurquoise set above, so selected rows show PaleGreen.
        myStyle.SelectionBackColor = System.Drawing.Color.PaleGreen
        ' The grid is read-only, so lines can be changed only through the edit fields and
        ' MakeDataset.
        Me.DataGrid1.ReadOnly = True

        Me.DataGrid1.TableStyles.Clear()
        Me.DataGrid1.TableStyles.Add(myStyle)

    End Sub
    Private Sub DataGrid1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseMove

        Dim myGrid As DataGrid
        Dim myHitInfo As DataGrid.HitTestInfo
        myGrid = CType(sender, DataGrid)

        ' Get the HitTest info.
        myHitInfo = myGrid.HitTest(e.X, e.Y)

        If myHitInfo.Type = DataGrid.HitTestType.ColumnResize Then

        End If
    End Sub
    ''' <summary>
    ''' Loads the clicked grid row into the edit fields and marks it for overwriting, so the next
    ''' MakeDataset call replaces that row instead of adding one.
    ''' </summary>
    Private Sub DataGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid1.MouseUp
        Try
        Dim myGrid As DataGrid
        Dim myHitInfo As DataGrid.HitTestInfo

        myGrid = CType(sender, DataGrid)

        ' Get the HitTest info.
            myHitInfo = myGrid.HitTest(e.X, e.Y)
            ' A click off the rows (blank area or header) leaves the line being edited as it was.
            If myHitInfo.Row < 0 Then Exit Sub
            ' Stored 1-based; MakeDataset and CargarLinea subtract one.
            Linea = myHitInfo.Row + 1
            EstadoDetalle = 2

            ' Cell columns 0 to 5 follow the column order built in MakeDataStyle; reordering those
            ' columns would put values in the wrong boxes. The empty Catch discards any read
            ' error, so a failure can leave the fields partly filled.
            Me.TextBox17.Text = DataGrid1.Item(myHitInfo.Row, 0)
            Me.TextBox18.Text = DataGrid1.Item(myHitInfo.Row, 1)
            Me.TextBox19.Text = DataGrid1.Item(myHitInfo.Row, 2)
            Me.TextBox22.Text = DataGrid1.Item(myHitInfo.Row, 3)

            Me.TxtMoneda4.Text = DataGrid1.Item(myHitInfo.Row, 4)
            Me.TxtMoneda8.Text = DataGrid1.Item(myHitInfo.Row, 5)

            DataGrid1.Select(myHitInfo.Row)

            Me.TextBox17.Focus()

        Catch
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Refills the edit fields from row Linea of detordenpago and switches to overwrite mode; Linea
    ''' must already be at least 1. Only provider, description, order number and IMPORTEPAGO are
    ''' reloaded; the currency and converted-amount fields keep their previous text.
    ''' </summary>
    Private Sub CargarLinea()
        Me.TextBox17.Text = Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("Numproveedor")
        Me.TextBox18.Text = Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("desProveedor")
        Me.TextBox19.Text = Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("Nrorden")

        Me.TxtMoneda4.Text = Me.detordenpago.Rows(Convert.ToInt32(Linea - 1))("IMPORTEPAGO")
        Me.TextBox17.Focus()
        EstadoDetalle = 2

    End Sub
    ''' <summary>
    ''' Sets captions, access-key button texts and tooltips. It also gives TxtMoneda1 to TxtMoneda5
    ''' the company-wide number of amount decimals.
    ''' </summary>
    Public Sub texto()
        Label1.Text = "Nº de Cuenta"
        Label2.Text = "Tipo de Movimiento"
        Label3.Text = "NºBoleta/Cheque"
        Label4.Text = "Fecha"
        Label5.Text = "Importe"
        Label6.Text = "Nº de Cédula"
        Label8.Text = "Nombre"
        Label9.Text = "Apellido"
        Label10.Text = "Autorizado"
        Label11.Text = "C.I Autorizado"
        Label12.Text = "Nombre Beneficiario"
        Label13.Text = "Cotización1"
        Label14.Text = "Cotización2"
        Label18.Text = "Banco"
        Label20.Text = "Tipo de Cheque"
        Label22.Text = "Fecha de Vencimiento"
        CheckBox1.Text = "Anulado"
        CheckBox1.Enabled = False


        cmdNuevo.Text = "&Nuevo"
        cmdModificar.Text = "&Modificar"
        cmdGrabar.Text = "&Grabar"
        cmdCancelar.Text = "&Cancelar"
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"

        Tool.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool.SetToolTip(cmdModificar, "Modifica un registro")
        Tool.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool.SetToolTip(cmdBuscar, "Busca registros")
        TxtMoneda1.TxtMonedaDecimales = Bancos.Principal.CANDECIMALESIMPORTE
        TxtMoneda2.TxtMonedaDecimales = Bancos.Principal.CANDECIMALESIMPORTE
        TxtMoneda3.TxtMonedaDecimales = Bancos.Principal.CANDECIMALESIMPORTE
        TxtMoneda4.TxtMonedaDecimales = Bancos.Principal.CANDECIMALESIMPORTE
        TxtMoneda5.TxtMonedaDecimales = Bancos.Principal.CANDECIMALESIMPORTE

    End Sub
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        ' Editing needs a loaded record, which is recognised by a non-empty TextBox1.
        If Me.TextBox1.Text.Trim = "" Then Exit Sub
        Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        ' Nothing is saved unless every check in validaciones passes.
        If Not validaciones() Then Exit Sub
        Grabar()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub

    ''' <summary>
    ''' Procedimiento que prepara el formulario la operación nuevo Registro
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Nuevo()

        Try
            ' Clears the header and detail, rebuilds the line table and its grid style, and then
            ' binds the grid, in that order, before placing focus on the bank field.
            DeshabilitarBotones()
            Limpiar()
            limpiarDetalle()
            MakeTable()
            MakeDataStyle()
            myDataSet = New Data.DataSet("detOrdenPago")

            Me.DataGrid1.DataSource = myDataSet.tables("detOrdenPago")

            Me.TxtFocus.Text = "agregarNuevoDetalle()"

            DeshabilitarBotones()
            Me.TextBox14.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Procedimiento que realiza las modificaciones del Registro
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Modificar()
        ' A conciliated movement (TextBox21 not empty) cannot be edited at all.
        Try
            If Me.TextBox21.Text.Trim.Length > 0 Then
                Mensaje("Movimiento ya fue Conciliado")
                Exit Sub
            End If
            ' A debit that has already reached the accounting entries only triggers a warning;
            ' editing continues.
            If sentFuncion.Validar_Tabla("CODDEBITO", "MOVIASIENTOMOVI", "CODDEBITO", Me.TextBox1.Text.Replace("'", "''"), Bancos.Principal.EmpCodigo) <> 0 Then Mensaje("Nro. de Boleta ya paso a Contabilidad!!")

            ' Bank, account, number, date, amount and both rates become read-only, so an update
            ' can change only the other fields and the detail.
            TextBox3.ReadOnly = True
            TextBox4.ReadOnly = True
            TxtMoneda1.ReadOnly = True
            TxtMoneda2.ReadOnly = True
            TxtMoneda3.ReadOnly = True
            TextBox14.ReadOnly = True
            TextBox5.ReadOnly = True
            DeshabilitarBotones()
            ' Switching the caption puts Grabar, Cancelar and validaciones into update mode.
            cmdGrabar.Text = "&Grabar Mod."
            Me.TextBox14.Focus()
        Catch
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Procedimiento que guarda los valores en la tabla
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Grabar()


        ' GrabaFecha is computed before the date check below, from the texts as typed.
        Dim GrabaFecha As Integer = 0
        ' GrabaFecha is 1 when the payment order date is later than the debit date, and 0
        ' otherwise, also when either text is not a date.
        If IsDate(TextBox16.Text) AndAlso IsDate(TextBox4.Text) AndAlso CDate(TextBox16.Text) > CDate(TextBox4.Text) Then
            GrabaFecha = 1
        Else
            GrabaFecha = 0
        End If

        If IsDate(Me.TextBox4.Text) Then
            ' Rewrites the date text in the normalised form produced by CDate.
            Me.TextBox4.Text = CDate(Me.TextBox4.Text)
        Else
            Mensaje("La fecha introducida está mal escrita")
            Me.TextBox4.Focus()
            Exit Sub
        End If

        ' The caption decides between insert and update.
        If Me.cmdGrabar.Text = "&Grabar" Then
            ' Inserts the header and the detordenpago lines. The last argument is the
            ' IMPRIMECHEQUE value of the selected movement type, converted with Val, so a missing
            ' value becomes 0.
            If sentDebitos.Insertar(Me.TextBox14.Tag, Me.TextBox5.Text, Me.TextBox3.Text, Me.TextBox2.Tag, Me.TextBox4.Text, TxtMoneda1.TxtMonedaBase, Me.TextBox7.Text, Me.TextBox8.Text, Me.TextBox9.Text, Me.TextBox10.Text, Me.TextBox11.Text, Me.TextBox12.Text, TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, Bancos.Principal.UsuCodigo, Bancos.Principal.EmpCodigo, Me.TextBox15.Tag, Me.TextBox16.Text, GrabaFecha, Me.detordenpago, Me.TextBox13.Text, Principal.SucCodigo, Val(sentFuncion.Descripcion_Tabla("IMPRIMECHEQUE", "TIPODEBITO", "CODTIPODEBITO", Me.TextBox2.Tag, Bancos.Principal.EmpCodigo))) Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                ' On failure the form stays in edit mode with its buttons still disabled, so the
                ' user can correct the data and retry.
                Exit Sub
            End If
        Else
            ' Update call; unlike Insertar, it takes the record key TextBox1 and passes the detail
            ' table last.
            If sentDebitos.Modificar(Me.TextBox14.Tag, Me.TextBox1.Text, Me.TextBox5.Text, Me.TextBox3.Text, Me.TextBox2.Tag, Me.TextBox4.Text, TxtMoneda1.TxtMonedaBase, Me.TextBox7.Text, Me.TextBox8.Text, Me.TextBox9.Text, Me.TextBox10.Text, Me.TextBox11.Text, Me.TextBox12.Text, TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, Bancos.Principal.UsuCodigo, Bancos.Principal.EmpCodigo, Me.TextBox15.Tag, Me.TextBox16.Text, GrabaFecha, Me.TextBox13.Text, Principal.SucCodigo, Me.detordenpago) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        TextBox1.ReadOnly = False
        HabilitarBotones()
        CargarDatos = True
        ' After an update only the caption is restored and the record stays on screen. After an
        ' insert the form is cleared and reloaded, and it moves to the last record.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            limpiarDetalle()
            VerificarDatos()
            Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)
            CargarDetalle()
        End If
        cmdNuevo.Focus()
    End Sub

    ''' <summary>
    ''' Procedimiento que cancela la operación nuevo Registro o la edición Registro
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Cancelar()
        ' Unlocks every field that Modificar made read-only, plus TextBox1, which Grabar also
        ' unlocks.
        TextBox3.ReadOnly = False
        TextBox4.ReadOnly = False
        TxtMoneda1.ReadOnly = False
        TxtMoneda2.ReadOnly = False
        TxtMoneda3.ReadOnly = False
        TextBox14.ReadOnly = False
        TextBox5.ReadOnly = False
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' Cancelling an update keeps the displayed values and only leaves update mode; cancelling
        ' an insert clears the form and reloads the data.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    ''' <summary>
    ''' Procedimiento que elimina el registro 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Eliminar()
        ' A zero or empty key means no record is loaded, so there is nothing to delete.
        If Val(Me.TextBox1.Text) = 0 Then
            Exit Sub
        End If
        If Me.TextBox21.Text.Trim.Length > 0 Then
            Mensaje("Movimiento ya fue Conciliado")
            Exit Sub
        End If
        ' The last argument adds a bank condition after the company code, so the cheque is blocked
        ' only if it was issued from this same bank.
        If sentFuncion.Validar_Tabla("NUMEROCHEQUE", "CHEQUEEMITIDO", "NUMEROCHEQUE", Me.TextBox3.Text.Replace("'", "''"), Bancos.Principal.EmpCodigo & "  and CODBANCO = " & Val(Me.TextBox14.Tag) & "") <> 0 Then
            Mensaje("Este Cheque fue utilizado para pagar a Proveedor, No se puede Eliminar")
            Exit Sub
        End If
        Dim frm As New Bancos.frmMensaje
        frm.lblMensaje.Text = "Esta seguro de eliminar el Nro de Boleta/Cheque &" & Me.TextBox3.Text & "?"

        frm.ShowDialog()

        ' Deletion runs only when the confirmation dialog returns Yes; any other result leaves the
        ' record untouched.
        If frm.DialogResult = Windows.Forms.DialogResult.Yes Then
            If sentDebitos.Eliminar(Val(Me.TextBox1.Text), Val(Me.TextBox15.Tag), TxtMoneda2.Text, TxtMoneda3.Text, TxtMoneda1.Text, Bancos.Principal.SucCodigo, Me.TextBox3.Text, Val(Me.TextBox2.Tag), RTrim(Me.TextBox12.Text), Val(Me.Label17.Tag), RTrim(Me.TextBox4.Text), RTrim(Me.TextBox16.Text), detordenpago, RTrim(Me.TextBox5.Text), Val(Me.TextBox14.Tag), Bancos.Principal.UsuCodigo, Bancos.Principal.EmpCodigo) Then
                Limpiar()
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado")
                Exit Sub
            Else
                Mensaje("Registro no fue Eliminado")
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Procedimiento que mueve el puntero del origen de datos al primer Registro
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Primero()
        ' Each move resets EstadoDetalle so that a line selected on the previous record cannot be
        ' overwritten in the next record's detail.
        EstadoDetalle = 0
        VerificarDatos()

        Me.BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
        CargarDetalle()
    End Sub

    ''' <summary>
    ''' Procedimiento que mueve el puntero del origen de datos al Registro anterior
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Anterior()
        EstadoDetalle = 0
        VerificarDatos()
        ' The binding manager clamps Position, so Anterior on the first record and Siguiente on
        ' the last leave the position unchanged.
        Me.BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
        CargarDetalle()
    End Sub

    ''' <summary>
    ''' Procedimiento que mueve el puntero del origen de datos al siguiente Registro
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Siguiente()
        EstadoDetalle = 0
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
        CargarDetalle()
    End Sub

    ''' <summary>
    ''' Procedimiento que mueve el puntero del origen de datos al ultimo Registro
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Ultimo()
        EstadoDetalle = 0
        VerificarDatos()

        ' Count - 1 is the index of the last record.
        Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
        CargarDetalle()
    End Sub

    ''' <summary>
    ''' Función que valida cada elemento del formulario de manera que cumplan 
    ''' con las expectativas requeridas para el ingreso de datos
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function validaciones() As Boolean

        If Me.TextBox14.Text.Trim = "" Then
            Mensaje("Ingrese un Banco")
            TextBox14.Focus()
            Return False
        End If
        If Me.TextBox5.Text.Trim = "" Then
            Mensaje("Ingrese un numero de cuenta")
            TextBox5.Focus()
            Return False
        End If
        If Me.TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese un TipoDebito")
            TextBox2.Focus()
            Return False
        End If

        If Me.TextBox3.Text.Trim = "" Then
            Mensaje("Ingrese un número de Boleta")
            TextBox3.Focus()
            Return False
        End If

        If Me.TextBox4.Text.Trim = "" Then
            Mensaje("Ingrese una Fecha")
            TextBox4.Focus()
            Return False
        End If

        If TxtMoneda1.Text.Trim = "" Then
            Mensaje("Ingrese un importe")
            TxtMoneda1.Focus()
            Return False
        End If
        If TxtMoneda2.Text.Trim = "" Then
            Mensaje("Ingrese una Cotización1")
            TxtMoneda2.Focus()
            Return False
        End If
        If TxtMoneda3.Text.Trim = "" Then
            Mensaje("Ingrese una Cotización2")
            TxtMoneda3.Focus()
            Return False
        End If

        ' Rejects a slip number already recorded for the same bank and account, but only in insert
        ' mode. Because And does not short-circuit, the lookup still runs in update mode and its
        ' result is then ignored.
        If sentFuncion.Validar_Tabla("CODDEBITO", "DEBITOS", "NUMBOLETA", Me.TextBox3.Text.Replace("'", "''"), Bancos.Principal.EmpCodigo & "  and CODBANCO = " & Val(Me.TextBox14.Tag) & "" & "  and NUMCUENTA = '" & Me.TextBox5.Text.Replace("'", "''") & "'") <> 0 And cmdGrabar.Text <> "&Grabar Mod." Then
            Mensaje("Ya Comprobante ya Existe..")
            TextBox5.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens the search over DEBITOS by account and slip number, with the date as an extra column.
    ''' </summary>
    Public Sub Buscar()
        MdBuscador.Buscar_Tabla("DEBITOS", "NUMCUENTA", "CODDEBITO", "CONVERT(VARCHAR(25),NUMBOLETA)", "Buscar Débito", "", "", "", "CONVERT(VARCHAR(10),FECHA,103)", "Fecha", "", "", "", "", "", "", "")

        ' A key of 0 means no row was chosen, so the current record is kept.
        If MdBuscador.Campo_clave_tablas = 0 Then Exit Sub

        Me.TextBox1.Text = MdBuscador.Campo_clave_tablas

        ' Binds the header to the chosen key and then loads its detail lines.
        AsignarDataBindsBuscar(MdBuscador.Campo_clave_tablas)

        CargarDetalle()
    End Sub

End Class
