' Maintains the company's account-type records in a Windows form. The list of codes for the
' current company is loaded into ds, the user steps through it with the navigation buttons, and
' each step fetches the full row into the text boxes. New, modify, save and cancel switch the
' buttons between a browse set and an edit set, and the caption of cmdGrabar tells Grabar whether
' to insert or update. After any write, CargarDatos is set so the next navigation reloads the
' list. On load, the window state and the two background gradient colours are read from
' ElriVo.xml, and on closing they are written back.
Imports System.Xml
Imports System.ComponentModel
Imports SentTipoCuenta.SentTipoCuenta
Imports System.IO
Imports System.Drawing.Drawing2D

Public Class TipoCuenta
    ''' <summary>
    ''' Data access object shared by every load, insert, update and delete in the form.
    ''' </summary>
    Dim sentTipoCuenta As New SentTipoCuenta.SentTipoCuenta
    Dim sentFuncion As New Funcion.Funcion
    Dim ann As New Funcion.Sistema
    ''' <summary>
    ''' When True, the next call to VerificarDatos refetches ds. It starts True so the first load
    ''' fills the form, and each save, cancel or delete sets it again.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Holds the company's list of codes. Its current position, kept by the form's BindingContext,
    ''' is the record shown on screen.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Holds the detail row for the code currently shown. It is replaced on every move or search.
    ''' </summary>
    Dim DsMover As New DataSet
    ''' <summary>
    ''' Colour names saved by TipoCuenta_Closing. They are set only in ColorChanged.
    ''' </summary>
    Dim color1 As String
    Dim color2 As String

    ''' <summary>
    ''' Runs on either colour picker change and on resize. It repaints the gradient and keeps the
    ''' colour names ready for saving. Color.Name gives a known colour's name, or the ARGB value as
    ''' hex for any other colour, and LeerColor accepts both forms.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, Me.Resize, BottomRightColor.ColorChanged
        Me.Refresh()
        color1 = Me.TopLeftColor.Color.Name.ToString
        color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the client area as a diagonal gradient from TopLeftColor to BottomRightColor. A
    ''' zero-sized client area, as when the form is minimized, makes the brush constructor throw.
    ''' The empty Catch then skips the fill, and Finally disposes the brush only if it was created.
    ''' </summary>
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

    Private Sub TipoCuenta_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly, under configuration/Usuario. A
    ''' missing file or element raises out of Load. Key TipoCuenta "1" means maximized, and any
    ''' other value means normal.
    ''' </summary>
    Sub Configuraciones()
        Dim Asambly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim AsamPath As String = Asambly.Location
        Dim AsamPaths As String = AsamPath
        AsamPaths = System.IO.Path.GetDirectoryName(AsamPath)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        ' Only "add" elements are examined, and any key other than the three handled here is
        ' ignored.
        For Each nodo In documento.Item("configuration").Item("Usuario")
            Select Case nodo.Name
                Case "add"
                    Select Case nodo.Attributes.GetNamedItem("key").Value
                        Case "TipoCuenta"
                            Select Case nodo.Attributes.GetNamedItem("value").Value
                                Case "1"
                                    WindowState = FormWindowState.Maximized
                                Case Else
                                    WindowState = FormWindowState.Normal
                            End Select
                        Case "TipoCuentaColor1"
                            ' The stored text may be a colour name or the hex form produced by
                            ' Color.Name, and LeerColor turns either back into a Color.
                            Me.TopLeftColor.Color = LeerColor(nodo.Attributes.GetNamedItem("value").Value.ToString)
                        Case "TipoCuentaColor2"
                            Me.BottomRightColor.Color = LeerColor(nodo.Attributes.GetNamedItem("value").Value.ToString)
                    End Select
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Turns a stored colour back into a Color. A known name such as "Red" is returned as is. Text
    ''' that is not a known name but parses as hex becomes that ARGB value. For example, "ff102030"
    ''' gives &amp;HFF102030, which is negative as an Integer and is still accepted by FromArgb.
    ''' Anything else returns the unknown named colour from FromName.
    ''' </summary>
    Private Function LeerColor(ByVal valor As String) As Color
        Dim c As Color = Color.FromName(valor)
        Dim argb As Integer
        If Not c.IsKnownColor AndAlso Integer.TryParse(valor, System.Globalization.NumberStyles.HexNumber, Nothing, argb) Then
            Return Color.FromArgb(argb)
        End If
        Return c
    End Function
    ''' <summary>
    ''' Rewrites the same three keys that Configuraciones reads, in the same file, and saves it.
    ''' Only keys already present in the file are updated; none are added.
    ''' </summary>
    Private Sub TipoCuenta_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Asambly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim AsamPath As String = Asambly.Location
        Dim AsamPaths As String = AsamPath
        AsamPaths = System.IO.Path.GetDirectoryName(AsamPath)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            Select Case nodo.Name
                Case "add"
                    Select Case nodo.Attributes.GetNamedItem("key").Value
                        Case "TipoCuenta"
                            ' Any state other than maximized is stored as "0", which
                            ' Configuraciones reads back as normal.
                            Select Case Me.WindowState
                                Case FormWindowState.Maximized
                                    nodo.Attributes.GetNamedItem("value").Value = "1"
                                Case Else
                                    nodo.Attributes.GetNamedItem("value").Value = "0"
                            End Select
                        Case "TipoCuentaColor1"
                            nodo.Attributes.GetNamedItem("value").Value = color1
                        Case "TipoCuentaColor2"
                            nodo.Attributes.GetNamedItem("value").Value = color2
                    End Select
            End Select
        Next
        documento.Save(archivo.FullName)
    End Sub

    ''' <summary>
    ''' Attached to every direct child control by AsignarEventos, so Esc (character 27) closes the
    ''' form from any of them. The key filters below mark Esc as handled, but that does not stop
    ''' this separate handler from running.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyCode As Short = CShort(Asc(e.KeyChar))
        Select Case keyCode
            Case 27
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Restyles only the direct children of elControl, not controls nested inside them. Controls
    ''' are matched by exact type name, so a subclass with another name keeps its own look. Each
    ''' size is the shared setting plus 0.25 points; for example, a TAMANO1 of 8 gives 8.25 pt text
    ''' boxes.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim auxclase As New Funcion.Funcion()
        Dim taMayorControl As Single = TAMANO1 + 0.25
        Dim taMayorControlL As Single = TAMANO2 + 0.25
        Dim taMayorControlB As Single = TAMANO3 + 0.25
        Dim taMayorControlG As Single = TAMANO4 + 0.25
        For Each Ctrl As Control In elControl.Controls
            AddHandler Ctrl.KeyPress, AddressOf Salir
            If Ctrl.GetType().Name = "TextBox" Or Ctrl.GetType().Name = "RadioButton" Or Ctrl.GetType().Name = "TxtConta" Or Ctrl.GetType().Name = "ComboBox" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControl, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR1)), CByte(auxclase.ColorGreen(CONCOLOR1)), CByte(auxclase.ColorBlue(CONCOLOR1)))
            End If

            If Ctrl.GetType().Name = "Label" Or Ctrl.GetType().Name = "GroupBox" Then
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

    ''' <summary>
    ''' Browse state: navigation and record actions are on, and save and cancel are off.
    ''' DeshabilitarBotones is its exact inverse for editing.
    ''' </summary>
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
        cmdReporte.Enabled = True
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
        cmdReporte.Enabled = False
    End Sub
    ''' <summary>
    ''' The text "0" means there is nothing to show. TextBox2_Validated relies on this when its
    ''' check passes.
    ''' </summary>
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
    ''' Refetches the code list only when CargarDatos asks for it, then shows the row at the current
    ''' position. Clearing the flag keeps later moves on the cached list.
    ''' </summary>
    Sub VerificarDatos()
        If CargarDatos Then
            ds.Clear()
            ds = sentTipoCuenta.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Blanks the visible fields. TextBox1, which holds the record key, and TextBox4, which mirrors
    ''' the Si/No choice, are hidden and stay hidden. Blanking TextBox1 makes Val return 0, which
    ''' blocks Eliminar until a record is loaded again.
    ''' </summary>
    Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox1.Visible = False
        TextBox4.Visible = False
        TextBox2.TabIndex = 1
        TextBox3.TabIndex = 2
    End Sub
    Sub texto()
        Label1.Text = "Código"
        Label2.Text = "Descripcion"
        Label5.Text = "Predeterminado"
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
    ''' <summary>
    ''' Styling must run before Configuraciones and the first data load. The order of the remaining
    ''' steps sets up captions and buttons before any record is shown.
    ''' </summary>
    Private Sub TipoCuenta_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    ''' <summary>
    ''' Leaves cmdGrabar captioned "&amp;Grabar", which is how Grabar knows to insert.
    ''' </summary>
    Sub Nuevo()
        Try
            DeshabilitarBotones()
            Limpiar()
            TextBox2.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        End Try
    End Sub
    ''' <summary>
    ''' The code field is made read-only, so an update can change only the description and default
    ''' flag. The caption "&amp;Grabar Mod." switches Grabar to update mode.
    ''' </summary>
    Sub Modificar()
        Try
            TextBox2.ReadOnly = True
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            TextBox3.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Both fields must be non-empty, or nothing is written and focus returns to the empty field.
    ''' The caption of cmdGrabar selects insert or update, and a nonzero result from the data call
    ''' counts as success.
    ''' </summary>
    Sub Grabar()
        If TextBox2.Text.Length = 0 Then
            Mensaje("El Código no puede quedar en blanco")
            TextBox2.Focus()
        ElseIf TextBox3.Text.Length = 0 Then
            Mensaje("La Descripción no puede quedar en blanco")
            TextBox3.Focus()
        Else
            ' TextBox4 carries the default flag as 1 or 0 for the insert and update calls.
            If Si.Checked = True Then
                TextBox4.Text = 1
            Else
                TextBox4.Text = 0
            End If
            If cmdGrabar.Text = "&Grabar" Then
                If sentTipoCuenta.Insertar(TextBox2.Text, TextBox3.Text, TextBox4.Text, UsuCodigo, EmpCodigo) <> 0 Then
                    Mensaje("Registro guardado correctamente")
                Else
                    Mensaje("Registro no se guardado correctamente")
                    Limpiar()
                End If
            End If
            If cmdGrabar.Text = "&Grabar Mod." Then
                If sentTipoCuenta.Modificar(TextBox2.Text, TextBox3.Text, TextBox4.Text, UsuCodigo, EmpCodigo) <> 0 Then
                    Mensaje("Registro Modificado")
                Else
                    Mensaje("Registro No se Modifico")
                End If
            End If
            TextBox2.ReadOnly = False
            HabilitarBotones()
            cmdNuevo.Focus()
            ' Forces the next VerificarDatos to reload, so the list reflects the write.
            CargarDatos = True
            ' After an update, only the caption is restored and the edited values stay on screen.
            ' After an insert, the list is reloaded and the form moves to its last row; with 5
            ' rows, Position becomes 4.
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
    ''' <summary>
    ''' Restores browse state without writing. In update mode the edited text stays on screen;
    ''' otherwise the form is cleared and the current row is shown again from a fresh list.
    ''' </summary>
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
    ''' <summary>
    ''' Runs only when a record key is shown. It asks for confirmation in a modal frmMensaje, and on
    ''' success reloads the list and shows the current row.
    ''' </summary>
    Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then
            Using FrmMsg As New frmMensaje
            FrmMsg.lblMensaje.Text = "Esta seguro de eliminar la Descripcion & " & TextBox3.Text & "?"
            FrmMsg.ShowDialog()
            If FrmMsg.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentTipoCuenta.Eliminar(CLng(TextBox1.Text), RTrim(TextBox2.Text), RTrim(TextBox3.Text), CStr(UsuCodigo), CStr(EmpCodigo)) = True Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Navigation goes through the form's BindingContext for ds. The CurrencyManager clamps
    ''' Position to the valid range, so Anterior on the first row or Siguiente on the last row stays
    ''' put.
    ''' </summary>
    Sub Primero()
        VerificarDatos()
        BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub
    Sub Siguiente()
        VerificarDatos()
        BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub
    Sub Anterior()
        VerificarDatos()
        BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub
    Sub Ultimo()
        VerificarDatos()
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub
    ''' <summary>
    ''' Opens the generic search over the TIPOCUENTA table. A nonzero Campo_clave_tablas is taken as
    ''' the chosen record's key and loaded directly, without moving the position in ds.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("TIPOCUENTA", "DESTIPOCUENTA", "CODTIPOCUENTA", "NUMTIPOCUENTA", "Buscar Tipo de Cuenta", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            Me.TextBox1.Text = Campo_clave_tablas
            AsignarDataBindsBuscar(CLng(Campo_clave_tablas))
        End If
    End Sub

    ''' <summary>
    ''' Copies the row at ds's current position into the text boxes. The key comes from ds, and the
    ''' other three fields come from DsMover, which is fetched again by that key. Each binding is
    ''' added and then cleared, so the boxes keep the values read in without staying attached to the
    ''' data. Filling TextBox4 also sets the Si/No buttons through TextBox4_TextChanged.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()

        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODTipoCuenta"))
        DsMover.Dispose()
        DsMover.Clear()
        ' Val gives 0 when TextBox1 is empty, so an empty list still issues the fetch, with key 0.
        DsMover = sentTipoCuenta.DsRecorrerDescripcion(CLng(Val(TextBox1.Text)), EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTipoCuenta"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTipoCuenta"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.PRIORIDAD"))

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Same copy as AsignarDataBinds, but keyed by the value returned from the search rather than
    ''' by a row of ds. TextBox1 is set by the caller.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()

        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentTipoCuenta.DsRecorrerDescripcion(CLng(Val(parametro_busqueda)), EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTipoCuenta"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTipoCuenta"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.PRIORIDAD"))
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Allows only letters, including Spanish accented ones, digits, a few symbols, backspace,
    ''' Enter and space. Any other key is swallowed by setting Handled. Enter moves focus to save
    ''' when editing, and to Nuevo otherwise.
    ''' </summary>
    Private Sub Si_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Si.KeyPress
        Dim keyCode As Short = CShort(Asc(e.KeyChar))
        Dim Key As Object
        Key = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(CStr(Key), Chr(keyCode)) = 0 Then
            keyCode = 0
        Else
            If keyCode = 13 Then
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
        If keyCode = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter and Enter handling as Si_KeyPress, for the No option.
    ''' </summary>
    Private Sub no_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles No.KeyPress
        Dim keyCode As Short = CShort(Asc(e.KeyChar))
        Dim Key As Object
        Key = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(CStr(Key), Chr(keyCode)) = 0 Then
            keyCode = 0
        Else
            If keyCode = 13 Then
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
        If keyCode = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same character filter; Enter moves on to the description.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keyCode As Short = CShort(Asc(e.KeyChar))
        Dim Key As Object
        Key = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(CStr(Key), Chr(keyCode)) = 0 Then
            keyCode = 0
        Else
            If keyCode = 13 Then
                TextBox3.Focus()
            End If
        End If
        If keyCode = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same character filter; Enter moves on to the Si/No choice.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyCode As Short = CShort(Asc(e.KeyChar))
        Dim Key As Object
        Key = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(CStr(Key), Chr(keyCode)) = 0 Then
            keyCode = 0
        Else
            If keyCode = 13 Then Si.Focus()
        End If
        If keyCode = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down both jump to the other field, because the form has only two text fields.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select

    End Sub
    ''' <summary>
    ''' The validation result is shown through Mensaje, so a result of "0" displays nothing.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox2, TextBox3, "CodTipoCuenta", "TipoCuenta", "NumTipoCuenta", EmpCodigo))
    End Sub
    ''' <summary>
    ''' The description is stored in upper case. A blank one only triggers a warning here; Grabar is
    ''' what refuses to save it.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        TextBox3.Text = TextBox3.Text.ToUpper
        If TextBox3.Text.Length = 0 Then
            Mensaje("Descripcion no puede quedar en blanco")
        End If
    End Sub
    ''' <summary>
    ''' Keeps the radio buttons in step with the loaded flag. Val("") is 0, so an empty box selects
    ''' No, and values other than 0 or 1 leave the buttons as they are.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If Val(TextBox4.Text) = 0 Then
            No.Checked = True
        End If
        If Val(TextBox4.Text) = 1 Then
            Si.Checked = True
        End If
    End Sub
    ''' <summary>
    ''' The reverse direction of TextBox4_TextChanged. Each change of the option writes 1 or 0 back
    ''' into TextBox4.
    ''' </summary>
    Private Sub Si_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Si.CheckedChanged
        If Si.Checked = True Then
            TextBox4.Text = 1
        Else
            TextBox4.Text = 0
        End If
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InformeTipoCuenta()
    End Sub

    ''' <summary>
    ''' Shows the list of the company's types, each with whether it is the default.
    ''' </summary>
    Public Sub InformeTipoCuenta()
        Dim ventana As New VerInformes
        Dim ruta As String = ann.AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        reporte = New Reportes.InfTipoCuenta
        ' The data set is built from the schema file found above, filtered by the current company
        ' and branch codes, and labelled with their descriptions.
        reporte.SetDataSource(New TalnoTec.Informes().InfTipoCuenta(ruta & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ' The viewer is shown modeless and maximized, so the form stays usable while the report is
        ' open.
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

End Class
