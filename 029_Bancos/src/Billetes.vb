Imports System.Xml
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' "Billetes": the banknote denominations of each currency (BILLETES) through
''' SentDesglose.SentDesglose, browsed one at a time as TipoCuenta browses its types; the deposit's
''' banknote breakdown (DesgloseBilletes) counts them.
''' </summary>
Public Class Billetes
    Dim sentDesglose As New SentDesglose.SentDesglose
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
    ''' Window state and colours from ElriVo.xml beside the program (keys Billetes, BilletesColor1,
    ''' BilletesColor2); "1" opens the window maximized.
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
                    Case "Billetes"
                        If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                            WindowState = FormWindowState.Maximized
                        Else
                            WindowState = FormWindowState.Normal
                        End If
                    Case "BilletesColor1"
                        Me.TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                    Case "BilletesColor2"
                        Me.BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End Select
            End If
        Next
    End Sub
    Private Sub Billetes_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case "Billetes"
                        If Me.WindowState = FormWindowState.Maximized Then
                            nodo.Attributes.GetNamedItem("value").Value = "1"
                        Else
                            nodo.Attributes.GetNamedItem("value").Value = "0"
                        End If
                    Case "BilletesColor1"
                        nodo.Attributes.GetNamedItem("value").Value = color1
                    Case "BilletesColor2"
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
            ds = sentDesglose.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
    Sub Limpiar()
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
    Sub texto()
        Label1.Text = "Código"
        Label2.Text = "Descripción"
        Label3.Text = "Moneda"
        Label4.Text = "Importe"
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
    End Sub
    Private Sub Billetes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
        Buscar_Tabla("BILLETES", "DESBILLETE", "CODBILLETE", "NUMBILLETE", "Buscar Billete", "", "", "", "", "", "", "", "", "", "", "", "")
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
        ' SentDesglose.Modificar finds the banknote by its code (NUMBILLETE), so the code is not
        ' changed while modifying.
        TextBox2.ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox3.Focus()
    End Sub
    ''' <summary>
    ''' As in TipoCuenta, the caption of cmdGrabar tells an insert ("&amp;Grabar") from a
    ''' modification ("&amp;Grabar Mod."). The currency goes as its CODMONEDA (TextBox4.Tag), the
    ''' amount as TxtMoneda1 gives it to SQL.
    ''' </summary>
    Sub Grabar()
        If TextBox2.Text.Length = 0 Then
            Mensaje("El Código no puede quedar en blanco")
            TextBox2.Focus()
        ElseIf TextBox3.Text.Length = 0 Then
            Mensaje("La Descripción no puede quedar en blanco")
            TextBox3.Focus()
        ElseIf Val(TextBox4.Tag) = 0 Then
            Mensaje("Ingrese una Moneda")
            TextBox4.Focus()
        Else
            If cmdGrabar.Text = "&Grabar" Then
                If sentDesglose.Insertar(TextBox2.Text, TextBox3.Text, TxtMoneda1.TxtMonedaBase, CStr(TextBox4.Tag), UsuCodigo, EmpCodigo) <> 0 Then
                    Mensaje("Registro guardado correctamente")
                Else
                    Mensaje("Registro no se guardado correctamente")
                    Limpiar()
                End If
            End If
            If cmdGrabar.Text = "&Grabar Mod." Then
                If sentDesglose.Modificar(TextBox2.Text, TextBox3.Text, TxtMoneda1.TxtMonedaBase, CStr(TextBox4.Tag), UsuCodigo, EmpCodigo) Then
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
            FrmMsg.lblMensaje.Text = "Esta seguro de eliminar el Billete " & TextBox3.Text & "?"
            FrmMsg.ShowDialog()
            If FrmMsg.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentDesglose.Eliminar(CLng(TextBox1.Text), RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo, EmpCodigo) = True Then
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
    ''' Shows the banknote of the current row of ds: TextBox1 takes its CODBILLETE, by which DsMover
    ''' reads the rest; the bindings are cleared again, so what was shown is a copy.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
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
