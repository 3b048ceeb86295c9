' A Windows Forms screen that lists the bank credits (deposits) of one bank account up to a cutoff
' date and lets the user tick the ones to reconcile and hand them to a conciliation call. Leaving
' the "Hasta Fecha" box runs ArmarCondicion, which builds a SQL filter from the bank, account and
' date boxes. AsignarDataBindsGrilla then fetches rows through sentCredito.DsConciliar, copies
' each one into detConci through makedataset using form fields as carriers, and binds detConci to
' the grid. A click on a grid row toggles its CONCILIAR flag and can set its conciliation date.
' Procesar sends the whole detConci table to sentCredito.Conciliar and reloads the grid.
Imports System.Xml, System.IO
Imports MetroFramework
Imports Funcion
Public Class ConciliacionCreditos
    Dim sentFuncion As New Funcion.Funcion
    Dim sentCredito As New SentCreditos.SentCreditos
    Dim color1 As String
    Dim color2 As String
    ''' <summary>
    ''' Raw rows returned by DsConciliar; the table object is replaced on every reload, so hold no
    ''' reference to it across loads.
    ''' </summary>
    Dim dtDetalle As New DataTable
    ''' <summary>
    ''' Shared index: makedataset, dgDetalle_MouseUp and cmdGrabar_Click all overwrite it, so it
    ''' carries no meaning between calls.
    ''' </summary>
    Dim i As Integer
    Dim cantidad As Integer
    ''' <summary>
    ''' SQL fragment written by ArmarCondicion and read only by AsignarDataBindsGrilla.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Table bound to the grid and passed to Conciliar; it is created by MakeTable when texto runs
    ''' at load, and the handlers here assume it exists.
    ''' </summary>
    Dim detConci As DataTable
    ''' <summary>
    ''' Boleta through FechaConcilia carry one row's values from AsignarDataBindsGrilla into
    ''' makedataset, so each must be set before makedataset is called.
    ''' </summary>
    Dim Boleta As String
    Dim FechaEmision As String
    Dim TipoCredito As String
    Dim ImporteEfe As String
    Dim ImporteChe As String
    Dim moneda As String
    Dim conciliar As Boolean = False
    Dim CodCredito As String
    Dim newRow1 As DataRow
    Dim FechaConcilia As String


    Public Sub Configuraciones()
        ' The XML file is looked up in the folder of the running assembly, not in the current
        ' directory.
        Dim ensambly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim ruta As String = ensambly.Location
        Dim rutacompleta As String = ruta
        rutacompleta = IO.Path.GetDirectoryName(ruta)
        Dim archivoConfig As New System.IO.FileInfo(rutacompleta & "\ElriVo.xml")
        Dim documentoXml As New System.Xml.XmlDocument
        documentoXml.Load(archivoConfig.FullName)
        Dim elem As XmlNode
        ' Entries are read from configuration/Usuario in ElriVo.xml next to the executable. If
        ' that file or section is missing, this throws.
        For Each elem In documentoXml("configuration")("Usuario")
            If elem.Name = "add" Then
                ' Only the key is checked here; any value under ConciliacionDepositos maximizes
                ' the form.
                If elem.Attributes.GetNamedItem("key").Value = "ConciliacionDepositos" Then
                    Me.WindowState = FormWindowState.Maximized
                End If
                ' Color names go through Color.FromName, so the values are expected to be named
                ' colors rather than numeric codes.
                If elem.Attributes.GetNamedItem("key").Value = "ConciliacionDepositosColor1" Then
                    TopLeftColor.Color = System.Drawing.Color.FromName(elem.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If elem.Attributes.GetNamedItem("key").Value = "ConciliacionDepositosColor2" Then
                    BottomRightColor.Color = System.Drawing.Color.FromName(elem.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Paints a diagonal gradient from TopLeftColor to BottomRightColor over the client area
    ''' instead of the plain background color.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim p As Brush = Nothing
        ' Errors while drawing are swallowed, such as the one LinearGradientBrush throws for an
        ' empty client rectangle when the form is minimized, so painting never brings the form
        ' down.
        Try
            p = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(p, Me.ClientRectangle)
        Catch
        Finally
            If Not p Is Nothing Then p.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Styles the direct children of elControl only; controls nested inside a GroupBox or panel are
    ''' not reached. Each child also gets Salir on KeyPress, so Escape closes the form from any of
    ''' them.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim objFuncion As New Funcion.Funcion
        ' Font sizes are the shared TAMANO values plus a quarter point; for example, a TAMANO1 of
        ' 8 gives 8.25.
        Dim tam1 As Single = TAMANO1 + 0.25
        Dim tam2 As Single = TAMANO2 + 0.25
        Dim tam3 As Single = TAMANO3 + 0.25
        Dim tam4 As Single = TAMANO4 + 0.25
        Dim Objeto As Control
        For Each Objeto In elControl.Controls
            AddHandler Objeto.KeyPress, AddressOf Salir
            ' Matching is on the runtime type's short name, so a subclass with another name is not
            ' styled.
            If Objeto.GetType.Name = "TextBox" Or Objeto.GetType.Name = "RadioButton" Or Objeto.GetType.Name = "TxtConta" Or Objeto.GetType.Name = "ComboBox" Or Objeto.GetType.Name = "TxtMoneda" Or Objeto.GetType.Name = "DataGrid" Then
                Objeto.Font = New System.Drawing.Font("Microsoft Sans Serif", tam1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ' The color constants are split into red, green and blue through the Funcion
                ' helpers and rebuilt with FromArgb.
                Objeto.ForeColor = System.Drawing.Color.FromArgb(objFuncion.ColorRed(CONCOLOR1), objFuncion.ColorGreen(CONCOLOR1), objFuncion.ColorBlue(CONCOLOR1))
            End If
            If Objeto.GetType.Name = "Label" Or Objeto.GetType.Name = "GroupBox" Then
                Objeto.Font = New System.Drawing.Font("Microsoft Sans Serif", tam2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                Objeto.ForeColor = System.Drawing.Color.FromArgb(objFuncion.ColorRed(CONCOLOR2), objFuncion.ColorGreen(CONCOLOR2), objFuncion.ColorBlue(CONCOLOR2))
            End If
            If Objeto.GetType.Name = "CheckBox" Then
                Objeto.Font = New System.Drawing.Font("Microsoft Sans Serif", tam1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                Objeto.ForeColor = System.Drawing.Color.FromArgb(objFuncion.ColorRed(CONCOLOR4), objFuncion.ColorGreen(CONCOLOR4), objFuncion.ColorBlue(CONCOLOR4))
            End If
            If Objeto.GetType.Name = "Button" Then
                Objeto.Font = New System.Drawing.Font("Microsoft Sans Serif", tam3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                Objeto.ForeColor = System.Drawing.Color.FromArgb(objFuncion.ColorRed(CONCOLOR3), objFuncion.ColorGreen(CONCOLOR3), objFuncion.ColorBlue(CONCOLOR3))
            End If
        Next
    End Sub
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Key code 27 is Escape.
        If KeyAscii = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Order matters: texto builds detConci through MakeTable, and Configuraciones runs last, after
    ''' the controls have been styled.
    ''' </summary>
    Private Sub _Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.AsignarEventos(Me)
        Me.Limpiar()
        Me.texto()
        Configuraciones()

    End Sub

    Private Sub _Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.Dispose(True)
    End Sub
    'Funcion para enviar los mensajes
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo Stock"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
    ''' <summary>
    ''' Calls MakeTable, so each call replaces detConci with a new, empty table.
    ''' </summary>
    Public Sub texto()
        MakeTable()
        Label1.Text = "Banco*"
        Label3.Text = "Nro Cuenta*"
        Label5.Text = "Hasta Fecha"
        Label6.Text = "Fecha Conciliación"
        cmdGrabar.Text = "&Procesar"
        cmdCancelar.Text = "&Cancelar"

    End Sub
    'Realiza una tabla, para los depositos a conciliar
    Private Sub MakeTable()
        Dim CodCredito As DataColumn
        Dim Boleta As DataColumn
        Dim Emision As DataColumn
        Dim TipoCredito As DataColumn
        Dim ImporteEfe As DataColumn
        Dim ImporteChe As DataColumn
        Dim colMoneda As DataColumn
        Dim colConciliar As DataColumn
        Dim FechaConcilia As DataColumn

        'Crea la Tabla
        detConci = New DataTable("detConci")
        detConci.Clear()
        Boleta = New DataColumn("NUMBOLETA", GetType(String))
        Emision = New DataColumn("EMISION", GetType(String))
        TipoCredito = New DataColumn("TIPOCREDITO", GetType(String))
        ImporteEfe = New DataColumn("IMPORTEEFECTIVO", GetType(String))
        ImporteChe = New DataColumn("IMPORTECHEQUE", GetType(String))
        colMoneda = New DataColumn("MONEDA", GetType(String))
        colConciliar = New DataColumn("CONCILIAR", GetType(Boolean))
        CodCredito = New DataColumn("CODCREDITO", GetType(String))
        FechaConcilia = New DataColumn("FECHACONCILIACION1", GetType(String))
        detConci.Columns.Add(Boleta)
        detConci.Columns.Add(Emision)
        detConci.Columns.Add(TipoCredito)
        detConci.Columns.Add(ImporteEfe)
        detConci.Columns.Add(ImporteChe)
        detConci.Columns.Add(colMoneda)
        detConci.Columns.Add(colConciliar)
        detConci.Columns.Add(CodCredito)
        detConci.Columns.Add(FechaConcilia)
    End Sub
    ''' <summary>
    ''' Resets the inputs and unbinds the grid but leaves detConci's rows alone; cmdCancelar_Click
    ''' clears those separately.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        ' TextBox3 is the cutoff date for the query and TextBox4 is the conciliation date sent to
        ' Conciliar; both start as today.
        TextBox3.Text = Today.ToShortDateString
        TextBox4.Text = Today.ToShortDateString
        Label2.Text = ""
        Label4.Text = ""
        dtDetalle.Rows.Clear()
        ' CheckBox5 and the two TxtMoneda boxes stay hidden; AsignarDataBindsGrilla only uses them
        ' to convert and format each row's values.
        CheckBox5.Visible = False
        TxtMoneda1.Visible = False
        TxtMoneda2.Visible = False
        dgDetalle.DataSource = Nothing
        TextBox1.Focus()
    End Sub
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable
        dtDetalle.Clear()

        Dim CodCredito As DataColumn = New DataColumn("CODCREDITO", GetType(Long))
        Dim TipoCredito As DataColumn = New DataColumn("TIPOCREDITO", GetType(String))
        Dim Boleta As DataColumn = New DataColumn("NUMDEPOSITO", GetType(String))

        Dim FechaEmision As DataColumn = New DataColumn("FECHA", GetType(String))
        Dim ImporteEfe As DataColumn = New DataColumn("IMPORTEEFECTIVO", GetType(String))
        Dim ImporteChe As DataColumn = New DataColumn("IMPORTECHEQUE", GetType(String))
        Dim moneda As DataColumn = New DataColumn("MONEDA", GetType(String))

        Dim descripcion As DataColumn = New DataColumn("DETALLE", GetType(String))
        Dim conciliado As Object = New DataColumn("CONCILIADO", GetType(Byte))
        dtDetalle.Columns.Add(CodCredito)
        dtDetalle.Columns.Add(TipoCredito)

        dtDetalle.Columns.Add(Boleta)
        dtDetalle.Columns.Add(FechaEmision)
        dtDetalle.Columns.Add(ImporteEfe)
        dtDetalle.Columns.Add(ImporteChe)
        dtDetalle.Columns.Add(moneda)

        dtDetalle.Columns.Add(descripcion)
        dtDetalle.Columns.Add(conciliado)
    End Sub
    ''' <summary>
    ''' CODCREDITO gets no column style, so it stays hidden in the grid but remains in detConci for
    ''' Conciliar.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim TextCol As DataGridTextBoxColumn
        Dim BoolCol As DataGridBoolColumn
        Dim TsDetalle As New DataGridTableStyle

        ' Must equal the TableName given in MakeTable ("detConci") for this style to apply.
        TsDetalle.MappingName = "detConci"
        TsDetalle.AlternatingBackColor = Color.LightGray

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "NUMBOLETA"
        TextCol.HeaderText = "Nro Depósito"
        TextCol.Width = 90
        TextCol.ReadOnly = False
        TsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "EMISION"
        TextCol.HeaderText = "Fecha"
        TextCol.Width = 75
        TextCol.ReadOnly = False
        TsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "TIPOCREDITO"
        TextCol.HeaderText = "Tipo de Crédito"
        TextCol.Width = 160
        TextCol.ReadOnly = True
        TsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "IMPORTEEFECTIVO"
        TextCol.HeaderText = "Importe Efectivo"
        TextCol.Width = 105
        TextCol.ReadOnly = False
        TsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "IMPORTECHEQUE"
        TextCol.HeaderText = "Importe Cheque"
        TextCol.Width = 105
        TextCol.ReadOnly = False
        TsDetalle.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "MONEDA"
        TextCol.HeaderText = "Moneda"
        TextCol.Width = 85
        TextCol.ReadOnly = False
        TsDetalle.GridColumnStyles.Add(TextCol)

        BoolCol = New DataGridBoolColumn
        BoolCol.MappingName = "CONCILIAR"
        BoolCol.HeaderText = "Conciliar"
        BoolCol.Width = 100
        BoolCol.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        BoolCol.ReadOnly = True
        TsDetalle.GridColumnStyles.Add(BoolCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "FECHACONCILIACION1"
        TextCol.HeaderText = "Fecha Conciliacion"
        TextCol.Width = 150
        TextCol.ReadOnly = False
        TsDetalle.GridColumnStyles.Add(TextCol)

        TsDetalle.SelectionBackColor = Color.SteelBlue
        TsDetalle.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 8, System.Drawing.FontStyle.Bold)

        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(TsDetalle)
        ' The grid as a whole is read-only whatever the per-column settings say, so CONCILIAR and
        ' the conciliation date change only through dgDetalle_MouseUp.
        dgDetalle.ReadOnly = True

        ' With sorting off, the row number from the hit test in dgDetalle_MouseUp stays equal to
        ' the row index in detConci.
        TsDetalle.AllowSorting = False
    End Sub
    ''' <summary>
    ''' Accepts letters, digits, a few symbols, backspace, Enter and space, and swallows any other
    ''' key. Enter moves on to the account box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim char_validos As Object
        char_validos = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) + Chr(13) & Chr(32)
        If InStr(char_validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
        End If
        ' An asterisk opens the bank lookup instead of being typed. A key of 0 means nothing was
        ' picked, and the box is cleared. Otherwise Tag keeps CODBANCO, the text shows NUMBANCO
        ' and Label2 shows the description.
        If KeyAscii = 42 Then
            KeyAscii = 0
            'BUSCADOR
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If CDbl(Campo_clave_tablas) = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label2.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label2.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True

    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim char_validos As Object
        char_validos = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) + Chr(13) & Chr(32)
        If InStr(char_validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If

        End If
        ' An asterisk opens the account lookup, filtered by the bank code in TextBox1.Tag; an
        ' empty Tag gives Val 0. A result of "0" means nothing was picked. Otherwise Tag keeps
        ' NUMCUENTA.
        If KeyAscii = 42 Then
            'BUSCADOR
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "NUMCUENTA", "NUMCUENTA", "Buscar Cuenta", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label4.Text = ""
            Else
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)

            End If
            'Fin Buscador
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Only digits, slash, backspace and Enter are accepted. Any other key is swallowed and also
    ''' replaces the whole box with today's date from funFecha.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim char_validos As Object
        char_validos = "/0123456789" & Chr(8) + Chr(13)
        If InStr(char_validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox3.Text = funFecha()
        End If
        ' KeyPress fires before the character is inserted, so a slash is appended when the text
        ' already holds 2 or 5 characters. For example, typing 1, 5 and then 0 gives "15", then
        ' "15/" followed by the inserted "0". Enter also triggers this at those lengths.
        If KeyAscii <> 8 And e.KeyChar <> "/" And (TextBox3.Text.Trim.Length = 2 Or TextBox3.Text.Trim.Length = 5) Then
            TextBox3.AppendText("/")
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Same rules as TextBox3_KeyPress, except that Enter moves focus to the Procesar button.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim char_validos As Object
        char_validos = "/0123456789" & Chr(8) + Chr(13)
        If InStr(char_validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdGrabar.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox4.Text = funFecha()
        End If
        If KeyAscii <> 8 And e.KeyChar <> "/" And (TextBox4.Text.Trim.Length = 2 Or TextBox4.Text.Trim.Length = 5) Then
            TextBox4.AppendText("/")
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down arrows move through the four boxes in a cycle, wrapping from TextBox4 back to
    ''' TextBox1.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox4.Focus()
            Case System.Windows.Forms.Keys.Down
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox1.Focus()
            Case System.Windows.Forms.Keys.Down
                TextBox3.Focus()
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox2.Focus()
            Case System.Windows.Forms.Keys.Down
                TextBox4.Focus()
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Up
                TextBox3.Focus()
            Case System.Windows.Forms.Keys.Down
                TextBox1.Focus()
        End Select
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Resolves the typed NUMBANCO to its CODBANCO and keeps it in Tag, so a typed bank works
        ' like one picked with the asterisk.
        TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox1, Label2, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo)) 'No usar metodo generico
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' An empty description means the account number was not found. The query in ArmarCondicion
        ' uses TextBox2's text, not its Tag, so a typed account is enough.
        If RTrim(TextBox2.Text) <> "" Then
            Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
            If Label4.Text = "" Then
                Mensaje("Codigo No Existe!")
                TextBox2.Focus()
            End If
            If RTrim(TextBox1.Text) <> "" Then
                Dim codBanco As String = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
                ' Both sides go through Val, so an empty bank or bank code compares as 0.
                If Val(codBanco) <> Val(TextBox1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")
                    TextBox2.Focus()
                Else
                End If
            End If
        Else
            Label4.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Leaving this box is what reloads the grid; changing the bank or account alone does not
    ''' refresh it until this box is validated again or Procesar runs.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If RTrim(TextBox3.Text) = "" Then
            TextBox3.Text = funFecha()
        End If
        ArmarCondicion()
    End Sub
    ''' <summary>
    ''' No reload here, because this date only goes to Conciliar and is not part of the query.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        If RTrim(TextBox4.Text) = "" Then
            TextBox4.Text = funFecha()
        End If
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Limpiar()
        ' The deposits listed and their ticks go too, so Procesar has none to send.
        detConci.Rows.Clear()
    End Sub
    ''' <summary>
    ''' Builds today's date as day/month/four-digit year with two-digit day and month; for example,
    ''' day 5 of month 3 gives "05/03/" plus the year.
    ''' </summary>
    Private Function funFecha() As String
        funFecha = Format(Now, "dd")
        funFecha = funFecha & "/" & Format(Now, "MM")
        funFecha = funFecha & "/" & Format(Now, "yyyy")
    End Function
    ''' <summary>
    ''' The fragment begins with AND, so it must be appended to a query that already has a WHERE
    ''' clause. Single quotes are doubled in the account and date, and the bank code goes through
    ''' Val so it is always a number.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        condicion = " AND C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.NUMCUENTA = '" & Replace(RTrim(TextBox2.Text), "'", "''") & "' AND C.FECHA <= '" & _
        Replace(RTrim(TextBox3.Text), "'", "''") & "' "

        AsignarDataBindsGrilla()
    End Sub
    Private Sub AsignarDataBindsGrilla()
        ' The grid lets go of detConci while it is refilled: Mono's read-only DataGrid does not
        ' follow rows added to the table it shows, and a reload after a cell was made current fails.
        dgDetalle.DataSource = Nothing
        ' If DsConciliar throws, dtDetalle is left empty, so the Finally block clears the grid.
        dtDetalle.Rows.Clear()
        Try
            dtDetalle = sentCredito.DsConciliar(condicion, EmpCodigo)
            detConci.Rows.Clear()
            For fila As Integer = 0 To dtDetalle.Rows.Count - 1
                Boleta = dtDetalle.Rows(fila)("NUMDEPOSITO")
                FechaEmision = dtDetalle.Rows(fila)("FECHA")
                TipoCredito = dtDetalle.Rows(fila)("TIPOCREDITO")
                ImporteEfe = dtDetalle.Rows(fila)("IMPORTEEFECTIVO")
                ImporteChe = dtDetalle.Rows(fila)("IMPORTECHEQUE")
                moneda = dtDetalle.Rows(fila)("MONEDA")
                CodCredito = dtDetalle.Rows(fila)("CODCREDITO")
                ' CONCILIADO is turned into a Boolean and passed to makedataset through the hidden
                ' CheckBox5.
                conciliar = dtDetalle.Rows(fila)("CONCILIADO")
                If conciliar = False Then
                    CheckBox5.Checked = False
                Else
                    CheckBox5.Checked = True
                End If
                'MONEDA
                If dtDetalle.Rows(fila)("MONEDA") = "GUARANIES" Then
                    TxtMoneda1.TxtMonedaDecimales = 0
                    TxtMoneda2.TxtMonedaDecimales = 0
                Else
                    TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
                    TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
                End If
                TxtMoneda1.Text = dtDetalle.Rows(fila)("IMPORTEEFECTIVO")
                TxtMoneda2.Text = dtDetalle.Rows(fila)("IMPORTECHEQUE")
                TxtMoneda1.TextoSQL(TxtMoneda1.Text)
                TxtMoneda2.TextoSQL(TxtMoneda2.Text)

                ' Each row copied from the database starts with an empty conciliation date.
                FechaConcilia = ""
                makedataset()

            Next
        Catch ex As Exception
            ' A DBNull in any of these columns cannot be assigned to a String, so the copy stops
            ' there. The rows already copied stay in detConci.
            MsgBox(ex.ToString)
        Finally
            MakeStyleDetalle()
            ' Binds only when the query returned rows. The current cell goes to the first row and
            ' focus to Procesar, so Enter runs the process.
            If dtDetalle.Rows.Count <> 0 Then
                dgDetalle.DataSource = detConci
                Dim lastRow As Integer = detConci.Rows.Count - 1
                Dim xCell As New DataGridCell(0, 0)
                dgDetalle.CurrentCell = xCell
                Me.cmdGrabar.Focus()
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Adds a row to detConci from the carrier fields. With 3 rows already present, i becomes 4,
    ''' and index 3 is the row just added.
    ''' </summary>
    Private Sub makedataset()
        i = detConci.Rows.Count + 1
        newRow1 = detConci.NewRow()
        detConci.Rows.Add(newRow1)
        detConci.Rows(i - 1)("NUMBOLETA") = Boleta
        detConci.Rows(i - 1)("EMISION") = FechaEmision
        detConci.Rows(i - 1)("TIPOCREDITO") = TipoCredito
        detConci.Rows(i - 1)("IMPORTEEFECTIVO") = TxtMoneda1.Text
        detConci.Rows(i - 1)("IMPORTECHEQUE") = TxtMoneda2.Text
        detConci.Rows(i - 1)("MONEDA") = moneda
        detConci.Rows(i - 1)("CONCILIAR") = CheckBox5.Checked
        detConci.Rows(i - 1)("TIPOCREDITO") = TipoCredito
        detConci.Rows(i - 1)("CODCREDITO") = CodCredito
        detConci.Rows(i - 1)("FECHACONCILIACION1") = FechaConcilia

    End Sub

    ''' <summary>
    ''' Clicking a row toggles its CONCILIAR flag. A click outside the rows gives hit-test row -1;
    ''' that lookup throws and is swallowed by the outer Catch, so nothing changes.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Try
            Dim Grid As DataGrid = CType(sender, DataGrid)
            Dim HitTest As DataGrid.HitTestInfo = Grid.HitTest(e.X, e.Y)
            If detConci.Rows(HitTest.Row)("CONCILIAR") = False Then
                detConci.Rows(HitTest.Row)("CONCILIAR") = True
            Else
                detConci.Rows(HitTest.Row)("CONCILIAR") = False
            End If

            ' Keeps the grid selection in step with the flags and blanks the conciliation date of
            ' every unticked row.
            For i = 0 To detConci.Rows.Count - 1
                If detConci.Rows(i)("CONCILIAR") = True Then
                    dgDetalle.Select(i)
                Else
                    dgDetalle.UnSelect(i)
                    detConci.Rows(i)("FECHACONCILIACION1") = ""
                End If
            Next
            If MsgBox("¿Desea Actualizar Fecha de Conciliacion ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Conciliacion") = MsgBoxResult.Yes Then
                dgDetalle.Select(HitTest.Row)
                ' The date is typed as eight digits, day, month and year, and becomes DD/MM/YYYY.
                ' Input shorter than eight characters makes Substring throw, which is reported as
                ' an invalid date. Characters past eight are ignored.
                FechaConcilia = InputBox("Ingrese La Fecha", "Asignar Fecha Conciliacion", "").ToUpper
                Try
                    FechaConcilia = FechaConcilia.Substring(0, 2) & "/" & _
                                    FechaConcilia.Substring(2, 2) & "/" & FechaConcilia.Substring(4, 4)
                    If FechaConcilia.Trim = "" Then
                        FechaConcilia = Now.ToShortDateString
                    Else
                        ' IsDate follows the current culture's date order. A date it rejects is
                        ' stored as empty.
                        If Not IsDate(FechaConcilia.Trim) Then
                            Mensaje("La fecha introducida no es válida")
                            FechaConcilia = ""
                        End If
                    End If
                    ' Written to the clicked row whether this click ticked or unticked it.
                    detConci.Rows(HitTest.Row)("FECHACONCILIACION1") = FechaConcilia
                    ' Rebuilds the grid style so the new date is redrawn.
                    MakeStyleDetalle()
                Catch ex2 As Exception
                    Mensaje("Verifique Fecha No valida...")
                    FechaConcilia = ""
                End Try
            Else
            End If
        Catch ex As Exception

        Finally

        End Try
    End Sub
    ''' <summary>
    ''' Counts the ticked rows first and stops with a message when there are none. After the user
    ''' confirms, Conciliar receives the full detConci table, ticked and unticked rows, along with
    ''' the conciliation date, bank description, account, cutoff date, user and company.
    ''' </summary>
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        cantidad = 0
        If detConci.Rows.Count = 0 Then
            Mensaje("No Existen Depositos a Conciliar")
            Exit Sub
        Else
            ' The bound and the rows read are both detConci's, so a partial load still stays in
            ' range.
            For i = 0 To detConci.Rows.Count - 1
                If detConci.Rows(i)("CONCILIAR") = True Then
                    cantidad = cantidad + 1

                End If
            Next
            If cantidad = 0 Then
                Mensaje("No ha seleccionado ningun Depósito")
                Exit Sub
            Else
                Dim frmMen As New frmMensaje()
                frmMen.lblMensaje.Text = "Está seguro de realizar este proceso?"
                frmMen.ShowDialog()
                If frmMen.DialogResult = System.Windows.Forms.DialogResult.Yes Then
                    If sentCredito.Conciliar(RTrim(TextBox4.Text), detConci, RTrim(Label2.Text), RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo, EmpCodigo) Then
                        Mensaje("Proceso realizado correctamente")
                    Else
                        Mensaje("El proceso no se ha realizado")
                    End If
                    ' Reloads after either outcome, so the grid shows what the database holds now.
                    ArmarCondicion()
                Else
                    Me.cmdGrabar.Focus()
                End If
                ' The confirmation form is disposed whichever answer was given.
                frmMen.Dispose()
            End If
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
