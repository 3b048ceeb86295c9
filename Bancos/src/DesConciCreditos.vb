''' <summary>
''' Shows the company's bank credits one at a time, mainly so their conciliation date can be
''' changed, with lookups for bank, account, currency and credit type, exchange-rate filling and a
''' report. The browse list ds holds credit codes from SentConciCreditos.DsRecorrerCodigo, and a
''' BindingContext position over its "Table" picks the current code. AsignarDataBinds fetches that
''' credit's detail into DsMover and copies it into the boxes by binding and then unbinding at once,
''' so the controls hold a plain snapshot. cmdGrabar's Enabled state (edit mode) and its caption
''' ("&amp;Grabar" for new, "&amp;Grabar Mod." for modify) are the flags that saving, cancelling and
''' the Validated handlers read. CargarDatos marks when ds must be refetched, and window state and
''' gradient colours round-trip through OndaNet.xml between Load and Closing.
''' </summary>
Public Class DesConciCreditos

    ''' <summary>
    ''' Data access for this screen: the browse list, one credit's detail set, the update, and the
    ''' insert and delete calls that Grabar and Eliminar make.
    ''' </summary>
    Private SentConciCreditos As New SentConciCreditos.SentConciCreditos
    Private sentCadena As New Funcion.Cadenas
    ''' <summary>
    ''' Shared helper used for description lookups, field validation, lookup lists and exchange
    ''' rates.
    ''' </summary>
    Private sentFuncion As New Funcion.Funcion
    Private cnn As New SqlClient.SqlConnection
    Private ann As New Funcion.Sistema
    ''' <summary>
    ''' True means ds must be refetched on the next VerificarDatos call; it starts True so Load
    ''' fetches, VerificarDatos clears it, and Grabar, Cancelar and Eliminar set it again.
    ''' </summary>
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' Browse list of credit codes; navigation moves the currency manager of its "Table", and
    ''' AsignarDataBinds reads CODCREDITO from the current row.
    ''' </summary>
    Private ds As New DataSet
    ''' <summary>
    ''' Detail rows for the credit on screen, replaced on every AsignarDataBinds or
    ''' AsignarDataBindsBuscar call.
    ''' </summary>
    Private DsMover As New DataSet
    Private codigo_contable As Long
    Private temp_cuenta As Long
    ''' <summary>
    ''' Colour names captured by ColorChanged and written to OndaNet.xml on closing; they stay
    ''' Nothing until a colour change event fires.
    ''' </summary>
    Private color1 As String
    Private color2 As String

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Repaints with the new gradient and keeps both colours' Name text for Creditos_Closing to
    ''' save, which Configuraciones turns back into colours through Color.FromName.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the plain background; any drawing error is swallowed and the brush is disposed in
    ''' Finally.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gradBrush As System.Drawing.Brush
        Try
            gradBrush = New System.Drawing.Drawing2D.LinearGradientBrush( _
                Me.ClientRectangle, _
                Me.TopLeftColor.Color, _
                Me.BottomRightColor.Color, _
                System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal _
            )
            e.Graphics.FillRectangle(gradBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not (gradBrush Is Nothing) Then
                gradBrush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A full Refresh on resize makes OnPaintBackground paint the gradient again across the new
    ''' client rectangle.
    ''' </summary>
    Private Sub Creditos_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Applies the window state and the two gradient colours stored for this screen. Only "add"
    ''' children of configuration/Usuario are examined; a value of "1" maximizes, any other value
    ''' gives Normal, and a key absent from the file leaves the designer setting in place. Load
    ''' calls it after the captions and before the first data fetch.
    ''' </summary>
    Sub Configuraciones()

        Dim assem As System.Reflection.Assembly
        assem = System.Reflection.Assembly.GetExecutingAssembly()
        Dim miRuta As String
        miRuta = assem.Location
        Dim FolderPath As String = miRuta
        FolderPath = System.IO.Path.GetDirectoryName(miRuta)
        ' The settings file is expected in the same folder as the running assembly, and the same
        ' path is rebuilt in Creditos_Closing.
        Dim fInfo As New System.IO.FileInfo(FolderPath + "\" + "OndaNet.xml")
        Dim xmlDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        xmlDoc.Load(fInfo.FullName)

        Dim myXmlNode As System.Xml.XmlNode
        ' The default indexer returns the first child element with each name, so only the first
        ' Usuario section is read.
        For Each myXmlNode In xmlDoc("configuration")("Usuario")
            If myXmlNode.Name = "add" Then
                If myXmlNode.Attributes.GetNamedItem("key").Value = "DesConciCreditos" Then
                    If myXmlNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else : Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If myXmlNode.Attributes.GetNamedItem("key").Value = "DesConciCreditosColor1" Then
                    Me.TopLeftColor.Color = System.Drawing.Color.FromName(myXmlNode.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If myXmlNode.Attributes.GetNamedItem("key").Value = "DesConciCreditosColor2" Then
                    Me.BottomRightColor.Color = System.Drawing.Color.FromName(myXmlNode.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the form up in a fixed order: styling and Esc handling, read-only boxes, cleared
    ''' fields, captions, saved layout, browse-mode buttons, then the first data load. Among the
    ''' data boxes only TextBox11 (the conciliation date) and the hidden TextBox1 stay typeable; the
    ''' rest take values only from code, through lookups, rate handlers and the bindings.
    ''' </summary>
    Private Sub Creditos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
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
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
        ' Set last because Limpiar blanks it and the bindings never fill it, so the conciliation
        ' date starts as today in the current culture's short date form.
        TextBox11.Text = CStr(Date.Today.ToShortDateString)
    End Sub

    ''' <summary>
    ''' Runs on each activation: it takes the active control, finds the control after it in its
    ''' parent's Controls collection, stepping over one invisible control, focuses that one and then
    ''' puts focus back on the original. Any failure, such as no active control, no parent or an
    ''' index past the end, is swallowed so activation never raises.
    ''' </summary>
    Private Sub TipoPago_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        '### INTERCEPTAR LA TECLA ENTER POR TAB ###
        Dim elControlActivo As System.Windows.Forms.Control
        Dim nombreControl As String
        Dim indice As Integer
        Dim controlPadre As System.Windows.Forms.Control
        elControlActivo = Me.ActiveControl
        Try
            elControlActivo.Focus()
            Dim elControl As System.Windows.Forms.Control
            nombreControl = elControlActivo.Name
            controlPadre = elControlActivo.Parent
            nombreControl = controlPadre.Name
            ' Example: an active control at index 3 gives indice 4; if that control is hidden,
            ' indice becomes 5.
            indice = controlPadre.Controls.IndexOf(elControlActivo) + 1
            elControl = controlPadre.Controls(indice)
            If elControl.Visible = False Then
                indice = controlPadre.Controls.IndexOf(elControl) + 1
                elControl = controlPadre.Controls(indice)
            End If
            nombreControl = elControl.Name
            elControl.Focus()
            elControlActivo.Focus()
        Catch
        End Try
    End Sub

    Private Sub TipoPago_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        Try
            ' The type is matched by its exact name, so only plain Button controls send focus back
            ' to the bank box; a missing active control is swallowed.
            If Me.ActiveControl.GetType().Name = "Button" Then
                TextBox9.Select()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the window state and colours back into the entries keyed DesConciCreditos,
    ''' DesConciCreditosColor1 and DesConciCreditosColor2, which Load reads, then saves over the same
    ''' OndaNet.xml.
    ''' </summary>
    Private Sub Creditos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim assem As System.Reflection.Assembly
        assem = System.Reflection.Assembly.GetExecutingAssembly()
        Dim miRuta As String
        miRuta = assem.Location
        Dim FolderPath As String = miRuta
        FolderPath = System.IO.Path.GetDirectoryName(miRuta)
        Dim fInfo As New System.IO.FileInfo(FolderPath + "\" + "OndaNet.xml")
        Dim xmlDoc As System.Xml.XmlDocument = New System.Xml.XmlDocument()
        xmlDoc.Load(fInfo.FullName)

        Dim myXmlNode As System.Xml.XmlNode
        ' Existing entries are only updated; a key missing from the file gets no new entry, so
        ' that setting is not kept.
        For Each myXmlNode In xmlDoc("configuration")("Usuario")
            If myXmlNode.Name = "add" Then
                If myXmlNode.Attributes.GetNamedItem("key").Value = "DesConciCreditos" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        myXmlNode.Attributes.GetNamedItem("value").Value = "1"
                    Else : myXmlNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If myXmlNode.Attributes.GetNamedItem("key").Value = "DesConciCreditosColor1" Then
                    myXmlNode.Attributes.GetNamedItem("value").Value = color1
                End If
                If myXmlNode.Attributes.GetNamedItem("key").Value = "DesConciCreditosColor2" Then
                    myXmlNode.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        ' Save rewrites the whole file in place, so the other entries come back as they were
        ' loaded.
        xmlDoc.Save(fInfo.FullName)
    End Sub

    '### SALIR CON ESC DE CUALQUIER FROM ###
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Attached by AsignarEventos to the KeyPress of each direct child; character 27 is Esc,
        ' and closing runs Creditos_Closing, which saves the layout.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then Me.Close()
    End Sub

    '### ASIGNA LAS PROPIEDADES A TODOS LOS CONTROLES DEL FORMULARIO ###
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        ' Styles only the direct children of the given control and does not descend into
        ' containers, so controls inside a GroupBox keep their designer font and colour and get no
        ' Esc handler. Types are matched by exact type name: input controls take TAMANO1 and
        ' CONCOLOR1, labels and group boxes TAMANO2 and CONCOLOR2, check boxes TAMANO1 and
        ' CONCOLOR4, buttons TAMANO3 and CONCOLOR3.
        Dim sentFuncion As New Funcion.Funcion
        ' Each base size is the shared value plus a quarter point; for example a TAMANO1 of 8
        ' gives 8.25-point Microsoft Sans Serif.
        Dim tamanobase1 As Single = CDbl(TAMANO1) + 0.25
        Dim tamanobase2 As Single = CDbl(TAMANO2) + 0.25
        Dim tamanobase3 As Single = CDbl(TAMANO3) + 0.25
        Dim tamanobase4 As Single = CDbl(TAMANO4) + 0.25
        Dim ctrl As System.Windows.Forms.Control
        For Each ctrl In elControl.Controls
            AddHandler ctrl.KeyPress, AddressOf Salir
            If ctrl.GetType().Name = "TextBox" Or ctrl.GetType().Name = "RadioButton" Or ctrl.GetType().Name = "TxtConta" Or ctrl.GetType().Name = "ComboBox" Or ctrl.GetType().Name = "TxtMoneda" Or ctrl.GetType().Name = "DataGrid" Then
                ctrl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanobase1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ' The shared colour value is split into red, green and blue by the helper
                ' functions and rebuilt with the three-argument Color.FromArgb, so the result is
                ' fully opaque.
                ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(CONCOLOR1), sentFuncion.ColorGreen(CONCOLOR1), sentFuncion.ColorBlue(CONCOLOR1))
            End If
            If ctrl.GetType().Name = "Label" Or ctrl.GetType().Name = "GroupBox" Then
                ctrl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanobase2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(CONCOLOR2), sentFuncion.ColorGreen(CONCOLOR2), sentFuncion.ColorBlue(CONCOLOR2))
            End If
            If ctrl.GetType().Name = "CheckBox" Then
                ctrl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanobase1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(CONCOLOR4), sentFuncion.ColorGreen(CONCOLOR4), sentFuncion.ColorBlue(CONCOLOR4))
            End If
            If ctrl.GetType().Name = "Button" Then
                ctrl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanobase3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(CONCOLOR3), sentFuncion.ColorGreen(CONCOLOR3), sentFuncion.ColorBlue(CONCOLOR3))
            End If
        Next
    End Sub

    '### HABILITAR BOTONERA ###
    Public Sub HabilitarBotones()
        ' Browse mode: every button but Grabar and Cancelar. With cmdGrabar disabled, the
        ' Validated handlers that test it stop validating and the rate radio buttons stop copying
        ' values.
        Me.cmdNuevo.Enabled = True
        Me.cmdModificar.Enabled = True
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

    '### DESHABILITAR BOTONERA ###
    Public Sub DeshabilitarBotones()

        ' Edit mode, the mirror of HabilitarBotones: only Grabar and Cancelar work, so the record
        ' on screen cannot be navigated away from, searched over or deleted until it is saved or
        ' cancelled.
        Me.cmdNuevo.Enabled = False
        Me.cmdModificar.Enabled = False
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

    '### MENSAJES DE ADVERTENCIAS ###
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        ' The text "0" means there is nothing to show, which lets the Validated handlers pass a
        ' helper's result straight through; any other text is shown in the WinPopup notice with
        ' the program's title, auto-show and auto-hide.
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "OndaNet"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub

    '### VERIFICAR SI EXISTEN DATOS ###
    Public Sub VerificarDatos()

        ' Refetches the browse list only when CargarDatos is set, shows the row at the binding
        ' position and clears the flag, so repeated navigation reuses the same ds. A new DataSet
        ' object gets its own currency manager starting at position 0, so a reload shows the first
        ' credit unless the caller moves the position afterwards, as Grabar does.
        If CargarDatos = True Then
            ds.Clear()
            ' The list is requested for the shared company code EmpCodigo.
            ds = SentConciCreditos.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If

    End Sub

    '### LIMPIAR CAJAS DE TEXTO ###
    Sub Limpiar()
        ' Blanks every data box and description label, and hides TextBox1 (the credit code) and
        ' TextBox8 (the bank code from an account lookup), which are kept only as values.
        ' TxtMoneda3 is blanked with the rest and then set, so it ends as "0" and already passes
        ' Grabar's required-field test.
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
        TxtMoneda3.Text = "0"
    End Sub

    '### TEXTOS ###
    Sub texto()
        ' Sets captions and tool tips in code, overriding the designer text on Load; "&" marks
        ' each button's Alt-key letter. The "&Grabar" caption set here is the value that Grabar,
        ' Cancelar, MonedaCotizacion and TextBox4_GotFocus compare against to tell a new record
        ' from a modification.
        Me.Label15.Text = "Banco"
        Me.Label1.Text = "Nº de Cuenta"
        Me.Label2.Text = "Moneda"
        Me.Label3.Text = "Tipo Crédito"
        Me.Label4.Text = "Nº de Depósito"
        Me.Label5.Text = "Fecha"
        Me.Label6.Text = "Nº de Cédula"
        Me.Label8.Text = "Importe Cheque"
        Me.Label9.Text = "Efectivo"
        Me.Label10.Text = "Cotización1"
        Me.Label11.Text = "Cotización2"
        Me.Label16.Text = "Detalle"
        Me.Label17.Text = "Fecha de Conciliacion"
        Me.cmdNuevo.Text = "&Nuevo"
        Me.cmdModificar.Text = "&Modificar"
        Me.cmdGrabar.Text = "&Grabar"
        Me.cmdCancelar.Text = "&Cancelar"
        Me.cmdEliminar.Text = "&Eliminar"
        Me.cmdBuscar.Text = "&Buscar"
        Me.cmdPrimero.Text = "&Primero"
        Me.cmdAnterior.Text = "&Anterior"
        Me.cmdSiguiente.Text = "&Siguiente"
        Me.cmdUltimo.Text = "&Ultimo"
        Tool.SetToolTip(Me.cmdNuevo, "Crea un registro nuevo")
        Tool.SetToolTip(Me.cmdModificar, "Modifica un registro")
        Tool.SetToolTip(Me.cmdGrabar, "Graba los datos introducidos")
        Tool.SetToolTip(Me.cmdCancelar, "Cancela la acción actual")
        Tool.SetToolTip(Me.cmdEliminar, "Elimina un registro")
        Tool.SetToolTip(Me.cmdPrimero, "Se ubica en el primer registro")
        Tool.SetToolTip(Me.cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool.SetToolTip(Me.cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool.SetToolTip(Me.cmdUltimo, "Se ubica en el último registro")
        Tool.SetToolTip(Me.cmdBuscar, "Busca registros")
    End Sub

    '### LLAMAR INTERFAZ NUEVO (AGREGAR REGISTRO) ###
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub

    '### LLAMAR INTERFAZ MODIFICAR (MODIFICAR REGISTRO) ###
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub

    '### LLAMAR INTERFAZ GUARDAR (GUARDAR REGISTRO - NUEVO O MODIFICADO) ###
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub

    '### LLAMAR INTERFAZ CANCELAR ###
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub

    '### LLAMAR INTERFAZ ELIMINAR ###
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub

    '### LLAMAR INTERFAZ PRIMERO ###
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()
    End Sub

    '### LLAMAR INTERFAZ ANTERIOR ###
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub

    '### LLAMAR INTERFAZ SIGUIENTE ###
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub

    '### LLAMAR INTERFAZ ULTIMO ###
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub

    '### LLAMAR INTERFAZ BUSCAR ###
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub

    ''' <summary>
    ''' Enters new-record mode: the caption stays "&amp;Grabar", the fields are blanked and focus
    ''' goes to the bank box TextBox9. TextBox11 is left blank by Limpiar until it gets focus and
    ''' its GotFocus handler fills in today.
    ''' </summary>
    Public Sub Nuevo()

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
    ''' Enters modify mode for the record on screen; "&amp;Grabar Mod." is the caption Grabar and
    ''' Cancelar test to take the update path, and TextBox1 is made read-only so the key stays
    ''' fixed. Focusing TextBox11 fires its GotFocus handler, which overwrites the conciliation date
    ''' with today, so every modification starts stamped with today.
    ''' </summary>
    Public Sub Modificar()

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

    Public Sub Grabar()

        ' Required fields are checked in screen order, stopping at the first blank one with a
        ' message and focus on it; the test uses Trim, so spaces alone count as blank.
        If TextBox9.Text.Trim() = "" Then
            Mensaje("Debe cargar un numero de Banco")
            TextBox9.Focus()
            Exit Sub
        End If

        If TextBox6.Text.Trim() = "" Then
            Mensaje("Debe cargar un numero de cuenta")
            TextBox6.Focus()
            Exit Sub
        End If

        If TextBox2.Text.Trim() = "" Then
            Mensaje("Debe cargar un Tipo de Crédito")
            TextBox2.Focus()
            Exit Sub
        End If

        If TextBox3.Text.Trim() = "" Then
            Mensaje("Debe cargar un número de depósito")
            TextBox3.Focus()
            Exit Sub
        End If
        If TextBox5.Text.Trim() = "" Then
            Mensaje("Debe cargar una moneda")
            TextBox5.Focus()
            Exit Sub
        End If
        If TextBox4.Text.Trim() = "" Then
            Mensaje("Debe cargar una Fecha")
            TextBox4.Focus()
            Exit Sub
        End If
        If TextBox7.Text.Trim() = "" Then
            Mensaje("Debe cargar un Numero de Cedula")
            TextBox7.Focus()
            Exit Sub
        End If
        If TxtMoneda2.Text.Trim() = "" Then
            Mensaje("Debe cargar un importe")
            TxtMoneda2.Focus()
            Exit Sub
        End If
        If TxtMoneda3.Text.Trim() = "" Then
            Mensaje("Debe cargar la cantidad de efectivo")
            TxtMoneda3.Focus()
            Exit Sub
        End If
        If TxtMoneda4.Text.Trim() = "" Then
            Mensaje("Debe cargar Cotización1")
            TxtMoneda4.Focus()
            Exit Sub
        End If
        If TxtMoneda5.Text.Trim() = "" Then
            Mensaje("Debe cargar Cotización2")
            TxtMoneda5.Focus()
            Exit Sub
        End If


        ' The caption picks the path: "&Grabar" calls insertar and "&Grabar Mod." calls
        ' DModificar. The caption changes only after both tests, so exactly one path runs per
        ' call.
        If cmdGrabar.Text = "&Grabar" Then
            ' SentConciCreditos.insertar takes nothing and saves nothing (this screen adds no
            ' deposits), so the insert reports that nothing was saved.
            If SentConciCreditos.insertar() = True Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Limpiar()
            End If
        End If

        If cmdGrabar.Text = "&Grabar Mod." Then
            ' The lookup codes for currency, bank and credit type come from the Tag properties,
            ' the rest from the shown text, with TextBox1 as the credit code, the shared user and
            ' company codes, the detail and TextBox11's conciliation date last.
            If SentConciCreditos.DModificar(TextBox1.Text, TextBox6.Text, TextBox5.Tag, TextBox9.Tag, TextBox2.Tag, TextBox3.Text, TextBox4.Text, TextBox7.Text, TxtMoneda2.Text, TxtMoneda3.Text, TxtMoneda4.Text, TxtMoneda5.Text, UsuCodigo, EmpCodigo, TextBox10.Text, TextBox11.Text) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If
        ' Both paths return to browse mode; CargarDatos is set so the next navigation refetches ds
        ' with the saved change.
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' After a modification only the caption is restored and the edited record stays on screen.
        ' After the new-record path the list is refetched and shown at its last row.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            ' Count - 1 is the last index; with 12 rows the position becomes 11, and
            ' AsignarDataBinds then shows that credit.
            Me.BindingContext(ds, "Table").Position = CInt(Me.BindingContext(ds, "Table").Count - 1)
            AsignarDataBinds(ds)
        End If
    End Sub

    ''' <summary>
    ''' Leaves edit mode without saving; CargarDatos is set so the next navigation refetches.
    ''' </summary>
    Public Sub Cancelar()
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' On a single-line If, both Limpiar and VerificarDatos belong to the Else. After a
        ' cancelled modification only the caption is restored and the edited values stay on screen
        ' until the next navigation; after a cancelled new record the fields are cleared and the
        ' list reloads at position 0.
        If cmdGrabar.Text = "&Grabar Mod." Then cmdGrabar.Text = "&Grabar" Else Limpiar() : VerificarDatos()
    End Sub

    Public Sub Eliminar()
        ' Val of a blank or non-numeric TextBox1 is 0, so with no credit loaded nothing is asked
        ' or deleted.
        If Val(TextBox1.Text) = 0 Then Exit Sub

        ' frmMensaje is shown modally, and its DialogResult is read once ShowDialog returns.
        Dim formMensaje As New frmMensaje

        formMensaje.lblMensaje.Text = "Esta seguro de eliminar el Nro de Depósito& " + TextBox3.Text + "?"
        formMensaje.ShowDialog()
        ' Only an explicit Yes reaches SentConciCreditos.eliminar, which takes nothing and deletes
        ' nothing (this screen removes no deposits), so it reports that nothing was deleted.
        If formMensaje.DialogResult = Windows.Forms.DialogResult.Yes Then
            If SentConciCreditos.eliminar() = True Then
                ' After a deletion the list is refetched at once, so the first remaining credit is
                ' shown.
                Limpiar()
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
    End Sub

    Public Sub Primero()
        ' Each navigation method makes sure ds is loaded, moves the currency manager of ds's
        ' "Table" and redisplays through AsignarDataBinds, which rebinds TextBox1 to read the code
        ' at the new position.
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub

    Public Sub Anterior()
        VerificarDatos()
        ' The currency manager keeps Position inside the list, so Anterior on the first row and
        ' Siguiente on the last leave the position as it was and just redisplay the same credit.
        Me.BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub

    Public Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub

    Public Sub Ultimo()
        VerificarDatos()
        ' With 12 rows, Count - 1 puts the position on index 11.
        Me.BindingContext(ds, "Table").Position = CInt(Me.BindingContext(ds, "Table").Count - 1)
        AsignarDataBinds(ds)
    End Sub

    Private Sub Buscar()
        ' Opens the shared table search over CREDITOS with the column expressions and captions
        ' given here, the date formatted with SQL Server style 103 (dd/mm/yyyy), restricted to
        ' credits that already have a conciliation date, for the company. The chosen code comes
        ' back in the shared campo_clave_tablas, where 0 means nothing was chosen.
        MdBuscador.Buscar_Tabla("CREDITOS", "NUMCUENTA", "CODCREDITO", "CONVERT(VARCHAR(25),NUMDEPOSITO)", _
        "Buscar Crédito", "FECHACONCILIACION IS NOT NULL AND CODEMPRESA = ", "", "", _
        "CONVERT(VARCHAR(10),FECHA,103)", "Fecha", "", "", "", "", "", "", "")
        ' Only a chosen code replaces the display. The position in ds does not move, so the next
        ' Anterior or Siguiente continues from the row shown before the search.
        If campo_clave_tablas <> 0 Then
            TextBox1.Text = campo_clave_tablas
            AsignarDataBindsBuscar(campo_clave_tablas)
        End If
    End Sub

    '### BUSCAR CUENTA ###
    Public Sub Buscar_Cuenta()

        ' Opens the shared lookup dialog over CUENTABANCARIA. The shared search settings are
        ' assigned before ShowDialog, and both the code and the number column are NumCuenta, so
        ' the value returned is the account number itself.
        Dim buscador As New BuscarProducto
        CodigoBus = "NumCuenta"
        NumCodigoBus = "NumCuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        ' Accounts are limited to the deposit's bank: its code, kept in TextBox9.Tag (the box shows
        ' its number); an empty Tag filters on 0. InvariantCulture keeps the number free of culture
        ' separators.
        buscador.sentencia_where = " CODBANCO = " & Val(TextBox9.Tag).ToString(Globalization.CultureInfo.InvariantCulture) & " and CODEMPRESA = "
        buscador.Text = "CUENTABANCARIA"
        buscador.ShowDialog()
        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            With buscador.ResultadoBusqueda
                TextBox6.Tag = .CodBuscar
                ' The key is the account number, text; "0" means nothing was selected, and the
                ' labels keep their values.
                If TextBox6.Tag <> "0" Then
                    Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Tag, EmpCodigo)
                    TextBox6.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Tag, EmpCodigo)
                End If
            End With
        End If
        ' Reached whether or not a row was chosen, so the dialog is released in both cases.
        buscador.Dispose()
    End Sub

    '### BUSCAR BANCO ###
    Public Sub Buscar_Banco()

        ' Same lookup pattern over BANCO. The returned code goes into TextBox9.Tag, which
        ' Buscar_Cuenta uses to filter accounts and DModificar saves, while the box shows NUMBANCO
        ' and Label14 the bank name. A code of 0 leaves the text and label unchanged, though the
        ' Tag is already 0.
        Dim buscador As New BuscarProducto
        CodigoBus = "CODBANCO"
        NumCodigoBus = "NUMBANCO"
        DescripcionBus = "DESBANCO"
        NombretablaBus = "BANCO"
        buscador.Text = "BANCOS"
        buscador.ShowDialog()
        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            With buscador.ResultadoBusqueda
                TextBox9.Tag = .CodBuscar
                If TextBox9.Tag <> 0 Then
                    TextBox9.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox9.Tag, EmpCodigo)
                    Label14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox9.Tag, EmpCodigo)
                End If

            End With
        End If
        buscador.Dispose()
    End Sub

    '### BUSCAR MONEDA ###
    Public Sub Buscar_Moneda()

        ' Unlike the other lookups, the rows are loaded straight into the dialog with Cargar_Datos
        ' from sentFuncion.Buscar over MONEDA for the company, not through the shared search
        ' settings. There is no zero test, so any returned code fills TextBox5 and Label12 through
        ' the description lookups.
        Dim buscador As New BuscarProducto
        buscador.Text = "MONEDA"
        buscador.Cargar_Datos(sentFuncion.Buscar("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo, 0))
        buscador.ShowDialog()
        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            With buscador.ResultadoBusqueda
                TextBox5.Tag = .CodBuscar
                TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
                Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox5.Tag, EmpCodigo)
            End With
        End If
        buscador.Dispose()
    End Sub

    '### BUSCAR TIPO CREDITO ###
    Public Sub Buscar_TipoCredito()

        ' Lookup over TIPOCREDITO through the shared search settings; the code goes into
        ' TextBox2.Tag for DModificar, the box shows NUMTIPOCREDITO and Label13 the description,
        ' with no zero test.
        Dim buscador As New BuscarProducto
        CodigoBus = "CODTIPOCREDITO"
        NumCodigoBus = "NUMTIPOCREDITO"
        DescripcionBus = "DESTIPOCREDITO"
        NombretablaBus = "TIPOCREDITO"
        buscador.Text = "TIPOCREDITO"
        buscador.ShowDialog()
        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            With buscador.ResultadoBusqueda
                TextBox2.Tag = .CodBuscar
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", TextBox2.Tag, EmpCodigo)
                Label13.Text = sentFuncion.Descripcion_Tabla("DESTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", TextBox2.Tag, EmpCodigo)
            End With
        End If
        buscador.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the credit at ds's current position. TextBox1 is bound to CODCREDITO just long enough
    ''' to read the current code, and that code selects the detail set from DsRecorrerDescripcion.
    ''' Each control is then bound to a DsMover column, which copies the first row's value into it,
    ''' and every binding is cleared again, so the boxes keep plain values that edits, lookups and
    ''' Limpiar can change without touching either DataSet.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)

        ' Old bindings go first: adding a second binding to the same property of a control raises
        ' an exception.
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

        DsMover.Dispose()
        DsMover.Clear()
        ' Val turns the code text into a number, for example "37" into 37; a blank box gives 0.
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
        ' Truncar with 10 is applied only when the FECHA text just copied in is not blank, and it
        ' runs while TextBox4 is still bound.
        If TextBox4.Text.Trim.Length > 0 Then TextBox4.Text = sentCadena.Truncar(TextBox4.Text, 10)
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))

        TextBox9.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.DETALLE"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.EFECTIVO"))
        TxtMoneda4.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda5.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))
        ' Clearing now leaves each control with the value it was just given and detaches it from
        ' ds and DsMover.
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
        ' Once unbound, each amount box's current text is handed to its own TextoSQL.
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        TxtMoneda5.TextoSQL(TxtMoneda5.Text)
    End Sub

    ''' <summary>
    ''' Same snapshot fill as AsignarDataBinds, but the credit code comes from the search result
    ''' instead of ds, and TextBox1 keeps the value Buscar put in it instead of being rebound. Val
    ''' turns the code text into the number DsRecorrerDescripcion takes, so a non-numeric code gives
    ''' 0.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)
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
        If TextBox4.Text.Trim.Length > 0 Then TextBox4.Text = sentCadena.Truncar(TextBox4.Text, 10)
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

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        ' Keys are checked against the shared allowed-character string StringCadena, and any key
        ' outside it is swallowed. The asterisk test comes after that filter, so "*" opens the
        ' credit-type lookup only if StringCadena contains it; otherwise it has already become 0.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim strValido As Object = StringCadena
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox3.Focus()
        End If
        If KeyAscii = 42 Then KeyAscii = 0 : Buscar_TipoCredito()
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Letters, digits, a few symbols, space, Backspace and Enter pass; Enter moves on to the
        ' date box.
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox4.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Only digits, "/", Backspace and Enter are accepted, so the date is typed
        ' slash-separated; Enter moves to the identity number.
        Dim strValido As Object = "/0123456789" & vbBack & vbCr
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox7.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' "*" is in the allowed set, so it passes the filter, then opens the currency lookup and
        ' is swallowed instead of typed; Enter moves to the credit type.
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox2.Focus()
        End If
        If KeyAscii = 42 Then KeyAscii = 0 : Buscar_Moneda()
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Same filter as the currency box; "*" opens the account lookup, filtered by the bank in
        ' TextBox9.Tag, and Enter moves to the currency.
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox5.Focus()
        End If
        If KeyAscii = 42 Then KeyAscii = 0 : Buscar_Cuenta()
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Filtered by StringCadena; Enter moves to the cheque amount TxtMoneda2.
        Dim strValido As Object = StringCadena
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TxtMoneda2.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' The amount filter admits letters and symbols as well as digits, but neither "." nor ","
        ' is in the set, so those keys are swallowed.
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TxtMoneda3.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub


    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter moves to the detail box TextBox10 rather than the first rate, matching this
            ' box's Down arrow.
            If KeyAscii = 13 Then TextBox10.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TxtMoneda4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " "
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter moves to the second rate TxtMoneda5.
            If KeyAscii = 13 Then TxtMoneda5.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TxtMoneda5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & vbCr & " *"
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            ' Enter goes to Grabar in edit mode and to Nuevo in browse mode; "*" is allowed here
            ' but opens no lookup.
            If KeyAscii = 13 Then
                If cmdGrabar.Enabled = True Then cmdGrabar.Focus() _
                Else : cmdNuevo.Focus()
            End If
        End If
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        ' Up and Down walk the same field order as Enter: currency above, deposit number below.
        Select Case e.KeyCode
            Case Keys.Up : TextBox5.Focus()
            Case Keys.Down : TextBox3.Focus()
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox2.Focus()
            Case Keys.Down : TextBox4.Focus()
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox3.Focus()
            Case Keys.Down : TextBox7.Focus()
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox6.Focus()
            Case Keys.Down : TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            ' Up wraps round to the last rate box TxtMoneda5, whose Down arrow comes back here to
            ' the account box.
            Case Keys.Up : TxtMoneda5.Focus()
            Case Keys.Down : TextBox5.Focus()
        End Select
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox4.Focus()
            Case Keys.Down : TxtMoneda2.Focus()
        End Select
    End Sub

    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TextBox7.Focus()
            Case Keys.Down : TxtMoneda3.Focus()
        End Select
    End Sub

    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TxtMoneda2.Focus()
            ' Down goes to the detail box, which sits between cash and the first rate in arrow
            ' order.
            Case Keys.Down : TextBox10.Focus()
        End Select
    End Sub

    Private Sub TxtMoneda4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TxtMoneda3.Focus()
            Case Keys.Down : TxtMoneda5.Focus()
        End Select
    End Sub

    Private Sub TxtMoneda5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up : TxtMoneda4.Focus()
            Case Keys.Down : TextBox6.Focus()
        End Select
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' Validation runs only in edit mode; the helper receives Grabar, the box, its description
        ' label and the TIPOCREDITO column names, and its result goes to Mensaje, where "0" shows
        ' nothing.
        If cmdGrabar.Enabled = True Then Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label13, "CODTIPOCREDITO", "TIPOCREDITO", "DESTIPOCREDITO", "NUMTIPOCREDITO", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' Deposit numbers are checked against NUMDEPOSITO in CREDITOS for the company, with the
        ' date box TextBox4 passed as well.
        If cmdGrabar.Enabled = True Then Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox3, TextBox4, "CODCREDITO", "CREDITOS", "NUMDEPOSITO", EmpCodigo))
    End Sub

    Private Sub TextBox4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.GotFocus
        ' In new-record mode every visit to the date box resets it to today; in modify mode the
        ' stored date is kept.
        If cmdGrabar.Text = "&Grabar" Then TextBox4.Text = CStr(Date.Today.ToShortDateString)
    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        ' Same dependent-code check as the credit type, over MONEDA with Label12 as the
        ' description.
        If cmdGrabar.Enabled = True Then Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox5, Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
    End Sub

    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        ' In edit mode with a non-blank account number, resolves the account: the Tag gets
        ' Validar_Tabla's result, the hidden TextBox8 the account's bank code, and the currency
        ' boxes the account's CODMONEDA. These assignments come before the existence test, so an
        ' unknown account still overwrites the currency fields.
        If cmdGrabar.Enabled = True And TextBox6.Text.Trim <> "" Then
            TextBox6.Tag = sentFuncion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text, EmpCodigo)
            TextBox8.Text = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text, EmpCodigo)
            TextBox5.Tag = sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text, EmpCodigo)
            TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", CStr(TextBox5.Tag), EmpCodigo)
            Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", CStr(TextBox5.Tag), EmpCodigo)

            ' A Tag of 0 means the account was not found, so the account and bank labels are
            ' blanked; otherwise Label14 gets the bank name through the bank code held in
            ' TextBox8.
            If TextBox6.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                Label7.Text = ""
                Label14.Text = ""
                Exit Sub
            Else
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox6.Text, EmpCodigo)
                Label14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox8.Text, EmpCodigo)
            End If
        Else
        End If
    End Sub

    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        If cmdGrabar.Enabled = True Then
            ' Length is tested without Trim, so spaces pass this warning and are caught later by
            ' Grabar's trimmed check; focus is not held here.
            If TextBox7.Text.Length = 0 Then
                Mensaje("El numero de cédula no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TxtMoneda2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda2.Validated
        If cmdGrabar.Enabled = True Then
            ' Warning only, as for the identity number; the same pattern follows for cash and both
            ' rates.
            If TxtMoneda2.Text.Length = 0 Then
                Mensaje("El importe no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TxtMoneda3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda3.Text.Length = 0 Then
                Mensaje(" La cantidad de efectivo no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TxtMoneda4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda4.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda4.Text.Length = 0 Then
                Mensaje(" La Cotización1 no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TxtMoneda5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda5.Validated
        If cmdGrabar.Enabled = True Then
            If TxtMoneda5.Text.Length = 0 Then
                Mensaje(" La Cotización2 no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        ' The report button stays enabled only in browse mode.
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
        ' Example: a path ending "\bin" loses those four characters, so "...\App\bin" becomes
        ' "...\App\DsBalance.xsd".
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfCreditos
        ' reporte is a shared variable; its data comes from the dataset InfCreditos builds with
        ' the company and branch codes and names.
        reporte.SetDataSource(sentInf.InfCreditos(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        ' Show is modeless, so this form stays usable while the report viewer is open.
        frm.Show()
        frm.TextBox1.Focus()
    End Sub


    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        ' In edit mode a blank date warns and takes focus back; a valid date is rewritten through
        ' CDate into the current culture's date text, and an invalid one only warns.
        If cmdGrabar.Enabled = True Then
            If TextBox4.Text = "" Then
                Mensaje("La fecha del comprobante no puede quedar en blanco")
                TextBox4.Focus()
            End If
            If IsDate(TextBox4.Text) Then
                TextBox4.Text = CDate(TextBox4.Text)
            Else
                Mensaje("La fecha introducida no es válida")
            End If
        End If
        ' Called on every validation, browse mode included, so leaving the date box always
        ' refreshes the rate buttons' values.
        MonedaCotizacion()
    End Sub

    ''' <summary>
    ''' Fetches the exchange rates for the currency in TextBox5.Tag on the date in TextBox4 and
    ''' keeps the four values (first and second rate, buying and selling) in the rate radio buttons'
    ''' Tags, copied from the first row by binding. In new and modify mode the selling buttons are
    ''' checked and their rates copied into TxtMoneda4 and TxtMoneda5, so selling is the default.
    ''' Any error is swallowed, and the Finally check still runs.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim dsmovercambio As New DataSet
            dsmovercambio = sentFuncion.Moneda_Cotizacion(EmpCodigo, TextBox5.Tag, TextBox4.Text)
            ' Bindings are cleared before rebinding, since a second binding on the same property
            ' would raise.
            TxtMoneda5.DataBindings.Clear()
            TxtMoneda4.DataBindings.Clear()
            rbcotizacion1compra.DataBindings.Clear()
            rbcotizacion1venta.DataBindings.Clear()
            rbcotizacion2compra.DataBindings.Clear()
            rbcotizacion2venta.DataBindings.Clear()
            rbcotizacion1compra.DataBindings.Add(New Binding("Tag", dsmovercambio, "Table.Cotizacion1Compra"))
            rbcotizacion1venta.DataBindings.Add(New Binding("Tag", dsmovercambio, "Table.Cotizacion1Venta"))
            rbcotizacion2compra.DataBindings.Add(New Binding("Tag", dsmovercambio, "Table.Cotizacion2Compra"))
            rbcotizacion2venta.DataBindings.Add(New Binding("Tag", dsmovercambio, "Table.Cotizacion2Venta"))
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar" Then
                ' Checking a button also fires its CheckedChanged handler, which copies the rate
                ' when it is not 0; the explicit copy also covers a 0 rate and a button that was
                ' already checked and raises no event.
                rbcotizacion1venta.Checked = True
                TxtMoneda4.Text = CStr(rbcotizacion1venta.Tag)
                rbcotizacion2venta.Checked = True
                TxtMoneda5.Text = CStr(rbcotizacion2venta.Tag)
            End If
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar Mod." Then
                rbcotizacion1venta.Checked = True
                rbcotizacion2venta.Checked = True
                TxtMoneda4.Text = CStr(rbcotizacion1venta.Tag)
                TxtMoneda5.Text = CStr(rbcotizacion2venta.Tag)
            End If
            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
            TxtMoneda5.TextoSQL(TxtMoneda5.Text)
        Catch
        Finally
            ' Only for a new record: if any of the four rates is 0, both rate boxes are set to "0"
            ' and the user is asked to enter a rate. Example: a date with both buying rates but a
            ' second selling rate of 0 still gets the message.
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar" Then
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

    Private Sub rbCotizacion1Compra_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion1compra.CheckedChanged
        ' In edit mode this button's Checked change puts its value in TxtMoneda4; a rate of 0 is
        ' not copied, so the box keeps its previous value.
        If cmdGrabar.Enabled = True And rbcotizacion1compra.Tag <> 0 Then
            TxtMoneda4.Text = CStr(rbcotizacion1compra.Tag)
            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        End If
    End Sub

    Private Sub rbCotizacion1Venta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion1venta.CheckedChanged
        ' Same as the buying button, with the selling first rate into TxtMoneda4.
        If cmdGrabar.Enabled = True And rbcotizacion1venta.Tag <> 0 Then
            TxtMoneda4.Text = CStr(rbcotizacion1venta.Tag)
            TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        End If
    End Sub

    Private Sub rbCotizacion2Compra_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion2compra.CheckedChanged
        ' Same rule for the second rate: the buying value goes into TxtMoneda5 when it is not 0.
        If cmdGrabar.Enabled = True And rbcotizacion2compra.Tag <> 0 Then
            TxtMoneda5.Text = CStr(rbcotizacion2compra.Tag)
            TxtMoneda5.TextoSQL(TxtMoneda5.Text)
        End If
    End Sub

    Private Sub rbCotizacion2Venta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion2venta.CheckedChanged
        ' Selling second rate into TxtMoneda5, the value MonedaCotizacion picks by default.
        If cmdGrabar.Enabled = True And rbcotizacion2venta.Tag <> 0 Then
            TxtMoneda5.Text = CStr(rbcotizacion2venta.Tag)
            TxtMoneda5.TextoSQL(TxtMoneda5.Text)
        End If
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            ' Up goes to the detail box and Down to the account box.
            Case Keys.Up : TextBox10.Focus()
            Case Keys.Down : TextBox6.Focus()
        End Select
    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' First box of the Enter chain; "*" opens the bank lookup and Enter moves to the account
        ' box.
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox6.Focus()
        End If
        If KeyAscii = 42 Then KeyAscii = 0 : Buscar_Banco()
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        ' Has no edit-mode test of its own; cmdGrabar is passed to the helper, which receives the
        ' BANCO column names and Label14.
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox9, Label14, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))
    End Sub

    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            ' Up returns to cash and Down goes to the first rate.
            Case Keys.Up : TxtMoneda3.Focus()
            Case Keys.Down : TxtMoneda4.Focus()
        End Select
    End Sub

    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Detail text is filtered by StringCadena; Enter moves to the first rate.
        Dim strValido As Object = StringCadena
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TxtMoneda4.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox11_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.GotFocus
        ' In every mode, each time this box gets focus its text is replaced with today's date,
        ' including after Modificar focuses it.
        TextBox11.Text = CStr(Date.Today.ToShortDateString)
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged

    End Sub

    Private Sub TextBox9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.TextChanged

    End Sub

    Private Sub TextBox11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Same filter as the lookup boxes; Enter goes to Grabar.
        Dim strValido As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(strValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then cmdGrabar.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
        ' KeyPress runs before the character is inserted, so at 2 or 5 trimmed characters a "/" is
        ' appended first and the typed key lands after it: with "12" in the box, typing 0 gives
        ' "12/0", and with "12/05", typing 2 gives "12/05/2". Backspace and a typed "/" add
        ' nothing.
        If KeyAscii <> 8 And e.KeyChar <> "/" And (TextBox11.Text.Trim.Length = 2 Or TextBox11.Text.Trim.Length = 5) Then TextBox11.AppendText("/")
    End Sub

    Private Sub TxtMoneda5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMoneda5.TextChanged

    End Sub

End Class
