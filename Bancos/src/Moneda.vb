''' <summary>
''' "Monedas y Cotización": the company's currencies (MONEDA) through SentMoneda.Moneda, browsed
''' one at a time as TipoCuenta browses its types, with the buying and selling rate of today that
''' Funcion.Moneda_Cotizacion reads for the currency shown; Grabar records the rates typed as the
''' currency's rate of today (SentMoneda.Cotizar), which the screens that convert amounts read.
''' </summary>
Public Class Moneda
    Dim sentMoneda As New SentMoneda.Moneda
    Protected Overrides Function Recorrer() As DataSet
        Return sentMoneda.DsRecorrerCodigo(EmpCodigo)
    End Function
    Protected Overrides Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox5.Text = ""
        TextBox4.Text = "0"
        TextBox6.Text = "0"
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        TextBox1.Visible = False
        TextBox4.Visible = False
        TextBox6.Visible = False
        TextBox2.TabIndex = 1
        TextBox3.TabIndex = 2
        TextBox5.TabIndex = 3
    End Sub
    Protected Overrides Sub texto()
        MyBase.texto()
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Símbolo"
        Label5.Text = "Predeterminado"
        Label4.Text = "Decimales"
        Label6.Text = "Cotización Compra"
        Label7.Text = "Cotización Venta"
        ' The rates are typed only while a currency is new or being modified.
        TxtMoneda1.ReadOnly = True
        TxtMoneda2.ReadOnly = True
        TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
    End Sub
    Protected Overrides Sub Buscar()
        Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            Me.TextBox1.Text = Campo_clave_tablas
            AsignarDataBindsBuscar(CLng(Campo_clave_tablas))
        End If
    End Sub

    ''' <summary>
    ''' The code is the currency's visible identity: it stays as it is while modifying.
    ''' </summary>
    Protected Overrides Function CajasRegistro() As TextBox()
        Return New TextBox() {TextBox1, TextBox2, TextBox3}
    End Function
    Protected Overrides Sub Nuevo()
        MyBase.Nuevo()
        Cotizable(True)
    End Sub
    Protected Overrides Sub Modificar()
        MyBase.Modificar()
        Cotizable(True)
    End Sub
    Protected Overrides Sub Cancelar()
        Cotizable(False)
        MyBase.Cancelar()
    End Sub
    Private Sub Cotizable(ByVal si As Boolean)
        TxtMoneda1.ReadOnly = Not si
        TxtMoneda2.ReadOnly = Not si
    End Sub
    ''' <summary>
    ''' Besides code and description, the two rates must be numbers as the current culture writes
    ''' them.
    ''' </summary>
    Protected Overrides Function Completo() As Boolean
        Return MyBase.Completo() AndAlso Numero(TxtMoneda1, "La Cotización Compra debe ser un número") AndAlso Numero(TxtMoneda2, "La Cotización Venta debe ser un número")
    End Function
    Private Function Numero(ByVal caja As Control, ByVal aviso As String) As Boolean
        If IsNumeric(caja.Text) Then Return True
        Mensaje(aviso)
        caja.Focus()
        Return False
    End Function
    ''' <summary>
    ''' PRIORIDAD (default currency) and DECIMALES (amounts with decimals) are stored as 1 or 0; the
    ''' two rates are then recorded as the currency's rate of today.
    ''' </summary>
    Protected Overrides Function InsertarRegistro() As Boolean
        Dim codigo As Integer = sentMoneda.Insertar(0, UsuCodigo, EmpCodigo, TextBox2.Text, TextBox3.Text, If(Si.Checked, 1, 0), If(CheckBox1.Checked, 1, 0), TextBox5.Text)
        Return codigo <> 0 AndAlso sentMoneda.Cotizar(codigo, EmpCodigo, CDec(TxtMoneda1.Text), CDec(TxtMoneda2.Text))
    End Function
    ''' <summary>As InsertarRegistro; the rate boxes then show what Moneda_Cotizacion reads.</summary>
    Protected Overrides Function ModificarRegistro() As Boolean
        ModificarRegistro = sentMoneda.Modificar(CInt(Val(TextBox1.Text)), UsuCodigo, EmpCodigo, TextBox2.Text, TextBox3.Text, If(Si.Checked, 1, 0), If(CheckBox1.Checked, 1, 0), TextBox5.Text) _
            AndAlso sentMoneda.Cotizar(CInt(Val(TextBox1.Text)), EmpCodigo, CDec(TxtMoneda1.Text), CDec(TxtMoneda2.Text))
        Cotizacion(CLng(Val(TextBox1.Text)))
    End Function
    Protected Overrides Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then ConfirmarEliminar("Esta seguro de eliminar la Moneda " & TextBox3.Text & "?")
    End Sub
    Protected Overrides Function Borrar() As Boolean
        Return sentMoneda.Eliminar(TextBox1.Text, RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo, EmpCodigo)
    End Function

    ''' <summary>
    ''' Shows the currency of the current row of ds: TextBox1 takes its CODMONEDA, by which DsMover
    ''' reads the rest; the bindings are cleared again, so what was shown is a copy.
    ''' </summary>
    Protected Overrides Sub AsignarDataBinds(ByVal ds As DataSet)
        LimpiarDataBindings()
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODMONEDA"))
        AsignarDataBindsBuscar(CLng(Val(TextBox1.Text)))
    End Sub
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        LimpiarDataBindings()
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentMoneda.DsRecorrerDescripcion(parametro_busqueda, EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.SIMBOLO"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.PRIORIDAD"))
        TextBox6.DataBindings.Add(New Binding("Text", DsMover, "Table.DECIMALES"))
        LimpiarDataBindings()
        Cotizacion(parametro_busqueda)
    End Sub
    Private Sub LimpiarDataBindings()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox6.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' The latest rate of the currency up to today, as the report screens read it; a company
    ''' without a CONFIGURACION row, or a currency without rates, shows 0.
    ''' </summary>
    Private Sub Cotizacion(ByVal codigo_moneda As Long)
        TxtMoneda1.TextoSQL("0")
        TxtMoneda2.TextoSQL("0")
        If codigo_moneda = 0 Then Exit Sub
        Dim dt As DataTable = sentFuncion.Moneda_Cotizacion(EmpCodigo, codigo_moneda, Today.ToShortDateString).Tables("Table")
        If dt.Rows.Count > 0 Then
            TxtMoneda1.TextoSQL(dt.Rows(0).Item("COTIZACION1COMPRA"))
            TxtMoneda2.TextoSQL(dt.Rows(0).Item("COTIZACION1VENTA"))
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If Asc(e.KeyChar) = 13 Then TextBox3.Focus()
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        If Asc(e.KeyChar) = 13 Then TextBox5.Focus()
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        If Asc(e.KeyChar) = 13 Then Si.Focus()
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox2, TextBox3, "CodMoneda", "Moneda", "NumMoneda", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        TextBox3.Text = TextBox3.Text.ToUpper
    End Sub
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If Val(TextBox4.Text) = 0 Then No.Checked = True
        If Val(TextBox4.Text) = 1 Then Si.Checked = True
    End Sub
    Private Sub TextBox6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged
        CheckBox1.Checked = Val(TextBox6.Text) <> 0
    End Sub

End Class
