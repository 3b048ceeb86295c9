Imports System.Xml
Imports System.IO
Imports System.ComponentModel

Partial Public Class CreditosEgresos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data-access object for this form; VerificarDatos takes the list of egress credits for the
    ''' company from DsRecorrerCodigoGeneraEgreso.
    ''' </summary>
    Dim sentCreditos As New SentCreditos.SentCreditos
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Reload flag. While True, the next VerificarDatos call queries the database again and rebinds
    ''' the form. It then sets the flag to False, so later calls reuse the dataset already loaded.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    Dim ds As New System.Data.DataSet
    ''' <summary>
    ''' Names of the two gradient colours as ColorChanged last captured them. Creditos_Closing
    ''' writes these strings back to ElriVo.xml under CreditosColor1 and CreditosColor2.
    ''' </summary>
    Dim color1, color2 As String
    ''' <summary>
    ''' texto builds both tables new each time it runs. Nuevo calls dtCheque.Rows.Clear, so texto
    ''' must run before any Nuevo call.
    ''' </summary>
    Dim dtCheque, dtBilletes As System.Data.DataTable
    ''' <summary>
    ''' The caller fills these before the form is used. Limpiar copies them into lblNumeroCaja and
    ''' lblDescobrador on every clear, and Nuevo then reads lblNumeroCaja to find the cashier.
    ''' </summary>
    Public numeroCaja, descCobrador As String

    Friend WithEvents lblDescobrador As System.Windows.Forms.Label
    Friend WithEvents lblNumeroCaja As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdSiguiente As System.Windows.Forms.Button
    Friend WithEvents cmdAnterior As System.Windows.Forms.Button
    Friend WithEvents cmdUltimo As System.Windows.Forms.Button
    Friend WithEvents cmdEliminar As System.Windows.Forms.Button
    Friend WithEvents cmdPrimero As System.Windows.Forms.Button
    Friend WithEvents cmdModificar As System.Windows.Forms.Button
    Friend WithEvents cmdNuevo As System.Windows.Forms.Button
    Friend WithEvents cmdBuscar As System.Windows.Forms.Button
    Friend WithEvents cmdGrabar As System.Windows.Forms.Button
    Friend WithEvents BottomRightColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents TopLeftColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents WinPopup1 As WinPopup.WinPopup
    Friend WithEvents Tool As System.Windows.Forms.ToolTip
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdReporte As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TxtMoneda2 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda3 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda4 As TxtMoneda.TxtMoneda
    Friend WithEvents TxtMoneda5 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda1 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TxtMoneda6 As TxtMoneda.TxtMoneda
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

#Region "Paltala"
    ''' <summary>
    ''' Repaints first so the new gradient shows at once. It then stores each colour's Name, which
    ''' is the string the closing handler saves and Configuraciones later passes to Color.FromName.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString()
        color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient across the client area, from
    ''' TopLeftColor to BottomRightColor. Any drawing exception is swallowed, so a failed paint
    ''' leaves the background unpainted. The Finally block disposes the brush whether or not
    ''' painting succeeded.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim bBrush As Drawing.Brush = Nothing

        Try
            bBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                                                       TopLeftColor.Color, _
                                                       BottomRightColor.Color, _
                                                       Drawing2D.LinearGradientMode.ForwardDiagonal)

            e.Graphics.FillRectangle(bBrush, Me.ClientRectangle)

        Catch
        Finally
            If bBrush IsNot Nothing Then
                bBrush.Dispose()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the cheque grid style for the new size, then repaints so the gradient stretches
    ''' over the whole resized client area.
    ''' </summary>
    Private Sub Creditos_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        MakeStyleCheque()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Loads ElriVo.xml from the folder of the running assembly and walks the add elements under
    ''' configuration/Usuario. Only the keys CreditosColor1 and CreditosColor2 change anything:
    ''' their value attribute becomes the colour of the matching picker. A missing file, a missing
    ''' Usuario element or an add node without key or value raises an exception to the caller.
    ''' </summary>
    Public Sub Configuraciones()

        Dim MyAssemblyPath As System.Reflection.Assembly
        Dim miRuta, entrada As String

        MyAssemblyPath = System.Reflection.Assembly.GetExecutingAssembly
        entrada = MyAssemblyPath.Location
        miRuta = entrada
        miRuta = System.IO.Path.GetDirectoryName(entrada)

        Dim xDoc As New FileInfo(miRuta & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument()
        ' With no resolver, Load does not fetch external DTDs or entities that the file
        ' references.
        xmlDoc.XmlResolver = Nothing

        xmlDoc.Load(xDoc.FullName)

        ' Recorrer el documento XML
        For Each nodo As XmlNode In xmlDoc("configuration")("Usuario")
            ' Si el nombre es igual a "add"
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "Creditos" Then

                End If

                If nodo.Attributes.GetNamedItem("key").Value = "CreditosColor1" Then
                    TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "CreditosColor2" Then
                    BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The order matters. texto creates dtCheque and dtBilletes and sets the captions,
    ''' HabilitarBotones puts the form in browse mode, and only then does VerificarDatos load and
    ''' bind the records.
    ''' </summary>
    Private Sub Creditos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        texto()
        HabilitarBotones()
        VerificarDatos()
    End Sub

    ''' <summary>
    ''' Re-reads the same ElriVo.xml and overwrites the value attribute of the CreditosColor1 and
    ''' CreditosColor2 entries with color1 and color2, then saves the file. Keys that are absent
    ''' from the file are not added. An exception here escapes the Closing handler.
    ''' </summary>
    Private Sub Creditos_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim MyAssemblyPath As System.Reflection.Assembly
        Dim miRuta, entrada As String

        MyAssemblyPath = System.Reflection.Assembly.GetExecutingAssembly
        entrada = MyAssemblyPath.Location
        miRuta = entrada
        miRuta = System.IO.Path.GetDirectoryName(entrada)

        Dim xDoc As New FileInfo(miRuta & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument()
        xmlDoc.XmlResolver = Nothing

        xmlDoc.Load(xDoc.FullName)

        ' Recorrer el documento XML
        For Each nodo As XmlNode In xmlDoc("configuration")("Usuario")
            ' Si el nombre es igual a "add"
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "Creditos" Then
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "CreditosColor1" Then
                    nodo.Attributes.GetNamedItem("value").Value = color1
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "CreditosColor2" Then
                    nodo.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        xmlDoc.Save(xDoc.FullName)
    End Sub

#End Region

#Region "Controles"

    ''' <summary>
    ''' Closes the form when Escape (ASCII 27) is typed in any control that AsignarEventos wired to
    ''' this handler.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar) 'Convierto el valor ingresado en su valor ascii.
        If KeyAscii = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Styles the direct children of elControl and hooks Escape-to-close on each of them. It does
    ''' not recurse, so controls inside a GroupBox need their own call. Each font size is the global
    ''' TAMANO value plus 0.25 point. Each colour is split into red, green and blue by the Funcion
    ''' helpers from the matching CONCOLOR setting.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim sentFuncion As New Funcion.Funcion
        Dim tam1, tam2, tam3, tam4 As Single
        tam1 = TAMANO1 + 0.25
        tam2 = TAMANO2 + 0.25
        tam3 = TAMANO3 + 0.25
        tam4 = TAMANO4 + 0.25
        For Each ctr As Control In elControl.Controls
            AddHandler ctr.KeyPress, AddressOf Salir
            ' Matching is done on the runtime type's short name. A subclass with any other name
            ' falls through every branch and keeps its designer font and colour.
            If ctr.GetType.Name = "TextBox" Or ctr.GetType.Name = "RadioButton" Or ctr.GetType.Name = "TxtConta" Or ctr.GetType.Name = "ComboBox" Or ctr.GetType.Name = "TxtMoneda" Or ctr.GetType.Name = "DataGrid" Then
                ctr.Font = New System.Drawing.Font("Microsoft Sans Serif", tam1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0)
                ctr.ForeColor = Color.FromArgb(sentFuncion.ColorRed(CONCOLOR1), sentFuncion.ColorGreen(CONCOLOR1), sentFuncion.ColorBlue(CONCOLOR1))
            End If
            If ctr.GetType.Name = "Label" Or ctr.GetType.Name = "GroupBox" Then
                ctr.Font = New System.Drawing.Font("Microsoft Sans Serif", tam2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0)
                ctr.ForeColor = Color.FromArgb(sentFuncion.ColorRed(CONCOLOR2), sentFuncion.ColorGreen(CONCOLOR2), sentFuncion.ColorBlue(CONCOLOR2))
            End If
            If ctr.GetType.Name = "CheckBox" Then
                ctr.Font = New System.Drawing.Font("Microsoft Sans Serif", tam1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0)
                ctr.ForeColor = Color.FromArgb(sentFuncion.ColorRed(CONCOLOR4), sentFuncion.ColorGreen(CONCOLOR4), sentFuncion.ColorBlue(CONCOLOR4))
            End If
            If ctr.GetType.Name = "Button" Then
                ctr.Font = New System.Drawing.Font("Microsoft Sans Serif", tam3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 0)
                ctr.ForeColor = Color.FromArgb(sentFuncion.ColorRed(CONCOLOR3), sentFuncion.ColorGreen(CONCOLOR3), sentFuncion.ColorBlue(CONCOLOR3))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Browse mode: record navigation, search and edit commands are on, while Grabar and Cancelar
    ''' are off. DeshabilitarBotones is the exact inverse.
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
    ''' Edit mode: only Grabar and Cancelar stay usable, so the user cannot move off a record that
    ''' is half entered.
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
    ''' Queries only when CargarDatos is True. The old dataset is cleared and then replaced by the
    ''' one the data layer returns, and AsignarDataBinds shows it on the form.
    ''' </summary>
    Public Sub VerificarDatos()
        If CargarDatos = True Then
            ds.Clear()
            ds = sentCreditos.DsRecorrerCodigoGeneraEgreso(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If

    End Sub

    ''' <summary>
    ''' Blanks every entry field and description label and restores the cashier labels from the
    ''' public fields. The date is set to today in short-date form. TxtMoneda2 and TxtMoneda3 are
    ''' blanked first and then set to "0", so a new record starts with zero amounts rather than
    ''' empty ones.
    ''' </summary>
    Public Sub Limpiar()
        TextBox9.Text = ""
        TextBox6.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox10.Text = ""
        TextBox12.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda5.Text = ""
        TxtMoneda6.Text = ""

        Label7.Text = ""
        Label12.Text = ""
        Label13.Text = ""
        Label14.Text = ""

        TextBox13.Text = ""
        TextBox14.Text = ""
        TextBox15.Text = ""
        TextBox16.Text = ""
        TextBox17.Text = ""
        TextBox18.Text = ""
        TxtMoneda1.Text = ""
        lblDescobrador.Text = descCobrador
        lblNumeroCaja.Text = numeroCaja
        Label24.Text = ""
        TextBox4.Text = Today.ToShortDateString

        LinkLabel1.Enabled = True

        TxtMoneda3.Text = "0"
        TxtMoneda2.Text = "0"

    End Sub

    ''' <summary>
    ''' Runs once at load. It creates fresh cheque and banknote tables, sets captions (an asterisk
    ''' marks a required field) and sets the tooltips. It also hides the cheque and report controls
    ''' and three key text boxes.
    ''' </summary>
    Public Sub texto()
        dtCheque = New DataTable("CHEQUES")
        dtBilletes = New DataTable("BILLETES")

        Label15.Text = "Banco*"
        Label1.Text = "Nº de Cuenta*"
        Label2.Text = "Moneda"
        Label3.Text = "Tipo Crédito*"

        Label4.Text = "Nº de Depósito"
        Label5.Text = "Fecha"
        Label8.Text = "Importe Cheque"
        Label9.Text = "Efectivo"
        Label10.Text = "Cotización"
        Label16.Text = "Observación"

        Label17.Text = "Fecha de Venta"

        Label18.Text = "Banco*"
        Label19.Text = "Cheque Nº*"
        Label20.Text = "Vencimiento"
        Label21.Text = "Importe"
        Label22.Text = "Librador"
        LinkLabel1.Text = "Desglose de Billetes"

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

        ' These boxes stay hidden but still carry data that Modificar reads: TextBox1 holds the
        ' credit code, and any text in TextBox11 marks the movement as reconciled.
        TextBox1.Visible = False
        TextBox8.Visible = False
        TextBox11.Visible = False

        GroupBox2.Visible = False
        GroupBox3.Visible = False
        TxtMoneda6.Visible = False
        cmdReporte.Visible = False

    End Sub

