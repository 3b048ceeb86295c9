' Keeps the company's rows in the DEBITOS table (boletas and cheques) on one Windows Forms screen
' and records their conciliation data. VerificarDatos loads the list of debit codes into ds once,
' guarded by the CargarDatos flag. Navigation moves the BindingContext position on that list, and
' AsignarDataBinds then fetches the full row for the current code into DsMover, binds each field
' to it and removes the bindings again, so the controls end up holding plain copies. Whether
' cmdGrabar is enabled tells editing from browsing, and its caption "&Grabar Mod." marks modify
' mode; Grabar, Cancelar, validaciones, MonedaCotizacion and several focus handlers branch on
' both. Window state and gradient colours are read from ElriVo.xml at load and written back on
' close, and cheque printing resolves a printer and a report file name before printing the data
' built by ImpCheque.
Imports Funcion.Cadenas
Imports Funcion.Funcion
Imports Funcion.Sistema
Imports Bancos.Principal
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports bd.ClConecion
Public Class ConciCheque
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Used only by ImprimirCheque, whose Ultimo call returns the reader that yields the printer
    ''' name.
    ''' </summary>
    Dim sentdetpc As New SentDetallePc.DetPc
    ''' <summary>
    ''' Data access for this screen: DsRecorrerCodigo feeds the navigation list,
    ''' DsRecorrerDescripcion the detail row, and Modificar and Eliminar the saves and deletes.
    ''' </summary>
    Dim sentConciCheque As New SentConciCheque.SentConciCheque
