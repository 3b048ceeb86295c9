' A Windows Forms screen for maintaining the current company's machine records and, for each
' machine, its voucher number ranges by voucher type with a printer. Each machine has an IP or
' machine number, a name, a description and a branch. The machine list is loaded into ds through
' sentPc and navigated with the form's BindingContext. On every move, AsignarDataBinds reads the
' current IP, fetches that machine's details into DsMover and copies them into the text boxes.
' Saving, cancelling and deleting switch the form between browse and edit mode, with the cmdGrabar
' caption choosing between insert and update and the CargarDatos flag forcing the list to be
' re-read. The range grid is styled by DGStyle and filled by CargarGrilla, and a clicked row feeds
' the entry fields that GrabarDetPc and EliminarDetPc send to sentDetallePc, while window state
' and gradient colours are read from and written back to an XML file beside the executable.
Imports System.Reflection
Imports System.ComponentModel
Imports WinPopup
Imports System.IO
Imports System.Data.SqlClient
Imports System.Drawing.Printing
''' <summary>
''' The form has two modes: browse mode, with navigation and lookup enabled, and edit mode, where
''' only Grabar and Cancelar work; in edit mode the cmdGrabar caption ("&amp;Grabar" or "&amp;Grabar
''' Mod.") is the only record of whether a new or an existing machine is being saved.
''' </summary>
Public Class Pc
#Region " Código generado por el Diseñador de Windows Forms "

    ''' <summary>
    ''' Helper used throughout the form for colour parts, table lookups and field validation;
    ''' AsignarEventos declares its own local instance instead.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion()
    ''' <summary>
    ''' Data access for machine records: the company's list (DsRecorrerCodigo), one machine's
    ''' details (DsRecorrerDescripcion), and insert, update and delete.
    ''' </summary>
    Dim sentPc As New SentPC.PC()
    Dim ann As New Funcion.Sistema()
    ''' <summary>
    ''' Data access for the voucher-range rows of the current machine, used by the grid and by the
    ''' range save and delete.
    ''' </summary>
    Dim sentDetallePc As New SentDetallePc.DetPc()
    ''' <summary>
    ''' Starts True, so the first VerificarDatos call at load fills ds; Grabar, Cancelar and
    ''' Eliminar set it back to True so the next VerificarDatos re-reads the list after a change.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' The company's machine list, read through its "Table" table; the BindingContext position is
    ''' the current record, and because that context is keyed by this instance, replacing ds on a
    ''' reload starts again at row 0.
    ''' </summary>
    Dim ds As New DataSet
    Dim ds2 As New DataSet
    ''' <summary>
    ''' Details of the machine currently shown, re-fetched by IP on every move; Label5 stays bound
    ''' to it between moves.
    ''' </summary>
    Dim DsMover As New DataSet
    ''' <summary>
    ''' Gradient colour names as last reported by ColorChanged; Pc_Closing writes them into the
    ''' settings file.
    ''' </summary>
    Dim color1 As String
    Dim color2 As String
    Dim da As SqlDataAdapter
    Dim ser As New BD.ABD()
    Dim sql As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Loads window state and gradient colours from ElriVo.xml next to the executable. Throws if
    ''' the file or its configuration/Usuario element is missing.
    ''' </summary>
    Public Sub Configuraciones()
        ' The path comes from the running assembly's location, so the settings file must sit
        ' beside the executable, whatever the working directory is.
        Dim prog As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim Direccion As String = prog.Location
        Dim pro As String = Direccion
        pro = Path.GetDirectoryName(Direccion)
        Dim Archivo As New FileInfo(pro + "\ElriVo.xml")
        Dim Xml As New Xml.XmlDocument
        Xml.Load(Archivo.FullName)
        Dim child As Xml.XmlNode
        ' Each indexer returns the first child element with that name; only "add" children keyed
        ' Pc, PcColor1 or PcColor2 are used and every other key is skipped. A Pc value of "1"
        ' maximizes, and any other value, such as "0", leaves the window normal.
        For Each child In Xml("configuration")("Usuario")
            If child.Name = "add" Then
                If child.Attributes.GetNamedItem("key").Value = "Pc" Then
                    If child.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If child.Attributes.GetNamedItem("key").Value = "PcColor1" Then
                    ' Color.FromName expects a colour name such as the ones ColorChanged stores
                    ' from Color.Name.
                    Me.TopLeftColor.Color = Color.FromName(child.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If child.Attributes.GetNamedItem("key").Value = "PcColor2" Then
                    Me.BottomRightColor.Color = Color.FromName(child.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Styles and wires only the direct children of elControl, because it does not recurse, so
    ''' controls inside a GroupBox or panel keep their designer font and get no Esc handler.
    ''' Matching is on the exact runtime type name, so a subclass is styled only if its own name is
    ''' listed, as TxtConta and TxtMoneda are.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)

        Dim sentFuncion As New Funcion.Funcion()
        ' Each size is the configured value plus a quarter point; a configured size of 8 gives
        ' 8.25 pt.
        Dim TamFuente1 As Single = CType(TAMANO1, Double) + 0.25
        Dim TamFuente2 As Single = CType(TAMANO2, Double) + 0.25
        Dim TamFuente3 As Single = CType(TAMANO3, Double) + 0.25
        Dim TamFuente4 As Single = CType(TAMANO4, Double) + 0.25
        'recorre todos los controles del formulario

        For Each ctl As Control In elControl.Controls
            'agregar evento para cerrar
            AddHandler ctl.KeyPress, AddressOf Salir
            'asigna fuente y color de letra a text box, radio button, comboBox 
            If ctl.GetType.Name = "TextBox" Or ctl.GetType.Name = "RadioButton" Or ctl.GetType.Name = "TxtConta" Or ctl.GetType.Name = "ComboBox" Or ctl.GetType.Name = "TxtMoneda" Then
                ctl.Font = New Font("Microsoft Sans Serif", TamFuente1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ' Each colour part is converted to Byte, so a component outside 0–255 throws
                ' OverflowException here and stops the styling loop.
                ctl.ForeColor = Color.FromArgb(CType(sentFuncion.ColorRed(CONCOLOR1), Byte), CType(sentFuncion.ColorGreen(CONCOLOR1), Byte), CType(sentFuncion.ColorBlue(CONCOLOR1), Byte))
            End If
            'asigna fuente y color de letra a labels y Groupbox
            If ctl.GetType.Name = "Label" Or ctl.GetType.Name = "GroupBox" Then
                ctl.Font = New Font("Microsoft Sans Serif", TamFuente2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = Color.FromArgb(CType(sentFuncion.ColorRed(CONCOLOR2), Byte), CType(sentFuncion.ColorGreen(CONCOLOR2), Byte), CType(sentFuncion.ColorBlue(CONCOLOR2), Byte))
            End If
            'asigna fuente y color de letra a CheckBox
            If ctl.GetType.Name = "CheckBox" Then
                ctl.Font = New Font("Microsoft Sans Serif", TamFuente1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = Color.FromArgb(CType(sentFuncion.ColorRed(CONCOLOR4), Byte), CType(sentFuncion.ColorGreen(CONCOLOR4), Byte), CType(sentFuncion.ColorBlue(CONCOLOR4), Byte))
            End If
            'asigna fuente y color de letra a Button 
            If ctl.GetType.Name = "Button" Then
                ctl.Font = New Font("Microsoft Sans Serif", TamFuente3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = Color.FromArgb(CType(sentFuncion.ColorRed(CONCOLOR3), Byte), CType(sentFuncion.ColorGreen(CONCOLOR3), Byte), CType(sentFuncion.ColorBlue(CONCOLOR3), Byte))
            End If
        Next
    End Sub
    ''' <summary>
    ''' AsignarEventos attaches this to every styled child, so Esc (character 27) in any of them
    ''' closes the form, which in turn runs Pc_Closing and saves the settings.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        'si se presiona la tecla ESC
        Dim KeyAscii3 As Short = Asc(e.KeyChar)
        If KeyAscii3 = 27 Then
            'cerrar el formulario
            Me.Close()
        End If
    End Sub
    'Poner los colores en variables
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh repaints at once so the new gradient shows; the names are kept so the colours
        ' can be saved at close.
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the default background painting entirely, since the base method is not called; the
    ''' gradient runs diagonally from TopLeftColor at the top left to BottomRightColor at the bottom
    ''' right.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim br As Brush
        ' LinearGradientBrush throws when the client rectangle has zero width or height, as when
        ' the form is minimized; the empty Catch then skips painting, and br stays Nothing, which
        ' the Finally check allows for.
        Try
            br = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
              TopLeftColor.Color, BottomRightColor.Color, _
              Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Browse mode; the exact opposite of DeshabilitarBotones, so between the two each of these ten
    ''' buttons always has a defined state.
    ''' </summary>
    Public Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdbuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
    End Sub

    ''' <summary>
    ''' Edit mode: only Grabar and Cancelar stay usable, which keeps the user from moving off a
    ''' record while it is being entered or changed.
    ''' </summary>
    Public Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdbuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
    End Sub

    ''' <summary>
    ''' The string "0" means nothing to report, which lets the Validated handlers pass a helper's
    ''' result straight in; any other text shows in an auto-hiding popup that fades at speed 25.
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
    ''' Reloads ds only when CargarDatos is set, shows the record at the fresh binding position (row
    ''' 0) and clears the flag, so repeated navigation reuses the loaded list.
    ''' </summary>
    Public Sub VerificarDatos()
        If CargarDatos = True Then
            ds.Clear()
            ds = sentPc.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Clears both the machine fields and the range entry fields; the Tags of TextBox4 and
    ''' TextBox5, which hold the branch and voucher-type keys, are left as they are.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        Label5.Text = ""
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        ComboBox1.Text = ""
        TextBox8.Text = ""
        Label13.Text = ""
     
    End Sub

    ''' <summary>
    ''' Sets captions and tooltips and hides the range entry fields. An asterisk marks fields where
    ''' typing * opens a lookup. Grabar and Cancelar compare against the exact "&amp;Grabar" caption
    ''' set here, so changing it changes their insert or update choice.
    ''' </summary>
    Public Sub texto()
        Label1.Text = "Ip/Nro.Máquina"
        Label2.Text = "Nombre"
        Label3.Text = "Descripción"
        Label4.Text = "Sucursal" & "*"
      
        cmdNuevo.Text = "&Nuevo"
        cmdModificar.Text = "&Modificar"
        cmdGrabar.Text = "&Grabar"
        cmdCancelar.Text = "&Cancelar"
        cmdEliminar.Text = "&Eliminar"
        cmdbuscar.Text = "&Buscar"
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
        Tool.SetToolTip(cmdbuscar, "Busca registros")

        Label6.Text = "Tipo Comprobante" & "*"
        Label7.Text = "Desde Nro."
        Label10.Text = "Hasta Nro."
        Label12.Text = "Nombre de Impresora"
        ' These range entry fields stay hidden until NuevoDetPc shows them; Grilla hides them
        ' again together with the grid.
        Label6.Visible = False
        Label7.Visible = False
        Label10.Visible = False
        Label12.Visible = False
        Label13.Visible = False
        TextBox5.Visible = False
        TextBox6.Visible = False
        TextBox7.Visible = False
        ComboBox1.Visible = False
        TextBox8.Visible = False

    End Sub
    ''' <summary>
    ''' Writes window state and colours back to ElriVo.xml on every close, saving the whole file.
    ''' </summary>
    Private Sub Pc_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Uses the same file location rule as Configuraciones; the whole document is loaded and
        ' saved again, so keys this form does not own keep their values.
        Dim prog As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim Direccion As String = prog.Location
        Dim pro As String = Direccion
        pro = Path.GetDirectoryName(Direccion)
        Dim Archivo As New FileInfo(pro + "\ElriVo.xml")
        Dim Xml As New Xml.XmlDocument
        Dim child As Xml.XmlNode
        Xml.Load(Archivo.FullName)
        ' Only this form's three keys are rewritten: Pc becomes "1" when closing maximized and "0"
        ' otherwise, and PcColor1 and PcColor2 take the stored colour names.
        For Each child In Xml("configuration")("Usuario")
            If child.Name = "add" Then
                If child.Attributes.GetNamedItem("key").Value = "Pc" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        child.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        child.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If child.Attributes.GetNamedItem("key").Value = "PcColor1" Then
                    child.Attributes.GetNamedItem("value").Value = color1
                End If
                If child.Attributes.GetNamedItem("key").Value = "PcColor2" Then
                    child.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        Xml.Save(Archivo.FullName)
    End Sub

    ''' <summary>
    ''' Fills ComboBox1 with every installed printer name; the text chosen or typed there is what
    ''' GrabarDetPc stores for a voucher range.
    ''' </summary>
    Private Sub Cargar_Impresora()
        Dim pd As New PrintDocument()
        Dim defPrinter As String = pd.PrinterSettings.PrinterName 'toma la impresora guardada por defecto

        For Each impresora As String In PrinterSettings.InstalledPrinters
            ComboBox1.Items.Add(impresora) 'las imprime en el combo para elegirla
        Next
    End Sub

    ''' <summary>
    ''' Configuraciones runs after Limpiar and texto. VerificarDatos runs while CargarDatos is still
    ''' True, so the company's first machine is shown on opening. The grid starts hidden, so
    ''' CargarGrilla does nothing until Grilla shows it.
    ''' </summary>
    Private Sub Pc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'asigna eventos de foco para poner estilo de texto
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        dGCotizacion.Visible = False
        VerificarDatos()
        Cargar_Impresora()
    End Sub
#Region "Botones"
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
    Private Sub cmdbuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdbuscar.Click
        Buscar()
    End Sub

#End Region
    Private Sub Pc_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Switches to edit mode with empty fields; cmdGrabar keeps the "&amp;Grabar" caption, which
    ''' Grabar reads as an insert. CargarGrilla does nothing here because TextBox1 was just cleared,
    ''' and hiding the grid keeps the previous machine's ranges out of view.
    ''' </summary>
    Public Sub Nuevo()
        Try
            DeshabilitarBotones()
            Limpiar()
            CargarGrilla()
            dGCotizacion.Visible = False
            TextBox1.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Locking TextBox1 keeps the IP, the key the update is made by, from being changed; the
    ''' "&amp;Grabar Mod." caption is what tells Grabar and Cancelar that an existing record is
    ''' being edited.
    ''' </summary>
    Public Sub Modificar()
        Try
            TextBox1.ReadOnly = True
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            TextBox2.Focus()
        Catch
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Checks IP, name and branch in that order, focusing the first empty one and staying in edit
    ''' mode. The branch key sent is TextBox4.Tag, set by the * lookup, TextBox4_Validated or the
    ''' data binding, rather than the typed branch number; a Tag of Nothing converts to 0.
    ''' </summary>
    Public Sub Grabar()
        If TextBox1.Text.Trim = "" Then
            Mensaje("Debe cargar un codigo....")
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Debe Ingresar el Nombre....")
            TextBox2.Focus()
            Exit Sub
        End If

        If TextBox4.Text.Trim = "" Then
            Mensaje("Debe cargar un codigo de Sucursal....")
            TextBox4.Focus()
            Exit Sub
        End If
        ' An unchanged "&Grabar" caption means the record is new and is inserted.
        If cmdGrabar.Text = "&Grabar" Then
            If sentPc.Insertar(TextBox1.Text, TextBox3.Text, TextBox2.Text, UsuCodigo, EmpCodigo, CType(TextBox4.Tag, Long)) = True Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Limpiar()
            End If
        End If
        ' After an insert the caption is still "&Grabar", so this block runs only when Modificar
        ' set the caption.
        If cmdGrabar.Text = "&Grabar Mod." And cmdGrabar.Enabled = True Then
            If sentPc.Modificar(TextBox1.Text, TextBox2.Text, TextBox3.Text, UsuCodigo, EmpCodigo, CType(TextBox4.Tag, Long)) = True Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If

        ' Returns to browse mode with a reload pending. After an update, the fields keep what was
        ' saved and the caption is restored. After an insert, the list is re-read and the view
        ' jumps to its last row; with 12 machines it moves to position 11.
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            Me.BindingContext.Item(ds, "Table").Position = Me.BindingContext.Item(ds, "Table").Count - 1
            AsignarDataBinds(ds)
        End If
    End Sub
    ''' <summary>
    ''' Leaves edit mode without saving. When modifying, the edited text stays on screen until the
    ''' next move, which re-reads the list because CargarDatos is set. When adding, the fields are
    ''' cleared and the first machine is shown again.
    ''' </summary>
    Public Sub Cancelar()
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

    ''' <summary>
    ''' Does nothing unless an IP is on screen, and acts only on a Yes from the confirmation dialog.
    ''' On success the list is re-read, and because the new ds starts a fresh binding position, the
    ''' first machine is shown and the grid is refreshed for it.
    ''' </summary>
    Public Sub Eliminar()
        If TextBox1.Text.Trim.Length = 0 Then Exit Sub
        Dim men As New frmMensaje
        men.lblMensaje.Text = "Esta seguro de eliminar la Maquina " & TextBox2.Text & "?"
        men.ShowDialog()
        If men.DialogResult = DialogResult.Yes Then
            If sentPc.Eliminar(TextBox1.Text, EmpCodigo, RTrim(TextBox1.Text), RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo) = True Then
                Limpiar()
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado")
                CargarGrilla()
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each navigation method loads ds if needed, moves the binding position, then re-reads that
    ''' machine's details and grid. The CurrencyManager keeps Position within 0..Count-1, so
    ''' Anterior on the first row and Siguiente on the last stay put: at position 0, Position -= 1
    ''' still gives 0.
    ''' </summary>
    Public Sub Primero()
        VerificarDatos()
        Me.BindingContext.Item(ds, "Table").Position = 0
        AsignarDataBinds(ds)
        CargarGrilla()
    End Sub
    Public Sub Anterior()
        VerificarDatos()
        Me.BindingContext.Item(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
        CargarGrilla()
    End Sub
    Public Sub Siguiente()
        VerificarDatos()

        Me.BindingContext.Item(ds, "Table").Position += 1
        AsignarDataBinds(ds)
        CargarGrilla()

    End Sub
    ''' <summary>
    ''' With 5 machines loaded, Count - 1 moves to position 4.
    ''' </summary>
    Public Sub Ultimo()
        VerificarDatos()
        Me.BindingContext.Item(ds, "Table").Position = Me.BindingContext.Item(ds, "Table").Count - 1
        AsignarDataBinds(ds)
        CargarGrilla()
    End Sub

    ''' <summary>
    ''' Buscar_Tabla opens the lookup over PC by IP and leaves the choice in Campo_numero_tablas,
    ''' where 0 means nothing was picked. The chosen machine is loaded through
    ''' AsignarDataBindsBuscar without moving ds, so a following Siguiente continues from the record
    ''' shown before the search.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("PC", "DESCRIPCION", "IP", "IP", "Buscar Pc", "", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_numero_tablas = 0 Then
        Else
            TextBox1.Text = Campo_numero_tablas
            AsignarDataBindsBuscar(Campo_numero_tablas)
        End If
    End Sub

    ''' <summary>
    ''' Binding TextBox1 to Table.IP of ds copies the current row's IP into its Text, and that IP
    ''' becomes the key for DsRecorrerDescripcion. At position 3, for example, the fourth machine's
    ''' IP fills TextBox1 and its name, description and branch fill the rest. Clearing the four text
    ''' box bindings at the end leaves their values as plain text, so typing does not write back
    ''' into ds or DsMover; Label5 stays bound until the next call.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label5.DataBindings.Clear()

        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.IP"))

        ' The previous detail set is released and emptied before the newly fetched one replaces
        ' it.
        DsMover.Dispose()
        DsMover.Clear()

        DsMover = sentPc.DsRecorrerDescripcion(TextBox1.Text, EmpCodigo)

        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.Nombre"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.Descripcion"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.Numsucursal"))
        ' The branch key goes to Tag and the branch number to Text; Grabar, CargarGrilla and
        ' GrabarDetPc read the Tag.
        TextBox4.DataBindings.Add(New Binding("Tag", DsMover, "Table.Codsucursal"))
        Label5.DataBindings.Add(New Binding("Text", DsMover, "Table.Dessucursal"))

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' Loads details the same way as AsignarDataBinds but by the given IP; TextBox1 is not bound
    ''' here because Buscar has already written the IP into it.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Label5.DataBindings.Clear()

        DsMover.Dispose()
        DsMover.Clear()

        DsMover = sentPc.DsRecorrerDescripcion(parametro_busqueda, EmpCodigo)
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.Nombre"))
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.Descripcion"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.Numsucursal"))
        TextBox4.DataBindings.Add(New Binding("Tag", DsMover, "Table.Codsucursal"))
        Label5.DataBindings.Add(New Binding("Text", DsMover, "Table.Dessucursal"))

        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'filtra ventana que solo permite ingresar códigos
        Dim KeyAscii As Short = Asc(e.KeyChar)

        Dim filtro As Object
        ' Letters, accented vowels, digits, "/&#@", the dots of an IP address (the key that the
        ' sign-in gives the workstation), backspace, Enter and space.
        filtro = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789." & vbBack & Chr(13) & " "

        ' InStr returns 0 when the typed character is not in the list; such a key is zeroed and
        ' marked handled, so it never reaches the box. A "-" or "," is dropped, and the dot is
        ' accepted only in this box.
        If InStr(filtro, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                'si es enter enviarlo al signiente text box
                TextBox2.Focus()
            End If

        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same filter as the IP box without the dot; Enter moves on to the description box.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        'filtra ventana que solo permite ingresar nombre
        Dim KeyAscii2 As Short = Asc(e.KeyChar)
        Dim filtro As Object
        filtro = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & Chr(13) & " "
        If InStr(filtro, Chr(KeyAscii2)) = 0 Then
            KeyAscii2 = 0
        Else
            If KeyAscii2 = 13 Then
                'si es enter enviarlo al signiente text box

                TextBox3.Focus()
            End If

        End If
        If KeyAscii2 = 0 Then e.Handled = True
    End Sub


    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        'filtra ventana que solo permite ingresar nombre
        Dim KeyAscii2 As Short = Asc(e.KeyChar)

        Dim filtro As Object
        filtro = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & Chr(13) & " "
        If InStr(filtro, Chr(KeyAscii2)) = 0 Then
            KeyAscii2 = 0
        Else
            If KeyAscii2 = 13 Then
                'si es enter enviarlo al signiente text box

                TextBox4.Focus()
            End If

        End If
        If KeyAscii2 = 0 Then e.Handled = True

    End Sub
    ''' <summary>
    ''' Accepts * instead of space. Enter goes to Grabar in edit mode and to Nuevo in browse mode. A
    ''' typed * (42) opens the branch lookup and is then swallowed rather than typed.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii6 As Short = Asc(e.KeyChar)
        Dim filtro As Object

        filtro = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & Chr(13) & "*"

        If InStr(filtro, Chr(KeyAscii6)) = 0 Then
            KeyAscii6 = 0
        Else
            If KeyAscii6 = 13 Then
                If cmdGrabar.Enabled = True Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
            If KeyAscii6 = 42 Then 'se presionó *
                'llamar al buscador
                Buscar_Tabla("SUCURSAL", "DESSUCURSAL", "CODSUCURSAL", "NUMSUCURSAL", "Buscar Sucursal", "", "", "", "", "", "", "", "", "", "", "", "")
                ' A returned key of 0 means the lookup closed without a choice and clears the
                ' branch; otherwise Tag takes the key, while Text and Label5 take the branch
                ' number and name read for that key.
                If Campo_clave_tablas = 0 Then
                    TextBox4.Tag = 0
                    TextBox4.Text = ""
                    Label5.Text = ""
                Else
                    TextBox4.Tag = Campo_clave_tablas
                    TextBox4.Text = sentFuncion.Descripcion_Tabla("NUMSUCURSAL", "SUCURSAL", "CODSUCURSAL", Campo_clave_tablas, EmpCodigo)
                    Label5.Text = sentFuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", Campo_clave_tablas, EmpCodigo)
                End If
                KeyAscii6 = 0
            End If
        End If
        If KeyAscii6 = 0 Then e.Handled = True
    End Sub


    ''' <summary>
    ''' Up and Down move around the four machine fields in a ring: Up from the IP box goes to the
    ''' branch box, and Down from the branch box goes to Grabar.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub


    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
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
                cmdGrabar.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' The helper receives the save button, the IP and name boxes and the PC table's IP column;
    ''' whatever message it returns is shown unless it is "0".
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(sentFuncion.crear_validated_codigo(Me.cmdGrabar, Me.TextBox1, Me.TextBox2, "IP", "PC", "IP", EmpCodigo))
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated

        ' Checks the typed branch number against SUCURSAL, with Label5 passed for the branch name;
        ' the returned message goes through Mensaje the same way.
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(Me.cmdGrabar, Me.TextBox4, Me.Label5, "CODSUCURSAL", "SUCURSAL", "DESSUCURSAL", "NUMSUCURSAL", EmpCodigo))

    End Sub
    ''' <summary>
    ''' Stretches the last visible column to fill the free width. It sums the row header and every
    ''' visible column but the last, then compares the total with the client width minus 4;
    ''' alto_cabecera is always 0 because the IIf condition is False. With client width 700, a row
    ''' header of 20 and six visible 90-wide columns, 20 + 5×90 = 470 &lt; 696, so the last column
    ''' gets 226. The "Table" style from DGStyle must already be set.
    ''' </summary>
    Public Sub CalcularAncho(ByVal data_grid As DataGrid)
        Dim tabla_estilos As DataGridTableStyle
        Dim columna_estilos As DataGridTextBoxColumn

        Dim columnas As Integer = 0 'contiene el n° de columnas

        Dim TablaDeDatos As New DataTable

        TablaDeDatos = CType(data_grid.DataSource, DataTable) 'obtenemos el origen de datos de la tabla
        columnas = data_grid.VisibleColumnCount 'obtenemos el n° de columnas que tiene

        Dim alto_cabecera As Integer
        Dim alto_suma As Long = 0
        Dim alto_grid As Integer = 0

        alto_cabecera = IIf(False, System.Windows.Forms.SystemInformation.VerticalScrollBarWidth, 0) 'obtiene el ancho de la barra de scroll

        alto_grid = data_grid.ClientSize.Width - alto_cabecera - 4  'obtenemos el tamaño del área de cliente
        alto_suma = data_grid.TableStyles.Item("table").RowHeaderWidth 'le añadimos  el valor que ya tiene la cabecera
        Dim conta As Integer = 0
        Do While conta < columnas - 1
            alto_suma += data_grid.TableStyles.Item("Table").GridColumnStyles(conta).Width
            conta += 1
        Loop
        'comprueba que el ancho de las columnas no sea mayor que el tamaño del grid
        If alto_suma < alto_grid Then
            ''si no es mayor, asignar a la última columna el ancho restante
            data_grid.TableStyles.Item("table").GridColumnStyles(columnas - 1).Width = CType(alto_grid - alto_suma, Integer)
        End If
    End Sub
    ''' <summary>
    ''' Does nothing while the grid is hidden or no IP is shown. Otherwise it rebuilds the style,
    ''' loads the ranges for the IP and the branch key in TextBox4.Tag, and sizes the columns last,
    ''' since CalcularAncho reads both the style and the loaded column count.
    ''' </summary>
    Private Sub CargarGrilla()

        If dGCotizacion.Visible = True And TextBox1.Text <> "" Then

            DGStyle() 'cambiar el estilo a la grilla
            'asignar datasource
            dGCotizacion.DataSource = sentDetallePc.CargarDetPc(EmpCodigo, TextBox1.Text, CType(TextBox4.Tag, Long)).Tables("Table")
            'llamar al procedimiento que calcula el tamaño del datagrid
            CalcularAncho(dGCotizacion)
        End If

    End Sub

    ''' <summary>
    ''' Toggles the grid. Hiding it also hides the range entry fields; showing it only loads the
    ''' grid, and the entry fields appear through NuevoDetPc.
    ''' </summary>
    Public Sub Grilla()
        If dGCotizacion.Visible = True Then
            dGCotizacion.Visible = False
            TextBox5.Visible = False
            TextBox6.Visible = False
            TextBox7.Visible = False
            ComboBox1.Visible = False
            TextBox8.Visible = False
            Label6.Visible = False
            Label7.Visible = False
            Label10.Visible = False
            Label12.Visible = False
            Label13.Visible = False
        Else
            dGCotizacion.Visible = True

            CargarGrilla()
        End If

    End Sub
    ''' <summary>
    ''' Column order matters: MouseUp reads cells by position, with 0 the type number, 1 and 2 the
    ''' range limits, 4 the printer and 5 the voucher-type key; column 3, the last number, is only
    ''' displayed.
    ''' </summary>
    Private Sub DGStyle()
        ' ------ Declarar las variables a usar
        Dim estilosTabla As DataGridTableStyle
        Dim estiloColumna As DataGridTextBoxColumn
        ' ------ Creación del estilo de la tabla
        estilosTabla = New DataGridTableStyle
        ' ------ Asociar el estilo de la tabla con una
        '        tabla en el fuente de datos
        estilosTabla.MappingName = "Table"

        estilosTabla.AlternatingBackColor = Color.LightGray
        ' ------ Crear columna de tipo cadena
        estiloColumna = New DataGridTextBoxColumn
        estiloColumna.MappingName = "Numtipocompro"
        estiloColumna.HeaderText = "Comprobante"
        estiloColumna.Width = 90
        estilosTabla.GridColumnStyles.Add(estiloColumna)
        estiloColumna = New DataGridTextBoxColumn
        estiloColumna.MappingName = "Rango1"
        estiloColumna.HeaderText = "Desde Nro."
        estiloColumna.Width = 90
        estilosTabla.GridColumnStyles.Add(estiloColumna)
        estiloColumna = New DataGridTextBoxColumn
        estiloColumna.MappingName = "Rango2"
        estiloColumna.HeaderText = "Hasta Nro."
        estiloColumna.Width = 90
        estilosTabla.GridColumnStyles.Add(estiloColumna)
        estiloColumna = New DataGridTextBoxColumn
        estiloColumna.MappingName = "Ultimo"
        estiloColumna.HeaderText = "Ultimo Nro."
        estiloColumna.Width = 90
        estilosTabla.GridColumnStyles.Add(estiloColumna)
        estilosTabla.SelectionBackColor = Color.PaleGreen
        estiloColumna = New DataGridTextBoxColumn
        estiloColumna.MappingName = "Impresora"
        estiloColumna.HeaderText = "Impresora"
        estiloColumna.Width = 90
        estilosTabla.GridColumnStyles.Add(estiloColumna)
        estilosTabla.SelectionBackColor = Color.PaleGreen
        estiloColumna = New DataGridTextBoxColumn
        estiloColumna.MappingName = "Codcomprobante"
        estiloColumna.HeaderText = "Cod."
        estiloColumna.Width = 90
        estilosTabla.GridColumnStyles.Add(estiloColumna)
        ' Old styles are removed first because the collection rejects a second style mapped to
        ' "Table", and this runs on every grid reload.
        dGCotizacion.TableStyles.Clear()

        ' ------ Añadir el estilo de la tabla al DataGrid
        dGCotizacion.TableStyles.Add(estilosTabla)
        dGCotizacion.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Copies the clicked row into the range entry fields, including the voucher-type key in
    ''' TextBox5.Tag, so a following GrabarDetPc sends that key to ExisteDetPc. A click outside a
    ''' row gives Row -1, the cell indexer throws, and the empty Catch ignores it.
    ''' </summary>
    Private Sub dGCotizacion_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dGCotizacion.MouseUp
        Try
            Dim dttabla As DataGrid = CType(sender, DataGrid)
            Dim hinfo As DataGrid.HitTestInfo
            hinfo = dttabla.HitTest(e.X, e.Y)
            TextBox5.Text = dGCotizacion(hinfo.Row, 0)
            TextBox6.Text = dGCotizacion(hinfo.Row, 1)
            TextBox7.Text = dGCotizacion(hinfo.Row, 2)
            ComboBox1.Text = dGCotizacion(hinfo.Row, 4)
            TextBox5.Tag = dGCotizacion(hinfo.Row, 5)
            dGCotizacion.Select(hinfo.Row)
            cmdSiguiente.Enabled = True
        Catch
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Typing * opens the voucher-type lookup, following the same pattern as the branch field: Tag
    ''' gets the key, Text the type number and Label13 the description, and the * itself is
    ''' swallowed.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim filtro As Object

        filtro = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & Chr(13) & "*"
        If InStr(filtro, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox6.Focus()
            End If
            If KeyAscii = 42 Then 'se presionó *
                'llamar al buscador
                Buscar_Tabla("TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante", "", "", "", "", "", "", "", "", "", "", "", "")
                If Campo_clave_tablas = 0 Then
                    TextBox5.Tag = 0
                    TextBox5.Text = ""
                    Label13.Text = ""
                Else

                    TextBox5.Tag = Campo_clave_tablas
                    TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCOMPRO", "TIPOCOMPROBANTE", "CODCOMPROBANTE", Campo_clave_tablas, EmpCodigo)
                    Label13.Text = sentFuncion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "CODCOMPROBANTE", Campo_clave_tablas, EmpCodigo)
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter chains through the range fields: lower limit to upper limit, then upper limit to the
    ''' printer combo.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        'filtra ventana que solo permite ingresar nombre
        Dim KeyAscii2 As Short = Asc(e.KeyChar)

        Dim filtro As Object
        filtro = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & Chr(13) & " "
        If InStr(filtro, Chr(KeyAscii2)) = 0 Then
            KeyAscii2 = 0
        Else
            If KeyAscii2 = 13 Then
                'si es enter enviarlo al signiente text box

                TextBox7.Focus()
            End If

        End If
        If KeyAscii2 = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        'filtra ventana que solo permite ingresar nombre
        Dim KeyAscii2 As Short = Asc(e.KeyChar)

        Dim filtro As Object
        filtro = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & vbBack & Chr(13) & " "
        If InStr(filtro, Chr(KeyAscii2)) = 0 Then
            KeyAscii2 = 0
        Else
            If KeyAscii2 = 13 Then
                'si es enter enviarlo al signiente text box

                Me.ComboBox1.Focus()
            End If

        End If
        If KeyAscii2 = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Only Enter is acted on, moving to the range save button; every other key is typed normally.
    ''' </summary>
    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim KeyAscii14 As Short = Asc(e.KeyChar)
        If KeyAscii14 = 13 Then
            cmdGrabarCoti.Focus()
        End If
        If KeyAscii14 = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down ring through the range fields; Up from the type box wraps to TextBox8.
    ''' </summary>
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
            Case Keys.Down
                TextBox6.Focus()
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox7.Focus()
        End Select
    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
            Case Keys.Down
                Me.ComboBox1.Focus()
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
            Case Keys.Down
                Me.cmdGrabarCoti.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' The type must be filled and both range limits must pass IsNumeric before being converted to
    ''' Long. The save is an update when ExisteDetPc finds a row for this IP, branch key and
    ''' voucher-type key, otherwise an insert. The keys come from Tags, so the type must already be
    ''' resolved by the * lookup, TextBox5_Validated or a grid click.
    ''' </summary>
    Public Sub GrabarDetPc()
        If TextBox5.Text.Trim = "" Then
            Mensaje("No se ha cargado un Tipo de Comprobante valido")
            TextBox5.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TextBox6.Text) Then
            Mensaje("No se ha cargado un Valor de Comprobante valido")
            TextBox6.Focus()
            Exit Sub
        End If
        If Not IsNumeric(TextBox7.Text) Then
            Mensaje("No se ha cargado un Valor de Comprovante valido")
            TextBox7.Focus()
            Exit Sub
        End If
        If sentDetallePc.ExisteDetPc(TextBox1.Text, CType(TextBox4.Tag, Long), EmpCodigo, CType(TextBox5.Tag, Long)) = True Then
            If sentDetallePc.Modificar(EmpCodigo, CType(TextBox4.Tag, Long), TextBox1.Text, CType(TextBox5.Tag, Long), CType(TextBox6.Text, Long), CType(TextBox7.Text, Long), ComboBox1.Text, UsuCodigo) = True Then
                Mensaje("Se ha modificado correctamente")
                CargarGrilla()
                NuevoDetPc()
            Else
                Mensaje("Ha ocurrido un error al tratar de modificar Comprobante")
            End If
        Else
            If sentDetallePc.Insertar(EmpCodigo, CType(TextBox4.Tag, Long), TextBox1.Text, CType(TextBox5.Tag, Long), CType(TextBox6.Text, Long), CType(TextBox7.Text, Long), ComboBox1.Text, UsuCodigo) = True Then
                Mensaje("Se ha guardado correctamente el Comprobante")
                CargarGrilla()
                NuevoDetPc()
            Else
                Mensaje("Ha ocurrido un error al tratar de guardar el Comprobante")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears and shows the range entry fields, including Label8, which texto leaves alone;
    ''' TextBox8 stays hidden and TextBox5.Tag keeps its last key.
    ''' </summary>
    Public Sub NuevoDetPc()
        TextBox5.Text = ""
        TextBox6.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        Me.ComboBox1.Text = ""
        Label13.Text = ""
        Label6.Visible = True
        Label7.Visible = True
        Label8.Visible = True
        Label10.Visible = True
        Label12.Visible = True
        Label13.Visible = True
        TextBox5.Visible = True
        TextBox6.Visible = True
        TextBox7.Visible = True
        Me.ComboBox1.Visible = True
        TextBox8.Visible = False
        TextBox5.Focus()
    End Sub
    ''' <summary>
    ''' Confirmation is asked before the type and IP checks. The row is deleted by company, branch
    ''' key, IP and the voucher-type key in TextBox5.Tag, then the grid is reloaded and the fields
    ''' reset.
    ''' </summary>
    Public Sub EliminarDetPc()
        Dim men As New frmMensaje
        men.lblMensaje.Text = "Desea eliminar el rango de Comprobante " & Label13.Text & " ?"
        men.ShowDialog()
        If men.DialogResult = DialogResult.Yes Then
            If TextBox5.Text = "" Then
                Mensaje("No ha elegido una comprobante a eliminar")

                Exit Sub
            End If
            If TextBox1.Text = "" Then
                Mensaje("No ha seleccionado una máquina válida")

                Exit Sub
            End If
            If sentDetallePc.Eliminar(EmpCodigo, CType(TextBox4.Tag, Long), TextBox1.Text, CType(TextBox5.Tag, Long)) = True Then
                Mensaje("El comprobante se ha eliminado")
                CargarGrilla()
                NuevoDetPc()
            Else
                Mensaje("Ha ocurrido un problema al eliminar el comprobante")
            End If
        End If
        men.Dispose()

    End Sub


    ''' <summary>
    ''' Shows or hides the voucher-range grid for the machine on screen.
    ''' </summary>
    Private Sub cmdGrilla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrilla.Click

        Grilla()
    End Sub

    Private Sub cmdNuevoCoti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevoCoti.Click
        NuevoDetPc()
    End Sub

    Private Sub cmdGrabarCoti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabarCoti.Click

        GrabarDetPc()
    End Sub

    Private Sub cmdEliminarCoti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminarCoti.Click

        EliminarDetPc()
    End Sub

    ''' <summary>
    ''' Resolves the typed voucher-type number to its key with Validar_Tabla. A key of 0 means no
    ''' such number, and focus returns to the box; otherwise Label13 gets the type's description.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        If TextBox5.Text.Trim <> "" Then
            TextBox5.Tag = sentFuncion.Validar_Tabla("CODCOMPROBANTE", "TIPOCOMPROBANTE", "NUMTIPOCOMPRO", TextBox5.Text, EmpCodigo)
            If TextBox5.Tag = 0 Then
                Mensaje("Código no existe")
                TextBox5.Focus()
            Else
                Label13.Text = sentFuncion.Descripcion_Tabla("DESCOMPROBANTE", "TIPOCOMPROBANTE", "NUMTIPOCOMPRO", TextBox5.Text, EmpCodigo)
            End If
        End If
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub
End Class
