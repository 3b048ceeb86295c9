Imports System.Xml
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' "Monedas y Cotización": the company's currencies (MONEDA) through SentMoneda.Moneda, browsed
''' one at a time as TipoCuenta browses its types, with the buying and selling rate of today that
''' Funcion.Moneda_Cotizacion reads for the currency shown.
''' </summary>
Public Class Moneda
    Dim sentMoneda As New SentMoneda.Moneda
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
    ''' Window state and colours from ElriVo.xml beside the program (keys Moneda, MonedaColor1,
    ''' MonedaColor2); "1" opens the window maximized.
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
                    Case "Moneda"
                        If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                            WindowState = FormWindowState.Maximized
                        Else
                            WindowState = FormWindowState.Normal
                        End If
                    Case "MonedaColor1"
                        Me.TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                    Case "MonedaColor2"
                        Me.BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End Select
            End If
        Next
    End Sub
    Private Sub Moneda_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case "Moneda"
                        If Me.WindowState = FormWindowState.Maximized Then
                            nodo.Attributes.GetNamedItem("value").Value = "1"
                        Else
                            nodo.Attributes.GetNamedItem("value").Value = "0"
                        End If
                    Case "MonedaColor1"
                        nodo.Attributes.GetNamedItem("value").Value = color1
                    Case "MonedaColor2"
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
            If Ctrl.GetType().Name = "TextBox" Or Ctrl.GetType().Name = "RadioButton" Or Ctrl.GetType().Name = "TxtMoneda" Then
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
        cmdBuscar.Enabled = True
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
        cmdBuscar.Enabled = False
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
    Sub VerificarDatos()
        If CargarDatos Then
            ds.Clear()
            ds = sentMoneda.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
    Sub Limpiar()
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
    Sub texto()
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Símbolo"
        Label5.Text = "Predeterminado"
        Label4.Text = "Decimales"
        Label6.Text = "Cotización Compra"
        Label7.Text = "Cotización Venta"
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
        ' The rates are only shown: no screen of the program writes COTIZACION.
        TxtMoneda1.ReadOnly = True
        TxtMoneda2.ReadOnly = True
        TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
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
    End Sub
    Private Sub Moneda_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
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
        ' The code is the currency's visible identity: it stays as it is while modifying.
        TextBox2.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox3.Focus()
    End Sub
    ''' <summary>
    ''' As in TipoCuenta, the caption of cmdGrabar tells an insert ("&amp;Grabar") from a
    ''' modification ("&amp;Grabar Mod."). PRIORIDAD (default currency) and DECIMALES (amounts with
    ''' decimals) are stored as 1 or 0.
    ''' </summary>
    Sub Grabar()
        If TextBox2.Text.Length = 0 Then
            Mensaje("El Código no puede quedar en blanco")
            TextBox2.Focus()
        ElseIf TextBox3.Text.Length = 0 Then
            Mensaje("La Descripción no puede quedar en blanco")
            TextBox3.Focus()
        Else
            If Si.Checked = True Then TextBox4.Text = 1 Else TextBox4.Text = 0
            If CheckBox1.Checked = True Then TextBox6.Text = 1 Else TextBox6.Text = 0
            If cmdGrabar.Text = "&Grabar" Then
                If sentMoneda.Insertar(0, UsuCodigo, EmpCodigo, TextBox2.Text, TextBox3.Text, CInt(TextBox4.Text), CInt(TextBox6.Text), TextBox5.Text) <> 0 Then
                    Mensaje("Registro guardado correctamente")
                Else
                    Mensaje("Registro no se guardado correctamente")
                    Limpiar()
                End If
            End If
            If cmdGrabar.Text = "&Grabar Mod." Then
                If sentMoneda.Modificar(CInt(Val(TextBox1.Text)), UsuCodigo, EmpCodigo, TextBox2.Text, TextBox3.Text, CInt(TextBox4.Text), CInt(TextBox6.Text), TextBox5.Text) Then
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
            FrmMsg.lblMensaje.Text = "Esta seguro de eliminar la Moneda " & TextBox3.Text & "?"
            FrmMsg.ShowDialog()
            If FrmMsg.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentMoneda.Eliminar(TextBox1.Text, RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo, EmpCodigo) = True Then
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
    ''' Shows the currency of the current row of ds: TextBox1 takes its CODMONEDA, by which DsMover
    ''' reads the rest; the bindings are cleared again, so what was shown is a copy.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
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