#Region " Windows Form Designer generated code "

    Dim sentCadena As New Funcion.Cadenas
    Dim sentFuncion As New Funcion.Funcion
    Dim cnn As New SqlClient.SqlConnection
    Dim ann As New Funcion.Sistema
    ''' <summary>
    ''' Starts True so the first VerificarDatos loads the list. Grabar, Cancelar and Eliminar set it
    ''' back to True, which makes the next VerificarDatos call reload ds.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    Dim dr As SqlClient.SqlDataReader
    'datasets        
    Dim ds As New DataSet
    ''' <summary>
    ''' Holds the detail row of the debit on screen. AsignarDataBinds and AsignarDataBindsBuscar
    ''' replace it on every record change, and the controls only borrow values from it while they
    ''' are bound.
    ''' </summary>
    Dim DsMover As New DataSet
    Dim codigo_contable As Long
    Dim temp_cuenta As Long
    ''' <summary>
    ''' Colour names captured by ColorChanged and written to ElriVo.xml by ConciCheque_Closing. They
    ''' stay Nothing until one of the colour pickers changes or the form is resized.
    ''' </summary>
    Private color1 As String
    Private color2 As String
    ''' <summary>
    ''' Number of decimals for amounts, passed through to ImpCheque when the cheque data set is
    ''' built.
    ''' </summary>
    Private candecimal As Long = CANDECIMALESIMPORTE
    ''' <summary>
    ''' File name, without ".rpt", of the cheque layout used by PrintReport. AsignarDataBinds and
    ''' TextBox15_Validated fill it from the CHEQUERA lookup, and it is left empty when the record
    ''' is not a cheque.
    ''' </summary>
    Dim Nombre_Reporte As String
    Dim control As String
    ''' <summary>
    ''' Debit type number that counts as a cheque, read from the TipoCh key. It is compared with
    ''' TextBox2.Text before looking up a report name and before printing.
    ''' </summary>
    Dim Tcheque As String
#End Region

#Region " colores "

    ' codigo que se ejecuta cuando ha cambiado uno de los colores
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        TopLeftColor.ColorChanged, BottomRightColor.ColorChanged, MyBase.Resize
        ' Repaints at once so the new gradient shows. The handler also runs on Resize, which
        ' refreshes the captured colour names as well.
        Refresh()
        ' Color.Name gives the name that Color.FromName reads back in Configuraciones on the next
        ' start.
        color1 = TopLeftColor.Color.Name.ToString()
        color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ' redefinimos el metodo OnPaintBackground que se encarga de pintar el fondo del formulario
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Declared outside the Try so that Finally can dispose it even if creating the brush
        ' fails.
        Dim pincel As Drawing.Brush
        Try
            ' LinearGradientBrush throws on a rectangle with zero width or height, as when the
            ' window is minimised; the empty Catch skips painting in that case instead of failing
            ' the paint cycle.
            pincel = New Drawing.Drawing2D.LinearGradientBrush( _
            ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            ' The gradient fills the whole client area, and the base class background painting is
            ' not called, so the gradient replaces the default back colour.
            e.Graphics.FillRectangle(pincel, ClientRectangle)
        Catch
        Finally
            If Not pincel Is Nothing Then
                pincel.Dispose()
            End If
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' A second Resize handler next to ColorChanged; both refresh, so the diagonal gradient is
    ''' redrawn across the new client size.
    ''' </summary>
    Private Sub Debitos_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Refresh()
    End Sub
    ''' <summary>
    ''' Reads the per-user settings from ElriVo.xml in the folder of the executing assembly: window
    ''' state, the two gradient colours, and the document type number treated as a check ("TipoCh").
    ''' A missing file makes Load throw, and any "add" node without "key" or "value" throws a
    ''' NullReferenceException.
    ''' </summary>
    Public Sub Configuraciones()
        ' Get the current assembly.
        Dim CurrentAssembly As [System].Reflection.Assembly
        ' The settings file is looked up next to the running assembly, not in the working
        ' directory.
        CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        ' Get the location.
        Dim CodeBase As String = CurrentAssembly.Location
        Dim UriCodeBase As String = CodeBase

        UriCodeBase = System.IO.Path.GetDirectoryName(CodeBase)

        ' Retrieve the location of the configuration file.

        Dim FileInfo As New System.IO.FileInfo(UriCodeBase & "\ElriVo.xml")
        ' Open the file to read from.
        Dim doc As New System.Xml.XmlDocument
        doc.Load(FileInfo.FullName)
        Dim Node As System.Xml.XmlNode
        ' Walks the children of configuration/Usuario. Nodes other than "add" are skipped, and
        ' several keys are tested on each node, so the order of the entries does not matter.
        For Each Node In doc("configuration")("Usuario")
            If Node.Name = "add" Then
                If Node.Attributes.GetNamedItem("key").Value = "ConciCheque" Then
                    If Node.Attributes.GetNamedItem("value").Value = "1" Then
                        ' "1" means maximised; any other value, "0" included, restores the normal
                        ' window state.
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If Node.Attributes.GetNamedItem("key").Value = "ConciChequeColor1" Then
                    TopLeftColor.Color = Color.FromName(Node.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If Node.Attributes.GetNamedItem("key").Value = "ConciChequeColor2" Then
                    BottomRightColor.Color = Color.FromName(Node.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If Node.Attributes.GetNamedItem("key").Value = "TipoCh" Then
                    ' When no TipoCh entry exists, Tcheque stays Nothing, and VB's string
                    ' comparison treats Nothing as equal to an empty TextBox2.Text.
                    Tcheque = Node.Attributes.GetNamedItem("value").Value.ToString()

                End If

            End If
        Next
    End Sub
    Private Sub ConciCheque_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Styles and hooks the Escape key only on controls placed directly on the form; controls
        ' nested inside a GroupBox or panel are not visited.
        AsignarEventos(Me)
        ' These fields are filled only by lookups or data binding, so typing in them is blocked.
        ' TextBox14, TextBox5, TextBox2, TextBox4, TextBox15 and TextBox16 still have key handlers
        ' for Enter, arrows and '*' lookups.
        TextBox14.ReadOnly = True
        TextBox5.ReadOnly = True
        TextBox2.ReadOnly = True
        TextBox3.ReadOnly = True
        TextBox4.ReadOnly = True
        TextBox15.ReadOnly = True
        TxtMoneda1.ReadOnly = True
        TextBox16.ReadOnly = True
        TextBox7.ReadOnly = True
        TextBox8.ReadOnly = True
        TextBox9.ReadOnly = True
        TextBox10.ReadOnly = True
        TextBox11.ReadOnly = True
        TextBox12.ReadOnly = True
        TxtMoneda2.ReadOnly = True
        TxtMoneda3.ReadOnly = True
        TextBox17.Focus()
        ' Limpiar and texto run before Configuraciones, and VerificarDatos runs last, so the first
        ' record bound over the cleared fields is what the user sees on opening.
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub

    Private Sub ConciCheque_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim ctrl, nextCtrl As Control
        Dim nom As String

        ' Moves focus to the next sibling of the active control and straight back, so the active
        ' control loses and regains focus and its GotFocus handler runs again (TextBox4 and
        ' TextBox17 refill today's date that way).
        ctrl = Me.ActiveControl
        Try
            ctrl.Focus()
            nom = ctrl.Name
            Dim padre As Control = ctrl.Parent
            Dim index As Integer
            nom = padre.Name
            ' IndexOf plus one picks the following control in the parent's collection. If that one
            ' is hidden, one more step is taken; running past the end raises an exception that the
            ' empty Catch absorbs, as does a missing active control or parent.
            index = padre.Controls.IndexOf(ctrl) + 1
            nextCtrl = padre.Controls.Item(index)
            If nextCtrl.Visible = False Then
                index = padre.Controls.IndexOf(nextCtrl) + 1
                nextCtrl = padre.Controls.Item(index)
            End If
            nom = nextCtrl.Name
            nextCtrl.Focus()
            ctrl.Focus()
        Catch
        End Try
    End Sub

    Private Sub ConciCheque_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        Try
            ' When the form is validated while a button holds focus, selection returns to the bank
            ' field, the start of the Enter chain. A null ActiveControl throws and is ignored.
            If Me.ActiveControl.GetType().Name = "Button" Then TextBox14.Select()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Saves the current window state and colours back to ElriVo.xml. TipoCh and every other key
    ''' are left untouched, and the file is overwritten in place.
    ''' </summary>
    Private Sub ConciCheque_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim CurrentAssembly As [System].Reflection.Assembly
        CurrentAssembly = System.Reflection.Assembly.GetExecutingAssembly()

        ' Get the location.
        Dim CodeBase As String = CurrentAssembly.Location
        Dim UriCodeBase As String = CodeBase

        UriCodeBase = System.IO.Path.GetDirectoryName(CodeBase)

        ' Retrieve the location of the configuration file.

        Dim FileInfo As New System.IO.FileInfo(UriCodeBase & "\ElriVo.xml")
        ' Open the file to read from.
        Dim doc As New System.Xml.XmlDocument
        ' A missing or unreadable file raises an exception from this handler, because nothing here
        ' catches it.
        doc.Load(FileInfo.FullName)
        Dim Node As System.Xml.XmlNode
        For Each Node In doc("configuration")("Usuario")
            If Node.Name = "add" Then
                If Node.Attributes.GetNamedItem("key").Value = "ConciCheque" Then
                    If WindowState = FormWindowState.Maximized Then
                        ' Stored as "1" or "0", the two values Configuraciones reads back.
                        Node.Attributes.GetNamedItem("value").Value = "1"

                    Else
                        Node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Node.Attributes.GetNamedItem("key").Value = "ConciChequeColor1" Then
                    Node.Attributes.GetNamedItem("value").Value = color1
                End If
                If Node.Attributes.GetNamedItem("key").Value = "ConciChequeColor2" Then
                    Node.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        ' The save happens after the loop, so all three keys are written together in one save.
        doc.Save(FileInfo.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)
        ' Character code 27 is Escape. AsignarEventos attaches this handler to each directly
        ' placed control, so Escape closes the screen from any of them.
        If seleccion = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the shared font sizes and colours from Principal to the direct children of elControl
    ''' and hooks Escape. It matches controls by the exact runtime type name, so a subclass with a
    ''' different class name gets neither font nor colour.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        Dim sentFuncion As Funcion.Funcion = New Funcion.Funcion()
        Dim p As Single
        Dim pb1 As Single
        Dim pb2 As Single
        Dim pb As Single
        ' Each size is the configured point size plus 0.25; for example, a TAMANO1 of 8 gives 8.25
        ' points for text boxes, radio buttons, combo boxes, grids and the two custom input types.
        p = Principal.TAMANO1 + (0.25F)
        pb1 = Principal.TAMANO2 + (0.25F)
        pb2 = Principal.TAMANO3 + (0.25F)
        pb = Principal.TAMANO4 + (0.25F)
        Dim ctrl As Control
        For Each ctrl In elControl.Controls
            If ctrl.GetType().Name = "TextBox" Or ctrl.GetType().Name = "RadioButton" Or ctrl.GetType().Name = "TxtConta" Or ctrl.GetType().Name = "ComboBox" Or ctrl.GetType().Name = "TxtMoneda" Or ctrl.GetType().Name = "DataGrid" Then
                ctrl.Font = New Font("Microsoft Sans Serif", p, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ' The stored colour value is split into red, green and blue by the ColorRed,
                ' ColorGreen and ColorBlue helpers before building the colour.
                ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(Principal.CONCOLOR1), sentFuncion.ColorGreen(Principal.CONCOLOR1), sentFuncion.ColorBlue(Principal.CONCOLOR1))
            End If
            If ctrl.GetType().Name = "Label" Or ctrl.GetType().Name = "GroupBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", pb1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(Principal.CONCOLOR2), sentFuncion.ColorGreen(Principal.CONCOLOR2), sentFuncion.ColorBlue(Principal.CONCOLOR2))
            End If
            If ctrl.GetType().Name = "CheckBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", p, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(Principal.CONCOLOR4), sentFuncion.ColorGreen(Principal.CONCOLOR4), sentFuncion.ColorBlue(Principal.CONCOLOR4))
            End If
            If ctrl.GetType().Name = "Button" Then
                ctrl.Font = New Font("Microsoft Sans Serif", pb2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(Principal.CONCOLOR3), sentFuncion.ColorGreen(Principal.CONCOLOR3), sentFuncion.ColorBlue(Principal.CONCOLOR3))
            End If
            ' AddHandler adds another subscription each time it runs. AsignarEventos is called
            ' once from Load, so each control gets exactly one Salir handler.
            AddHandler ctrl.KeyPress, AddressOf Salir
        Next
    End Sub
    ''' <summary>
    ''' Browsing state: saving and cancelling are off and everything else is on. Many handlers test
    ''' cmdGrabar.Enabled to decide whether the user is editing, so this method and
    ''' DeshabilitarBotones are the switches for that mode.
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
    ''' Editing state, the exact inverse of HabilitarBotones. Navigation, search, delete and report
    ''' are locked until Grabar or Cancelar restore browsing.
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
    ''' "0" means nothing to show. The validacion_codigo_tabla_dependiente results are passed
    ''' straight in, so a "0" from them stays silent.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            ' The popup shows by itself and fades out, so a message never blocks input.
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
    Public Sub VerificarDatos()
        ' After a load the list is cached, and navigation reuses it until something sets
        ' CargarDatos again.
        If CargarDatos = True Then
            ds.Clear()
            ' The new DataSet object gets its own binding manager, which starts at position 0, so
            ' a reload always lands on the first row.
            ds = sentConciCheque.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Empties every visible field and the description labels. Tags and the text of the hidden
    ''' TextBox6 and TextBox13 are not reset, so they keep the previous record's codes until a
    ''' lookup or binding overwrites them.
    ''' </summary>
    Public Sub Limpiar()

        ' TextBox1 holds CODDEBITO, the key of the record on screen. It stays hidden and is read
        ' by Modificar, Eliminar and Grabar.
        TextBox1.Visible = False
        TextBox1.Text = ""
        TextBox5.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TxtMoneda1.Text = ""
        ' Hidden holders of the bank code (TextBox6) and currency code (TextBox13) that the
        ' account lookups fill; TextBox13 feeds MonedaCotizacion.
        TextBox6.Visible = False
        TextBox13.Visible = False
        TextBox14.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox15.Text = ""
        TextBox16.Text = ""
        TextBox17.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        Label7.Text = ""
        Label15.Text = ""
        Label16.Text = ""
        Label17.Text = ""
        Label21.Text = ""
    End Sub
    ''' <summary>
    ''' Sets the fixed Spanish captions and tooltips. The '&amp;' in each button caption marks its
    ''' Alt access key. Labels 7, 15, 16, 17 and 21 are left alone because they show looked-up
    ''' descriptions.
    ''' </summary>
    Public Sub texto()
        Label1.Text = "Nº de Cuenta"
        Label2.Text = "Tipo de Documento"
        Label3.Text = "NºBoleta/Cheque"
        Label4.Text = "Fecha"
        Label5.Text = "Importe"
        Label6.Text = "Nº de Cédula"
        Label8.Text = "Nombre"
        Label9.Text = "Apellido"
        Label10.Text = "Autorizado"
        Label11.Text = "C.I Autorizado"
        Label12.Text = "Nombre Beneficiario"
        Label13.Text = "Cotización1"
        Label14.Text = "Cotización2"
        Label18.Text = "Banco"
        Label20.Text = "Tipo de Cheque"
        Label22.Text = "Fecha de Vencimiento"
        Label23.Text = "Fecha de Conciliacion"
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
        ' Modify needs a record on screen, judged by the hidden CODDEBITO box not being blank.
        If TextBox1.Text.Trim() <> "" Then Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        ' Grabar runs only when every check in validaciones passes; otherwise the form stays in
        ' editing mode with focus on the first faulty field.
        If validaciones() Then Grabar()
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

    'metodos
    Public Sub Nuevo()

        Try
            ' Enters editing with cmdGrabar still captioned "&Grabar", which every mode test reads
            ' as new-record mode.
            DeshabilitarBotones()
            Limpiar()
            ' The conciliation date is prefilled with today; TextBox17_Validated also falls back
            ' to today if it is later left blank.
            TextBox17.Text = Date.Today.ToShortDateString
            TextBox14.Focus()

            Exit Sub
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally

        End Try

    End Sub
    Public Sub Modificar()
        Try
            DeshabilitarBotones()
            ' The caption change is the only marker of modify mode. Grabar, Cancelar,
            ' validaciones, MonedaCotizacion and TextBox16_GotFocus compare against this exact
            ' text, so it must stay identical in all of them.
            cmdGrabar.Text = "&Grabar Mod."
            TextBox17.Focus()

            Exit Sub
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally

        End Try

    End Sub
    Public Sub Grabar()
        ' Conciliation code sent to Modificar, chosen from the due date (TextBox16), the document
        ' date (TextBox4) and the debit type number (TextBox2).
        Dim conci As Int32
        conci = 0
        ' Both boxes must parse as dates, or CDate throws out of Grabar before anything is saved.
        ' A due date after the document date gives 1 for type "1" and 2 for any other type.
        If CDate(TextBox16.Text) > CDate(TextBox4.Text) Then
            If TextBox2.Text = "1" Then
                conci = 1
            Else
                conci = 2
            End If
        Else
            ' A due date on or before the document date leaves 0 for type "1" and gives 2
            ' otherwise. For example, type "5" with equal dates gives 2, and type "1" with equal
            ' dates gives 0.
            If TextBox2.Text <> "1" Then
                conci = 2
            End If
        End If
        If cmdGrabar.Text = "&Grabar Mod." Then
            ' Key order matters here: bank code from TextBox14.Tag, debit code from TextBox1,
            ' account, boleta number, debit type code from TextBox2.Tag, date, amount, personal
            ' fields, beneficiary, both rates, user, company, cheque type, due date, conci and the
            ' conciliation date. CLng rounds halves to even, so 1500.5 becomes 1500 and 1501.5
            ' becomes 1502.
            If sentConciCheque.Modificar(CLng(TextBox14.Tag), CLng(TextBox1.Text), CStr(TextBox5.Text), CLng(TextBox3.Text), CLng(TextBox2.Tag), CStr(TextBox4.Text), CLng(TxtMoneda1.Text), CStr(TextBox7.Text), CStr(TextBox8.Text), CStr(TextBox9.Text), CStr(TextBox10.Text), CStr(TextBox11.Text), CStr(TextBox12.Text), CLng(TxtMoneda2.Text), CLng(TxtMoneda3.Text), UsuCodigo, EmpCodigo, CLng(TextBox15.Text), TextBox16.Text, conci, TextBox17.Text) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If
        ' From here the form returns to browsing whatever the save result was, and marks the list
        ' for reload on the next VerificarDatos.
        TextBox1.ReadOnly = False
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' In modify mode only the caption is restored; the edited values stay on screen until the
        ' next navigation triggers the pending reload.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            ' In new mode the fields are cleared, the list is reloaded and positioned on its last
            ' row, and that row's detail is bound.
            Limpiar()
            VerificarDatos()
            ' The binding manager clamps the position into range, so on an empty list Count - 1 is
            ' -1 and nothing moves.
            BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)

        End If

    End Sub

    ''' <summary>
    ''' Leaves editing without saving. Because CargarDatos is set but VerificarDatos is not called
    ''' in modify mode, the abandoned edits stay visible until the user navigates.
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

    Public Sub Eliminar()
        ' Val returns 0 for empty or non-numeric text, so nothing happens when no record is
        ' loaded.
        If Val(TextBox1.Text) = 0 Then
            Exit Sub
        Else
            Dim frmmensaje As New frmMensaje

            frmmensaje.lblMensaje.Text = "Esta seguro de eliminar el Nro de Boleta/Cheque &" & TextBox3.Text & "?"
            ' Modal confirmation; only a Yes result goes on to the delete.
            frmmensaje.ShowDialog()

            If frmmensaje.DialogResult = DialogResult.Yes Then
                ' After a successful delete the list is reloaded through VerificarDatos, which
                ' lands on the first row because ds is a new DataSet.
                If sentConciCheque.Eliminar(CStr(TextBox1.Text), EmpCodigo) Then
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
    Public Sub Primero()
        ' Each navigation first lets VerificarDatos apply any pending reload, then moves in ds and
        ' re-fetches the detail for the row now current.
        VerificarDatos()
        BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub
    Public Sub Anterior()
        VerificarDatos()
        BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub
    Public Sub Siguiente()
        VerificarDatos()
        BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub
    Public Sub Ultimo()
        VerificarDatos()
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub
    ''' <summary>
    ''' Checks the fields in screen order and stops at the first failure, showing a message and
    ''' focusing that field. TextBox7 to TextBox11, the cheque type and the due date are not checked
    ''' here.
    ''' </summary>
    Public Function validaciones() As Boolean

        If TextBox14.Text.Trim() = "" Then
            Mensaje("Debe cargar un Banco")
            TextBox14.Focus()
            Return (False)
        ElseIf TextBox5.Text.Trim = "" Then
            Mensaje("Debe cargar un numero de cuenta")
            TextBox5.Focus()
            Return (False)
        ElseIf TextBox2.Text.Trim() = "" Then
            Mensaje("Debe cargar un Código de TipoDebito")
            TextBox2.Focus()
            Return (False)
        ElseIf TextBox3.Text.Trim() = "" Then
            Mensaje("Debe cargar un numero de Boleta")
            TextBox3.Focus()
            Return (False)
        ElseIf TextBox4.Text.Trim() = "" Then
            Mensaje("Debe cargar una Fecha")
            TextBox4.Focus()
            Return (False)
        ElseIf TxtMoneda1.Text.Trim() = "" Then
            Mensaje("Debe cargar un importe")
            TxtMoneda1.Focus()
            Return (False)
        ElseIf TextBox12.Text.Trim() = "" Then
            Mensaje("Debe cargar un nombre de beneficiario")
            TextBox12.Focus()
            Return (False)
        ElseIf TxtMoneda2.Text.Trim = "" Then
            Mensaje("Debe cargar Cotización1")
            TxtMoneda2.Focus()
            Return (False)
        ElseIf TxtMoneda3.Text.Trim = "" Then
            Mensaje("Debe cargar Cotización2")
            TxtMoneda3.Focus()
            Return (False)
        ElseIf sentFuncion.Validar_Tabla("CODDEBITO", "DEBITOS", "NUMBOLETA", TextBox3.Text, CStr(EmpCodigo & "  and CODBANCO = " & NumeroSql(TextBox14.Tag) & "" & "  and NUMCUENTA = '" & Replace(TextBox5.Text, "'", "''") & "'")) <> 0 And cmdGrabar.Text <> "&Grabar Mod." Then
            Mensaje("Ya Comprobante ya Existe..")
            TextBox5.Focus()
            Return (False)
        Else
            Return (True)
        End If

    End Function
    Private Sub Buscar()
        ' Opens the shared search over DEBITOS, listing only rows with no FECHACONCILIACION. The
        ' chosen key comes back in Campo_clave_tablas, and 0 means the search was closed without a
        ' choice.
        MdBuscador.Buscar_Tabla("DEBITOS", "NUMCUENTA", "CODDEBITO", "CONVERT(VARCHAR(25),NUMBOLETA)", "Buscar Débito", "FECHACONCILIACION IS NULL AND CODEMPRESA = ", "", "", "CONVERT(VARCHAR(10),FECHA,103)", "Fecha", "", "", "", "", "", "", "")
        If Campo_clave_tablas = 0 Then Exit Sub
        TextBox1.Text = Campo_clave_tablas
        ' The result is shown from its own detail fetch; the position in ds does not change, so
        ' the next navigation step continues from the earlier list row.
        AsignarDataBindsBuscar(Campo_clave_tablas)

    End Sub
    Public Sub Buscar_Cuenta()

        Dim buscarp As New BuscarProducto
        ' The four shared Principal search fields tell the BuscarProducto dialog which table and
        ' columns to list. Every lookup on this screen sets all four before ShowDialog, because
        ' they are shared across lookups.
        Principal.CodigoBus = "Numcuenta"
        Principal.NumCodigoBus = "Numcuenta"
        Principal.DescripcionBus = "Descripcion"
        Principal.NombretablaBus = "CUENTABANCARIA"
        ' Limits the accounts to the bank already chosen. With no bank code in TextBox14.Tag,
        ' NumeroSql yields "0".
        buscarp.sentencia_where = " CODBANCO = " & NumeroSql(TextBox14.Tag) & " and CODEMPRESA = "
        buscarp.Text = "CUENTABANCARIA"
        buscarp.ShowDialog()
        If buscarp.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim xcaja As Parametros
            xcaja = buscarp.ResultadoBusqueda
            TextBox5.Tag = xcaja.CodBuscar
            If TextBox5.Tag <> 0 Then
                ' The first two lookups use the code from the Tag; the later ones key on the
                ' account number just written to TextBox5.Text.
                TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Tag, EmpCodigo)
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Tag, EmpCodigo)
                ' Chain of lookups: account to bank code (hidden TextBox6) to bank name, and
                ' account to currency code (hidden TextBox13) to currency name.
                TextBox6.Text = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo)
                Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox6.Text, EmpCodigo)
                TextBox13.Text = sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo)
                Label17.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox13.Text, EmpCodigo)

            End If
        End If
        ' The dialog is disposed on every path, whether or not something was chosen.
        buscarp.Dispose()
    End Sub
    Public Sub Buscar_TipoDebito()

        Dim buscarp As New BuscarProducto
        Principal.CodigoBus = "CODTipoDebito"
        Principal.NumCodigoBus = "NUMTipoDebito"
        Principal.DescripcionBus = "DESTipoDebito"
        Principal.NombretablaBus = "TIPODEBITO"
        buscarp.Text = "TIPODEBITO"
        buscarp.ShowDialog()
        If buscarp.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim xcaja As Parametros
            xcaja = buscarp.ResultadoBusqueda
            ' Debit type code goes into the Tag, and its visible number and description are looked
            ' up from it; Grabar sends the Tag and validaciones checks the visible text.
            TextBox2.Tag = xcaja.CodBuscar
            If TextBox2.Tag <> 0 Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", TextBox2.Tag, EmpCodigo)
                Label15.Text = sentFuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", TextBox2.Tag, EmpCodigo)
            End If
        End If
        buscarp.Dispose()
    End Sub


    ''' <summary>
    ''' Shows the list row at the current ds position. The debit code is bound first so that
    ''' TextBox1.Text holds it, then that code's full row is fetched into DsMover and each field is
    ''' bound to it. The bindings are then removed, so the controls keep plain copies and edits
    ''' never write back into the DataSets.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox15.DataBindings.Clear()

        TextBox16.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()
        Label21.DataBindings.Clear()

        ' Adding the binding pushes the current row's CODDEBITO into TextBox1 at once, which the
        ' fetch two lines down reads.
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODDEBITO"))
        DsMover.Dispose()
        DsMover.Clear()
        ' Val gives 0 for an empty TextBox1, as when ds has no rows; the fetch then uses code 0.
        DsMover = sentConciCheque.DsRecorrerDescripcion(Val(TextBox1.Text), EmpCodigo)

        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBOLETA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA"))
        ' Only a non-empty bound date is passed to Truncar, so a missing row leaves the box empty.
        If TextBox4.Text.Trim.Length > 0 Then
            TextBox4.Text = Truncar(TextBox4.Text, 10)
        End If
        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPODEBITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPODEBITO"))
        Label15.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPODEBITO"))
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))

        TextBox8.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBRE"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.APELLIDO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.AUTORIZADO"))
        TextBox11.DataBindings.Add(New Binding("Text", DsMover, "Table.CIAUTORIZADO"))
        TextBox12.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBREBENE"))
        TextBox14.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox14.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox15.DataBindings.Add(New Binding("Text", DsMover, "Table.TIPOCHEQUE"))
        TextBox16.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAVENCIMIENTO"))
        If Trim(TextBox16.Text) <> "" Then
            ' Assigning the Date back to Text converts it to a string; VB's conversion drops the
            ' time part when it is midnight.
            TextBox16.Text = CDate(TextBox16.Text)
        End If
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))
        Label16.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        Label17.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        Label21.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCHEQUE"))

        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))
        ' The bindings are removed right after the values land. TextBox15 and TextBox16 are not in
        ' this list, so their bindings stay attached until the next call clears them at the top.
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()
        Label21.DataBindings.Clear()
        ' TextoSQL is applied after the money boxes are unbound, so what it sets is not
        ' overwritten by the binding.
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        Nombre_Reporte = ""
        ' The report name is looked up only when the debit type number equals the configured
        ' cheque type. It is keyed on account, bank code and cheque type number, and is otherwise
        ' left empty, which blocks printing a layout for non-cheques.
        If Tcheque = TextBox2.Text Then
            Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", TextBox5.Text, CStr(EmpCodigo & "  and CODBANCO = " & NumeroSql(TextBox14.Tag) & "" & "  and CODTIPOCHEQUE = " & NumeroSql(TextBox15.Text) & ""))
        End If

    End Sub

    ''' <summary>
    ''' Renders any value as a plain integer for splicing into SQL conditions. Whitespace is
    ''' trimmed, and a failed parse leaves 0, so " 12 " gives "12", while "12a", "" and Nothing all
    ''' give "0".
    ''' </summary>
    Private Function NumeroSql(ByVal valor As Object) As String
        Dim numero As Long
        Long.TryParse(Convert.ToString(valor).Trim(), numero)
        ' The output holds only digits and an optional leading minus sign, with no
        ' culture-specific formatting.
        Return numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' Same binding pattern as AsignarDataBinds, but keyed by a code chosen in Buscar instead of
    ''' the ds position. It neither binds Label21 nor updates Nombre_Reporte, so the previous report
    ''' name stays until TextBox15 is validated again.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)
        TextBox5.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()

        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox15.DataBindings.Clear()
        TextBox16.DataBindings.Clear()

        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()

        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()

        DsMover.Dispose()
        DsMover.Clear()
        ' Val turns the string key back into a number; text that does not start with digits gives
        ' 0.
        DsMover = sentConciCheque.DsRecorrerDescripcion(Val(parametro_busqueda), EmpCodigo)

        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBOLETA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA"))
        ' Only a non-empty bound date goes through Truncar.
        If TextBox4.Text.Trim.Length > 0 Then
            TextBox4.Text = Truncar(TextBox4.Text, 10)
        End If
        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPODEBITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPODEBITO"))
        Label15.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPODEBITO"))
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))

        TextBox8.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBRE"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.APELLIDO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.AUTORIZADO"))
        TextBox11.DataBindings.Add(New Binding("Text", DsMover, "Table.CIAUTORIZADO"))
        TextBox12.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBREBENE"))
        TextBox14.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox14.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox15.DataBindings.Add(New Binding("Text", DsMover, "Table.TIPOCHEQUE"))
        TextBox16.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAVENCIMIENTO"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))
        Label16.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        Label17.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))

        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))

        ' TextoSQL runs while the money boxes are still bound here, unlike in AsignarDataBinds.
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)

        ' Unbinding leaves the fetched values as plain text. TextBox15 and TextBox16 are not in
        ' this list and stay bound until the next call clears them at the top.
        TextBox1.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()

    End Sub


    ''' <summary>
    ''' Shared key-filter pattern: characters missing from StringCadena are swallowed, Enter moves
    ''' focus down the entry chain, and '*' opens a lookup.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        ' A rejected character becomes 0 before the '*' test, so the lookup opens only if
        ' StringCadena itself contains '*'.
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TextBox3.Focus()
            End If
        End If
        If seleccion = 42 Then
            seleccion = 0
            Buscar_TipoDebito()
        End If
        If seleccion = 0 Then
            ' Handled stops the TextBox from inserting the character, including the '*' that
            ' opened the lookup.
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TextBox4.Focus()

            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        ' The date box accepts only '/', digits, backspace and Enter; everything else is dropped.
        Dim CADENA As Object = "/0123456789" & Chr(8) & Chr(13)
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                ' Enter goes from the date to the cheque type, then on to the amount; the Up/Down
                ' handlers follow the same order.
                TextBox15.Focus()

            End If
        End If
        If seleccion = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                ' Enter moves from the account to the debit type; a '*' opens the account lookup,
                ' limited to the chosen bank.
                TextBox2.Focus()

            End If

        End If
        If seleccion = 42 Then
            seleccion = 0
            Buscar_Cuenta()
        End If

        If seleccion = 0 Then
            e.Handled = True
        End If


    End Sub

    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TextBox8.Focus()

            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox8_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TextBox9.Focus()

            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox9_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TextBox10.Focus()

            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If

    End Sub
    Private Sub TextBox10_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TextBox11.Focus()

            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If


    End Sub
    Private Sub TextBox11_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TextBox12.Focus()
            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox12_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                ' Enter from the beneficiary skips to the first exchange rate; the amount and due
                ' date sit earlier in the chain, after the cheque type.
                TxtMoneda2.Focus()


            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                ' Enter from the amount goes to the due date, whose GotFocus handler may prefill
                ' it.
                TextBox16.Focus()


            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If

    End Sub
    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then

                TxtMoneda3.Focus()

            End If

        End If
        If seleccion = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            ' The last field hands Enter to Grabar while editing and to Nuevo while browsing. No
            ' Handled flag is set in this handler.
            If seleccion = 13 Then
                If cmdGrabar.Enabled Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Arrow keys walk the same field order as Enter. The handlers do not mark the key as handled,
    ''' so the control also processes the arrow.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox3.Focus()

        End Select

    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox4.Focus()
        End Select

    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox15.Focus()
        End Select

    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox14.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox16.Focus()
            Case Keys.Down
                TextBox8.Focus()
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox7.Focus()
            Case Keys.Down
                TextBox9.Focus()
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox8.Focus()
            Case Keys.Down
                TextBox10.Focus()

        End Select
    End Sub
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TextBox11.Focus()
        End Select
    End Sub
    Private Sub TextBox11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox11.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox10.Focus()
            Case Keys.Down
                TextBox12.Focus()
        End Select
    End Sub
    Private Sub TextBox12_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox12.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox11.Focus()
            Case Keys.Down
                TxtMoneda2.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox15.Focus()
            Case Keys.Down
                TextBox16.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox12.Focus()
            Case Keys.Down
                TxtMoneda3.Focus()

        End Select
    End Sub
    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TxtMoneda2.Focus()
            Case Keys.Down
                TextBox5.Focus()
        End Select
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' The helper's reply goes straight to Mensaje, where "0" shows nothing.
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label15, "CODTIPODEBITO", "TIPODEBITO", "DESTIPODEBITO", "NUMTIPODEBITO", EmpCodigo))
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If cmdGrabar.Enabled Then
            ' Same existence query as the last check in validaciones, but informational only. In
            ' modify mode the record's own number reports as existing.
            If sentFuncion.Validar_Tabla("CODDEBITO", "DEBITOS", "NUMBOLETA", TextBox3.Text, CStr(EmpCodigo & "  and CODBANCO = " & NumeroSql(TextBox14.Tag) & "" & "  and NUMCUENTA = '" & Replace(TextBox5.Text, "'", "''") & "'")) <> 0 Then
                Mensaje("Nro. de Boleta ya existe!!")
            Else
                Mensaje("Nro. de Boleta/cheque NUEVA!!")
            End If
        End If
    End Sub
    Private Sub TextBox4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.GotFocus
        ' Each time the date box gets focus it is replaced with today, in browsing and modify mode
        ' too. This also happens when ConciCheque_Activated cycles focus through it.
        TextBox4.Text = Date.Today.ToShortDateString

    End Sub
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        If cmdGrabar.Enabled And TextBox5.Text.Trim() <> "" Then
            ' Validar_Tabla returns the bank code of the account, or 0 when the account is not
            ' found for the company.
            TextBox6.Text = sentFuncion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, CStr(EmpCodigo))
            ' On 0 the focus goes back to the account, and Return skips the currency and
            ' description lookups.
            If TextBox6.Text = 0 Then
                Mensaje("La Cuenta no coincide con el Banco")
                TextBox5.Focus()
                Return
            End If
            ' The currency code kept in hidden TextBox13 is what MonedaCotizacion later uses to
            ' fetch exchange rates.
            TextBox13.Text = sentFuncion.Validar_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, CStr(EmpCodigo))
            Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo)
            Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox6.Text, EmpCodigo)
            Label17.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox13.Text, EmpCodigo)
        End If
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        If cmdGrabar.Enabled Then
            ' A warning only: focus is not held, and validaciones does not repeat this check for
            ' TextBox7 to TextBox11.
            If TextBox7.Text.Length = 0 Then
                Mensaje("El numero de cédula no puede quedar en blanco....")
            End If
        End If

    End Sub

    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        If cmdGrabar.Enabled Then
            If TextBox8.Text.Length = 0 Then
                Mensaje("El nombre no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        If cmdGrabar.Enabled Then
            If TextBox9.Text.Length = 0 Then
                Mensaje("El apellido no puede quedar en blanco....")
            End If
        End If
    End Sub


    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If cmdGrabar.Enabled Then
            If TextBox10.Text.Length = 0 Then
                Mensaje("Autorizado no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TextBox11_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.Validated
        If cmdGrabar.Enabled Then
            If TextBox11.Text.Length = 0 Then
                Mensaje("CIAutorizado no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TextBox12_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Validated
        If cmdGrabar.Enabled Then
            If TextBox12.Text.Length = 0 Then
                Mensaje("NombreBene no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TxtMoneda1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda1.Validated
        If cmdGrabar.Enabled Then
            ' Also a warning only, but here validaciones rejects the save if the amount is still
            ' blank.
            If TxtMoneda1.Text.Length = 0 Then
                Mensaje("El importe no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TxtMoneda2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda2.Validated
        If cmdGrabar.Enabled Then
            If TxtMoneda2.Text.Length = 0 Then
                Mensaje("La cotización1 no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TxtMoneda3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        If cmdGrabar.Enabled Then
            If TxtMoneda3.Text.Length = 0 Then
                Mensaje("La cotización2 no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InformeDebitos()
    End Sub

    ''' <summary>
    ''' Shows the company's debits (InfDebitos), each with its debit type and the user who saved it.
    ''' </summary>
    Public Sub InformeDebitos()
        Dim path As String
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        ' AppPath(False) gives the program folder used to locate the report schema.
        path = objSistema.AppPath(False)
        ' DsBalance.xsd sits beside the program, or one folder up when it runs from a "bin" folder.
        If path.EndsWith("bin") Then path = path.Substring(0, path.Length - 4)
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfDebitos
        reporte.SetDataSource(sentInf.InfDebitos(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        ' Shown modeless, so this screen stays usable while the report is open.
        frm.Show()
        frm.TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Fetches the buying and selling rates for the account currency (TextBox13) on the document
    ''' date (TextBox4). Each rate is parked in the Tag of its radio button, and the two selling
    ''' rates are copied into the rate boxes while editing.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim dsCoti As New DataSet
            dsCoti = sentFuncion.Moneda_Cotizacion(EmpCodigo, TextBox13.Text, TextBox4.Text)
            TxtMoneda3.DataBindings.Clear()
            TxtMoneda2.DataBindings.Clear()
            rbcotizacion1compra.DataBindings.Clear()
            rbcotizacion1venta.DataBindings.Clear()
            rbcotizacion2compra.DataBindings.Clear()
            rbcotizacion2venta.DataBindings.Clear()
            ' The Tag bindings are added and never removed here; the next call clears them before
            ' binding the new DataSet.
            rbcotizacion1compra.DataBindings.Add(New Binding("Tag", dsCoti, "Table.Cotizacion1Compra"))
            rbcotizacion1venta.DataBindings.Add(New Binding("Tag", dsCoti, "Table.Cotizacion1Venta"))
            rbcotizacion2compra.DataBindings.Add(New Binding("Tag", dsCoti, "Table.Cotizacion2Compra"))
            rbcotizacion2venta.DataBindings.Add(New Binding("Tag", dsCoti, "Table.Cotizacion2Venta"))
            If cmdGrabar.Enabled And cmdGrabar.Text = "&Grabar" Then
                ' Checking the radio button also fires its CheckedChanged handler, which copies
                ' the same Tag when it is not 0.
                rbcotizacion1venta.Checked = True
                TxtMoneda2.Text = rbcotizacion1venta.Tag
                rbcotizacion2venta.Checked = True
                TxtMoneda3.Text = rbcotizacion2venta.Tag
            End If
            ' Modify mode also loads the selling rates, so moving through the cheque type field
            ' replaces rates saved earlier with the rates for the current date.
            If cmdGrabar.Enabled And cmdGrabar.Text = "&Grabar Mod." Then

                rbcotizacion1venta.Checked = True
                rbcotizacion2venta.Checked = True
                TxtMoneda2.Text = rbcotizacion1venta.Tag
                TxtMoneda3.Text = rbcotizacion2venta.Tag
            End If
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)

        Catch

        Finally
            If cmdGrabar.Enabled And cmdGrabar.Text = "&Grabar" Then
                ' Only in new mode: a Tag still Nothing compares equal to 0 in VB's late-bound
                ' comparison, so a missing rate row triggers the message just as a zero rate does,
                ' and both rate boxes are set to 0.
                If rbcotizacion1compra.Tag = 0 Or rbcotizacion2compra.Tag = 0 Or rbcotizacion1venta.Tag = 0 Or rbcotizacion2venta.Tag = 0 Then
                    Mensaje("No existe una cotización cargada para la fecha " & TextBox4.Text & " , por favor ingrese una")
                    TxtMoneda3.Text = "0"
                    TxtMoneda2.Text = "0"
                    TxtMoneda3.TextoSQL(TxtMoneda3.Text)
                    TxtMoneda2.TextoSQL(TxtMoneda2.Text)
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the chosen rate into the first rate box while editing. A 0 Tag is ignored so an empty
    ''' rate never overwrites a typed one; Checked is not tested, so the handler also runs when the
    ''' button is cleared.
    ''' </summary>
    Private Sub rbCotizacion1Compra_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion1compra.CheckedChanged
        If cmdGrabar.Enabled And rbcotizacion1compra.Tag <> 0 Then
            TxtMoneda2.Text = rbcotizacion1compra.Tag
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)

        End If
    End Sub
    Private Sub rbCotizacion1Venta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion1venta.CheckedChanged
        If cmdGrabar.Enabled And rbcotizacion1venta.Tag <> 0 Then
            TxtMoneda2.Text = rbcotizacion1venta.Tag
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)

        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the second rate box.
    ''' </summary>
    Private Sub rbCotizacion2Compra_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion2compra.CheckedChanged
        If cmdGrabar.Enabled And rbcotizacion2compra.Tag <> 0 Then
            TxtMoneda3.Text = rbcotizacion2compra.Tag
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        End If
    End Sub
    Private Sub rbCotizacion2Venta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbcotizacion2venta.CheckedChanged
        If cmdGrabar.Enabled And rbcotizacion2venta.Tag <> 0 Then
            TxtMoneda3.Text = rbcotizacion2venta.Tag
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        End If
    End Sub

    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        ' Only while editing: a blank date becomes today, a parsable one is rewritten in the
        ' current culture's form through CDate, and an invalid one keeps its text with a warning.
        If cmdGrabar.Enabled Then
            If TextBox4.Text.Trim = "" Then
                TextBox4.Text = Now.ToShortDateString
            ElseIf IsDate(TextBox4.Text) Then
                TextBox4.Text = CDate(TextBox4.Text)
            Else
                Mensaje("La fecha introducida no es válida")
            End If

        End If
    End Sub

    Private Sub TextBox14_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox14.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TxtMoneda3.Focus()
            Case Keys.Down
                TextBox5.Focus()
        End Select
    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        ' Same filter as the other fields: characters outside StringCadena are dropped, and '*'
        ' opens the bank lookup only if StringCadena contains it.
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TextBox5.Focus()
            End If

        End If
        If seleccion = 42 Then
            seleccion = 0
            Buscar_Banco()
        End If
        If seleccion = 0 Then
            e.Handled = True
        End If
    End Sub
    Public Sub Buscar_Banco()

        Dim buscarp As New BuscarProducto
        buscarp.Text = "BANCOS"
        Principal.CodigoBus = "Codbanco"
        Principal.NumCodigoBus = "NumBanco"
        Principal.DescripcionBus = "Desbanco"
        Principal.NombretablaBus = "Banco"
        buscarp.ShowDialog()
        If buscarp.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim xcaja As Parametros
            xcaja = buscarp.ResultadoBusqueda
            ' The chosen bank code goes into the Tag; the account lookup and the duplicate checks
            ' read it through NumeroSql.
            TextBox14.Tag = xcaja.CodBuscar
            If TextBox14.Tag <> 0 Then
                TextBox14.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox14.Tag, EmpCodigo)
                Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox14.Tag, EmpCodigo)
            End If
        End If
        buscarp.Dispose()
    End Sub

    Private Sub TextBox14_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Validated
        ' Runs in browsing mode too: the typed bank number is turned back into its code, with 0
        ' when it is not found, before the helper writes the description.
        TextBox14.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox14.Text, EmpCodigo)
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox14, Label16, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))

    End Sub


    Private Sub CmdImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debi.Click
        ' Printing is allowed only when the debit type number equals the TipoCh setting; any other
        ' type gets a message and focus goes back to Nuevo.
        If Tcheque = TextBox2.Text Then
            ImprimirCheque()
        Else
            Mensaje("El Tipo de documento no es cheque")
            cmdNuevo.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub ImprimirCheque()
        Dim frmmensaje As New frmMensaje
        frmmensaje.lblMensaje.Text = "Desea imprimir este Comprobante"
        frmmensaje.ShowDialog()
        If frmmensaje.DialogResult = Windows.Forms.DialogResult.Yes Then
            ' Cleared first, so an empty name after the lookup means no printer row was found.
            nomImpresora = ""
            Try
                ' The printer is looked up by the voucher type of the account's chequebook (as in
                ' debitos), workstation IP, company and branch. When several rows come back, the
                ' last one read wins.
                dr = sentdetpc.Ultimo(Val(sentFuncion.Descripcion_Tabla("CODCOMPROBANTE", "CHEQUERA", "NUMCUENTA", TextBox5.Text, CStr(EmpCodigo & "  and CODBANCO = " & NumeroSql(TextBox14.Tag)))), Principal.IpMaquina, Principal.EmpCodigo, Principal.SucCodigo)
                Try
                    While dr.Read()
                        ' Every row read overwrites the name, so the last row decides.
                        nomImpresora = dr("impresora")
                    End While
                Catch
                Finally
                    ' The reader is closed in Finally even if reading a row fails.
                    dr.Close()
                    If nomImpresora = "" Then
                        Mensaje("No ha seleccionado una impresora")
                        ' With no printer configured the message is shown and the whole screen
                        ' closes.
                        Me.Close()
                    Else
                        ' Nombre_Reporte must already hold the cheque layout, set by
                        ' AsignarDataBinds or TextBox15_Validated.
                        Me.PrintReport(nomImpresora, Nombre_Reporte)
                        Me.Mensaje("El Cheque se Impimio Correctamente")

                    End If
                End Try
            Catch
                ' Any exception from the lookup or the print is reported with this same printer
                ' message.
                Mensaje("No ha seleccionado una impresora")
                Exit Sub
            End Try

        End If
        frmmensaje.Dispose()
    End Sub

    ''' <summary>
    ''' Loads folder\Nombre_reporte.rpt, sets equal margins, fills it with the cheque data and
    ''' prints one copy on the named printer. An empty report name makes the path end in "\.rpt".
    ''' </summary>
    Private Sub PrintReport(ByVal printerName As String, ByVal Nombre_reporte As String)
        Dim informe As String
        Dim obj As New Funcion.Sistema
        informe = obj.AppPath()
        Try
            ' When the program runs from a "bin" folder, the four characters "\bin" are cut so the
            ' .rpt is found one level up. A path shorter than three characters makes Substring
            ' throw, and the Finally has no Catch, so the exception propagates.
            Dim a As String = informe.Substring(informe.Length - 3, 3)
            If a = "bin" Then
                informe = informe.Substring(0, informe.Length - 4)
            End If
        Finally

        End Try
        informe = informe & "\" & Nombre_reporte & ".rpt"
        Dim cr As New ReportDocument
        Try
        cr.Load(informe)
        Dim margin As PageMargins = cr.PrintOptions.PageMargins
        ' All four margins are set to the same value, 350, in the report engine's margin units,
        ' then applied as a whole with ApplyPageMargins.
        margin.bottomMargin = 350
        margin.leftMargin = 350
        margin.rightMargin = 350
        margin.topMargin = 350
        cr.PrintOptions.ApplyPageMargins(margin)
        cr.SetDataSource(ImpCheque())
        'imprimir en la impresora
        cr.PrintOptions.PrinterName = printerName
        ' One copy, not collated; page numbers 0 and 0 print every page.
        cr.PrintToPrinter(1, False, 0, 0)
        Finally
            ' The report is closed and disposed even when loading or printing fails.
            cr.Close()
            cr.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the data set for the cheque layout, located by boleta number (TextBox3), bank number
    ''' (TextBox14.Text) and account (TextBox5), plus the company, the branch and the number of
    ''' decimals in candecimal.
    ''' </summary>
    Public Function ImpCheque() As DataSet
        Dim informe As String
        Dim obj As New Funcion.Sistema
        Dim infor As New TalnoTec.Informes
        Dim ver As New VerInformes
        informe = obj.AppPath()
        Try
            ' Same "bin" trimming as PrintReport, so the schema is read from the folder that holds
            ' the reports.
            Dim a As String = informe.Substring(informe.Length - 3, 3)
            If a = "bin" Then
                informe = informe.Substring(0, informe.Length - 4)
            End If
        Finally

        End Try
        informe = informe & "\DsBalance.xsd"
        Return (infor.ImpCheque(informe, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox3.Text, TextBox14.Text, TextBox5.Text, candecimal))

    End Function
    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox15.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TextBox4.Focus()
            Case Keys.Down
                TxtMoneda1.Focus()
        End Select
    End Sub

    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then
                TxtMoneda1.Focus()
            End If

        End If
        ' '*' opens the cheque type lookup, provided StringCadena contains it.
        If seleccion = 42 Then
            seleccion = 0
            Buscar_TipoCheque()
        End If
        If seleccion = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub Buscar_TipoCheque()

        Dim buscarp As New BuscarProducto
        Principal.CodigoBus = "CODTIPOCHEQUE"
        Principal.NumCodigoBus = "NUMTIPOCHEQUE"
        Principal.DescripcionBus = "DESTIPOCHEQUE"
        Principal.NombretablaBus = "TIPOCHEQUE"
        Dim nuevaFuncion As New Funcion.Funcion
        buscarp.Text = "Buscar Tipo Cheque"
        buscarp.ShowDialog()
        If buscarp.DialogResult = Windows.Forms.DialogResult.OK Then

            Dim xcaja As Parametros
            xcaja = buscarp.ResultadoBusqueda
            ' The cheque type code goes into the Tag, but the report lookup in TextBox15_Validated
            ' uses the visible number from Text.
            TextBox15.Tag = xcaja.CodBuscar
            If TextBox15.Tag <> 0 Then
                TextBox15.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", TextBox15.Tag, EmpCodigo)
                Label21.Text = sentFuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", TextBox15.Tag, EmpCodigo)

            End If
        End If
        buscarp.Dispose()
    End Sub
    Private Sub TextBox15_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox15.Validated
        ' Only while editing. The report name depends on the account in TextBox5 and the bank code
        ' in TextBox14.Tag, so those must already be filled; the rates are refreshed last.
        If cmdGrabar.Enabled = True Then
            Nombre_Reporte = ""
            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox15, Label21, "CODTIPOCHEQUE", "TIPOCHEQUE", "DESTIPOCHEQUE", "NUMTIPOCHEQUE", EmpCodigo))
            ' Same CHEQUERA lookup as in AsignarDataBinds, but without the cheque-type test, so a
            ' report name is set here for any debit type.
            Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", TextBox5.Text, CStr(EmpCodigo) & "  and CODBANCO = " & NumeroSql(TextBox14.Tag) & "" & "  and CODTIPOCHEQUE = " & NumeroSql(TextBox15.Text) & "")
            MonedaCotizacion()
        End If
    End Sub

    Private Sub TextBox16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox16.KeyDown
        Select Case (e.KeyCode)
            Case Keys.Up
                TxtMoneda1.Focus()
            Case Keys.Down
                TextBox7.Focus()

        End Select
    End Sub


    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        Dim CADENA As Object = StringCadena
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then

                TextBox7.Focus()
            End If

        End If


        If seleccion = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox16_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox16.GotFocus
        ' Only in new mode: the due date is prefilled as the document date plus 30 days, so the
        ' 1st of a 31-day month gives the 31st. A TextBox4 that is not a date makes CDate throw.
        If cmdGrabar.Text = "&Grabar" Then
            TextBox16.Text = (CDate(TextBox4.Text)).AddDays(30).ToShortDateString
            Dim fecha1 As Object = ""
            fecha1 = TextBox4.Text
        End If

    End Sub

    Private Sub TextBox16_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox16.Validated
        ' Normalises a valid due date in any mode; invalid text is left as typed.
        If IsDate(TextBox16.Text) Then
            TextBox16.Text = CDate(TextBox16.Text)
        End If

    End Sub

    Private Sub TextBox17_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox17.GotFocus
        ' Each focus resets the conciliation date to today, even in modify mode.
        TextBox17.Text = Date.Today.ToShortDateString
    End Sub

    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        Dim seleccion As Short
        seleccion = Asc(e.KeyChar)

        ' Accepts letters (ñ and accented vowels included), digits, '/', '&', '#', '@', '*',
        ' backspace, Enter and space; Enter jumps to Grabar.
        Dim CADENA As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        If InStr(CADENA, Chr(seleccion)) = 0 Then
            seleccion = 0
        Else
            If seleccion = 13 Then

                cmdGrabar.Focus()
            End If

        End If


        If seleccion = 0 Then
            e.Handled = True
        End If

        ' Adds the separators as the user types: at trimmed length 2 or 5, any key except
        ' backspace or '/' first appends "/". For example, typing "12" then "3" gives "12/3". The
        ' check does not look at the filter result, so a rejected key still adds the "/".
        If seleccion <> 8 And e.KeyChar <> "/" And (((TextBox17.Text.Trim.Length = 2) Or (TextBox17.Text.Trim.Length = 5))) Then
            TextBox17.AppendText("/")
        End If
    End Sub

    Private Sub TextBox17_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox17.Validated
        ' A blank conciliation date falls back to today.
        If RTrim(TextBox17.Text) = "" Then
            TextBox17.Text = Today.ToShortDateString
        End If
    End Sub

End Class
