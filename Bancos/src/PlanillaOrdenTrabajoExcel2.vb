' Imports bank statement movements into a numbered import operation and lets the user browse,
' modify, verify and delete saved imports. On load the form styles its controls, builds the
' in-memory tables, restores window settings and loads the list of operations into dtCodigo.
' Navigation moves the BindingContext position on dtCodigo, and AsignarDataBinds then fills the
' header fields and CargarDetalle fills dtDetalle for the current operation. Nuevo and Modificar
' enter edit mode, the link imports rows from a dialog, and Grabar inserts or modifies according
' to the caption of cmdGrabar. CargarDatos, linea and that caption are the state shared across
' these steps.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataGridTableStyle
Imports System.Windows.Forms.DataGridTextBoxColumn
Imports System.Windows.Forms.Control
Imports System.Xml
Imports System.IO
Imports Funcion.Funcion
Imports SentOTFennobex.Orden

Public Class PlanillaOrdenTrabajoExcel2

    ''' <summary>
    ''' Both detail tables are built here, before Load runs, because Limpiar (called from Load)
    ''' clears their rows and unbinds their grids.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        MakeTableServicioFennobex()
        MakeTableDuplicados()
    End Sub

#Region "Variables"
    ''' <summary>
    ''' Data-access object behind every query and save on this form: listing operations, loading
    ''' headers and detail rows, checking vouchers, inserting, modifying and deleting.
    ''' </summary>
    Dim ImportarExtractoCuenta As New SentOTFennobex.Orden
    Dim sentFuncion As New Funcion.Funcion()
    ''' <summary>
    ''' While True, the next VerificarDatos reloads the operation list into dtCodigo and rebinds.
    ''' Save, cancel, delete and search set it back to True so that the next navigation starts from
    ''' fresh data.
    ''' </summary>
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' List of operation codes for the company. Its BindingContext position is the current record
    ''' for the navigation buttons, and TextBox4 reads CODOPERACION from it.
    ''' </summary>
    Private dtCodigo As DataTable
    ''' <summary>
    ''' Header row (bank, account, operation number, description, date) of the operation whose code
    ''' is in TextBox4, reloaded on every rebind.
    ''' </summary>
    Private dtDescripcion As DataTable
    ''' <summary>
    ''' Movement rows shown in dgdetalle. The table name must stay "dtDetalle" so that the style
    ''' built in MakeStyleDetalle maps onto it.
    ''' </summary>
    Dim dtDetalle As DataTable
    ''' <summary>
    ''' Rows reported as duplicates for the current operation, shown in DgDetalle2. It has the same
    ''' columns as dtDetalle.
    ''' </summary>
    Dim dtDuplicado As DataTable
    Dim dtLinea As DataTable
    Dim dtLin As DataTable
    ''' <summary>
    ''' Colour names captured by ColorChanged and written back to the settings file by _Closing.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    'Detalle 
    Dim linea As Integer
    Dim estadoDetalle As Integer
    Dim newRow1 As DataRow
    ''' <summary>
    ''' Form-level counter shared by dgDetalle2_MouseUp's loop and EliminarLinea.
    ''' </summary>
    Dim i As Integer
    Dim canDecimales As Integer
    Dim dias As Decimal


    Dim dos As String
    Dim uno As String
    Dim tres As String
    Dim cuatro As String
    Dim cinco As String
    Dim seis As String
    Dim siete As String
    Dim ocho As String
    Dim cero As String
    Dim nueve As String
    Dim diez As String
    Dim once As String
    Dim doce As String
    Dim trece As String
    Dim catorce As String
    Dim quince As String
    Dim dieciseis As String
    Dim actualizaDetalle As Boolean
#End Region


    ''' <summary>
    ''' Repaints so that OnPaintBackground draws the new gradient, then keeps the colour names for
    ''' saving on close.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()

        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Fills the client area with a diagonal gradient from the two colour pickers. The empty Catch
    ''' drops any exception raised while building the brush, which a zero-sized client area (for
    ''' example a minimized form) can cause, and Finally releases the brush whether or not drawing
    ''' succeeded.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim backBrush As Brush
        Try
            backBrush = New LinearGradientBrush( _
              Me.ClientRectangle, _
                  TopLeftColor.Color, _
                  BottomRightColor.Color, _
              Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(backBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not backBrush Is Nothing Then backBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The detail grid style is rebuilt and the form repainted so that the gradient is stretched
    ''' over the new client size. Errors while rebuilding the style are ignored.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize


        Try
            MakeStyleDetalle()

        Catch ex As Exception

        End Try

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads the window state and gradient colours from ElriVo.xml beside the executable, under
    ''' configuration/Usuario as add key/value entries. Load raises if the file is missing.
    ''' </summary>
    Private Sub Configuraciones()
        ' The settings file is looked up in the folder of the running assembly, not in the current
        ' directory.
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim rutaPrograma As String = ensamblado.Location()
        Dim archivoXML As String = rutaPrograma
        archivoXML = System.IO.Path.GetDirectoryName(rutaPrograma)
        Dim f As FileInfo = New FileInfo(archivoXML + "\ElriVo.xml")

        'Creo un nuevo documento XML
        Dim documentoXML As XmlDocument = New XmlDocument()
        ' With no resolver, loading the file does not fetch external DTDs or entities.
        documentoXML.XmlResolver = Nothing

        'Cargo el documento
        documentoXML.Load(f.FullName)

        'Variable para recorrer los hijos
        Dim nodoAuxiliar As XmlNode

        'Recorre las tags de los hijos del la tag raiz del documento
        For Each nodoAuxiliar In documentoXML("configuration")("Usuario")

            ' Only add entries are examined. Three keys are recognised: the form's Name for the
            ' window state and Name plus "Color1"/"Color2" for the gradient colours. For example,
            ' a form named Form1 reads Form1, Form1Color1 and Form1Color2, and a value of "1"
            ' under Form1 maximizes it while any other value restores normal state.
            If nodoAuxiliar.Name = "add" Then
                If nodoAuxiliar.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If nodoAuxiliar.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If nodoAuxiliar.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    ' The stored value is turned back into a colour by name, matching how
                    ' ColorChanged saved it through Color.Name.
                    TopLeftColor.Color = Color.FromName(nodoAuxiliar.Attributes.GetNamedItem("value").Value.ToString())
                End If

                If nodoAuxiliar.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    BottomRightColor.Color = Color.FromName(nodoAuxiliar.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the window state and colours back into ElriVo.xml. Only keys already present are
    ''' updated, because no new add entries are created.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Uses the same file and key lookup as Configuraciones, so the two must agree on the path
        ' and the key naming. The whole file is rewritten by Save at the end.
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim rutaPrograma As String = ensamblado.Location()
        Dim archivoXML As String = rutaPrograma
        archivoXML = System.IO.Path.GetDirectoryName(rutaPrograma)
        Dim f As FileInfo = New FileInfo(archivoXML + "\ElriVo.xml")

        'Creo un nuevo documento XML
        Dim documentoXML As XmlDocument = New XmlDocument()
        documentoXML.XmlResolver = Nothing

        'Cargo el documento
        documentoXML.Load(f.FullName)

        'Variable para recorrer los hijos
        Dim nodoAuxiliar As XmlNode

        'Recorre las tags de los hijos del la tag raiz del documento
        For Each nodoAuxiliar In documentoXML("configuration")("Usuario")


            If nodoAuxiliar.Name = "add" Then
                If nodoAuxiliar.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    ' Any state other than Maximized, including Minimized, is stored as "0" and
                    ' reopens as Normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodoAuxiliar.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodoAuxiliar.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If nodoAuxiliar.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then
                    nodoAuxiliar.Attributes.GetNamedItem("value").Value = Color1
                End If

                If nodoAuxiliar.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then
                    nodoAuxiliar.Attributes.GetNamedItem("value").Value = Color2
                End If

            End If

        Next
        documentoXML.Save(f.FullName)
    End Sub

    ''' <summary>
    ''' Gives the controls the display settings of Principal (size and colour by kind of control,
    ''' the size a quarter point over the setting) and lets Escape close the form from any of them.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        ' Each of the three size settings is raised by a quarter point before it is used.
        Dim tamanoSub1 As Single = TAMANO1 + 0.25
        Dim tamanoSub2 As Single = TAMANO2 + 0.25
        Dim tamanoSub3 As Single = TAMANO3 + 0.25

        Dim Control As Control
        ' Only the direct children of elControl are visited. Controls nested inside a GroupBox or
        ' panel keep their own font and colour and do not get the Escape handler.
        For Each Control In elControl.Controls

            ' The match uses the runtime type's simple name, so a subclass with a different name
            ' is left unstyled even if it derives from one of these types.
            If Control.GetType.Name = "TextBox" Or _
               Control.GetType.Name = "RadioButton" Or _
               Control.GetType.Name = "TxtConta" Or _
               Control.GetType.Name = "ComboBox" Or _
               Control.GetType.Name = "TxtMoneda" Or _
               Control.GetType.Name = "DataGrid" Then

                ' Input controls and grids get the first size and the CONCOLOR1 colour. Labels and
                ' group boxes, check boxes and buttons get their own size and colour pairs below.
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(sentFuncion.ColorRed(CONCOLOR1)), CByte(sentFuncion.ColorGreen(CONCOLOR1)), CByte(sentFuncion.ColorBlue(CONCOLOR1)))
            End If

            If Control.GetType.Name = "Label" Or Control.GetType.Name = "GroupBox" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(sentFuncion.ColorRed(CONCOLOR2)), CByte(sentFuncion.ColorGreen(CONCOLOR2)), CByte(sentFuncion.ColorBlue(CONCOLOR2)))
            End If

            If Control.GetType.Name = "CheckBox" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(sentFuncion.ColorRed(CONCOLOR4)), CByte(sentFuncion.ColorGreen(CONCOLOR4)), CByte(sentFuncion.ColorBlue(CONCOLOR4)))
            End If

            If Control.GetType.Name = "Button" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(sentFuncion.ColorRed(CONCOLOR3)), CByte(sentFuncion.ColorGreen(CONCOLOR3)), CByte(sentFuncion.ColorBlue(CONCOLOR3)))
            End If

            ' Every visited control closes the form on Escape, whatever its kind.
            AddHandler Control.KeyPress, AddressOf Salir

        Next
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Character code 27 is Escape.
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Browse mode: navigation, search, new, modify, verify and delete are on; save and cancel are
    ''' off; and the add/remove row images are hidden.
    ''' </summary>
    Private Sub HabilitarBotones()
        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdverificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
        Volcar1.Visible = False
        Volcar2.Visible = False
        Borrar1.Visible = False
        Borrar2.Visible = False
    End Sub

    ''' <summary>
    ''' Edit mode, the exact inverse of HabilitarBotones. Navigation is blocked so that the bound
    ''' position cannot move while a record is being edited.
    ''' </summary>
    Private Sub DeshabilitarBotones()
        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdverificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
        Volcar1.Visible = True
        Volcar2.Visible = True
        Borrar1.Visible = True
        Borrar2.Visible = True
    End Sub

    ''' <summary>
    ''' Reloads the company's operation list only when CargarDatos asks for it, then binds the
    ''' current position and clears the flag so that later navigation reuses the loaded list.
    ''' </summary>
    Private Sub VerificarDatos()
        If CargarDatos Then
            dtCodigo.Rows.Clear()
            ' The table is replaced by the object returned from the query, so all bindings have to
            ' be made again, which is why AsignarDataBinds follows.
            dtCodigo = ImportarExtractoCuenta.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds()
            CargarDatos = False
        End If
    End Sub

    ''' <summary>
    ''' Returns the form to an empty record. Tags are set to 0 because later code reads them with
    ''' Val as bank and account codes. Both grids are unbound and both tables emptied, and the row
    ''' selection state is reset.
    ''' </summary>
    Private Sub Limpiar()
        actualizaDetalle = True
        Me.Tag = 0
        TextBox3.Tag = 0
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox1.Tag = 0
        TextBox1.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        Fecha1.Text = ""
        Label2.Text = ""
        Label13.Text = ""
        Label5.Text = ""
        ' dtDetalle and dtDuplicado must already exist; the constructor guarantees this before
        ' Load reaches here.
        dtDetalle.Rows.Clear()
        dgdetalle.DataSource = Nothing
        dgdetalle.TableStyles.Clear()
        dtDuplicado.Rows.Clear()
        DgDetalle2.DataSource = Nothing
        DgDetalle2.TableStyles.Clear()

        linea = 0
        estadoDetalle = 0
        ' UnSelect can raise an exception when the grid has no current row after being unbound, so
        ' the exception is ignored.
        Try
            dgdetalle.UnSelect(dgdetalle.CurrentRowIndex)
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Creates empty dtCodigo and dtDescripcion tables so the Rows.Clear calls in VerificarDatos
    ''' and AsignarDataBinds have an object to clear. It then sets captions and tooltips. It runs
    ''' after AsignarEventos in Load, so the bold fonts set here replace the generic styling.
    ''' </summary>
    Private Sub Texto()
        dtCodigo = New DataTable("CODIGO")
        dtDescripcion = New DataTable("DESCRIPCION")
        MakeTableServicioFennobex()

        Label1.Text = "Banco*"
        Label3.Text = "Nº de Cuenta*"
        Label4.Text = "Fecha"
        Label28.Text = "Nº de Operación"
        Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12, FontStyle.Bold)
        TextBox3.ForeColor = Color.IndianRed
        LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 13, FontStyle.Bold)
        Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 13, FontStyle.Bold)
        Label5.ForeColor = Color.IndianRed

        cmdGrabar.Text = "&Grabar"
        Tool1.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool1.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool1.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool1.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool1.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool1.SetToolTip(cmdBuscar, "Busca registros")
        ' The form itself also closes on Escape, in addition to the handlers attached to its child
        ' controls.
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub

    ''' <summary>
    ''' The order matters: styling comes before Texto so Texto's fonts win, Limpiar needs the tables
    ''' from the constructor, and VerificarDatos needs dtCodigo and dtDescripcion created by Texto.
    ''' </summary>
    Private Sub PlanillaOrdenTrabajoExcel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Texto()
        Limpiar()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
        cmdNuevo.Focus()
        DgDetalle2.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the import dialog and appends its rows to dtDetalle, keeping only vouchers that
    ''' DsVerifica does not find for the chosen bank code and account. Each row is added first and
    ''' deleted if the voucher already exists. Deleting a newly added row removes it from the table,
    ''' so Lin stays consecutive. Example: three incoming rows where the second is registered gives
    ''' Lin 1, then Lin 2 added and removed, then Lin 2 for the third, with Verificacion = 2.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim Planilla As New System.Data.DataTable
        Dim Verificacion As Integer
        Verificacion = 0
        Dim NumComprobante As New System.Data.DataTable
        Dim lin As Integer
        Dim fila As Integer
        Dim newRow1 As DataRow

        Planilla.Rows.Clear()

        Dim o As New PlanillaOrdenTrabajo
        o.ShowDialog()
        ' dtExtractoCuenta is read after ShowDialog returns, so it holds whatever the dialog left
        ' when it closed.
        Planilla = o.dtExtractoCuenta

        For fila = 0 To Planilla.Rows.Count - 1
            lin = dtDetalle.Rows.Count + 1
            newRow1 = dtDetalle.NewRow()
            newRow1("Lin") = lin
            dtDetalle.Rows.Add(newRow1)
            NumComprobante.Rows.Clear()
            ' The check uses the bank code from TextBox1.Tag, not the visible bank number, so the
            ' bank must have been picked or validated before importing.
            NumComprobante = ImportarExtractoCuenta.DsVerifica(Val(TextBox1.Tag), TextBox2.Text, Planilla.Rows(fila)("comprobante"))
            If (NumComprobante.Rows.Count = 0) Then
                dtDetalle.Rows(lin - 1)("Codoperacion") = Planilla.Rows(fila)("Codoperacion")
                dtDetalle.Rows(lin - 1)("comprobante") = Planilla.Rows(fila)("comprobante")
                dtDetalle.Rows(lin - 1)("Fecha_mov") = Planilla.Rows(fila)("Fecha_mov")
                dtDetalle.Rows(lin - 1)("tipo_mov") = Planilla.Rows(fila)("tipo_mov")
                dtDetalle.Rows(lin - 1)("importeC") = Planilla.Rows(fila)("importeC")
                dtDetalle.Rows(lin - 1)("importeD") = Planilla.Rows(fila)("importeD")
                Verificacion = Verificacion + 1
            Else
                dtDetalle.Rows(lin - 1).Delete()
            End If
        Next


        ' When every incoming voucher was already registered, the grid is left as it was and only
        ' a message is shown.
        If Verificacion > 0 Then
            MakeStyleDetalle()
            If dtDetalle.Rows.Count Then
                dgdetalle.DataSource = dtDetalle
                ' Moving the current cell to the last row leaves the newest imported movement in
                ' view.
                Dim dgCell As DataGridCell = New DataGridCell(dtDetalle.Rows.Count - 1, 0)
                dgdetalle.CurrentCell = dgCell
            Else
                dgdetalle.TableStyles.Clear()
                dgdetalle.DataSource = Nothing
            End If
        Else
            Mensajes("Los datos que desea importar ya han sido registrado !!!")
        End If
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
        BuscarXNumero()
    End Sub

    ''' <summary>
    ''' Starts a new import: edit mode, a cleared form, the link enabled, and a read-only operation
    ''' number proposed as the largest existing CODOPERACION in IMPORTARDATOS plus one. For example,
    ''' a maximum of 41 proposes 42.
    ''' </summary>
    Private Sub Nuevo()

        DeshabilitarBotones()
        Limpiar()
        LinkLabel1.Enabled = True
        DgDetalle2.Visible = False
        TextBox3.Text = funcion.Maximo("CODOPERACION", "IMPORTARDATOS") + 1
        TextBox3.ReadOnly = True
        TextBox1.Focus()

    End Sub
    ''' <summary>
    ''' Blocks modification when DsValidarparaEliminar returns any row for the current operation;
    ''' the message says such an import has been reconciled. Otherwise, after confirmation, it
    ''' enters edit mode and changes the save caption, which Grabar reads as the modify flag.
    ''' </summary>
    Private Sub Modificar()
        Dim Planilla As New System.Data.DataTable
        Planilla.Rows.Clear()
        Planilla = ImportarExtractoCuenta.DsValidarparaEliminar(Val(TextBox4.Text))
        If Planilla.Rows.Count >= 1 Then
            Mensaje("Esta Importacion no puede ser modificada por que ya fue Conciliado.", Me.WinPopup1)
        Else
            ' MsgBox style 36 is Yes/No buttons with a question icon, and a result of 6 means Yes.
            If MsgBox("Esta seguro de modificar los datos?", 36, "Importar Datos") = 6 Then
                DeshabilitarBotones()
                ' Verification stays available during modification, unlike in Nuevo, so that
                ' duplicates can be listed and removed before saving.
                cmdverificar.Enabled = True
                cmdGrabar.Text = "&Grabar Mod."
                If dtDetalle.Rows.Count > 0 Then
                    TextBox1.ReadOnly = True
                    TextBox3.ReadOnly = True
                Else
                    dgdetalle.TableStyles.Clear()
                    dgdetalle.DataSource = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enters edit mode after a confirmation, the same way Modificar does, but leaves the save
    ''' caption unchanged.
    ''' </summary>
    Private Sub VerificarDatosDuplicados()
        If MsgBox("Esta seguro que desea verificar los datos de la planilla?", 36, "ImportarDatos Extracto Cuenta") = 6 Then
            DeshabilitarBotones()
            If dtDetalle.Rows.Count > 0 Then
                TextBox1.ReadOnly = True
                TextBox3.ReadOnly = True
            Else
                dgdetalle.TableStyles.Clear()
                dgdetalle.DataSource = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' Checks bank, account, operation number and at least one movement, in that order, and focuses
    ''' the first missing field. The caption of cmdGrabar chooses between inserting a new import and
    ''' modifying the one whose code is in TextBox4. On a failed save it exits while still in edit
    ''' mode, so the user can retry or cancel.
    ''' </summary>
    Private Sub Grabar()
        If TextBox1.Text = "" Then
            Mensajes("Ingrese un banco")
            TextBox1.Focus()
        Else
            If TextBox2.Text = "" Then
                Mensajes("Ingrese un numero de cuenta")
                TextBox2.Focus()
            Else
                If TextBox3.Text = "" Then
                    Mensajes("Ingrese un nro de operacion")
                    TextBox3.Focus()
                Else


                    If dtDetalle.Rows.Count = 0 Then
                        Mensajes("Ingrese la planilla de Banco")
                    Else
                        If (cmdGrabar.Text = "&Grabar") Then
                            ' Insert sends the bank code from TextBox1.Tag, the account text, the
                            ' operation number, the date string from Fecha1 and every dtDetalle
                            ' row.
                            If (ImportarExtractoCuenta.Insertar(EmpCodigo, UsuCodigo, Val(TextBox1.Tag), TextBox2.Text, TextBox3.Text, Fecha1.FechaCadena, dtDetalle)) Then
                                Mensajes("Registro guardado correctamente")
                            Else
                                Mensajes("El registro no se ha guardado")

                                Exit Sub
                            End If
                        Else
                            If (ImportarExtractoCuenta.Modificar(Val(TextBox4.Text), TextBox2.Text, UsuCodigo, EmpCodigo, dtDetalle)) Then
                                Mensajes("Registro Modificado")
                            Else
                                Mensajes("Registro No se Modifico")

                                Exit Sub
                            End If
                        End If
                        HabilitarBotones()
                        cmdNuevo.Focus()
                        ' After a successful save the list is marked stale so that the next
                        ' navigation reloads the new or changed operation.
                        CargarDatos = True
                        If (cmdGrabar.Text = "&Grabar Mod.") Then
                            cmdGrabar.Text = "&Grabar"
                        Else
                            Limpiar()
                            actualizaDetalle = False
                            actualizaDetalle = True
                            ' After an insert the position first moves to the last record of the
                            ' list currently loaded.
                            Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
                        End If
                        Dim i As Long
                        ' Searches dtCodigo for the row whose codoperacion equals
                        ' Campo_clave_tablas. If nothing matches, the loop ends with i = Count +
                        ' 1, so Position is set to Count, and the binding manager clamps that to
                        ' the last row. Example: with 5 rows and no match, Position 5 becomes 4.
                        For i = 1 To dtCodigo.Rows.Count
                            If dtCodigo.Rows.Item(i - 1).Item("codoperacion") = Campo_clave_tablas Then
                                Exit For
                            End If
                        Next
                        Me.BindingContext(dtCodigo).Position = i - 1
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Leaves edit mode. When a modification is cancelled, the loaded record stays on screen and
    ''' only the row selection is reset. When a new record is cancelled, the form is cleared and the
    ''' list is reloaded, which is why CargarDatos is set before VerificarDatos.
    ''' </summary>
    Private Sub Cancelar()
        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        TextBox1.ReadOnly = False
        LinkLabel1.Enabled = False
        TextBox3.ReadOnly = False
        DgDetalle2.Visible = False
        If (cmdGrabar.Text = "&Grabar Mod.") Then
            cmdGrabar.Text = "&Grabar"
            linea = 0
            estadoDetalle = 0
            Try
                dgdetalle.UnSelect(dgdetalle.CurrentRowIndex)
            Catch ex As Exception
            End Try
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub

    ''' <summary>
    ''' Deletion uses the same reconciled check as Modificar. On success it clears the form and
    ''' forces the list to reload so the deleted operation no longer appears in navigation.
    ''' </summary>
    Private Sub Eliminar()
        Dim Planilla As New System.Data.DataTable
        Planilla.Rows.Clear()
        Planilla = ImportarExtractoCuenta.DsValidarparaEliminar(Val(TextBox4.Text))
        If Planilla.Rows.Count >= 1 Then
            Mensaje("Esta Importacion no puede ser eliminado por que ya fue Conciliado.", Me.WinPopup1)
        Else
            If (MsgBox("Esta seguro de eliminar los datos?", 36, "Extracto de Cuenta") = 6) Then
                If (ImportarExtractoCuenta.Eliminar(Val(TextBox4.Text), dtDetalle, UsuCodigo, EmpCodigo)) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensajes("Registro Eliminado")
                Else
                    Mensajes("Registro no eliminado")
                End If
            End If
            cmdNuevo.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Each navigation step first makes sure the list is loaded, then moves the shared position and
    ''' rebinds. The binding manager keeps Position between 0 and Count - 1, so Anterior on the
    ''' first record and Siguiente on the last leave it in place.
    ''' </summary>
    Private Sub Primero()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = 0
        AsignarDataBinds()
    End Sub
    Private Sub Anterior()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position -= 1
        AsignarDataBinds()
    End Sub
    Private Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position += 1
        AsignarDataBinds()
    End Sub
    Private Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(dtCodigo).Position = Me.BindingContext(dtCodigo).Count - 1
        AsignarDataBinds()
    End Sub
    ''' <summary>
    ''' Removes every binding these controls hold. AsignarDataBinds calls it both before and after
    ''' binding.
    ''' </summary>
    Private Sub LimpiarDatabinds()
        Me.DataBindings.Clear()
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        Fecha1.DataBindings.Clear()
        Label2.DataBindings.Clear()
        Label13.DataBindings.Clear()
    End Sub
    ''' <summary>
    ''' The TextBox4 binding must come first, because its Text, the CODOPERACION at the current
    ''' dtCodigo position, is what the header and detail queries read. The header fields are bound
    ''' to fill them and then unbound again, so the controls keep those values as plain text and can
    ''' be edited without writing into dtDescripcion.
    ''' </summary>
    Private Sub AsignarDataBinds()
        LimpiarDatabinds()
        TextBox4.DataBindings.Add(New Binding("text", dtCodigo, "CODOPERACION"))
        dtDescripcion.Rows.Clear()
        ' Val turns an empty or non-numeric TextBox4 into 0 for the query.
        dtDescripcion = ImportarExtractoCuenta.DsRecorrerDescripcion(Val(TextBox4.Text)).Copy() 'Codoperacion
        TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODBANCO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMBANCO"))
        Label13.DataBindings.Add(New Binding("Text", dtDescripcion, "DESBANCO"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEROCUENTA"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMOPERACION"))
        Label2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCRIPCION"))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHA"))
        LimpiarDatabinds()
        CargarDetalle()
        ' The count of stored detail rows for this operation is shown in Label5.
        Dim Cantidadregistros As String = funcion.CONTADOR("CODOPERACION", "IMPORTARDATOSDETALLE", " CODOPERACION = " & Val(TextBox4.Text) & " ")
        Label5.Text = "CANTIDAD DE REGISTROS IMPORTADOS " + Cantidadregistros



    End Sub
    ''' <summary>
    ''' Same as AsignarDataBinds, except that TextBox4 is not rebound to dtCodigo. It keeps the code
    ''' that BuscarXNumero put there, so a search result can be shown even when it is not at the
    ''' current list position.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar()
        LimpiarDatabinds()

        dtDescripcion.Rows.Clear()
        dtDescripcion = ImportarExtractoCuenta.DsRecorrerDescripcion(Val(TextBox4.Text)).Copy() 'Codoperacion
        TextBox1.DataBindings.Add(New Binding("Tag", dtDescripcion, "CODBANCO"))
        TextBox1.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMBANCO"))
        Label13.DataBindings.Add(New Binding("Text", dtDescripcion, "DESBANCO"))
        TextBox2.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMEROCUENTA"))
        TextBox3.DataBindings.Add(New Binding("Text", dtDescripcion, "NUMOPERACION"))
        Label2.DataBindings.Add(New Binding("Text", dtDescripcion, "DESCRIPCION"))
        Fecha1.DataBindings.Add(New Binding("Text", dtDescripcion, "FECHA"))
        LimpiarDatabinds()
        CargarDetalle()
        Dim Cantidadregistros As String = funcion.CONTADOR("CODOPERACION", "IMPORTARDATOSDETALLE", "CODOPERACION = " & Val(TextBox4.Text) & "")
        Label5.Text = "CANTIDAD DE REGISTROS IMPORTADOS " + Cantidadregistros
    End Sub
    ''' <summary>
    ''' Drops any key missing from StringCadena. Enter (13) moves to the account field, and '*' (42)
    ''' opens the bank lookup only while the field is editable. A lookup result other than 0 fills
    ''' the code tag, the bank number and the description. The '*' itself is swallowed in both
    ''' cases.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then TextBox2.Focus()
            If Keyascii = 42 And TextBox1.ReadOnly = False Then
                Buscar_Tabla("BANCO", "DESBANCO", "CAST(CODBANCO AS VARCHAR(5))", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label13.Text = Campo_descripcion_tablas
                End If
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the bank field. '*' opens an account lookup restricted to the bank code in
    ''' TextBox1.Tag, so the bank should be chosen first, and Enter moves on to the date.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then Fecha1.Focus()
            If Keyascii = 42 And TextBox2.ReadOnly = False Then
                Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.CODBANCO", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If CDbl(Campo_clave_tablas) <> 0 Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                Keyascii = 0
            End If
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter enables and focuses the import link, which is the usual way the link gets enabled
    ''' while typing. '*' shows the date control's own message.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        If Keyascii = 13 Then
            LinkLabel1.Enabled = True
            LinkLabel1.Focus()
        End If

        If Keyascii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Up and Down arrows cycle the focus through bank, account and date. Marking the key handled
    ''' stops the control from also acting on it.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                Fecha1.Focus()
                e.Handled = True
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' The shared validation checks the typed bank number against BANCO for the company and fills
    ''' Label13. The message it returns is shown.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox1, Label13, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))
    End Sub

    ''' <summary>
    ''' The account tag is always set from the lookup, even for empty text. For non-empty text, a
    ''' missing description means the account does not exist. Otherwise the account's own CODBANCO
    ''' is compared with the bank chosen in TextBox1.Tag, and Val makes both sides numeric, so "07"
    ''' and "7" count as equal.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Dim str As String

        TextBox2.Tag = sentFuncion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, EmpCodigo)
        If (RTrim(Me.TextBox2.Text) <> "") Then

            Label2.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, EmpCodigo)

            If (Label2.Text = "") Then
                Mensaje("Codigo No Existe!!!")

                Exit Sub
            End If

            If RTrim(TextBox1.Text) <> "" Then
                str = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, EmpCodigo)

                If (Val(str) <> Val(TextBox1.Tag)) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")
                    TextBox2.Focus()

                End If
            End If
        Else
            Label2.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' An empty date disables the link and keeps focus on the date. Otherwise the code looks for an
    ''' earlier import of the same bank, account and date. If one is found, the link is disabled and
    ''' the date blanked, so the same statement cannot be imported twice from this path.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Dim existe As Long
        Dim NComprobante As String
        If (Fecha1.FechaCadena = "") Then
            Mensaje("Ingrese Fecha")
            LinkLabel1.Enabled = False
            Fecha1.Focus()


        Else
            ' Apostrophes in the account text are doubled because the value is placed inside a
            ' quoted SQL literal in the condition string.
            existe = funcion.Descripcion_Tabla("CODBANCO", "IMPORTARDATOS", " CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA = '" & Replace(TextBox2.Text, "'", "''") & "' AND FECHA", Fecha1.FechaCadena, EmpCodigo)
            If existe > 0 Then
                NComprobante = funcion.Descripcion_Tabla("NUMCUENTA", "IMPORTARDATOS", "CODBANCO", existe, EmpCodigo)
                If Len(NComprobante) > 0 Then
                    Mensaje("Ya se descargo el archivo correspondiente a esta fecha")
                    LinkLabel1.Enabled = False
                    Fecha1.Text = " "
                    TextBox1.Focus()
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Each Volcar and Borrar pair swaps between two images when the mouse enters the first or
    ''' leaves the second, giving a hover effect.
    ''' </summary>
    Private Sub Volcar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Volcar1.MouseMove
        Volcar1.Visible = False
        Volcar2.Visible = True
    End Sub

    Private Sub Volcar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Volcar2.MouseLeave
        Volcar1.Visible = True
        Volcar2.Visible = False
    End Sub

    Private Sub Borrar1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Borrar1.MouseMove
        Borrar1.Visible = False
        Borrar2.Visible = True
    End Sub

    Private Sub Borrar2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Borrar2.MouseLeave
        Borrar1.Visible = True
        Borrar2.Visible = False
    End Sub

    ''' <summary>
    ''' Row highlighting on click only works in modify mode, detected through the save caption. A
    ''' click outside any row gives a HitTest row of -1, and any error is shown in a message box.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgdetalle.MouseUp
        If (cmdGrabar.Text = "&Grabar Mod.") Then

            Try
                Dim dg As DataGrid = CType(sender, DataGrid)
                Dim hti As DataGrid.HitTestInfo = dg.HitTest(e.X, e.Y)
                dgdetalle.Select(hti.Row)
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' In modify mode, a click on a duplicate row reads its voucher number from column 2 (Lin,
    ''' Fecha, Nro Comprobante in the style order). It then selects the dtDetalle row with the same
    ''' trimmed voucher and stores its one-based index in linea for EliminarLinea. Without a match,
    ''' linea keeps its previous value.
    ''' </summary>
    Private Sub dgDetalle2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DgDetalle2.MouseUp
        If (cmdGrabar.Text = "&Grabar Mod.") Then

            Dim fila As String
            Try


                Dim dg As DataGrid = CType(sender, DataGrid)
                Dim hti As DataGrid.HitTestInfo = dg.HitTest(e.X, e.Y)
                fila = DgDetalle2(hti.Row, 2)
                DgDetalle2.Select(hti.Row)
                For i = 1 To dtDetalle.Rows.Count
                    If LTrim(fila.Trim) = LTrim(dtDetalle.Rows(i - 1)("Comprobante")).Trim Then
                        dgdetalle.Select(i - 1)

                        linea = i
                        Exit Sub
                    End If
                Next

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates a new dtDetalle with the eight columns the import, load and save code expect.
    ''' Calling it again replaces the table object, so any grid bound to the old object has to be
    ''' rebound.
    ''' </summary>
    Private Sub MakeTableServicioFennobex()
        Dim Detalle As DataColumn
        Dim Detalle1 As DataColumn
        Dim Detalle2 As DataColumn
        Dim Detalle3 As DataColumn
        Dim Detalle4 As DataColumn
        Dim Detalle5 As DataColumn
        Dim Detalle6 As DataColumn
        Dim Detalle7 As DataColumn

        dtDetalle = New DataTable("dtDetalle")
        Detalle = New DataColumn("Lin", GetType(Long))
        Detalle1 = New DataColumn("Codoperacion", GetType(String))
        Detalle2 = New DataColumn("NumOperacion", GetType(String))
        Detalle3 = New DataColumn("Fecha_mov", GetType(String))
        Detalle4 = New DataColumn("comprobante", GetType(String))
        Detalle5 = New DataColumn("tipo_mov", GetType(String))
        Detalle6 = New DataColumn("importeC", GetType(String))
        Detalle7 = New DataColumn("importeD", GetType(String))
        dtDetalle.Columns.Add(Detalle)
        dtDetalle.Columns.Add(Detalle1)
        dtDetalle.Columns.Add(Detalle2)
        dtDetalle.Columns.Add(Detalle3)
        dtDetalle.Columns.Add(Detalle4)
        dtDetalle.Columns.Add(Detalle5)
        dtDetalle.Columns.Add(Detalle6)
        dtDetalle.Columns.Add(Detalle7)

    End Sub

    ''' <summary>
    ''' Builds the single style for dgdetalle, with all columns read-only and sorting off. Lin is
    ''' given width 0 so it stays hidden while still present, and the NumOperacion and Codoperacion
    ''' columns get no grid column at all.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim aStyle As New DataGridTableStyle
        Dim aColumn As DataGridTextBoxColumn
        ' The style only applies while this equals the DataTable name given in
        ' MakeTableServicioFennobex.
        aStyle.MappingName = "dtDetalle"
        aStyle.AlternatingBackColor = Color.Wheat
        aStyle.AllowSorting = False
        aStyle.ReadOnly = True
        'Código
        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "Lin"
        aColumn.HeaderText = "Linea"
        aColumn.Width = 0
        aStyle.GridColumnStyles.Add(aColumn)
        'fecha
        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "Fecha_mov"
        aColumn.HeaderText = "Fecha"
        aColumn.Width = 120
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)
        'detalle
        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "comprobante"
        aColumn.HeaderText = "Nro Comprobante"
        aColumn.Width = 150
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)

        'detalle
        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "Tipo_mov"
        aColumn.HeaderText = "Tipo Movimiento"
        aColumn.Width = 130
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)


        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "importeC"
        aColumn.HeaderText = "Importe Credito"
        aColumn.Width = 140
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)


        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "importeD"
        aColumn.HeaderText = "Importe Debitos"
        aColumn.Width = 140
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)

        aStyle.SelectionBackColor = Color.LightCoral
        aStyle.PreferredRowHeight = 25

        aStyle.ReadOnly = True
        dgdetalle.ReadOnly = True

        ' Styles are cleared before the new one is added, because this runs on every resize and
        ' reload and the grid keeps only one style per mapping name.
        dgdetalle.TableStyles.Clear()
        dgdetalle.TableStyles.Add(aStyle)
    End Sub

    ''' <summary>
    ''' Deletes row linea - 1 after confirmation. When linea is 0, index -1 raises an exception,
    ''' which is caught and shown as "Seleccione una Linea!". Lin is then renumbered from 1. For
    ''' example, removing Lin 2 of rows 1,2,3 leaves 1,2. linea is reset to 0, so each deletion
    ''' needs a fresh pick.
    ''' </summary>
    Private Sub EliminarLinea()
        i = linea
        Dim f As Integer
        Dim d As DataSet
        If (linea >= 0) Then
            If (MsgBox("Desea eliminar esta fila del detalle?", 36, "Extracto Cuenta")) = MsgBoxResult.Yes Then
                d = New DataSet
                f = linea - 1
                linea = 0
                Try
                    dtDetalle.Rows(f).Delete()
                Catch ex As Exception
                    Mensajes("Seleccione una Linea!")
                End Try
                estadoDetalle = 0
                For f = 0 To dtDetalle.Rows.Count - 1
                    dtDetalle.Rows(f)("Lin") = f + 1
                Next
            Else
                dgdetalle.UnSelect(dgdetalle.CurrentRowIndex)
            End If
        End If

        ' The grid is restyled and rebound after the deletion, or emptied when no rows remain.
        MakeStyleDetalle()
        If (dtDetalle.Rows.Count) Then
            dgdetalle.DataSource = dtDetalle
            Dim dgCell As DataGridCell = New DataGridCell(dtDetalle.Rows.Count - 1, 0)
            dgdetalle.CurrentCell = dgCell
        Else
            dgdetalle.TableStyles.Clear()
            dgdetalle.DataSource = Nothing
        End If
    End Sub
