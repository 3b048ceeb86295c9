' Shows a company's bank deposit credits one at a time, lets the user browse, search and set a
' conciliation date, and saves changes through the SentConciCreditos data object. On load, the
' controls are styled, cleared and captioned, the window size and gradient colours come from an
' XML settings file beside the assembly, and VerificarDatos fills the list dataset ds once. Every
' display goes through AsignarDataBinds or AsignarDataBindsBuscar, which fetch the chosen credit's
' detail into DsMover and copy it into the boxes through bindings that are removed straight after.
' Two pieces of shared state steer the workflow: cmdGrabar.Enabled marks edit mode, and the
' cmdGrabar caption ("&Grabar" or "&Grabar Mod.") tells a new record from a modification. On
' closing, the window state and colours are written back to the same XML file.
Imports System.Xml
Imports Funcion

Public Class ConciCreditos
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Data-access object behind every list, detail, modify, insert and delete call on this screen;
    ''' the field has the same name as its type.
    ''' </summary>
    Dim SentConciCreditos As New SentConciCreditos.SentConciCreditos
    Dim sentCadena As New Funcion.Cadenas
    Dim sentFuncion As New Funcion.Funcion
    Dim cnn As New SqlClient.SqlConnection
    Dim ann As New Funcion.Sistema
    ''' <summary>
    ''' True means ds must be fetched again on the next VerificarDatos call. It starts True so the
    ''' first call loads, and Grabar, Cancelar and Eliminar set it back to True after changing data.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' List of the company's credits. Its "Table" drives the BindingContext position that the
    ''' navigation buttons move, and only the CODCREDITO column of the current row is read from it.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Detail of the credit on screen, replaced on every display. Only its first row is ever shown,
    ''' because the bindings to it are never repositioned.
    ''' </summary>
    Dim DsMover As New DataSet
    Dim codigo_contable As Long
    Dim temp_cuenta As Long

    ''' <summary>
    ''' Colour names of the two gradient pickers, kept by ColorChanged and written to the settings
    ''' file on closing.
    ''' </summary>
    Dim color1 As String
    Dim color2 As String
    ''' <summary>
    ''' Repaints at once so the gradient follows the new colour, then keeps the names. Color.Name
    ''' yields the known colour name, which Configuraciones turns back into a colour with
    ''' Color.FromName.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from the top-left picker colour to the
    ''' bottom-right one, in place of the base background painting.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As System.Drawing.Brush = Nothing
        Try
            ' LinearGradientBrush throws when the rectangle has zero width or height, as when the
            ' form is minimized. The empty Catch skips painting then, and Finally still releases
            ' the brush if it was made.
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            If Not br Is Nothing Then br.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' A full Refresh is needed because the gradient depends on the whole client size; repainting
    ''' only the newly exposed strip would leave the old gradient in the rest.
    ''' </summary>
    Private Sub Creditos_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly. Only "add" nodes under
    ''' configuration/Usuario are read. "Creditos" = "1" maximizes the window, and CreditosColor1
    ''' and CreditosColor2 hold colour names. A missing or malformed file makes Doc.Load throw out
    ''' of this method.
    ''' </summary>
    Sub Configuraciones()
        Dim Asm As System.Reflection.Assembly
        Dim Value, Path As String
        Dim Doc As XmlDocument
        Dim Nodos As XmlNode
        Asm = System.Reflection.Assembly.GetExecutingAssembly
        Path = Asm.Location
        Value = Path
        ' Only the folder is kept, so the settings file is looked up next to the running assembly,
        ' not in the working directory.
        Value = System.IO.Path.GetDirectoryName(Path)

        Dim Ruta As New System.IO.FileInfo(Value + "\ElriVo.xml")
        Doc = New XmlDocument
        Doc.Load(Ruta.FullName)
        ' Each child of Usuario is visited, and nodes not named "add", such as comments, are
        ' skipped by the name test. An "add" node lacking a key or value attribute makes
        ' GetNamedItem return Nothing, and the lookup then throws.
        For Each Nodos In Doc.Item("configuration").Item("Usuario")
            If Nodos.Name = "add" Then
                ' Key matching is exact and case-sensitive. For "Creditos", any value other than
                ' "1", including "0" or an empty value, gives a normal window.
                If Nodos.Attributes.GetNamedItem("key").Value = "Creditos" Then
                    If Nodos.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If Nodos.Attributes.GetNamedItem("key").Value = "CreditosColor1" Then
                    TopLeftColor.Color = Color.FromName(Nodos.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodos.Attributes.GetNamedItem("key").Value = "CreditosColor2" Then
                    BottomRightColor.Color = Color.FromName(Nodos.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    Private Sub Creditos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs first so the Esc handler, fonts and colours are in place on every direct child
        ' before the other setup steps touch them.
        AsignarEventos(Me)
        ' These boxes only display values that come from lookups or bindings. ReadOnly does not
        ' stop KeyPress, so the '*' lookups and the Enter moves on TextBox9, TextBox6, TextBox5
        ' and TextBox2 still work in them.
        TextBox9.ReadOnly = True
        TextBox6.ReadOnly = True
        TextBox5.ReadOnly = True
        TextBox2.ReadOnly = True
        TextBox3.ReadOnly = True
        TextBox4.ReadOnly = True
        TextBox7.ReadOnly = True
        TxtMoneda2.ReadOnly = True
        TxtMoneda3.ReadOnly = True
        TextBox10.ReadOnly = True
        TxtMoneda4.ReadOnly = True
        TxtMoneda5.ReadOnly = True
        ' Order matters here. Limpiar blanks the boxes (TextBox11 included), texto sets captions,
        ' Configuraciones may maximize, then browse mode is set and VerificarDatos shows the first
        ' credit of the freshly loaded list.
        Limpiar()
        texto()
        Configuraciones()

        HabilitarBotones()
        VerificarDatos()
        ' Refills the conciliation date after Limpiar emptied it; VerificarDatos does not touch
        ' this box.
        TextBox11.Text = Date.Today.ToShortDateString

    End Sub

#Region "SALOONG-ENTER"

    ''' <summary>
    ''' When the form is activated, focus moves to the control after the active one within the same
    ''' parent and then back, so the active control ends with focus again. One invisible neighbour
    ''' is skipped. A missing active control, or running past the last child, throws, and the empty
    ''' Catch ignores it.
    ''' </summary>
    Private Sub TipoPago_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
        Dim actual As Control
        Dim activo As Control
        Dim siguiente As Control
        Dim indice As Integer
        Dim cadena As String

        actual = Me.ActiveControl
        Try
            actual.Focus()
            cadena = actual.Name
            activo = actual.Parent
            cadena = activo.Name
            indice = activo.Controls.IndexOf(actual) + 1
            siguiente = activo.Controls(indice)
            If siguiente.Visible = False Then
                indice = activo.Controls.IndexOf(siguiente) + 1
                siguiente = activo.Controls(indice)
            End If
            cadena = siguiente.Name
            siguiente.Focus()
            actual.Focus()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' When the form is validated while a button holds focus, focus goes to the bank box, the start
    ''' of the Enter chain.
    ''' </summary>
    Private Sub TipoPago_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Validated
        Try
            If Me.ActiveControl.GetType.Name = "Button" Then
                TextBox9.Select()
            End If
            Exit Sub
        Catch
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Mirrors Configuraciones: it loads the same file, rewrites the values of the existing "add"
    ''' entries and saves. Keys missing from the file are not created, and load or save errors leave
    ''' this handler as exceptions.
    ''' </summary>
    Private Sub Creditos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Asm As System.Reflection.Assembly
        Dim Value, Path As String
        Dim Doc As XmlDocument
        Dim Nodos As XmlNode
        Asm = System.Reflection.Assembly.GetExecutingAssembly
        Path = Asm.Location
        Value = Path
        Value = System.IO.Path.GetDirectoryName(Path)

        Dim Ruta As New System.IO.FileInfo(Value + "\ElriVo.xml")
        Doc = New XmlDocument
        Doc.Load(Ruta.FullName)

        For Each Nodos In Doc.Item("configuration").Item("Usuario")
            If Nodos.Name = "add" Then
                If Nodos.Attributes.GetNamedItem("key").Value = "Creditos" Then
                    ' Only a maximized window stores "1". Normal and minimized both store "0", so
                    ' a form closed while minimized reopens normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodos.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodos.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodos.Attributes.GetNamedItem("key").Value = "CreditosColor1" Then
                    Nodos.Attributes.GetNamedItem("value").Value = color1
                End If
                If Nodos.Attributes.GetNamedItem("key").Value = "CreditosColor2" Then
                    Nodos.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        ' The whole document, edited in memory, is saved back over the same path it was read from.
        Doc.Save(Ruta.FullName)
    End Sub

