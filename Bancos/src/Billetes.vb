''' <summary>
''' "Billetes": the banknote denominations of each currency (BILLETES) through
''' SentDesglose.SentDesglose, browsed one at a time as TipoCuenta browses its types; the deposit's
''' banknote breakdown (DesgloseBilletes) counts them.
''' </summary>
Public Class Billetes
    Dim sentDesglose As New SentDesglose.SentDesglose
    Protected Overrides Function Recorrer() As DataSet
        Return sentDesglose.DsRecorrerCodigo(EmpCodigo)
    End Function
    Protected Overrides Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = "" : TextBox4.Tag = 0
        Label8.Text = ""
        TxtMoneda1.Text = ""
        TextBox1.Visible = False
        TextBox2.TabIndex = 1
        TextBox3.TabIndex = 2
        TextBox4.TabIndex = 3
        TxtMoneda1.TabIndex = 4
    End Sub
    Protected Overrides Sub texto()
        MyBase.texto()
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Moneda"
        Label4.Text = "Importe"
    End Sub
    Protected Overrides Sub Buscar()
        Buscar_Tabla("BILLETES", "DESBILLETE", "CODBILLETE", "NUMBILLETE", "Buscar Billete", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            Me.TextBox1.Text = Campo_clave_tablas
            AsignarDataBindsBuscar(CLng(Campo_clave_tablas))
        End If
    End Sub

    ''' <summary>
    ''' SentDesglose.Modificar finds the banknote by its code (NUMBILLETE), as the base expects.
    ''' </summary>
    Protected Overrides Function CajasRegistro() As TextBox()
        Return New TextBox() {TextBox1, TextBox2, TextBox3}
    End Function
    Protected Overrides Function Completo() As Boolean
        If Not MyBase.Completo() Then Return False
        If Val(TextBox4.Tag) <> 0 Then Return True
        Mensaje("Ingrese una Moneda")
        TextBox4.Focus()
        Return False
    End Function
    ''' <summary>
    ''' The currency goes as its CODMONEDA (TextBox4.Tag), the amount as TxtMoneda1 gives it to SQL.
    ''' </summary>
    Protected Overrides Function InsertarRegistro() As Boolean
        Return sentDesglose.Insertar(TextBox2.Text, TextBox3.Text, TxtMoneda1.TxtMonedaBase, CStr(TextBox4.Tag), UsuCodigo, EmpCodigo) <> 0
    End Function
    Protected Overrides Function ModificarRegistro() As Boolean
        Return sentDesglose.Modificar(TextBox2.Text, TextBox3.Text, TxtMoneda1.TxtMonedaBase, CStr(TextBox4.Tag), UsuCodigo, EmpCodigo)
    End Function
    Protected Overrides Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then ConfirmarEliminar("Esta seguro de eliminar el Billete " & TextBox3.Text & "?")
    End Sub
    Protected Overrides Function Borrar() As Boolean
        Return sentDesglose.Eliminar(CLng(TextBox1.Text), RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo, EmpCodigo)
    End Function

    ''' <summary>
    ''' Shows the banknote of the current row of ds: TextBox1 takes its CODBILLETE, by which DsMover
    ''' reads the rest; the bindings are cleared again, so what was shown is a copy.
    ''' </summary>
    Protected Overrides Sub AsignarDataBinds(ByVal ds As DataSet)
        LimpiarDataBindings()
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODBILLETE"))
        AsignarDataBindsBuscar(CLng(Val(TextBox1.Text)))
    End Sub
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        LimpiarDataBindings()
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentDesglose.DsRecorrerDescripcion(parametro_busqueda, EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBILLETE"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBILLETE"))
        TextBox4.DataBindings.Add(New Binding("Tag", DsMover, "Table.MONEDA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA"))
        Label8.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        ' The decimals follow the currency (TextBox4.Tag, bound above) before the amount is shown.
        DecimalMoneda()
        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        LimpiarDataBindings()
    End Sub
    Private Sub LimpiarDataBindings()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label8.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' A currency whose DECIMALES is 0 counts whole amounts; any other, CANDECIMALESIMPORTE
    ''' decimals.
    ''' </summary>
    Private Sub DecimalMoneda()
        If sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", CStr(Val(TextBox4.Tag)), EmpCodigo) = "0" Then
            TxtMoneda1.TxtMonedaDecimales = 0
        Else
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If Asc(e.KeyChar) = 13 Then TextBox3.Focus()
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        If Asc(e.KeyChar) = 13 Then TextBox4.Focus()
    End Sub
    ''' <summary>
    ''' "*" opens the search of currencies; Enter goes on to the amount.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then TxtMoneda1.Focus()
        If KeyAscii = 42 Then
            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas <> 0 Then
                TextBox4.Tag = Campo_clave_tablas
                TextBox4.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
                Label8.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
                DecimalMoneda()
            End If
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox2, TextBox3, "CodBillete", "Billetes", "NumBillete", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        TextBox3.Text = TextBox3.Text.ToUpper
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox4, Label8, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        DecimalMoneda()
    End Sub

End Class