#Region "Agegar Detalle Fennobex"
    ''' <summary>
    ''' Puts the first image of each hover pair on top. Focus goes to the account field in edit
    ''' mode, or to the New button otherwise.
    ''' </summary>
    Public Sub AgregarNuevoDetalle()
        Volcar1.BringToFront()
        Volcar2.SendToBack()
        Borrar1.BringToFront()
        Borrar2.SendToBack()
        If cmdGrabar.Enabled = True Then
            TextBox2.Focus()
        Else
            cmdNuevo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Creates the service-sheet object and asks it to build its data set, then rebinds dgdetalle
    ''' to dtDetalle and focuses the last row if there is one.
    ''' </summary>
    Public Sub AgregarDetalle()
        Dim monotributf As New PlanillaServicioFennobex()
        monotributf.MakeDataSetServicioFennobex()


        If dtDetalle.Rows.Count Then
            dgdetalle.DataSource = dtDetalle
            Dim dgCell As DataGridCell = New DataGridCell(dtDetalle.Rows.Count - 1, 0)
            dgdetalle.CurrentCell = dgCell
        Else
            dgdetalle.TableStyles.Clear()
            dgdetalle.DataSource = Nothing
        End If
        AgregarNuevoDetalle()
    End Sub

    ''' <summary>
    ''' Replaces dtDetalle with the stored rows of the operation in TextBox4. Rows are appended one
    ''' by one with Lin = current count + 1, giving 1..n in query order, and each field is copied by
    ''' name. The grid is then restyled and bound, or unbound when there are no rows.
    ''' </summary>
    Private Sub CargarDetalle()
        Dim Disponible As Integer
        Dim fila As Integer
        Dim newRow1 As DataRow
        Dim dtDatosDetalle As New DataTable
        Me.Refresh()
        dtDatosDetalle.Rows.Clear()
        dtDatosDetalle = ImportarExtractoCuenta.DsRecorrerFilas(Val(TextBox4.Text))
        Me.Refresh()
        'MUESTRO LAS FILAS EN EL DATAGRID
        dtDetalle.Rows.Clear()
        ' The table is recreated after its rows are cleared, so the grid has to be bound to the
        ' new object further down.
        MakeTableServicioFennobex()
        For fila = 0 To dtDatosDetalle.Rows.Count - 1

            Disponible = dtDetalle.Rows.Count + 1
            newRow1 = dtDetalle.NewRow()
            newRow1("Lin") = Disponible
            dtDetalle.Rows.Add(newRow1)
            dtDetalle.Rows(Disponible - 1)("CodOperacion") = dtDatosDetalle.Rows(fila)("CodOperacion")
            dtDetalle.Rows(Disponible - 1)("Fecha_mov") = dtDatosDetalle.Rows(fila)("Fecha_mov")
            dtDetalle.Rows(Disponible - 1)("comprobante") = dtDatosDetalle.Rows(fila)("comprobante")
            dtDetalle.Rows(Disponible - 1)("tipo_mov") = dtDatosDetalle.Rows(fila)("tipo_mov")
            dtDetalle.Rows(Disponible - 1)("importeC") = dtDatosDetalle.Rows(fila)("importeC")
            dtDetalle.Rows(Disponible - 1)("importeD") = dtDatosDetalle.Rows(fila)("importeD")
        Next

        MakeStyleDetalle()
        If dtDetalle.Rows.Count > 0 Then
            dgdetalle.DataSource = dtDetalle
            Dim dgCell As DataGridCell = New DataGridCell(dtDetalle.Rows.Count - 1, 0)
            dgdetalle.CurrentCell = dgCell
        Else
            dgdetalle.TableStyles.Clear()
            dgdetalle.DataSource = Nothing
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Builds dtDuplicado with the same columns as dtDetalle, so duplicate rows map field for
    ''' field.
    ''' </summary>
    Private Sub MakeTableDuplicados()
        Dim Detalle As DataColumn
        Dim Detalle1 As DataColumn
        Dim Detalle2 As DataColumn
        Dim Detalle3 As DataColumn
        Dim Detalle4 As DataColumn
        Dim Detalle5 As DataColumn
        Dim Detalle6 As DataColumn
        Dim Detalle7 As DataColumn
        dtDuplicado = New DataTable("dtDuplicado")
        Detalle = New DataColumn("Lin", GetType(Long))
        Detalle1 = New DataColumn("Codoperacion", GetType(String))
        Detalle2 = New DataColumn("NumOperacion", GetType(String))
        Detalle3 = New DataColumn("Fecha_mov", GetType(String))
        Detalle4 = New DataColumn("comprobante", GetType(String))
        Detalle5 = New DataColumn("tipo_mov", GetType(String))
        Detalle6 = New DataColumn("importeC", GetType(String))
        Detalle7 = New DataColumn("importeD", GetType(String))
        dtDuplicado.Columns.Add(Detalle)
        dtDuplicado.Columns.Add(Detalle1)
        dtDuplicado.Columns.Add(Detalle2)
        dtDuplicado.Columns.Add(Detalle3)
        dtDuplicado.Columns.Add(Detalle4)
        dtDuplicado.Columns.Add(Detalle5)
        dtDuplicado.Columns.Add(Detalle6)
        dtDuplicado.Columns.Add(Detalle7)
    End Sub

    ''' <summary>
    ''' Builds the service data set and then sets up DgDetalle2 depending on whether dtDuplicado has
    ''' rows, ending with the same focus handling as AgregarNuevoDetalle.
    ''' </summary>
    Public Sub AgregarDetalleDuplicado()
        Dim monotributf As New PlanillaServicioFennobex()
        monotributf.MakeDataSetServicioFennobex()


        If dtDuplicado.Rows.Count Then
            DgDetalle2.DataSource = dtDetalle
            Dim dgCell As DataGridCell = New DataGridCell(dtDetalle.Rows.Count - 1, 0)
            DgDetalle2.CurrentCell = dgCell
        Else
            DgDetalle2.TableStyles.Clear()
            DgDetalle2.DataSource = Nothing
        End If
        AgregarNuevoDetalle()
    End Sub

    ''' <summary>
    ''' Style for DgDetalle2, narrower than the main grid. Column 2 of this grid must stay the
    ''' voucher number, because dgDetalle2_MouseUp reads that column to find the matching dtDetalle
    ''' row.
    ''' </summary>
    Private Sub MakeStyleDuplicado()
        Dim aStyle As New DataGridTableStyle
        Dim aColumn As DataGridTextBoxColumn
        aStyle.MappingName = "dtDuplicado"
        aStyle.AlternatingBackColor = Color.Wheat
        aStyle.AllowSorting = False
        aStyle.ReadOnly = True
        'Código
        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "LIN"
        aColumn.HeaderText = "Linea"
        aColumn.Width = 0
        aStyle.GridColumnStyles.Add(aColumn)
        'fecha
        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "Fecha_mov"
        aColumn.HeaderText = "Fecha"
        aColumn.Width = 80
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)
        'detalle
        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "comprobante"
        aColumn.HeaderText = "Nro Comprobante"
        aColumn.Width = 100
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)

        'detalle
        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "Tipo_mov"
        aColumn.HeaderText = "Tipo Movimiento"
        aColumn.Width = 125
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)


        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "importeC"
        aColumn.HeaderText = "Importe Credito"
        aColumn.Width = 100
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)


        aColumn = New DataGridTextBoxColumn
        aColumn.MappingName = "importeD"
        aColumn.HeaderText = "Importe Debitos"
        aColumn.Width = 100
        aColumn.ReadOnly = True
        aStyle.GridColumnStyles.Add(aColumn)

        aStyle.SelectionBackColor = Color.LightCoral
        aStyle.PreferredRowHeight = 25

        aStyle.ReadOnly = True
        DgDetalle2.ReadOnly = True

        DgDetalle2.TableStyles.Clear()
        DgDetalle2.TableStyles.Add(aStyle)


    End Sub
    ''' <summary>
    ''' Opens a lookup of imports joined with their bank and account, filtered by company, showing
    ''' account and date as extra columns. A key other than 0 is loaded through
    ''' AsignarDataBindsBuscar. CargarDatos is then set so that the next navigation reloads the list
    ''' and returns to the bound position.
    ''' </summary>
    Private Sub BuscarXNumero()
        Buscar_Tabla("IMPORTARDATOS ID INNER JOIN BANCO B ON B.CODBANCO = ID.CODBANCO INNER JOIN CUENTABANCARIA C ON C.NUMCUENTA = ID.NUMCUENTA INNER JOIN IMPORTARDATOS I ON I.CODOPERACION = ID.CODOPERACION ", "B.DESBANCO", "CAST(ID.CODOPERACION AS VARCHAR(18))", "ID.NUMOPERACION ", "Buscar Datos Importados", "ID.CODEMPRESA = ", "", "", "C.NUMCUENTA", "NºCuenta", "CONVERT(VARCHAR(20),I.FECHA,103)", "FECHA", "", "", "", "", "")

        If CDbl(Campo_clave_tablas) <> 0 Then
            TextBox4.Tag = Campo_clave_tablas
            TextBox4.Text = Campo_clave_tablas
            AsignarDataBindsBuscar()
            CargarDatos = True
        End If


    End Sub
    Private Sub Volcar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Volcar2.Click

    End Sub

    ''' <summary>
    ''' Deletes the row chosen through the duplicates grid.
    ''' </summary>
    Private Sub Borrar2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Borrar2.Click
        EliminarLinea()
    End Sub

    ''' <summary>
    ''' Shows a self-hiding popup with the text. The string "0" is treated as "nothing to show" and
    ''' produces no popup.
    ''' </summary>
    Private Sub Mensajes(ByVal mensaje_desplegar As String)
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
    ''' Loads the rows reported as duplicates for the operation in TextBox4 into dtDuplicado,
    ''' renumbering Lin from 1. The query's comprobantenro is copied into comprobante. The grid is
    ''' made visible even when it is empty.
    ''' </summary>
    Private Sub cmdverificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdverificar.Click
        Dim lin As Integer
        Dim fila As Integer
        Dim newRow1 As DataRow
        Dim Planilla As New System.Data.DataTable

        dtDuplicado.Rows.Clear()
        Planilla = ImportarExtractoCuenta.DsRecorrerDetalleDuplicados(Val(TextBox4.Text))
        For fila = 0 To Planilla.Rows.Count - 1
            lin = dtDuplicado.Rows.Count + 1
            newRow1 = dtDuplicado.NewRow()
            newRow1("Lin") = lin
            dtDuplicado.Rows.Add(newRow1)
            dtDuplicado.Rows(lin - 1)("Codoperacion") = Planilla.Rows(fila)("Codoperacion")
            ' The duplicates query names the voucher column comprobantenro, unlike the detail
            ' queries, which use comprobante.
            dtDuplicado.Rows(lin - 1)("comprobante") = Planilla.Rows(fila)("comprobantenro")
            dtDuplicado.Rows(lin - 1)("Fecha_mov") = Planilla.Rows(fila)("Fecha_mov")
            dtDuplicado.Rows(lin - 1)("tipo_mov") = Planilla.Rows(fila)("tipo_mov")
            dtDuplicado.Rows(lin - 1)("importeC") = Planilla.Rows(fila)("importeC")
            dtDuplicado.Rows(lin - 1)("importeD") = Planilla.Rows(fila)("importeD")

        Next

        MakeStyleDuplicado()
        If dtDuplicado.Rows.Count Then
            DgDetalle2.DataSource = dtDuplicado
            Dim dgCell As DataGridCell = New DataGridCell(dtDuplicado.Rows.Count - 1, 0)
            DgDetalle2.CurrentCell = dgCell
        Else
            DgDetalle2.TableStyles.Clear()
            DgDetalle2.DataSource = Nothing
        End If
        DgDetalle2.Visible = True

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