#Region "SALIR-BUSCAS"

    ''' <summary>
    ''' Esc (code 27) closes the form from any control that AsignarEventos wired to this handler.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        If keyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Walks only the direct children of the given control, not their children. A control placed
    ''' inside a GroupBox or panel therefore gets neither the Esc handler nor the font and colour.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        Dim objetoActual As Windows.Forms.Control
        Dim Func As New Funcion.Funcion
        ' Each size is the matching global size plus a quarter point. t1 serves input controls and
        ' check boxes, t2 labels and group boxes, and t3 buttons.
        Dim t1 As Single = TAMANO1 + 0.25
        Dim t2 As Single = TAMANO2 + 0.25
        Dim t3 As Single = TAMANO3 + 0.25
        Dim t4 As Single = TAMANO4 + 0.25
        For Each objetoActual In elControl.Controls
            AddHandler (objetoActual.KeyPress), AddressOf Salir
            ' Matching is on the exact runtime class name, which is why TxtConta and TxtMoneda are
            ' listed by name. A control of any other class keeps its designer font and colour.
            If objetoActual.GetType().Name = "TextBox" Or objetoActual.GetType().Name = "RadioButton" Or objetoActual.GetType().Name = "TxtConta" Or objetoActual.GetType().Name = "ComboBox" Or objetoActual.GetType().Name = "TxtMoneda" Or objetoActual.GetType().Name = "DataGrid" Then
                objetoActual.Font = New System.Drawing.Font("Microsoft Sans Serif", t1, Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ' The global colour is passed through ColorRed, ColorGreen and ColorBlue and
                ' rebuilt with FromArgb. Input controls use CONCOLOR1, labels CONCOLOR2, buttons
                ' CONCOLOR3 and check boxes CONCOLOR4.
                objetoActual.ForeColor = System.Drawing.Color.FromArgb(Func.ColorRed(CONCOLOR1), Func.ColorGreen(CONCOLOR1), Func.ColorBlue(CONCOLOR1))
            End If
            If objetoActual.GetType().Name = "Label" Or objetoActual.GetType().Name = "GroupBox" Then
                objetoActual.Font = New System.Drawing.Font("Microsoft Sans Serif", t2, Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                objetoActual.ForeColor = System.Drawing.Color.FromArgb(Func.ColorRed(CONCOLOR2), Func.ColorGreen(CONCOLOR2), Func.ColorBlue(CONCOLOR2))
            End If
            If objetoActual.GetType().Name = "CheckBox" Then
                objetoActual.Font = New System.Drawing.Font("Microsoft Sans Serif", t1, Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                objetoActual.ForeColor = System.Drawing.Color.FromArgb(Func.ColorRed(CONCOLOR4), Func.ColorGreen(CONCOLOR4), Func.ColorBlue(CONCOLOR4))
            End If
            If objetoActual.GetType().Name = "Button" Then
                objetoActual.Font = New System.Drawing.Font("Microsoft Sans Serif", t3, Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                objetoActual.ForeColor = System.Drawing.Color.FromArgb(Func.ColorRed(CONCOLOR3), Func.ColorGreen(CONCOLOR3), Func.ColorBlue(CONCOLOR3))
            End If
        Next
    End Sub

#End Region

#Region "BOTONES"

    ''' <summary>
    ''' Browse mode turns every command on except Grabar and Cancelar. Because cmdGrabar is disabled
    ''' here, the Validated handlers and the rate events, which test cmdGrabar.Enabled, stay quiet
    ''' while browsing.
    ''' </summary>
    Public Sub HabilitarBotones()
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
    ''' Edit mode, the opposite of HabilitarBotones: only Grabar and Cancelar stay on, so the user
    ''' must save or cancel before navigating again.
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
    ''' Callers pass helper results straight in. A result of "0" shows nothing; any other text
    ''' appears in a popup that shows and fades on its own.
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
    ''' The list is fetched only while CargarDatos is True, so navigation reuses the cached list
    ''' until a save, cancel or delete asks for a reload. BindingContext gives a new DataSet
    ''' instance a fresh position manager, so the display after a reload starts at the first row.
    ''' </summary>
    Public Sub VerificarDatos()
        If CargarDatos = True Then
            ds.Clear()
            ' The old list is emptied, then replaced by the one DsRecorrerCodigo returns for the
            ' company code EmpCodigo.
            ds = SentConciCreditos.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' TextBox1 and TextBox8 stay hidden. They hold keys the code uses but never shows: the credit
    ''' code, and the bank code of the chosen account.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Visible = False
        TextBox8.Visible = False
        TextBox9.Text = ""
        TextBox6.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""


        Label7.Text = ""
        Label12.Text = ""
        Label13.Text = ""
        Label14.Text = ""
        ' Cash ends as "0" rather than empty after the blanking above, so Grabar's empty-cash
        ' check passes unless the user clears the box.
        TxtMoneda3.Text = "0"

    End Sub

    ''' <summary>
    ''' The '&amp;' in each button caption marks the Alt access key. Grabar, Cancelar, Modificar and
    ''' other handlers compare the Grabar caption text exactly, so changing "&amp;Grabar" here means
    ''' changing those comparisons too.
    ''' </summary>
    Sub texto()
        Label15.Text = "Banco"
        Label1.Text = "Nº de Cuenta"
        Label2.Text = "Moneda"
        Label3.Text = "Tipo Crédito"
        Label4.Text = "Nº de Depósito"
        Label5.Text = "Fecha"
        Label6.Text = "Nº de Cédula"
        Label8.Text = "Importe Cheque"
        Label9.Text = "Efectivo"
        Label10.Text = "Cotización1"
        Label11.Text = "Cotización2"

        Label16.Text = "Detalle"

        Label17.Text = "Fecha de Conciliacion"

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
    ''' New mode leaves the Grabar caption at "&amp;Grabar", which Grabar, TextBox4_GotFocus and
    ''' MonedaCotizacion read as a new record.
    ''' </summary>
    Sub Nuevo()
        Try
            DeshabilitarBotones()
            Limpiar()
            TextBox9.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' TextBox1 holds the key of the credit being changed, so it is locked. The "&amp;Grabar Mod."
    ''' caption switches Grabar, Cancelar and MonedaCotizacion to modify mode, and focus goes to the
    ''' conciliation date, the value this screen records.
    ''' </summary>
    Sub Modificar()
        Try
            TextBox1.ReadOnly = True
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            TextBox11.Focus()
        Catch
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub

    Sub Grabar()
        Dim Resp As String
        ' Checks run in this order and stop at the first empty field, showing its message and
        ' focusing it. Edit mode stays on, so the user can fill the field and press Grabar again.
        If Trim(TextBox9.Text) = "" Then Mensaje("Debe cargar un numero de Banco") : TextBox9.Focus() : Exit Sub
        If Trim(TextBox6.Text) = "" Then Mensaje("Debe cargar un numero de cuenta") : TextBox6.Focus() : Exit Sub
        If Trim(TextBox2.Text) = "" Then Mensaje("Debe cargar un Tipo de Crédito") : TextBox2.Focus() : Exit Sub
        If Trim(TextBox3.Text) = "" Then Mensaje("Debe cargar un número de depósito") : TextBox3.Focus() : Exit Sub
        If Trim(TextBox5.Text) = "" Then Mensaje("Debe cargar una moneda") : TextBox5.Focus() : Exit Sub
        If Trim(TextBox4.Text) = "" Then Mensaje("Debe cargar una Fecha") : TextBox4.Focus() : Exit Sub
        If Trim(TextBox7.Text) = "" Then Mensaje("Debe cargar un Numero de Cedula") : TextBox7.Focus() : Exit Sub
        If Trim(TxtMoneda2.Text) = "" Then Mensaje("Debe cargar un importe") : TxtMoneda2.Focus() : Exit Sub
        If Trim(TxtMoneda3.Text) = "" Then Mensaje("Debe cargar la cantidad de efectivo") : TxtMoneda3.Focus() : Exit Sub
        If Trim(TxtMoneda4.Text) = "" Then Mensaje("Debe cargar Cotización1") : TxtMoneda4.Focus() : Exit Sub
        If Trim(TxtMoneda5.Text) = "" Then Mensaje("Debe cargar Cotización2") : TxtMoneda5.Focus() : Exit Sub
        If cmdGrabar.Text = "&Grabar" Then
            ' SentConciCreditos.insertar takes nothing and saves nothing (this screen adds no
            ' deposits), so the insert reports that nothing was saved. In this single-line If,
            ' Limpiar is part of the Else branch, so the fields are cleared only then.
            If SentConciCreditos.insertar() = True Then Mensaje("Registro guardado correctamente") Else Mensaje("El registro no se ha guardado") : Limpiar()
        End If
        If cmdGrabar.Text = "&Grabar Mod." Then
            ' Keys go as Tag values (currency, bank and credit type codes), while the other boxes
            ' send their text. The user and company codes, the detail and the conciliation date
            ' travel with them.
            If SentConciCreditos.Modificar(TextBox1.Text, TextBox6.Text, TextBox5.Tag, TextBox9.Tag, TextBox2.Tag, TextBox3.Text, TextBox4.Text, TextBox7.Text, TxtMoneda2.Text, TxtMoneda3.Text, TxtMoneda4.Text, TxtMoneda5.Text, UsuCodigo, EmpCodigo, TextBox10.Text, TextBox11.Text) = True Then Mensaje("Registro Modificado") Else Mensaje("Registro No se Modifico")
        End If

        ' Whatever the outcome, the form returns to browse mode and marks the list for reload on
        ' the next VerificarDatos.
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' After a modification only the caption is reset; the list reload waits for the next
        ' navigation, so the screen keeps showing what was saved. After the new-record path the
        ' list is reloaded at once and its last row shown: with 5 credits, Count - 1 = 4 selects
        ' the fifth.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)
        End If

    End Sub

    ''' <summary>
    ''' Leaves edit mode without saving. In modify mode the boxes keep the edited text until the
    ''' next navigation redisplays the record from the reloaded list. In new mode they are cleared
    ''' and the first credit of the reloaded list is shown.
    ''' </summary>
    Sub Cancelar()
        TextBox1.ReadOnly = False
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
        ' Val of an empty or non-numeric code is 0, so with no credit displayed nothing is asked.
        If Val(TextBox1.Text) <> 0 Then
            Dim frm As New frmMensaje
            frm.lblMensaje.Text = "Esta seguro de eliminar el Nro de Depósito& " & TextBox3.Text & "?"
            ' frmMensaje is shown modally and its DialogResult is read after it closes; only Yes
            ' goes on.
            frm.ShowDialog()
            If frm.DialogResult = DialogResult.Yes Then
                ' SentConciCreditos.eliminar takes nothing and deletes nothing (this screen removes
                ' no deposits), so it reports that nothing was deleted.
                If SentConciCreditos.eliminar() = True Then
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
    ''' Each move first refreshes the list if it is flagged, then sets the position on the list's
    ''' "Table" and redisplays. The currency manager clamps positions outside 0 to Count - 1, so
    ''' Anterior on the first row and Siguiente on the last leave the record unchanged.
    ''' </summary>
    Sub Primero()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub

    Sub Anterior()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub

    Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub

    Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub

#End Region

#Region "BUSCAR"
    ''' <summary>
    ''' Lists only credits of the company whose FECHACONCILIACION is still NULL, showing the deposit
    ''' number and the date in style 103 (day/month/year). A nonzero Campo_clave_tablas after the
    ''' dialog is the chosen CODCREDITO.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("CREDITOS", "NUMCUENTA", "CODCREDITO", "CONVERT(VARCHAR(25),NUMDEPOSITO)", "Buscar Crédito", "FECHACONCILIACION IS NULL AND CODEMPRESA = ", "", "", "CONVERT(VARCHAR(10),FECHA,103)", "Fecha", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            TextBox1.Text = Campo_clave_tablas
            ' The search result is shown without moving the list position, so Primero, Anterior,
            ' Siguiente and Ultimo carry on from the credit shown before the search.
            AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub

    Sub Buscar_Cuenta()
        Dim frmProductoElegido As BuscarProducto
        Dim result As Parametros
        frmProductoElegido = New BuscarProducto
        ' These shared settings tell BuscarProducto which table and columns to list; they must be
        ' set before ShowDialog.
        CodigoBus = "NumCuenta"
        NumCodigoBus = "NumCuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        ' Accounts of the deposit's bank: its code, kept in TextBox9.Tag (the box shows its number).
        ' The code is formatted with the invariant culture, so the filter text does not depend on
        ' regional number settings.
        frmProductoElegido.sentencia_where = " CODBANCO = " & Val(TextBox9.Tag).ToString(System.Globalization.CultureInfo.InvariantCulture) & " and CODEMPRESA = "

        frmProductoElegido.Text = "CUENTABANCARIA"
        frmProductoElegido.ShowDialog()
        If frmProductoElegido.DialogResult = DialogResult.OK Then
            result = frmProductoElegido.ResultadoBusqueda
            TextBox6.Tag = result.CodBuscar
            ' The key is the account number, text; "0" while nothing was chosen.
            If TextBox6.Tag <> "0" Then
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Tag, EmpCodigo)
                TextBox6.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Tag, EmpCodigo)
            End If
        End If
        ' Forms shown with ShowDialog are not disposed when closed, so each lookup disposes its
        ' dialog itself.
        frmProductoElegido.Dispose()
    End Sub

    Sub Buscar_Banco()
        Dim frmProductoElegido As BuscarProducto
        Dim result As Parametros
        frmProductoElegido = New BuscarProducto
        CodigoBus = "CODBANCO"
        NumCodigoBus = "NUMBANCO"
        DescripcionBus = "DESBANCO"
        NombretablaBus = "BANCO"
        frmProductoElegido.Text = "BANCOS"
        frmProductoElegido.ShowDialog()
        If frmProductoElegido.DialogResult = DialogResult.OK Then
            result = frmProductoElegido.ResultadoBusqueda
            TextBox9.Tag = result.CodBuscar
            ' Tag holds the chosen bank code. A zero code leaves the bank number and name as they
            ' were.
            If TextBox9.Tag <> 0 Then
                TextBox9.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox9.Tag, EmpCodigo)
                Label14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox9.Tag, EmpCodigo)
            End If
        End If
        frmProductoElegido.Dispose()
    End Sub

    Sub Buscar_Moneda()
        Dim frmProductoElegido As BuscarProducto
        Dim result As Parametros
        frmProductoElegido = New BuscarProducto
        frmProductoElegido.Text = "MONEDA"
        ' Unlike the other lookups, the currency list is loaded straight into the dialog from
        ' sentFuncion.Buscar, not through the shared settings.
        frmProductoElegido.Cargar_Datos(sentFuncion.Buscar("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, 0))
        frmProductoElegido.ShowDialog()
        If frmProductoElegido.DialogResult = DialogResult.OK Then
            result = frmProductoElegido.ResultadoBusqueda
            TextBox5.Tag = result.CodBuscar
            TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
            Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
        End If
        frmProductoElegido.Dispose()
    End Sub

    Sub Buscar_TipoCredito()
        Dim frmProductoElegido As BuscarProducto
        Dim result As Parametros
        frmProductoElegido = New BuscarProducto
        CodigoBus = "CODTIPOCREDITO"
        NumCodigoBus = "NUMTIPOCREDITO"
        DescripcionBus = "DESTIPOCREDITO"
        NombretablaBus = "TIPOCREDITO"
        frmProductoElegido.Text = "TIPOCREDITO"
        frmProductoElegido.ShowDialog()
        If frmProductoElegido.DialogResult = DialogResult.OK Then
            result = frmProductoElegido.ResultadoBusqueda
            ' The chosen code is used without a zero check, so a zero result fills the boxes with
            ' whatever the lookups return for code 0.
            TextBox2.Tag = result.CodBuscar
            TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", TextBox2.Tag, EmpCodigo)
            Label13.Text = sentFuncion.Descripcion_Tabla("DESTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", TextBox2.Tag, EmpCodigo)
        End If
        frmProductoElegido.Dispose()
    End Sub

    ''' <summary>
    ''' Displays the credit at the current list position. Binding TextBox1 pushes that row's
    ''' CODCREDITO into its text, and that code then selects the detail read into DsMover. Every box
    ''' is bound to DsMover so the values are copied in, and then all bindings are removed, so later
    ''' edits stay in the boxes and do not flow back into either dataset.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        'para un registro dado por el usuario
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox6.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        TxtMoneda4.DataBindings.Clear()
        TxtMoneda5.DataBindings.Clear()


        Label7.DataBindings.Clear()
        Label12.DataBindings.Clear()
        Label13.DataBindings.Clear()
        Label14.DataBindings.Clear()

        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODCREDITO"))
        ' En esta parte va el select que trae la informacion->
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = SentConciCreditos.DsRecorrerDescripcion(Val(TextBox1.Text), EmpCodigo)
        TextBox5.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA"))
        TextBox6.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA"))
        Label12.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCREDITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCREDITO"))
        Label13.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCREDITO"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMDEPOSITO"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA"))
        Label14.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        ' FECHA arrives as date-and-time text, and Cadenas.Truncar cuts it to 10 characters, so a
        ' value in dd/mm/yyyy hh:mm:ss form shows only dd/mm/yyyy. This runs right after TextBox4
        ' is bound, once the value is in place.
        If TextBox4.Text.Trim.Length > 0 Then TextBox4.Text = Global.Funcion.Cadenas.Truncar(TextBox4.Text, 10)

        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))
        TextBox9.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.DETALLE"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.EFECTIVO"))
        TxtMoneda4.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda5.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))

        ' Removing the bindings leaves the copied values in place as plain text.
        TextBox1.DataBindings.Clear()
        TextBox6.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        TxtMoneda4.DataBindings.Clear()
        TxtMoneda5.DataBindings.Clear()


        Label7.DataBindings.Clear()
        Label12.DataBindings.Clear()
        Label13.DataBindings.Clear()
        Label14.DataBindings.Clear()
        ' Each money box runs its own text back through TextoSQL once the bound values are in,
        ' with no binding left to overwrite the result.
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        TxtMoneda5.TextoSQL(TxtMoneda5.Text)

    End Sub

    ''' <summary>
    ''' Same display as AsignarDataBinds, except that the credit code is the search result, not the
    ''' list row. TextBox1 is not bound here because Buscar has already written the code into it.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)
        'para un registro dado por el usuario
        TextBox1.DataBindings.Clear()
        TextBox6.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        TxtMoneda4.DataBindings.Clear()
        TxtMoneda5.DataBindings.Clear()


        Label7.DataBindings.Clear()
        Label12.DataBindings.Clear()
        Label13.DataBindings.Clear()
        Label14.DataBindings.Clear()

        DsMover.Dispose()
        DsMover.Clear()
        ' En esta parte va el select que trae la informacion->
        DsMover = SentConciCreditos.DsRecorrerDescripcion(Val(parametro_busqueda), EmpCodigo)
        TextBox6.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))
        TextBox5.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA"))
        Label12.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCREDITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCREDITO"))
        Label13.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCREDITO"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMDEPOSITO"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA"))
        Label14.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        If TextBox4.Text.Trim.Length > 0 Then TextBox4.Text = Global.Funcion.Cadenas.Truncar(TextBox4.Text, 10)

        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))
        TextBox9.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.DETALLE"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.EFECTIVO"))
        TxtMoneda4.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda5.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox6.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        TxtMoneda4.DataBindings.Clear()
        TxtMoneda5.DataBindings.Clear()


        Label7.DataBindings.Clear()
        Label12.DataBindings.Clear()
        Label13.DataBindings.Clear()
        Label14.DataBindings.Clear()
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        TxtMoneda5.TextoSQL(TxtMoneda5.Text)
    End Sub

#End Region

#Region "OPCIONES KEYPRESS"
    ''' <summary>
    ''' All KeyPress handlers share one pattern. A character outside the allowed set is cancelled by
    ''' setting keyAscii to 0 and then e.Handled. Enter moves to the next box in the entry order:
    ''' bank, account, currency, credit type, deposit, date, ID number, amount, cash, detail, rate
    ''' 1, rate 2. '*' opens the field's lookup where one exists.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = StringCadena

        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TextBox3.Focus()
            End If
        End If
        ' The lookup opens only when StringCadena contains "*". Otherwise the first test has
        ' already set keyAscii to 0, and this branch never matches.
        If keyAscii = 42 Then
            keyAscii = 0
            Buscar_TipoCredito()
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub


    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter is in the allowed set through vbCr, so it passes the filter and reaches the focus
        ' change.
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TextBox4.Focus()
            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only digits, '/', Backspace and Enter are allowed, so a date is typed as digits separated by
    ''' slashes.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = "/0123456789" & vbBack & vbCr
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TextBox7.Focus()
            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TextBox2.Focus()
            End If
        End If
        ' Here '*' is in the allowed set, so the test passes and the currency lookup opens. The
        ' key itself is then cancelled, so no '*' lands in the box.
        If keyAscii = 42 Then
            keyAscii = 0
            Buscar_Moneda()
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TextBox5.Focus()
            End If
        End If
        If keyAscii = 42 Then
            keyAscii = 0
            Buscar_Cuenta()
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = StringCadena
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TxtMoneda2.Focus()
            End If
        End If

        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TxtMoneda3.Focus()
            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TextBox10.Focus()

            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub


    Private Sub TxtMoneda4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda4.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "

        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TxtMoneda5.Focus()
            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TxtMoneda5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda5.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter leads to Grabar while editing, or to Nuevo while browsing, closing the entry
        ' chain.
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " *"
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If

            End If
        End If

    End Sub
#End Region

#Region "MOVIMIENTOS KEY DOWN"
    ''' <summary>
    ''' Up and Down step through the same order as Enter, and the chain wraps: Down on rate 2 goes
    ''' to the account box and Up on the account box goes back to rate 2. The bank box's Up goes to
    ''' the detail box.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox4.Focus()
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox7.Focus()
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda5.Focus()
            Case Keys.Down
                TextBox5.Focus()
        End Select
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
            Case Keys.Down
                TxtMoneda2.Focus()
        End Select

    End Sub

    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
            Case Keys.Down
                TxtMoneda3.Focus()
        End Select
    End Sub

    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda2.Focus()
            Case Keys.Down
                TextBox10.Focus()
        End Select
    End Sub


    Private Sub TxtMoneda4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
            Case Keys.Down
                TxtMoneda5.Focus()
        End Select
    End Sub

    Private Sub TxtMoneda5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda4.Focus()
            Case Keys.Down
                TextBox6.Focus()
        End Select
    End Sub

#End Region

#Region "VALIDACIONES"

    ''' <summary>
    ''' Acts only in edit mode. The helper is given the credit type box, its description label and
    ''' the TIPOCREDITO columns, and its returned text goes to Mensaje, where "0" shows nothing.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If cmdGrabar.Enabled = True Then
            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label13, "CODTIPOCREDITO", "TIPOCREDITO", "DESTIPOCREDITO", "NUMTIPOCREDITO", EmpCodigo))
        End If

    End Sub


    ''' <summary>
    ''' The deposit number is passed with the CREDITOS table, its NUMDEPOSITO column and the date
    ''' box. The helper's text is shown unless it is "0".
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If cmdGrabar.Enabled = True Then
            Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox3, TextBox4, "CODCREDITO", "CREDITOS", "NUMDEPOSITO", EmpCodigo))
        End If
    End Sub

    ''' <summary>
    ''' The caption also reads "&amp;Grabar" while browsing, so entering the date box replaces the
    ''' shown date with today's there as well as in new mode. In modify mode the loaded date is
    ''' kept.
    ''' </summary>
    Private Sub TextBox4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.GotFocus
        If cmdGrabar.Text = "&Grabar" Then
            TextBox4.Text = Date.Today.ToShortDateString
        End If

    End Sub

    Private Sub TextBox5_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        If cmdGrabar.Enabled = True Then
            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox5, Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        End If

    End Sub

    Private Sub TextBox6_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        ' Runs only in edit mode with a nonblank account number. The lookups fill the account key,
        ' put the account's bank code into hidden TextBox8 and its currency into TextBox5, all
        ' before the existence check below, so an unknown account still overwrites those.
        If cmdGrabar.Enabled = True And TextBox6.Text.Trim <> "" Then
            TextBox6.Tag = sentFuncion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text, EmpCodigo)
            TextBox8.Text = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text, EmpCodigo)

            TextBox5.Tag = sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text, EmpCodigo)
            TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
            Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)

            ' A Validar_Tabla result of 0 is treated as an account that does not exist.
            If TextBox6.Tag = 0 Then
                ' si el codigo de empresa, codusuario o el codigo ingresado no existe en la base de datos 
                ' El objetivo de creacion de ese campo por el usuario es traerle los datos y q no cree uno nuevo
                Mensaje("Codigo No Existe!!!")
                Label7.Text = ""
                Label14.Text = ""

            Else
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text, EmpCodigo)
                ' The bank name is found through the bank code the lookup above kept in TextBox8.
                Label14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox8.Text, EmpCodigo)
            End If
        Else

        End If

    End Sub

    Private Sub TextBox7_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        If cmdGrabar.Enabled = True Then
            ' These handlers only warn. Exit Sub ends the handler, and focus is not held on the
            ' box.
            If TextBox7.Text.Length = 0 Then Mensaje("El numero de cédula no puede quedar en blanco....") : Exit Sub
        End If
    End Sub

    Private Sub TxtMoneda2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda2.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda2.Text.Length = 0 Then Mensaje("El importe no puede quedar en blanco....") : Exit Sub
        End If
    End Sub

    Private Sub TxtMoneda3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda3.Text.Length = 0 Then Mensaje(" La cantidad de efectivo no puede quedar en blanco....") : Exit Sub
        End If
    End Sub

    Private Sub TxtMoneda4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda4.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda4.Text.Length = 0 Then Mensaje(" La Cotización1 no puede quedar en blanco....") : Exit Sub
        End If
    End Sub

    Private Sub TxtMoneda5_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda5.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda5.Text.Length = 0 Then Mensaje(" La Cotización2 no puede quedar en blanco....") : Exit Sub
        End If
    End Sub


    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InformeCreditos()
    End Sub

    ''' <summary>
    ''' Shows the company's deposits (InfCreditos), each with its currency and credit type.
    ''' </summary>
    Public Sub InformeCreditos()
        Dim path As String
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        path = objSistema.AppPath(False)
        ' DsBalance.xsd sits beside the program, or one folder up when it runs from a "bin" folder.
        If path.EndsWith("bin") Then path = path.Substring(0, path.Length - 4)
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfCreditos
        ' The report's data is built from the schema path together with the company and branch
        ' codes and names.
        reporte.SetDataSource(sentInf.InfCreditos(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        ' The viewer opens maximized and non-modal, so this form stays usable behind it.
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' In edit mode an empty date gives two messages, the blank one and then the invalid one,
    ''' because IsDate("") is False. A valid date is rewritten through CDate and CStr into the
    ''' current culture's standard form. MonedaCotizacion runs after the If, in every mode.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        If cmdGrabar.Enabled = True Then
            If TextBox4.Text = "" Then
                Mensaje("La fecha del comprobante no puede quedar en blanco") : TextBox4.Focus()
            End If
            If IsDate(TextBox4.Text) Then
                TextBox4.Text = CStr(CDate(TextBox4.Text))
            Else
                Mensaje("La fecha introducida no es válida")
            End If
        End If
        MonedaCotizacion()
    End Sub

    Private Sub MonedaCotizacion()
        Try

            ' This local DataSet hides the form's ds field, so the rate lookup does not touch the
            ' navigation list.
            Dim ds As New DataSet

            ' Rates are looked up for the currency code in TextBox5.Tag and the date text.
            ds = sentFuncion.Moneda_Cotizacion(EmpCodigo, TextBox5.Tag, TextBox4.Text)

            TxtMoneda5.DataBindings.Clear()
            TxtMoneda4.DataBindings.Clear()

            rbcotizacion1compra.DataBindings.Clear()
            rbcotizacion1venta.DataBindings.Clear()
            rbcotizacion2compra.DataBindings.Clear()
            rbcotizacion2venta.DataBindings.Clear()

            ' The four rates land in the radio buttons' Tag values, where the CheckedChanged
            ' handlers and the zero check in Finally read them.
            rbcotizacion1compra.DataBindings.Add(New Binding("Tag", ds, "Table.Cotizacion1Compra"))
            rbcotizacion1venta.DataBindings.Add(New Binding("Tag", ds, "Table.Cotizacion1Venta"))
            rbcotizacion2compra.DataBindings.Add(New Binding("Tag", ds, "Table.Cotizacion2Compra"))
            rbcotizacion2venta.DataBindings.Add(New Binding("Tag", ds, "Table.Cotizacion2Venta"))

            ' In both new and modify mode the "venta" rates are chosen by default and copied into
            ' the rate boxes. Checking a radio also raises its CheckedChanged, which writes the
            ' same Tag.
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar" Then
                rbcotizacion1venta.Checked = True
                TxtMoneda4.Text = rbcotizacion1venta.Tag
                rbcotizacion2venta.Checked = True
                TxtMoneda5.Text = rbcotizacion2venta.Tag
            End If
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar Mod." Then
                rbcotizacion1venta.Checked = True
                rbcotizacion2venta.Checked = True
                TxtMoneda4.Text = rbcotizacion1venta.Tag
                TxtMoneda5.Text = rbcotizacion2venta.Tag
            End If
            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
            TxtMoneda5.TextoSQL(TxtMoneda5.Text)
        Catch
        Finally
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar" Then
                ' In new mode a zero rate means there is no rate for that date, and a Tag left
                ' Nothing also equals 0 in this comparison. Both rate boxes are then reset to "0"
                ' after the message; for example, a Cotizacion2Venta of 0 clears rate 1 too.
                If rbcotizacion1compra.Tag = 0 Or rbcotizacion2compra.Tag = 0 Or rbcotizacion1venta.Tag = 0 Or rbcotizacion2venta.Tag = 0 Then
                    Mensaje("No existe una cotización cargada para la fecha " & TextBox4.Text & " , por favor ingrese una")
                    TxtMoneda4.Text = "0"
                    TxtMoneda5.Text = "0"
                    TxtMoneda4.TextoSQL(TxtMoneda4.Text)
                    TxtMoneda5.TextoSQL(TxtMoneda5.Text)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when a radio is checked and when it is unchecked. The Tag is
    ''' copied only in edit mode and only when it is nonzero, so a missing rate never replaces a
    ''' typed one. Rate 1 radios feed TxtMoneda4 and rate 2 radios feed TxtMoneda5.
    ''' </summary>
    Private Sub rbCotizacion1Compra_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion1compra.CheckedChanged
        If cmdGrabar.Enabled = True And rbcotizacion1compra.Tag <> 0 Then

            TxtMoneda4.Text = rbcotizacion1compra.Tag
            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        End If
    End Sub

    Private Sub rbCotizacion1Venta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion1venta.CheckedChanged
        If cmdGrabar.Enabled = True And rbcotizacion1venta.Tag <> 0 Then

            TxtMoneda4.Text = rbcotizacion1venta.Tag
            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        End If
    End Sub

    Private Sub rbCotizacion2Compra_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion2compra.CheckedChanged
        If cmdGrabar.Enabled = True And rbcotizacion2compra.Tag <> 0 Then

            TxtMoneda5.Text = rbcotizacion2compra.Tag
            TxtMoneda5.TextoSQL(TxtMoneda5.Text)
        End If
    End Sub

    Private Sub rbCotizacion2Venta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion2venta.CheckedChanged
        If cmdGrabar.Enabled = True And rbcotizacion2venta.Tag <> 0 Then

            TxtMoneda5.Text = rbcotizacion2venta.Tag
            TxtMoneda5.TextoSQL(TxtMoneda5.Text)
        End If
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
            Case Keys.Down
                TextBox6.Focus()
        End Select
    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TextBox6.Focus()
            End If
        End If
        If keyAscii = 42 Then
            keyAscii = 0
            Buscar_Banco()
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        ' Unlike the other Validated handlers, this one calls its helper without checking edit
        ' mode, passing cmdGrabar along with the bank box, its label and the BANCO columns.
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox9, Label14, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))

    End Sub

    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
            Case Keys.Down
                TxtMoneda4.Focus()
        End Select
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = StringCadena
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                TxtMoneda4.Focus()
            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The conciliation date is set to today on load and on focus; the user types over it, and a
    ''' box left empty goes back to today on Validated.
    ''' </summary>
    Private Sub TextBox11_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.GotFocus
        TextBox11.Text = Date.Today.ToShortDateString
    End Sub

    ''' <summary>
    ''' Besides the usual filter, a "/" is appended after the day and the month. KeyPress runs
    ''' before the typed character is inserted. Typing "1", "2", "0" leaves "12" in the box when "0"
    ''' is pressed; that is length 2, so "/" is appended and "0" lands after it, giving "12/0". At
    ''' length 5 the second slash follows the same way.
    ''' </summary>
    Private Sub TextBox11_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress
        Dim keyAscii As Short = CShort(Asc(e.KeyChar))
        Dim Numero As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(Numero, Chr(keyAscii)) = 0 Then
            keyAscii = 0
        Else
            If keyAscii = 13 Then
                cmdGrabar.Focus()
            End If
        End If
        If keyAscii = 0 Then
            e.Handled = True
        End If
        ' Backspace and a typed "/" are excluded, so deleting, or typing the slash by hand, does
        ' not add another one.
        If keyAscii <> 8 And e.KeyChar <> "/" Then
            If TextBox11.Text.Trim.Length = 2 Or TextBox11.Text.Trim.Length = 5 Then
                TextBox11.AppendText("/")
            End If
        End If
    End Sub

    Private Sub TextBox11_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.Validated
        ' RTrim makes a box holding only spaces count as empty too.
        If RTrim(TextBox11.Text) = "" Then TextBox11.Text = Date.Today.ToShortDateString
    End Sub

#End Region

End Class
