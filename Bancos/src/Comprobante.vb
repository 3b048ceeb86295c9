''' <summary>
''' "Tipo Comprobante": the company's voucher types (TIPOCOMPROBANTE) through
''' SentComprobante.Comprobante, browsed one at a time as TipoCuenta browses its types: code,
''' description, the ledger account (as TipoDebito takes it) and the modules each type is used in.
''' </summary>
Public Class Comprobante
    Dim sentComprobante As New SentComprobante.Comprobante
    ''' <summary>
    ''' The search button, by the name this screen gives it (MDIBancos passes it for the Buscar
    ''' permission).
    ''' </summary>
    Friend ReadOnly Property cmdBuscarCodigo As Button
        Get
            Return cmdBuscar
        End Get
    End Property
    ''' <summary>
    ''' The module check boxes, in the order of the flag columns that SentComprobante writes and
    ''' reads.
    ''' </summary>
    Private Function Modulos() As CheckBox()
        Return New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8, CheckBox9, CheckBox10}
    End Function
    Private ReadOnly columnas() As String = {"COMPRAS", "VENTAS", "COBROS", "PAGOS", "INVENTARIO", "CONVENTAS", "CONCOMPRAS", "NCREDITO", "NDEBITO", "OTROS"}
    Private Function Bandera(ByVal casilla As CheckBox) As String
        If casilla.Checked Then Return "1" Else Return "0"
    End Function

    Protected Overrides Function Recorrer() As DataSet
        Return sentComprobante.DsRecorrerCodigo(EmpCodigo)
    End Function
    Protected Overrides Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        Label13.Text = ""
        TxtConta1.Reset = True
        TxtConta1.Mask = TxtConta1.Mask
        TxtConta1.Tag = 0
        For Each casilla As CheckBox In Modulos()
            casilla.Checked = False
        Next
        TextBox1.Visible = False
        TextBox2.TabIndex = 1
        TextBox3.TabIndex = 2
        TxtConta1.TabIndex = 3
    End Sub
    Protected Overrides Sub texto()
        MyBase.texto()
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Cuenta Contable"
        Label4.Text = "Módulos"
        TxtConta1.Mask = FORMATOCUENTA
    End Sub
    Protected Overrides Sub Buscar()
        Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            Me.TextBox1.Text = Campo_clave_tablas
            AsignarDataBindsBuscar(CLng(Campo_clave_tablas))
        End If
    End Sub

    ''' <summary>
    ''' SentComprobante.Modificar keeps NUMTIPOCOMPRO as it is, so the code is not edited.
    ''' </summary>
    Protected Overrides Function CajasRegistro() As TextBox()
        Return New TextBox() {TextBox1, TextBox2, TextBox3}
    End Function
    ''' <summary>
    ''' Each module goes as "1" or "0", the ledger account as its CODPLANCUENTA (TxtConta1.Tag, 0
    ''' for none) with its description for the audit.
    ''' </summary>
    Protected Overrides Function InsertarRegistro() As Boolean
        Dim m() As CheckBox = Modulos()
        Return sentComprobante.Insertar(UsuCodigo, CStr(EmpCodigo), TextBox2.Text, TextBox3.Text, Bandera(m(0)), Bandera(m(1)), Bandera(m(2)), Bandera(m(3)), Bandera(m(4)), Bandera(m(5)), Bandera(m(6)), Bandera(m(7)), Bandera(m(8)), Bandera(m(9)), CStr(Val(TxtConta1.Tag)), RTrim(Label13.Text)) <> 0
    End Function
    Protected Overrides Function ModificarRegistro() As Boolean
        Dim m() As CheckBox = Modulos()
        Return sentComprobante.Modificar(CInt(Val(TextBox1.Text)), UsuCodigo, TextBox3.Text, Bandera(m(0)), Bandera(m(1)), Bandera(m(2)), Bandera(m(3)), Bandera(m(4)), Bandera(m(5)), Bandera(m(6)), Bandera(m(7)), Bandera(m(8)), Bandera(m(9)), CStr(Val(TxtConta1.Tag)), RTrim(TextBox2.Text), RTrim(Label13.Text), EmpCodigo)
    End Function
    Protected Overrides Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then ConfirmarEliminar("Esta seguro de eliminar el Tipo de Comprobante " & TextBox3.Text & "?")
    End Sub
    Protected Overrides Function Borrar() As Boolean
        Return sentComprobante.Eliminar(TextBox1.Text, RTrim(TextBox2.Text), RTrim(TextBox3.Text), RTrim(Label13.Text), UsuCodigo, EmpCodigo)
    End Function

    ''' <summary>
    ''' Shows the voucher type of the current row of ds: TextBox1 takes its CODCOMPROBANTE, by which
    ''' DsMover reads the rest; the bindings are cleared again, so what was shown is a copy.
    ''' </summary>
    Protected Overrides Sub AsignarDataBinds(ByVal ds As DataSet)
        LimpiarDataBindings()
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODCOMPROBANTE"))
        AsignarDataBindsBuscar(CLng(Val(TextBox1.Text)))
    End Sub
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        LimpiarDataBindings()
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentComprobante.DsRecorrerDescripcion(parametro_busqueda, EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCOMPRO"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCOMPROBANTE"))
        TxtConta1.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMPLANCUENTA"))
        TxtConta1.DataBindings.Add(New Binding("Tag", DsMover, "Table.codplancuenta"))
        Label13.DataBindings.Add(New Binding("Text", DsMover, "Table.DESPLANCUENTA"))
        LimpiarDataBindings()
        ' A type without ledger account comes with account 0: the box is emptied.
        If TxtConta1.Cuenta = "0" Then
            TxtConta1.Reset = True
        Else
            TxtConta1.SetText(TxtConta1.Text)
        End If
        Dim m() As CheckBox = Modulos()
        For i As Integer = 0 To m.Length - 1
            m(i).Checked = DsMover.Tables("Table").Rows.Count > 0 AndAlso Val(DsMover.Tables("Table").Rows(0).Item(columnas(i)).ToString) = 1
        Next
    End Sub
    Private Sub LimpiarDataBindings()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TxtConta1.DataBindings.Clear()
        Label13.DataBindings.Clear()
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If Asc(e.KeyChar) = 13 Then TextBox3.Focus()
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        If Asc(e.KeyChar) = 13 Then TxtConta1.Focus()
    End Sub
    ''' <summary>
    ''' "*" opens the search of the accounts that take entries (asentable = 1); Enter goes on to the
    ''' modules.
    ''' </summary>
    Private Sub TxtConta1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 42 Then
            Dim modal As New BuscarCuenta
            modal.Text = "Buscar cuenta contable"
            modal.CargarConoSinAsentables("  and asentable = 1")
            modal.ShowDialog()
            If modal.DialogResult = DialogResult.OK Then
                Dim par As Parametros = modal.ResultadoBusqueda
                Me.TxtConta1.SetText(par.NumBuscarCuenta)
            End If
            modal.Dispose()
            e.Handled = True
        End If
        If key = 13 Then CheckBox1.Focus()
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox2, TextBox3, "CodComprobante", "TipoComprobante", "NumTipoCompro", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        TextBox3.Text = TextBox3.Text.ToUpper
    End Sub
    ''' <summary>
    ''' As in TipoDebito: the account typed becomes its CODPLANCUENTA in Tag; an account that does
    ''' not exist or takes no entries empties the box, and none gives 0.
    ''' </summary>
    Private Sub TxtConta1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtConta1.Validated
        If TxtConta1.Cuenta <> "0" Then
            Dim cod_contable As Long = sentFuncion.Validar_Tabla("CODPLANCUENTA", "PLANCUENTAS", "NUMPLANCUENTA", TxtConta1.Cuenta, EmpCodigo & "  and asentable = 1")
            If cod_contable <> 0 Then
                Label13.Text = sentFuncion.Descripcion_Tabla("DESPLANCUENTA", "PLANCUENTAS", "CODPLANCUENTA", cod_contable.ToString, EmpCodigo)
                Me.TxtConta1.Tag = cod_contable
            Else
                Mensaje("La cuenta contable no existe, ingrese otra")
                Me.TxtConta1.Reset = True
                Me.TxtConta1.Tag = 0
                Label13.Text = ""
            End If
        Else
            Me.TxtConta1.Tag = 0
            Label13.Text = ""
        End If
    End Sub

End Class
