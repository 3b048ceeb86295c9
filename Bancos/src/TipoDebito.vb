' Runs a Windows Forms screen for the company's debit types, where the user can browse, create,
' modify, delete, search and report on them. VerificarDatos loads the list of keys into ds through
' Recorrer, but only while CargarDatos is True. The navigation buttons move the BindingContext
' position over ds, and AsignarDataBinds passes the key at that position to
' AsignarDataBindsBuscar, which reads the full row through Leer into DsMover and copies it into
' the controls. Nuevo and Modificar switch to editing mode, and Grabar or Cancelar switch back and
' set CargarDatos so that the next read reloads; the caption of cmdGrabar ("&Grabar" or "&Grabar
' Mod.") tells Grabar whether to insert or update. The table-specific parts sit in the overridable
' members Tabla, Titulo, Recorrer, Leer, Insertar, Actualizar, Borrar and Informe, so a derived
' form can replace them. Window state and gradient colours are kept in ElriVo.xml: Load reads them
' and Closing writes them back.
Imports TextConta
Imports MetroFramework.Forms
Imports MetroFramework.Components

Public Class TipoDebito
    ''' <summary>
    ''' Data access object behind Recorrer, Leer, Insertar, Actualizar, Borrar and Modificar's save;
    ''' each call passes EmpCodigo so the work stays within the current company.
    ''' </summary>
    Dim sentTipoDebito As New SentTipoDebito.SentTipoDebito
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' True means ds is stale and the next VerificarDatos reloads it. It starts True so that Load
    ''' fills ds, and Grabar, Cancelar and Eliminar set it again after changing the data.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' Holds the list of keys; the BindingContext position over its "Table" marks the current
    ''' record for the navigation buttons.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Holds the single full row of the record on screen, replaced by Leer's result each time a
    ''' record is shown.
    ''' </summary>
    Dim DsMover As New DataSet
    Dim color1, color2 As String
    ''' <summary>
    ''' Both are filled from the chosen account when the account search dialog in TxtConta1_KeyPress
    ''' returns OK.
    ''' </summary>
    Dim temp_cuenta As Long
    Dim codigo_contable As Long
    Dim candecimal As Long = CANDECIMALESIMPORTE

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Also handles Resize, so color1 and color2 hold the current colour names even if neither
    ''' picker was touched. These fields are filled only here and are written to ElriVo.xml on
    ''' closing.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged, MyBase.Resize
        ' The background gradient is drawn from the two picker colours, so the form must repaint
        ' for a new colour to show.
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor over the client area. Any exception while painting is swallowed, for
    ''' example the one LinearGradientBrush raises for an empty rectangle when the client area has
    ''' zero size, so a failed paint never escapes the paint cycle.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim linGrBrush As Brush
        Try
            linGrBrush = New Drawing2D.LinearGradientBrush( _
                Me.ClientRectangle, _
                TopLeftColor.Color, _
                BottomRightColor.Color, _
                Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(linGrBrush, Me.ClientRectangle)
        Catch

        Finally
            ' linGrBrush is still Nothing when the brush constructor threw, so it is disposed only
            ' if it was created.
            If Not linGrBrush Is Nothing Then
                linGrBrush.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is computed from ClientRectangle, so after a size change the whole form is
    ''' redrawn rather than only the newly exposed strip.
    ''' </summary>
    Private Sub TipoDebito_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Restores the window state and gradient colours from ElriVo.xml beside the executing
    ''' assembly, under the screen's name (TipoDebito, TipoDebitoColor1, TipoDebitoColor2). The file
    ''' must exist and contain configuration/Usuario. Each add element needs a key attribute, and
    ''' the keys read here also need a value attribute, or this throws from the Load handler. Keys
    ''' that are absent leave the designer defaults in place.
    ''' </summary>
    Sub Configuraciones()
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim RutaAp As String = asm.Location
        Dim sRutaAp As String = RutaAp
        ' ElriVo.xml is looked up in the folder of the running assembly, not the current
        ' directory.
        sRutaAp = System.IO.Path.GetDirectoryName(RutaAp)
        Dim info As New System.IO.FileInfo(sRutaAp & "\ElriVo.xml")
        Dim f As New System.Xml.XmlDocument
        f.Load(info.FullName)
        For Each Nodo As System.Xml.XmlNode In f.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name Then
                    ' A value of "1" maximizes the window; any other value, "0" included, gives
                    ' the normal state.
                    If Nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name & "Color1" Then
                    TopLeftColor.Color = Color.FromName(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name & "Color2" Then
                    BottomRightColor.Color = Color.FromName(Nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes the window state ("1" maximized, "0" otherwise) and the colour names back into the
    ''' add elements whose keys match this form's name. It only changes existing elements and never
    ''' adds one, so a key missing from the file is never saved. It needs the same file structure
    ''' that Configuraciones needs, and it throws from the closing handler otherwise.
    ''' </summary>
    Private Sub TipoDebito_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim RutaAp As String = asm.Location
        Dim sRutaAp As String = RutaAp
        sRutaAp = System.IO.Path.GetDirectoryName(RutaAp)
        Dim info As New System.IO.FileInfo(sRutaAp & "\ElriVo.xml")
        Dim f As New System.Xml.XmlDocument
        f.Load(info.FullName)
        For Each Nodo As System.Xml.XmlNode In f.Item("configuration").Item("Usuario")
            If Nodo.Name = "add" Then
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name & "Color1" Then
                    Nodo.Attributes.GetNamedItem("value").Value = color1
                End If
                If Nodo.Attributes.GetNamedItem("key").Value = Me.Name & "Color2" Then
                    Nodo.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        ' Rewrites the whole file, so the settings of other screens in it are kept exactly as they
        ' were loaded.
        f.Save(info.FullName)
    End Sub
    ''' <summary>
    ''' Escape (code 27) closes the form; AsignarEventos hooks this to the KeyPress of the controls
    ''' it walks.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim key As Short = Asc(e.KeyChar)
        If key = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Styles the direct children of elControl and hooks Escape on them. It does not recurse, so
    ''' controls nested inside a container are neither styled nor hooked. Controls are matched by
    ''' exact class name, so a subclass with a different name is skipped. Each size is the global
    ''' TAMANOn plus a quarter point, for example 8 gives an 8.25-point font, and each colour is
    ''' CONCOLORn split into red, green and blue by Funcion.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim f As New Funcion.Funcion
        Dim sng1 As Single = CDbl(TAMANO1) + 0.25
        Dim sng2 As Single = CDbl(TAMANO2) + 0.25
        Dim sng3 As Single = CDbl(TAMANO3) + 0.25
        Dim sng4 As Single = CDbl(TAMANO4) + 0.25
        For Each ctl As Control In elControl.Controls
            AddHandler ctl.KeyPress, AddressOf Salir
            ' Input controls, the accounting TxtConta box included, share size 1 and colour 1.
            If ctl.GetType.Name = "TextBox" Or ctl.GetType.Name = "RadioButton" Or ctl.GetType.Name = "TxtConta" Or ctl.GetType.Name = "ComboBox" Then
                ctl.Font = New System.Drawing.Font("Microsoft Sans Serif", sng1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = System.Drawing.Color.FromArgb(f.ColorRed(CONCOLOR1), f.ColorGreen(CONCOLOR1), f.ColorBlue(CONCOLOR1))
            End If
            If ctl.GetType.Name = "Label" Or ctl.GetType.Name = "GroupBox" Then
                ctl.Font = New System.Drawing.Font("Microsoft Sans Serif", sng2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = System.Drawing.Color.FromArgb(f.ColorRed(CONCOLOR2), f.ColorGreen(CONCOLOR2), f.ColorBlue(CONCOLOR2))
            End If
            ' CheckBoxes take the input font size but their own colour, CONCOLOR4.
            If ctl.GetType.Name = "CheckBox" Then
                ctl.Font = New System.Drawing.Font("Microsoft Sans Serif", sng1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = System.Drawing.Color.FromArgb(f.ColorRed(CONCOLOR4), f.ColorGreen(CONCOLOR4), f.ColorBlue(CONCOLOR4))
            End If
            ' Buttons use size 3 and colour 3.
            If ctl.GetType.Name = "Button" Then
                ctl.Font = New System.Drawing.Font("Microsoft Sans Serif", sng3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = System.Drawing.Color.FromArgb(f.ColorRed(CONCOLOR3), f.ColorGreen(CONCOLOR3), f.ColorBlue(CONCOLOR3))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Browsing mode: everything is enabled except Grabar and Cancelar, which only make sense while
    ''' editing.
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
    ''' <summary>
    ''' Editing mode: only Grabar and Cancelar stay enabled, so the record cannot change under an
    ''' unsaved edit and nothing can be deleted or searched meanwhile.
    ''' </summary>
    Public Sub DeshabilitarBotones()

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
    ''' The text "0" means nothing to show and is skipped; crear_validated_codigo returns it when
    ''' the code is fine. Any other text appears in WinPopup1, which shows itself and fades out on
    ''' its own.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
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
    ''' Reloads only when flagged, then shows a record. Because Recorrer returns a new DataSet, the
    ''' BindingContext keeps a fresh position for it, so the record shown after a reload is the
    ''' first row.
    ''' </summary>
    Public Sub VerificarDatos()
        If CargarDatos = True Then
            ds.Clear()
            ds = Recorrer()
            Call AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Blanks the visible fields and hides TextBox1 (the internal key) and TextBox4/TextBox5 (the
    ''' 0/1 flags). TxtConta1.Tag goes to 0, so Insertar sends account key 0 unless
    ''' TxtConta1_Validated sets a real one. The tab order is reset so that the code comes first and
    ''' the description second.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox5.Text = ""
        TextBox4.Text = ""
        Label13.Text = ""
        TextBox1.Visible = False
        TextBox4.Visible = False
        TextBox5.Visible = False
        TxtConta1.Reset = True
        TxtConta1.Mask = TxtConta1.Mask
        TxtConta1.DataBindings.Clear()
        TxtConta1.Tag = 0
        TextBox2.TabIndex = 1
        TextBox3.TabIndex = 2

    End Sub
    ''' <summary>
    ''' Sets captions and tooltips at runtime. The "&amp;Grabar" caption set here is also the
    ''' insert-mode marker that Grabar and Cancelar compare against.
    ''' </summary>
    Public Sub texto()
        Label1.Text = "Código"
        Label2.Text = "Descripcion"
        Label3.Text = "Cuenta Contable*"
        Label4.Text = "Imprime Cheque"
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
    ''' The order matters: AsignarEventos styles the controls before texto and Configuraciones run.
    ''' If Configuraciones throws because ElriVo.xml is missing or malformed, the handler stops
    ''' before the buttons are set and the data is loaded.
    ''' </summary>
    Private Sub TipoDebito_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Call AsignarEventos(Me)
        Call Limpiar()
        Call texto()
        Call Configuraciones()
        Call HabilitarBotones()
        Call VerificarDatos()

    End Sub
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Call Nuevo()
    End Sub
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Call Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Call Grabar()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Call Cancelar()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Call Eliminar()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Call Primero()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Call Anterior()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Call Siguiente()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Call Ultimo()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Call Buscar()
    End Sub
    Public Sub Nuevo()
        Try
            Call DeshabilitarBotones()
            Call Limpiar()
            TextBox2.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        End Try
    End Sub
    ''' <summary>
    ''' The code is made read-only because Actualizar sends it only as data while TextBox1
    ''' identifies the row. Changing the caption switches Grabar into update mode.
    ''' </summary>
    Public Sub Modificar()
        Try
            TextBox2.ReadOnly = True
            Call DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            TextBox3.Focus()
        Catch
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Checks the code first, then the description, and stops at the first one that is blank. It
    ''' then copies the Si state into TextBox4 and the RadioButton1 state into TextBox5 as 1 or 0,
    ''' which Insertar and Actualizar send. The cmdGrabar caption decides whether to insert
    ''' ("&amp;Grabar") or update ("&amp;Grabar Mod.").
    ''' </summary>
    Public Sub Grabar()
        If TextBox2.Text.Length = 0 Then
            Mensaje("El Código no puede quedar en blanco")
            TextBox2.Focus()
        Else
            If TextBox3.Text.Length = 0 Then
                Mensaje("La Descripción no puede quedar en blanco")
                TextBox3.Focus()
            Else
                If Si.Checked Then
                    TextBox4.Text = 1
                Else
                    TextBox4.Text = 0
                End If
                If RadioButton1.Checked Then
                    TextBox5.Text = 1
                Else
                    TextBox5.Text = 0
                End If
                If cmdGrabar.Text = "&Grabar" Then
                    If Insertar() <> 0 Then
                        Mensaje("Registro guardado correctamente")
                    Else
                        ' A failed insert clears the form, so whatever was typed is lost.
                        Mensaje("Registro no se guardado correctamente")
                        Call Limpiar()
                    End If
                End If

                ' Insert mode never changes the caption, so at most one of the two blocks runs per
                ' call.
                If cmdGrabar.Text = "&Grabar Mod." Then
                    If Actualizar() <> 0 Then
                        Mensaje("Registro Modificado")
                    Else
                        Mensaje("Registro No se Modifico")
                    End If
                End If

                TextBox2.ReadOnly = False
                Call HabilitarBotones()
                cmdNuevo.Focus()
                CargarDatos = True
                ' After an update, only the caption is reset; ds is reloaded at the next
                ' navigation. After an insert, ds is reloaded at once and the view jumps to the
                ' last row of the new list.
                If cmdGrabar.Text = "&Grabar Mod." Then
                    cmdGrabar.Text = "&Grabar"
                Else
                    Call Limpiar()
                    Call VerificarDatos()
                    Me.BindingContext.Item(ds, "Table").Position = Me.BindingContext.Item(ds, "Table").Count - 1
                    Call AsignarDataBinds(ds)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns to browsing mode. After a cancelled modification the edited text stays on screen
    ''' until the next navigation, which reloads ds because CargarDatos is set. After a cancelled
    ''' new record the form is cleared and the first record is shown again.
    ''' </summary>
    Private Sub Cancelar()
        TextBox2.ReadOnly = False
        Call HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Call Limpiar()
            Call VerificarDatos()
        End If
    End Sub

    Public Sub Eliminar()
        ' TextBox1 holds the internal key, so blank or 0 means no record is shown and there is
        ' nothing to delete.
        If Val(TextBox1.Text) = 0 Then Exit Sub
        Dim ventanaMensaje As New frmMensaje
        ventanaMensaje.lblMensaje.Text = "Esta seguro de eliminar la Descripcion & " + TextBox3.Text + "?"
        ventanaMensaje.ShowDialog()
        ' Only the Yes answer of frmMensaje deletes; any other result does nothing.
        If ventanaMensaje.DialogResult = DialogResult.Yes Then
            If Borrar() = True Then
                Call Limpiar()
                CargarDatos = True
                Call VerificarDatos()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
    End Sub
    Public Sub Primero()
        Call VerificarDatos()
        Me.BindingContext.Item(ds, "Table").Position = 0
        Call AsignarDataBinds(ds)
    End Sub
    ''' <summary>
    ''' CurrencyManager clamps the position to the rows that exist, so Siguiente on the last row and
    ''' Anterior on the first row stay where they are.
    ''' </summary>
    Public Sub Siguiente()
        Call VerificarDatos()
        Me.BindingContext.Item(ds, "Table").Position += 1
        Call AsignarDataBinds(ds)
    End Sub
    Public Sub Anterior()
        Call VerificarDatos()
        Me.BindingContext.Item(ds, "Table").Position -= 1
        Call AsignarDataBinds(ds)
    End Sub
    Public Sub Ultimo()
        Call VerificarDatos()
        Me.BindingContext.Item(ds, "Table").Position = Me.BindingContext.Item(ds, "Table").Count - 1
        Call AsignarDataBinds(ds)
    End Sub
    Private Sub Buscar()
        ' The column names are built from Tabla(), for example DESTIPODEBITO, CODTIPODEBITO and
        ' NUMTIPODEBITO. The chosen internal key comes back in the global Campo_clave_tablas, and
        ' 0 means nothing was chosen.
        Call Buscar_Tabla(Tabla(), "DES" & Tabla(), "COD" & Tabla(), "NUM" & Tabla(), "Buscar " & Titulo(), "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas = 0 Then Exit Sub
        ' The found key goes into TextBox1 so that Modificar's save and Eliminar act on the found
        ' record rather than on the one at ds's position.
        TextBox1.Text = Campo_clave_tablas
        Call AsignarDataBindsBuscar(Campo_clave_tablas)
    End Sub
    ''' <summary>
    ''' Shows the record at the current position of ds. ds supplies only the internal key
    ''' (CODTipoDebito), copied into TextBox1 through a binding that is cleared again; the rest is
    ''' shown as AsignarDataBindsBuscar shows it for that key.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        TextBox1.DataBindings.Clear()
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.COD" & Tabla()))
        TextBox1.DataBindings.Clear()
        ' Val turns the key text into a number; blank text becomes 0.
        Call AsignarDataBindsBuscar(Val(TextBox1.Text))
    End Sub
    ''' <summary>
    ''' Shows the record of key parametro_busqueda, as Leer reads it into DsMover. The bindings are
    ''' added only to copy values into the controls and are then cleared, so later typing never
    ''' writes back into the data set. After a search the position in ds does not move, so the next
    ''' navigation step continues from where it was before the search.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label13.DataBindings.Clear()
        TxtConta1.DataBindings.Clear()
        ' The previous row is discarded before Leer supplies a new DataSet, so DsMover never holds
        ' more than the record on screen.
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = Leer(parametro_busqueda)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUM" & Tabla()))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DES" & Tabla()))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.PRIORIDAD"))
        ' Only the debit types say whether they print a cheque.
        If DsMover.Tables("Table").Columns.Contains("IMPRIMECHEQUE") Then TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPRIMECHEQUE"))
        TxtConta1.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMPLANCUENTA"))
        TxtConta1.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODPLANCUENTA"))
        Label13.DataBindings.Add(New Binding("Text", DsMover, "Table.DESPLANCUENTA"))

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()


        ' Cuenta 0 means the record has no account, so the box is reset to an empty mask.
        ' Otherwise SetText re-enters the bound number so that it is shown in the account format.
        If TxtConta1.Cuenta = 0 Then
            TxtConta1.Reset = True
        Else
            TxtConta1.SetText(TxtConta1.Text)
        End If

        ' When the IMPRIMECHEQUE column is absent, TextBox5 is not bound and keeps its previous
        ' text, so that text picks the radio button. Only "1" checks RadioButton1; anything else,
        ' blank included, checks RadioButton2.
        If TextBox5.Text.Trim = "1" Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        ' TxtConta1's bindings are cleared last because Cuenta, Text and Tag had to be read from
        ' them above.
        TxtConta1.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Only letters (Spanish ones included), digits, space, the symbols /&amp;#@, Backspace and
    ''' Enter get through, so a key such as "-" is swallowed. Enter moves focus to RadioButton1,
    ''' past No.
    ''' </summary>
    Private Sub Si_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Si.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        Dim strValid As String
        strValid = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(strValid, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                RadioButton1.Focus()
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter as on Si. Enter goes to Grabar while editing, or to Nuevo while browsing.
    ''' </summary>
    Private Sub no_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles No.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        Dim strValid As String
        strValid = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(strValid, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter on the code field; Enter moves on to the description.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        Dim strValid As String
        strValid = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(strValid, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TextBox3.Focus()
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter on the description; Enter moves on to the account box.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        Dim strValid As String
        strValid = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(strValid, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                TxtConta1.Focus()

            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' With the description the only neighbour, both Up and Down go to it.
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
                TxtConta1.Focus()
        End Select
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' The local variable named Mensaje hides the Mensaje method, which is why the call below
        ' goes through Me. A result of "0" means the code raised nothing to report.
        Dim Mensaje As String = sentFuncion.crear_validated_codigo(cmdGrabar, TextBox2, TextBox3, "COD" & Tabla(), Tabla(), "NUM" & Tabla(), EmpCodigo)
        Call Me.Mensaje(Mensaje)
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' The description is stored upper-case. A blank one only shows a message, and focus still
        ' leaves the field.
        TextBox3.Text = TextBox3.Text.ToUpper
        If TextBox3.Text.Length = 0 Then
            Mensaje("Descripcion no puede quedar en blanco")
        End If
    End Sub
    ''' <summary>
    ''' This keeps Si/No in step with the 0/1 flag bound from PRIORIDAD. Val gives 0 for blank text,
    ''' so No is checked; a value other than 0 or 1 changes neither.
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
    ''' Writing TextBox4 fires TextChanged again, but that handler checks the same option already
    ''' checked, so the two handlers settle after one round.
    ''' </summary>
    Private Sub Si_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Si.CheckedChanged
        If Si.Checked Then
            TextBox4.Text = 1
        Else
            TextBox4.Text = 0
        End If
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Informe()
    End Sub

    ''' <summary>
    ''' The table the screen keeps: its columns COD, NUM and DES followed by this name are the key,
    ''' the code and the description it browses, searches and checks.
    ''' </summary>
    Protected Overridable Function Tabla() As String
        Return "TIPODEBITO"
    End Function
    ''' <summary>What the types are, in the caption of the search.</summary>
    Protected Overridable Function Titulo() As String
        Return "Tipo de Débito"
    End Function
    ''' <summary>The keys of the company's types, in the order the buttons browse them.</summary>
    Protected Overridable Function Recorrer() As DataSet
        Return sentTipoDebito.DsRecorrerCodigo(EmpCodigo)
    End Function
    ''' <summary>
    ''' Returns the full row of one key for the company. AsignarDataBindsBuscar binds NUM and DES
    ''' plus the table name, and PRIORIDAD, NUMPLANCUENTA, CODPLANCUENTA and DESPLANCUENTA, so these
    ''' columns must exist in "Table"; IMPRIMECHEQUE is optional.
    ''' </summary>
    Protected Overridable Function Leer(ByVal codigo As Long) As DataSet
        Return sentTipoDebito.DsRecorrerDescripcion(codigo, EmpCodigo)
    End Function
    ''' <summary>
    ''' Inserts the type shown; non-zero when it was. Val(TxtConta1.Tag) is the internal account key
    ''' set by TxtConta1_Validated (0 after Nuevo's Limpiar), not the account number shown.
    ''' </summary>
    Protected Overridable Function Insertar() As Long
        Return sentTipoDebito.Insertar(TextBox2.Text, TextBox3.Text, Val(TxtConta1.Tag), TextBox4.Text, TextBox5.Text, RTrim(Label13.Text), UsuCodigo, EmpCodigo)
    End Function
    ''' <summary>
    ''' Saves the modification of the type shown; non-zero when it was. The row is identified by the
    ''' hidden key in TextBox1; the code in TextBox2 is read-only during an edit and goes only as data.
    ''' </summary>
    Protected Overridable Function Actualizar() As Long
        Return sentTipoDebito.Modificar(TextBox1.Text, TextBox3.Text, Val(TxtConta1.Tag), TextBox4.Text, TextBox5.Text, RTrim(TextBox2.Text), RTrim(Label13.Text), UsuCodigo, EmpCodigo)
    End Function
    ''' <summary>
    ''' Deletes by the hidden key in TextBox1; the code, the description and the account description
    ''' are passed along with it. True means the row was deleted.
    ''' </summary>
    Protected Overridable Function Borrar() As Boolean
        Return sentTipoDebito.Eliminar(TextBox1.Text, RTrim(TextBox2.Text), RTrim(TextBox3.Text), RTrim(Label13.Text), UsuCodigo, EmpCodigo)
    End Function
    ''' <summary>
    ''' Shows the list of the company's types, each with whether it is the default.
    ''' </summary>
    Protected Overridable Sub Informe()
        VerInformes.Mostrar(New Reportes.InfTipoDebito, Function(xsd) New TalnoTec.Informes().InfTipoDebito(xsd, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
    End Sub
    Private Sub TxtConta1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtConta1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                Si.Focus()
        End Select

    End Sub
    ''' <summary>
    ''' The asterisk (42) opens the account search, limited to postable accounts (asentable = 1),
    ''' and writes the chosen account number into the box. Marking the key handled keeps the "*" out
    ''' of the text. The internal account key in Tag is set later by TxtConta1_Validated when focus
    ''' leaves. Enter moves to Si only while editing.
    ''' </summary>
    Private Sub TxtConta1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        If key = 42 Then
            Dim modal As New BuscarCuenta
            Dim f As New Funcion.Funcion
            modal.Text = "Buscar cuenta contable"
            modal.CargarConoSinAsentables("  and asentable = 1")
            modal.ShowDialog()
            If modal.DialogResult = DialogResult.OK Then
                Dim par As Parametros = modal.ResultadoBusqueda
                temp_cuenta = Val(par.CodBuscarCuenta)
                codigo_contable = CType(par.NumBuscarCuenta, Long)
                Me.TxtConta1.SetText(par.NumBuscarCuenta)
            End If
            modal.Dispose()
            e.Handled = True
        End If
        If key = 13 Then
            If cmdGrabar.Enabled = True Then
                Si.Focus()
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Turns the typed account number into the internal key that Insertar and Actualizar send. The
    ''' number must match a postable account of the company; the extra condition is appended to the
    ''' company code, as in the search filter. A match shows the account description and stores the
    ''' key in Tag. No match resets the box and sets Tag to 0. An empty account ("0") also sets Tag
    ''' to 0.
    ''' </summary>
    Private Sub TxtConta1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtConta1.Validated
        If TxtConta1.Cuenta <> "0" Then
            Dim cod_contable As Long = sentFuncion.Validar_Tabla("CODPLANCUENTA", "PLANCUENTAS", "NUMPLANCUENTA", TxtConta1.Cuenta, EmpCodigo & "  and asentable = 1")
            If cod_contable <> 0 Then
                Label13.Text = sentFuncion.Descripcion_Tabla("DESPLANCUENTA", "PLANCUENTAS", "CODPLANCUENTA", cod_contable.ToString, EmpCodigo)
                Me.TxtConta1.Tag = cod_contable
            Else
                Mensaje("La cuenta contable no existe, ingrese otra")
                Me.TxtConta1.Cuenta = "0"
                Me.TxtConta1.Reset = True
                Me.TxtConta1.Mask = TxtConta1.Mask
                Me.TxtConta1.Tag = 0
            End If
        Else
            Dim cod_contable As New Long
            cod_contable = 0
            Me.TxtConta1.Tag = cod_contable
        End If
    End Sub
    ''' <summary>
    ''' TextBox5 follows RadioButton1 as 1 or 0; when RadioButton2 takes the check, RadioButton1's
    ''' unchecking writes the 0.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            TextBox5.Text = 1
        Else
            TextBox5.Text = 0
        End If
    End Sub
    ''' <summary>
    ''' Same filter as the other options; Enter goes to Grabar while editing, or to Nuevo while
    ''' browsing.
    ''' </summary>
    Private Sub RadioButton2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RadioButton2.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        Dim strValid As String
        strValid = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(strValid, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same filter and Enter routing as RadioButton2.
    ''' </summary>
    Private Sub RadioButton1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RadioButton1.KeyPress
        Dim key As Short = Asc(e.KeyChar)
        Dim strValid As String
        strValid = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(strValid, Chr(key)) = 0 Then
            key = 0
        Else
            If key = 13 Then
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
        If key = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtConta1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtConta1.TextChanged

    End Sub
End Class
