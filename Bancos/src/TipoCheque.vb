' A Windows Forms screen that lists, creates, edits, deletes and reports the cheque types of the
' current company (EmpCodigo), with a diagonal gradient background and a window state kept in
' ElriVo.xml. Load styles the controls, reads the settings and fills ds, the company's list. The
' current row's CODTIPOCHEQUE selects the detail record that is loaded into DsMover and copied
' into the text boxes. The CargarDatos flag decides when VerificarDatos queries ds again. The
' caption of cmdGrabar also serves as the mode flag that tells Grabar whether to insert or to
' modify. HabilitarBotones and DeshabilitarBotones switch between browsing and editing, and
' closing the form writes the window state and colours back to the XML.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Public Class TipoCheque
    Dim sentenciaTipoCheque As New SentTipoCheque.SentTipoCheque
    Dim sentFuncion As New Funcion.Funcion
    Dim ann As New Funcion.Sistema
    ''' <summary>
    ''' When True, the next VerificarDatos call queries ds again. Saving, cancelling and deleting
    ''' set it so the list reflects the change, and VerificarDatos clears it after loading.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' The company's full list of cheque types. Its BindingContext position is the browsing cursor
    ''' that the navigation buttons move.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Holds only the record whose code is currently shown. It is replaced each time a record is
    ''' displayed and is never navigated.
    ''' </summary>
    Dim DsMover As New DataSet
    ''' <summary>
    ''' Colour names captured by ColorChanged and written back to the settings file when the form
    ''' closes.
    ''' </summary>
    Dim color1 As String
    Dim color2 As String

    ''' <summary>
    ''' Repaints because the gradient is computed from the current colours and client size. The
    ''' colours are kept as Color.Name strings so that Configuraciones can rebuild them with
    ''' Color.FromName the next time the form opens.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged, Me.Resize
        'Refrescamos el Form para que sea redibujado.
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a gradient from top-left to bottom-right instead of the
    ''' default flat background. A zero-sized client area, as when the form is minimized, makes the
    ''' LinearGradientBrush constructor throw. The empty Catch then leaves the background unpainted,
    ''' and Finally still disposes any brush that was built.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim ListGradientBrush As Brush = Nothing
        Try
            ListGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            'Rellenamos el rectangulo del formulario creado
            'Con el Uso de un Pincel Creado.
            e.Graphics.FillRectangle(ListGradientBrush, Me.ClientRectangle)
        Catch
        Finally
            If ListGradientBrush IsNot Nothing Then ListGradientBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Also refreshes on resize, overlapping the Resize handling in ColorChanged; either one
    ''' rebuilds the gradient for the new size.
    ''' </summary>
    Private Sub TipoCheque_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub

    ''' <summary>
    ''' Reads window state and colours from ElriVo.xml beside the executing assembly. A missing
    ''' file or element, or an add entry without a key or value attribute, throws.
    ''' </summary>
    Sub Configuraciones()
        Dim vAssemb As Assembly = Assembly.GetExecutingAssembly 'Obtiene las propiedades del ensamblado
        Dim VarStr As String = vAssemb.Location 'Obtiene la ruta del ejecutable
        Dim RutaApp As String = VarStr
        RutaApp = Path.GetDirectoryName(VarStr)

        ' The file is looked up beside the executing assembly, not in the current directory, so it
        ' goes with the executable wherever it runs from.
        Dim fic As New FileInfo(RutaApp + "\ElriVo.xml")

        Dim doc As New XmlDocument
        doc.Load(fic.FullName)
        ' Only add elements under configuration/Usuario are read. Key TipoCheque maximizes the
        ' window for value 1 and uses the normal state for anything else, and the two colour keys
        ' set the picker colours.
        For Each nodo As XmlNode In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "TipoCheque" Then
                    If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "TipoChequeColor1" Then
                    TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "TipoChequeColor2" Then
                    BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next nodo
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones: it rewrites the three add entries in place and saves the whole
    ''' document. Keys that are absent are not created, and a missing file, element or attribute
    ''' throws here, while the form is closing.
    ''' </summary>
    Private Sub TipoCheque_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim vAssemb As Assembly = Assembly.GetExecutingAssembly 'Obtiene las propiedades del ensamblado
        Dim VarStr As String = vAssemb.Location 'Obtiene la ruta del ejecutable
        Dim RutaApp As String = VarStr
        RutaApp = Path.GetDirectoryName(VarStr)

        Dim fic As New FileInfo(RutaApp + "\ElriVo.xml")

        Dim doc As New XmlDocument
        doc.Load(fic.FullName)
        For Each nodo As XmlNode In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "TipoCheque" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "TipoChequeColor1" Then
                    ' color1 and color2 hold the names ColorChanged last captured; that handler
                    ' also runs on every resize.
                    nodo.Attributes.GetNamedItem("value").Value = color1
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "TipoChequeColor2" Then
                    nodo.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next nodo

        doc.Save(fic.FullName)
    End Sub

    ''' <summary>
    ''' Attached by AsignarEventos to each top-level control, so Esc (character 27) closes the form
    ''' from whichever of them has the focus.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Select Case Asc(e.KeyChar)
            Case 27
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Only the form's direct children are visited, so controls inside a GroupBox or another
    ''' container get neither the Esc handler nor the styling. Matching uses the exact runtime type
    ''' name, so a subclass with a different name is skipped. Inputs and check boxes use size
    ''' TAMANO1, labels and group boxes TAMANO2 and buttons TAMANO3, each plus 0.25 point. Colours
    ''' come from the CONCOLOR values, split into red, green and blue by Funcion.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim ctrl As Control
        Dim Fun As New Funcion.Funcion
        Dim x1 As Single
        Dim x2 As Single
        Dim x3 As Single
        Dim x4 As Single
        x1 = TAMANO1 + 0.25
        x2 = TAMANO2 + 0.25
        x3 = TAMANO3 + 0.25
        x4 = TAMANO4 + 0.25
        For Each ctrl In elControl.Controls
            AddHandler ctrl.KeyPress, AddressOf Salir

            If ctrl.GetType.Name = "TextBox" _
            Or ctrl.GetType.Name = "RadioButton" _
            Or ctrl.GetType.Name = "TxtConta" _
            Or ctrl.GetType.Name = "ComboBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", x1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(Fun.ColorRed(CONCOLOR1), Fun.ColorGreen(CONCOLOR1), Fun.ColorBlue(CONCOLOR1))
            End If
            If ctrl.GetType.Name = "Label" _
            Or ctrl.GetType.Name = "GroupBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", x2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(Fun.ColorRed(CONCOLOR2), Fun.ColorGreen(CONCOLOR2), Fun.ColorBlue(CONCOLOR2))
            End If
            If ctrl.GetType.Name = "CheckBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", x1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(Fun.ColorRed(CONCOLOR4), Fun.ColorGreen(CONCOLOR4), Fun.ColorBlue(CONCOLOR4))
            End If
            If ctrl.GetType.Name = "Button" Then
                ctrl.Font = New Font("Microsoft Sans Serif", x3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(Fun.ColorRed(CONCOLOR3), Fun.ColorGreen(CONCOLOR3), Fun.ColorBlue(CONCOLOR3))
            End If
        Next ctrl
    End Sub

    ''' <summary>
    ''' Browsing state: every button except Grabar and Cancelar is enabled. Grabar and Cancelar call
    ''' this to leave editing; a validation failure in Grabar skips it, so the form stays in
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
    ''' Editing state, the exact inverse of HabilitarBotones: only Grabar and Cancelar stay usable,
    ''' so the user cannot navigate away while cmdGrabar still carries a modify caption.
    ''' </summary>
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
    ''' The string "0" means no message. The result of crear_validated_codigo is passed straight in,
    ''' so that value silences it. Any other text goes to the WinPopup component, set to show itself
    ''' and fade away.
    ''' </summary>
    Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar = "0" Then Exit Sub

        Me.WinPopup1.WinPopupTitulo = "ElriVo"
        Me.WinPopup1.WinPopupMensaje = mensaje_desplegar
        Me.WinPopup1.WinPopupAutoHide = True
        Me.WinPopup1.WinPopupGosthSpeed = 25
        Me.WinPopup1.WinPopupAutoShow = True
        Me.WinPopup1.WinPopupGosth = True
    End Sub

    ''' <summary>
    ''' Queries the list only when CargarDatos is set, then shows the current row. Because ds is
    ''' replaced by a new DataSet, its BindingContext entry is new and starts at the first row, so a
    ''' reload always returns to position 0.
    ''' </summary>
    Sub VerificarDatos()
        If CargarDatos Then
            ds.Clear()
            ds = sentenciaTipoCheque.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the visible inputs and hides TextBox1 (the record's code) and TextBox4 (the 0/1
    ''' default flag). Emptying TextBox1 makes Eliminar see Val = 0 and do nothing until a record is
    ''' shown again. TextBox4 keeps its text, so the Si/No choice carries over.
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

    ''' <summary>
    ''' Sets captions, accelerator letters and tooltips in code. The "&amp;Grabar" caption set here
    ''' is also the insert-mode value that Grabar compares against.
    ''' </summary>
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
    ''' texto must run before any save so that cmdGrabar holds the insert caption. VerificarDatos
    ''' runs last and, with CargarDatos initially True, loads the list and shows its first row.
    ''' </summary>
    Private Sub TipoCheque_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub

    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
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
    ''' Enters insert mode: cmdGrabar keeps the "&amp;Grabar" caption, which is what Grabar tests
    ''' before calling Insertar.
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
    ''' Switches cmdGrabar's caption to "&amp;Grabar Mod.", the flag that Grabar and Cancelar read
    ''' as modify mode. TextBox2 is locked, so the number passed to sentenciaTipoCheque.Modificar is
    ''' the loaded one and only the description and the default can change.
    ''' </summary>
    Sub Modificar()
        Try
            TextBox2.ReadOnly = True
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            TextBox3.Focus()
        Catch
            Mensaje("Ha ocurrido un error grave!!")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Requires a number and a description; otherwise it stays in edit mode and focuses the empty
    ''' field. TextBox4 is set from Si to 1 or 0 before saving. Insertar reports success as a
    ''' nonzero Integer and Modificar as True. Example of an insert: Limpiar clears the inputs,
    ''' CargarDatos is True so VerificarDatos reloads ds, the cursor moves to Count - 1 (position 4
    ''' with 5 rows), and that row is displayed.
    ''' </summary>
    Sub Grabar()

        If TextBox2.Text.Length = 0 Then
            Mensaje("El Código no puede quedar en blanco")
            TextBox2.Focus()
            Exit Sub
        ElseIf TextBox3.Text.Length = 0 Then
            Mensaje("La Descripción no puede quedar en blanco")
            TextBox3.Focus()
            Exit Sub
        Else
            If Si.Checked = True Then
                TextBox4.Text = 1
            Else
                TextBox4.Text = 0
            End If
            If cmdGrabar.Text = "&Grabar" Then
                Dim i As Integer
                i = sentenciaTipoCheque.Insertar(TextBox2.Text, TextBox3.Text, TextBox4.Text, UsuCodigo, EmpCodigo)
                If i <> 0 Then
                    Mensaje("Registro guardado correctamente")
                Else
                    ' A failed insert discards the values that were typed.
                    Mensaje("Registro no se guardado correctamente")
                    Limpiar()
                End If
            End If
            If cmdGrabar.Text = "&Grabar Mod." Then
                Dim i As Boolean
                i = sentenciaTipoCheque.Modificar(TextBox2.Text, TextBox3.Text, TextBox4.Text, UsuCodigo, EmpCodigo)
                If i = True Then
                    Mensaje("Registro Modificado")
                Else
                    Mensaje("Registro No se Modifico")
                End If
            End If
            TextBox2.ReadOnly = False
            HabilitarBotones()
            cmdNuevo.Focus()
            CargarDatos = True
            ' In modify mode only the caption is restored. The edited values stay on screen, and
            ' ds is reloaded on the next navigation because CargarDatos is now True.
            If cmdGrabar.Text = "&Grabar Mod." Then
                cmdGrabar.Text = "&Grabar"
            Else
                Limpiar()
                VerificarDatos()
                Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
                AsignarDataBinds(ds)
            End If
        End If

    End Sub

    ''' <summary>
    ''' In modify mode this only restores the caption, leaving the edits on screen until the next
    ''' navigation reloads the list. In insert mode it clears the inputs and reloads the list, which
    ''' shows its first row.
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
    ''' Needs a displayed record. TextBox1 holds its code and is empty after Limpiar, so Val gives 0
    ''' and the call returns. The dialog's result is read before Dispose, only Yes deletes, and a
    ''' successful delete reloads the list from its first row.
    ''' </summary>
    Sub Eliminar()
        If Val(TextBox1.Text) = 0 Then Exit Sub

        Dim frmDel As New frmMensaje
        frmDel.lblMensaje.Text = "Esta seguro de eliminar la Descripcion &" + TextBox3.Text + "?"
        frmDel.ShowDialog()
        Dim resDel As System.Windows.Forms.DialogResult = frmDel.DialogResult
        frmDel.Dispose()

        If resDel = DialogResult.Yes Then
            Dim i As Boolean
            i = sentenciaTipoCheque.Eliminar(TextBox1.Text, RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo, CStr(EmpCodigo))
            If i = True Then
                Limpiar()
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each navigation method calls VerificarDatos first, so a pending reload happens before the
    ''' cursor moves. The CurrencyManager keeps Position inside the row range, so Anterior on the
    ''' first row leaves it in place.
    ''' </summary>
    Sub Primero()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)

    End Sub

    Sub Siguiente()
        VerificarDatos()
        ' Moving past the last row is clamped, so the last record is shown again.
        Me.BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub

    Sub Anterior()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub

    Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub

    ''' <summary>
    ''' Buscar_Tabla opens the lookup over TIPOCHEQUE and leaves the selected key in the shared
    ''' Campo_clave_tablas, where 0 means no choice was made.
    ''' </summary>
    Private Sub Buscar()
        MdBuscador.Buscar_Tabla("TIPOCHEQUE", "DESTIPOCHEQUE", "CODTIPOCHEQUE", _
                                "NUMTIPOCHEQUE", "Buscar Tipo de Cheque", "", _
                                "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas = 0 Then Exit Sub

        ' The record is loaded by key without moving ds's cursor, so the navigation buttons
        ' continue from the row shown before the search.
        TextBox1.Text = Campo_clave_tablas
        AsignarDataBindsBuscar(Campo_clave_tablas)
    End Sub

    ''' <summary>
    ''' Shows the current row of the given list in two steps. Binding TextBox1 to CODTIPOCHEQUE
    ''' copies the current row's code into its Text. That code, read with Val so a blank gives 0,
    ''' selects the detail record loaded into DsMover for the other three boxes. Clearing every
    ''' binding at the end leaves the copied values as plain text, so typing never writes back into
    ''' either DataSet and saving goes only through sentenciaTipoCheque.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()

        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODTIPOCHEQUE"))
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentenciaTipoCheque.DsRecorrerDescripcion(Val(TextBox1.Text), EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCHEQUE"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCHEQUE"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.PRIORIDAD"))

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Works like AsignarDataBinds, but the detail is fetched directly by the given key. TextBox1
    ''' is not bound here because Buscar has already written the key into it.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()

        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentenciaTipoCheque.DsRecorrerDescripcion(Val(parametro_busqueda), EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCHEQUE"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCHEQUE"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.PRIORIDAD"))

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
    End Sub

    ''' <summary>
    ''' Up and Down both move the focus between the two editable boxes, so either arrow key switches
    ''' between the number and the description.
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
    ''' The number check is delegated to crear_validated_codigo, which receives the form's controls
    ''' and the TipoCheque columns. The text it returns is shown unless it is "0".
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox2, TextBox3, _
                                                      "CodTipoCheque", "TipoCheque", "NumTipoCheque", CStr(EmpCodigo)))
    End Sub

    ''' <summary>
    ''' The conversion happens when focus leaves the box, so Grabar saves the description in upper
    ''' case.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        TextBox3.Text = TextBox3.Text.ToUpper
        If TextBox3.Text.Length = 0 Then
            Mensaje("Descripcion no puede quedar en blanco")
        End If
    End Sub

    ''' <summary>
    ''' Keys outside textovalido are swallowed by setting Handled. Letters including ñ and accented
    ''' vowels, digits, / &amp; # @, space, Backspace (8) and Enter (13) pass through. Enter moves
    ''' the focus to Grabar while editing and to Nuevo otherwise. No applies the same filter.
    ''' </summary>
    Private Sub Si_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Si.KeyPress
        Dim vchar As Short
        vchar = Asc(e.KeyChar)
        Dim textovalido As Object
        textovalido = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(textovalido, Chr(vchar)) = 0 Then 'esta instruccion afecta a todas las teclas presentadas en la variable textovalido
            vchar = 0
        Else
            If vchar = 13 Then
                If cmdGrabar.Enabled Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
        If vchar = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub no_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles No.KeyPress
        Dim vchar As Short
        vchar = Asc(e.KeyChar)
        Dim textovalido As Object
        textovalido = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(textovalido, Chr(vchar)) = 0 Then 'esta instruccion afecta a todas las teclas presentadas en la variable textovalido
            vchar = 0
        Else
            If vchar = 13 Then
                If cmdGrabar.Enabled Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
        If vchar = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' On Enter with a non-empty number, Validar_Tabla checks it against the company's TIPOCHEQUE
    ''' rows and the result is kept in Tag. A value above 0 means the number is already taken, so
    ''' the focus stays here instead of moving to the description.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim vchar As Short
        vchar = Asc(e.KeyChar)
        Dim textovalido As Object
        textovalido = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(textovalido, Chr(vchar)) = 0 Then 'esta instruccion afecta a todas las teclas presentadas en la variable textovalido
            vchar = 0
        Else
            If vchar = 13 Then
                If TextBox2.Text <> "" Then
                    TextBox2.Tag = sentFuncion.Validar_Tabla("CODTIPOCHEQUE", "TIPOCHEQUE", "NUMTIPOCHEQUE", TextBox2.Text, CStr(EmpCodigo))
                    If TextBox2.Tag > 0 Then
                        Mensaje("Este Tipo de Cheque ya existe")
                        TextBox2.Focus()
                        Exit Sub
                    End If
                End If
                TextBox3.Focus()
            End If
        End If
        If vchar = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter in the description moves to the Si option, continuing the number, description, default
    ''' order.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim vchar As Short
        vchar = Asc(e.KeyChar)
        Dim textovalido As Object
        textovalido = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(8) & Chr(13) & " "
        If InStr(textovalido, Chr(vchar)) = 0 Then 'esta instruccion afecta a todas las teclas presentadas en la variable textovalido
            vchar = 0
        Else
            If vchar = 13 Then
                Si.Focus()
            End If
        End If
        If vchar = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the Si/No pair in step with the hidden 0/1 value that AsignarDataBinds copies from
    ''' PRIORIDAD. Any other number leaves both options as they were.
    ''' </summary>
    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        If Val(TextBox4.Text) = 0 Then
            No.Checked = True
        End If
        If Val(TextBox4.Text) = 1 Then
            Si.Checked = True
        End If
    End Sub

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InformeTipoCheque()
    End Sub

    ''' <summary>
    ''' Shows the list of the company's types, each with whether it is the default.
    ''' </summary>
    Public Sub InformeTipoCheque()
        Dim ventana As New VerInformes
        Dim ruta As String = ann.AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        ' reporte is held outside this method. The report is fed a dataset built from the
        ' DsBalance.xsd schema for the current company and branch, and it is shown in a maximized
        ' viewer that does not block this form.
        reporte = New Reportes.InfTipoCheque
        reporte.SetDataSource(New TalnoTec.Informes().InfTipoCheque(ruta & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' The reverse direction: choosing an option writes 1 or 0 back to TextBox4, which Grabar also
    ''' sets from Si before saving.
    ''' </summary>
    Private Sub Si_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Si.CheckedChanged
        If Si.Checked Then
            TextBox4.Text = 1
        Else
            TextBox4.Text = 0
        End If
    End Sub

    ''' <summary>
    ''' Left empty: when No is checked in the same group, Si unchecks and Si_CheckedChanged already
    ''' writes 0.
    ''' </summary>
    Private Sub No_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.CheckedChanged
    End Sub
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