#End Region

#Region "Procedimientos para los botones del Jtoolbar."

    ''' <summary>
    ''' The button handlers only delegate, so Nuevo, Modificar and the others can also be called
    ''' from code.
    ''' </summary>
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
    ''' Switches to edit mode with a cleared form and unlocks the entry fields. If TextBox7 is
    ''' read-only, the cash-box number comes from lblNumeroCaja, its Tag gets the cashier code taken
    ''' from the caja table, and Label24 shows the cashier's name. Otherwise TextBox7 is left blank
    ''' and the logged-in user fills TextBox18. Any exception is only shown in a message box, and
    ''' the form stays in edit mode.
    ''' </summary>
    Public Sub Nuevo()
        Try
            DeshabilitarBotones()
            Limpiar()
            TextBox3.ReadOnly = False
            TextBox5.ReadOnly = False
            TextBox6.ReadOnly = False
            TextBox9.ReadOnly = False
            If TextBox7.ReadOnly Then
                ' Looks up the codcobrador of the caja row whose numerocaja matches the label.
                TextBox7.Tag = sentFuncion.Validar_Tabla("codcobrador", "caja", "numerocaja", lblNumeroCaja.Text, EmpCodigo)
                TextBox7.Text = lblNumeroCaja.Text
                Label24.Text = sentFuncion.Descripcion_Tabla("descobrador", "cobrador", "codcobrador", TextBox7.Tag, EmpCodigo)
            Else
                TextBox7.Text = ""
                TextBox18.Text = UsuDescripcion
                TextBox18.Tag = UsuCodigo
            End If

            TextBox14.ReadOnly = True
            TextBox16.ReadOnly = True
            TextBox17.ReadOnly = True
            TxtMoneda1.ReadOnly = True
            TextBox9.Focus()
            ' Old cheque rows are dropped before the grid and tables are rebuilt for the new
            ' entry.
            dtCheque.Rows.Clear()
            MostrarDataGrid()
            MakeTableCheque()
            MakeTableBilletes()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Users whose UsuNivel is not 1 may edit only deposits whose cashier (from TextBox7.Tag) is
    ''' linked to their own user code. The lookup runs outside the Try, so an exception there is not
    ''' turned into a message box. Example: UsuNivel 2 with UsuCodigo 5 on a deposit whose cashier
    ''' maps to user 8 shows the log-in message and stops.
    ''' </summary>
    Public Sub Modificar()
        Dim codUsuario As Long
        codUsuario = sentFuncion.Validar_Tabla("USUARIO", "COBRADOR", "CODCOBRADOR", TextBox7.Tag, EmpCodigo)
        If UsuNivel <> 1 Then
            If UsuCodigo <> codUsuario Then
                MsgBox("Loguearse con el cajero " & Label24.Text & " para poder modificar este deposito")
                Exit Sub
            End If
        End If

        Try
            ' The checks run in order and the first match stops the edit. They are: reconciled,
            ' then already posted to accounting, then (for users other than level 1) part of a
            ' received collection. Validar_Tabla's result is used as a condition, so any non-zero
            ' value counts as found.
            If TextBox11.Text.Trim.Length > 0 Then
                Mensaje("Movimiento ya fue Conciliado", WinPopup1)
                Exit Sub
            End If

            If sentFuncion.Validar_Tabla("CODCREDITO", "MOVIASIENTOMOVI", "CODCREDITO", TextBox1.Text, EmpCodigo) Then
                Mensaje("Este Movimiento ya paso a Contabilidad!!", WinPopup1)
                Exit Sub
            End If
            If UsuNivel <> 1 Then
                If sentFuncion.Validar_Tabla("CODCREDITO", "DEPOSITORECIBIDO", "CODCREDITO", TextBox1.Text, EmpCodigo) Then
                    Mensaje("Este Movimiento es parte de una cobranza!!", WinPopup1)
                    Exit Sub
                End If
            End If
            ' Key fields and amounts are locked and only TextBox7 is opened. The save button's
            ' caption is then changed to mark the form as being in modify mode rather than insert
            ' mode.
            TextBox1.ReadOnly = True
            TextBox3.ReadOnly = True
            TextBox5.ReadOnly = True
            TextBox6.ReadOnly = True
            TextBox9.ReadOnly = True
            TextBox7.ReadOnly = False
            TextBox14.ReadOnly = True
            TextBox16.ReadOnly = True
            TextBox17.ReadOnly = True
            TxtMoneda2.ReadOnly = True
            TxtMoneda1.ReadOnly = True
            LinkLabel1.Enabled = True
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            TextBox9.Focus()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
        End Try
    End Sub

#End Region

End Class
