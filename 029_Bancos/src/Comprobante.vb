Imports System.Xml
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' "Tipo Comprobante": the company's voucher types (TIPOCOMPROBANTE) through
''' SentComprobante.Comprobante, browsed one at a time as TipoCuenta browses its types: code,
''' description, the ledger account (as TipoDebito takes it) and the modules each type is used in.
''' </summary>
Public Class Comprobante
    Dim sentComprobante As New SentComprobante.Comprobante
    Dim sentFuncion As New Funcion.Funcion
    Dim CargarDatos As Boolean = True
    Dim ds As New DataSet
    Dim DsMover As New DataSet
    Dim color1 As String
    Dim color2 As String

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, Me.Resize, BottomRightColor.ColorChanged
        Me.Refresh()
        color1 = Me.TopLeftColor.Color.Name.ToString
        color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim backgroundBrush As Brush
        Try
            backgroundBrush = New LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(backgroundBrush, ClientRectangle)
        Catch
        Finally
            If backgroundBrush IsNot Nothing Then
                backgroundBrush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Window state and colours from ElriVo.xml beside the program (keys Comprobante, ComprobanteColor1,
    ''' ComprobanteColor2); "1" opens the window maximized.
    ''' </summary>
    Sub Configuraciones()
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case "Comprobante"
                        If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                            WindowState = FormWindowState.Maximized
                        Else
                            WindowState = FormWindowState.Normal
                        End If
                    Case "ComprobanteColor1"
                        Me.TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                    Case "ComprobanteColor2"
                        Me.BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End Select
            End If
        Next
    End Sub
    Private Sub Comprobante_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case "Comprobante"
                        If Me.WindowState = FormWindowState.Maximized Then
                            nodo.Attributes.GetNamedItem("value").Value = "1"
                        Else
                            nodo.Attributes.GetNamedItem("value").Value = "0"
                        End If
                    Case "ComprobanteColor1"
                        nodo.Attributes.GetNamedItem("value").Value = color1
                    Case "ComprobanteColor2"
                        nodo.Attributes.GetNamedItem("value").Value = color2
                End Select
            End If
        Next
        documento.Save(archivo.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = 27 Then Me.Close()
    End Sub

    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim auxclase As New Funcion.Funcion()
        Dim taMayorControl As Single = TAMANO1 + 0.25
        Dim taMayorControlL As Single = TAMANO2 + 0.25
        Dim taMayorControlB As Single = TAMANO3 + 0.25
        For Each Ctrl As Control In elControl.Controls
            AddHandler Ctrl.KeyPress, AddressOf Salir
            If Ctrl.GetType().Name = "TextBox" Or Ctrl.GetType().Name = "RadioButton" Or Ctrl.GetType().Name = "TxtConta" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControl, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR1)), CByte(auxclase.ColorGreen(CONCOLOR1)), CByte(auxclase.ColorBlue(CONCOLOR1)))
            End If
            If Ctrl.GetType().Name = "Label" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControlL, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR2)), CByte(auxclase.ColorGreen(CONCOLOR2)), CByte(auxclase.ColorBlue(CONCOLOR2)))
            End If
            If Ctrl.GetType().Name = "CheckBox" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControl, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR4)), CByte(auxclase.ColorGreen(CONCOLOR4)), CByte(auxclase.ColorBlue(CONCOLOR4)))
            End If
            If Ctrl.GetType().Name = "Button" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControlB, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR3)), CByte(auxclase.ColorGreen(CONCOLOR3)), CByte(auxclase.ColorBlue(CONCOLOR3)))
            End If
        Next
    End Sub

    Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscarCodigo.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
    End Sub
    Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscarCodigo.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
    End Sub
    Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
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

    Sub VerificarDatos()
        If CargarDatos Then
            ds.Clear()
            ds = sentComprobante.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
    Sub Limpiar()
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
    Sub texto()
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Cuenta Contable"
        Label4.Text = "Módulos"
        cmdNuevo.Text = "&Nuevo"
        cmdModificar.Text = "&Modificar"
        cmdGrabar.Text = "&Grabar"
        cmdCancelar.Text = "&Cancelar"
        cmdEliminar.Text = "&Eliminar"
        cmdBuscarCodigo.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"
        TxtConta1.Mask = FORMATOCUENTA
        Tool.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool.SetToolTip(cmdModificar, "Modifica un registro")
        Tool.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool.SetToolTip(cmdBuscarCodigo, "Busca registros")
    End Sub
    Private Sub Comprobante_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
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
        VerificarDatos()
        BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        VerificarDatos()
        BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        VerificarDatos()
        BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        VerificarDatos()
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub
    Private Sub cmdBuscarCodigo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBuscarCodigo.Click
        Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            Me.TextBox1.Text = Campo_clave_tablas
            AsignarDataBindsBuscar(CLng(Campo_clave_tablas))
        End If
    End Sub

    Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        TextBox2.Focus()
    End Sub
    Sub Modificar()
        ' SentComprobante.Modificar keeps NUMTIPOCOMPRO as it is, so the code is not edited.
        TextBox2.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox3.Focus()
    End Sub
    ''' <summary>
    ''' As in TipoCuenta, the caption of cmdGrabar tells an insert ("&amp;Grabar") from a
    ''' modification ("&amp;Grabar Mod."). Each module goes as "1" or "0", the ledger account as its
    ''' CODPLANCUENTA (TxtConta1.Tag, 0 for none) with its description for the audit.
    ''' </summary>
    Sub Grabar()
        If TextBox2.Text.Length = 0 Then
            Mensaje("El Código no puede quedar en blanco")
            TextBox2.Focus()
        ElseIf TextBox3.Text.Length = 0 Then
            Mensaje("La Descripción no puede quedar en blanco")
            TextBox3.Focus()
        Else
            Dim m() As CheckBox = Modulos()
            If cmdGrabar.Text = "&Grabar" Then
                If sentComprobante.Insertar(UsuCodigo, CStr(EmpCodigo), TextBox2.Text, TextBox3.Text, Bandera(m(0)), Bandera(m(1)), Bandera(m(2)), Bandera(m(3)), Bandera(m(4)), Bandera(m(5)), Bandera(m(6)), Bandera(m(7)), Bandera(m(8)), Bandera(m(9)), CStr(Val(TxtConta1.Tag)), RTrim(Label13.Text)) <> 0 Then
                    Mensaje("Registro guardado correctamente")
                Else
                    Mensaje("Registro no se guardado correctamente")
                    Limpiar()
                End If
            End If
            If cmdGrabar.Text = "&Grabar Mod." Then
                If sentComprobante.Modificar(CInt(Val(TextBox1.Text)), UsuCodigo, TextBox3.Text, Bandera(m(0)), Bandera(m(1)), Bandera(m(2)), Bandera(m(3)), Bandera(m(4)), Bandera(m(5)), Bandera(m(6)), Bandera(m(7)), Bandera(m(8)), Bandera(m(9)), CStr(Val(TxtConta1.Tag)), RTrim(TextBox2.Text), RTrim(Label13.Text), EmpCodigo) Then
                    Mensaje("Registro Modificado")
                Else
                    Mensaje("Registro No se Modifico")
                End If
            End If
            TextBox2.ReadOnly = False
            HabilitarBotones()
            cmdNuevo.Focus()
            CargarDatos = True
            If cmdGrabar.Text = "&Grabar Mod." Then
                cmdGrabar.Text = "&Grabar"
            Else
                Limpiar()
                VerificarDatos()
                BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
                AsignarDataBinds(ds)
            End If
        End If
    End Sub
    Private Sub Cancelar()
        TextBox2.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub
    Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then
            Dim FrmMsg As New frmMensaje
            FrmMsg.lblMensaje.Text = "Esta seguro de eliminar el Tipo de Comprobante " & TextBox3.Text & "?"
            FrmMsg.ShowDialog()
            If FrmMsg.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentComprobante.Eliminar(TextBox1.Text, RTrim(TextBox2.Text), RTrim(TextBox3.Text), RTrim(Label13.Text), UsuCodigo, EmpCodigo) = True Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the voucher type of the current row of ds: TextBox1 takes its CODCOMPROBANTE, by which
    ''' DsMover reads the rest; the bindings are cleared again, so what was shown is a copy.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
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
