' Lets the user choose a bank, an account and a movement date range, loads the matching movements
' into a grid, and marks which rows are handed to Desconciliar. Load creates the grid table
' detConci and applies fonts and colors. Validating TextBox3 calls ArmarCondicion to build a SQL
' filter, fetches rows through DsDesconciliar and copies each one into detConci through
' makedataset. Rows are marked by clicking, by searching for a deposit number, or with the
' mark/unmark-all buttons; each mark sets CONCILIAR and stamps the TextBox4 date. Procesar sends
' the table to Desconciliar and reloads the grid if that call succeeds.
Imports SentOTFennobex.Orden
Imports Funcion
Imports System.Data.SqlClient
Public Class DesconciliacionExtracto
    ''' <summary>
    ''' Used for table lookups by key and company code EmpCodigo: the bank and account descriptions,
    ''' and the bank code behind a typed bank number.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion
    Dim sentcadena As New Funcion.Cadenas
    ''' <summary>
    ''' Supplies both the query behind the grid (DsDesconciliar) and the write that Procesar
    ''' performs (Desconciliar).
    ''' </summary>
    Dim sentCredito As New SentOTFennobex.Orden
    Dim color1, color2 As String
    ''' <summary>
    ''' Holds the raw rows returned by DsDesconciliar. AsignarDataBindsGrilla replaces it on every
    ''' load, and its row count decides whether the grid gets bound.
    ''' </summary>
    Dim dtDetalle As New DataTable               'tabla para el formulario
    ''' <summary>
    ''' i is a shared field. It serves as the loop index in several handlers and as the row position
    ''' in makedataset, so none of these may call one another while a loop over i is running.
    ''' </summary>
    Dim i, cantidad As Integer
    ''' <summary>
    ''' SQL fragment passed to DsDesconciliar. It starts with " AND ", so it extends a condition
    ''' rather than forming one on its own.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' The table the grid shows and the one passed to Desconciliar. Its table name must stay
    ''' "detConci" because MakeStyleDetalle maps its grid style by that name.
    ''' </summary>
    Dim detConci As DataTable
    ''' <summary>
    ''' Boleta through FechaConcilia stage one fetched row. AsignarDataBindsGrilla fills them and
    ''' makedataset reads them, so they only have meaning between those two calls.
    ''' </summary>
    Dim Boleta, FechaEmision As String
    Private TipoCredito As String
    Dim ImporteEfe, ImporteChe As String
    Dim moneda As String
    Dim conciliar As Boolean = False
    Dim linea As Integer
    Dim CodCredito As String
    Dim Detalle As String
    Dim newRow1 As DataRow
    Dim FechaConcilia As String

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly and applies the "add" entries under
    ''' configuration/Usuario. The key ConciliacionDepositos maximizes the form, and the two Color
    ''' keys set the gradient ends by color name. An "add" node without a key attribute throws on
    ''' .Value.
    ''' </summary>
    Sub Configuraciones()
        Dim assembly As System.Reflection.Assembly = _
System.Reflection.Assembly.GetExecutingAssembly
        'Determino la ubicación inicial
        Dim strFullPath As String = assembly.Location
        'Obtengo el directorio dónde está
        Dim strDirName As String = strFullPath
        strDirName = System.IO.Path.GetDirectoryName(strFullPath)
        'Obtengo el directorio de aplicación
        Dim oDirInfo As New System.IO.FileInfo(strDirName + "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument()
        doc.Load(oDirInfo.FullName)
        Dim xmlNode As Xml.XmlNode
        ' The string indexers select child elements by name. If configuration or Usuario is
        ' absent, the indexer yields Nothing and the For Each throws.
        For Each xmlNode In doc("configuration")("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = "ConciliacionDepositos" Then
                    Me.WindowState = Windows.Forms.FormWindowState.Maximized
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = "ConciliacionDepositosColor1" Then
                    Me.TopLeftColor.Color = System.Drawing.Color.FromName(CType(xmlNode.Attributes.GetNamedItem("value").Value.ToString, String))
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = "ConciliacionDepositosColor2" Then
                    Me.BottomRightColor.Color = System.Drawing.Color.FromName(CType(xmlNode.Attributes.GetNamedItem("value").Value.ToString, String))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the client area with a diagonal gradient from TopLeftColor to BottomRightColor, so the
    ''' colors set in Configuraciones appear on the next repaint. Any drawing error is swallowed and
    ''' leaves the background unpainted. The brush is disposed in Finally whether or not
    ''' FillRectangle succeeded.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim linearBrush As Brush
        Try
            linearBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(linearBrush, Me.ClientRectangle)
        Catch
        Finally
            If (Not (linearBrush) Is Nothing) Then
                linearBrush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Walks only the direct children of elControl, not controls inside nested containers. It hooks
    ''' Salir to each child's KeyPress so Escape closes the form from any of them, then sets font
    ''' and text color by type name. Sizes are TAMANO1 to TAMANO3 plus a quarter point; colors are
    ''' CONCOLOR1 to CONCOLOR4 split into red, green and blue by Funcion.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim miFuncion As New Funcion.Funcion
        Dim minombre1 As Single = TAMANO1 + 0.25
        Dim minombre2 As Single = TAMANO2 + 0.25
        Dim minombre3 As Single = TAMANO3 + 0.25
        Dim minombre4 As Single = TAMANO4 + 0.25
        Dim elem As Control
        For Each elem In elControl.Controls
            AddHandler elem.KeyPress, AddressOf Salir
            ' Matching is on GetType().Name, so a subclass under another name gets no styling. The
            ' custom TxtConta and TxtMoneda types are matched by their own names.
            If elem.GetType().Name = "TextBox" Or elem.GetType().Name = "RadioButton" Or elem.GetType().Name = "TxtConta" Or elem.GetType().Name = "ComboBox" Or elem.GetType().Name = "TxtMoneda" Or elem.GetType().Name = "DataGrid" Then
                elem.Font = New System.Drawing.Font("Microsoft Sans Serif", minombre1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                elem.ForeColor = System.Drawing.Color.FromArgb(miFuncion.ColorRed(CONCOLOR1), miFuncion.ColorGreen(CONCOLOR1), miFuncion.ColorBlue(CONCOLOR1))
            End If
            If elem.GetType().Name = "Label" Or elem.GetType().Name = "GroupBox" Then
                elem.Font = New System.Drawing.Font("Microsoft Sans Serif", minombre2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                elem.ForeColor = System.Drawing.Color.FromArgb(miFuncion.ColorRed(CONCOLOR2), miFuncion.ColorGreen(CONCOLOR2), miFuncion.ColorBlue(CONCOLOR2))
            End If
            If elem.GetType().Name = "CheckBox" Then
                elem.Font = New System.Drawing.Font("Microsoft Sans Serif", minombre1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                elem.ForeColor = System.Drawing.Color.FromArgb(miFuncion.ColorRed(CONCOLOR4), miFuncion.ColorGreen(CONCOLOR4), miFuncion.ColorBlue(CONCOLOR4))
            End If

            If elem.GetType().Name = "Button" Then
                elem.Font = New System.Drawing.Font("Microsoft Sans Serif", minombre3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                elem.ForeColor = System.Drawing.Color.FromArgb(miFuncion.ColorRed(CONCOLOR3), miFuncion.ColorGreen(CONCOLOR3), miFuncion.ColorBlue(CONCOLOR3))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keys.Escape has the value 27, the same code as the ESC character, so the key code and the
    ''' typed character can be compared directly.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim codigo As Short = Asc(e.KeyChar)
        If codigo = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' texto creates detConci through MakeTable, so nothing that touches that table may run
        ' before it. Configuraciones reads ElriVo.xml beside the executable and throws out of
        ' Load if the file is missing.
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()

    End Sub

    Private Sub _Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' A message of "0" shows nothing. Any other text appears in the auto-showing, auto-hiding
    ''' WinPopup1, which fades at speed 25.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar = "0" Then
        Else
            WinPopup1.WinPopupTitulo = "ElriVo Stock"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub

    ''' <summary>
    ''' Creates the grid table and then sets the visible captions of the labels and the two buttons.
    ''' </summary>
    Sub texto()
        MakeTable()
        Label1.Text = "Banco*"
        Label3.Text = "Nº Cuenta*"
        Label8.Text = "Desde Fecha"
        Label5.Text = "Hasta Fecha"
        Label6.Text = "Fecha Conciliación"
        Label7.Text = "Busqueda Comprobante"
        cmdGrabar.Text = "&Procesar"
        cmdCancelar.Text = "&Cancelar"
    End Sub

    ''' <summary>
    ''' Defines the schema of detConci. Every column is a string except CONCILIAR, the Boolean that
    ''' holds the mark. CODCREDITO, LINEA and FECHA get no grid column in MakeStyleDetalle but still
    ''' travel with each row to Desconciliar. Each call creates a new table object.
    ''' </summary>
    Private Sub MakeTable()
        Dim StringColumn1 As DataColumn = New DataColumn("COMPROBANTENRO", GetType(String))
        Dim StringColumn2 As DataColumn = New DataColumn("EMISION", GetType(String))
        Dim StringColumn3 As DataColumn = New DataColumn("TIPOCREDITO", GetType(String))
        Dim StringColumn4 As DataColumn = New DataColumn("CREDITO", GetType(String))
        Dim StringColumn5 As DataColumn = New DataColumn("DEBITO", GetType(String))
        Dim StringColumn6 As DataColumn = New DataColumn("MONEDA", GetType(String))
        Dim BooleanColumn7 As DataColumn = New DataColumn("CONCILIAR", GetType(Boolean))
        Dim StringColumn8 As DataColumn = New DataColumn("CODCREDITO", GetType(String))
        Dim StringColumn9 As DataColumn = New DataColumn("FECHACONCILIACION1", GetType(String))
        Dim StringColumn10 As DataColumn = New DataColumn("DETALLE", GetType(String))
        Dim StringColumn11 As DataColumn = New DataColumn("LINEA", GetType(String))
        Dim StringColumn12 As DataColumn = New DataColumn("FECHA", GetType(String))
        detConci = New DataTable("detConci")
        detConci.Clear()
        detConci.Columns.Add(StringColumn1)
        detConci.Columns.Add(StringColumn2)
        detConci.Columns.Add(StringColumn3)
        detConci.Columns.Add(StringColumn4)
        detConci.Columns.Add(StringColumn5)
        detConci.Columns.Add(StringColumn6)
        detConci.Columns.Add(BooleanColumn7)
        detConci.Columns.Add(StringColumn8)
        detConci.Columns.Add(StringColumn9)
        detConci.Columns.Add(StringColumn10)
        detConci.Columns.Add(StringColumn11)
        detConci.Columns.Add(StringColumn12)
    End Sub

    ''' <summary>
    ''' Resets the form to its starting state: bank and account empty, all three date boxes set to
    ''' today, grid unbound. CheckBox5 and the two TxtMoneda controls stay hidden because they only
    ''' carry values while rows are being loaded.
    ''' </summary>
    Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox6.Text = Today.ToShortDateString
        TextBox3.Text = Today.ToShortDateString
        TextBox4.Text = Today.ToShortDateString
        TextBox5.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        dtDetalle.Rows.Clear()
        CheckBox5.Visible = False
        Me.TxtMoneda1.Visible = False
        Me.TxtMoneda2.Visible = False
        dgDetalle.DataSource = Nothing
        TextBox1.Focus()
    End Sub

    Private Sub MakeTableDetalle()
        Dim StringColumn8 As DataColumn = New DataColumn("CODCREDITO", GetType(Long))
        Dim StringColumn9 As DataColumn = New DataColumn("TIPOCREDITO", GetType(String))
        Dim StringColumn1 As DataColumn = New DataColumn("COMPROBANTENRO", GetType(String))
        Dim StringColumn2 As DataColumn = New DataColumn("FECHA", GetType(String))
        Dim StringColumn3 As DataColumn = New DataColumn("CREDITO", GetType(String))
        Dim StringColumn4 As DataColumn = New DataColumn("DEBITO", GetType(String))
        Dim StringColumn5 As DataColumn = New DataColumn("MONEDA", GetType(String))
        Dim StringColumn6 As DataColumn = New DataColumn("DETALLE", GetType(String))
        Dim StringColumn7 As DataColumn = New DataColumn("LINEA", GetType(String))
        Dim BooleanColumn7 As DataColumn = New DataColumn("CONCILIADO", GetType(Byte))
        dtDetalle = New DataTable()
        dtDetalle.Clear()
        dtDetalle.Columns.Add(StringColumn8)
        dtDetalle.Columns.Add(StringColumn9)
        dtDetalle.Columns.Add(StringColumn1)
        dtDetalle.Columns.Add(StringColumn2)
        dtDetalle.Columns.Add(StringColumn3)
        dtDetalle.Columns.Add(StringColumn4)
        dtDetalle.Columns.Add(StringColumn5)
        dtDetalle.Columns.Add(StringColumn6)
        dtDetalle.Columns.Add(BooleanColumn7)
        dtDetalle.Columns.Add(StringColumn7)
    End Sub

    ''' <summary>
    ''' Defines how the grid shows detConci. The style's MappingName must equal the table name for
    ''' the style to apply. CONCILIAR is a check-box column headed "Desconciliar". The whole grid is
    ''' read-only, so marks change only through dgDetalle_MouseUp, buscar_cheque and the two mark
    ''' buttons. Old styles are cleared first so that repeated loads do not stack them.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim TableStyleCol1 As New DataGridTableStyle()
        TableStyleCol1.MappingName = "detConci"
        TableStyleCol1.AlternatingBackColor = System.Drawing.Color.LightGray
        Dim TextCol_1 As New DataGridTextBoxColumn
        TextCol_1.MappingName = "COMPROBANTENRO"
        TextCol_1.HeaderText = "Nro Depósito"
        TextCol_1.Width = 90
        TextCol_1.ReadOnly = False
        TableStyleCol1.GridColumnStyles.Add(TextCol_1)
        Dim TextCol_2 As New DataGridTextBoxColumn
        TextCol_2.MappingName = "EMISION"
        TextCol_2.HeaderText = "Fecha"
        TextCol_2.Width = 75
        TextCol_2.ReadOnly = False
        TableStyleCol1.GridColumnStyles.Add(TextCol_2)
        Dim TextCol_3 As New DataGridTextBoxColumn
        TextCol_3.MappingName = "TIPOCREDITO"
        TextCol_3.HeaderText = "Tipo de Crédito"
        TextCol_3.Width = 160
        TextCol_3.ReadOnly = True
        TableStyleCol1.GridColumnStyles.Add(TextCol_3)
        Dim TextCol_4 As New DataGridTextBoxColumn
        TextCol_4.MappingName = "CREDITO"
        TextCol_4.HeaderText = "Importe Crédito"
        TextCol_4.Width = 105
        TextCol_4.ReadOnly = False
        TableStyleCol1.GridColumnStyles.Add(TextCol_4)
        Dim TextCol_5 As New DataGridTextBoxColumn
        TextCol_5.MappingName = "DEBITO"
        TextCol_5.HeaderText = "Importe Débito"
        TextCol_5.Width = 105
        TextCol_5.ReadOnly = False
        TableStyleCol1.GridColumnStyles.Add(TextCol_5)
        Dim TextCol_6 As New DataGridTextBoxColumn
        TextCol_6.MappingName = "MONEDA"
        TextCol_6.HeaderText = "Moneda"
        TextCol_6.Width = 85
        TextCol_6.ReadOnly = False
        TableStyleCol1.GridColumnStyles.Add(TextCol_6)
        Dim TextCol_7 As New DataGridBoolColumn
        TextCol_7.MappingName = "CONCILIAR"
        TextCol_7.HeaderText = "Desconciliar"
        TextCol_7.Width = 100
        TextCol_7.Alignment = HorizontalAlignment.Center
        TextCol_7.ReadOnly = True
        TableStyleCol1.GridColumnStyles.Add(TextCol_7)
        Dim TextCol_8 As New DataGridTextBoxColumn
        TextCol_8.MappingName = "DETALLE"
        TextCol_8.HeaderText = "Detalle"
        TextCol_8.Width = 200
        TextCol_8.ReadOnly = False
        TableStyleCol1.GridColumnStyles.Add(TextCol_8)
        Dim TextCol_9 As New DataGridTextBoxColumn
        TextCol_9.MappingName = "FECHACONCILIACION1"
        TextCol_9.HeaderText = "Fecha Conciliacion"
        TextCol_9.Width = 120
        TextCol_9.ReadOnly = False
        TableStyleCol1.GridColumnStyles.Add(TextCol_9)
        TableStyleCol1.SelectionBackColor = Color.SteelBlue
        TableStyleCol1.HeaderFont = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(TableStyleCol1)
        dgDetalle.ReadOnly = True
        TableStyleCol1.AllowSorting = False
    End Sub

    ''' <summary>
    ''' Lets through only letters, digits, space, Backspace, Enter and a few symbols; any other key
    ''' is swallowed. Enter moves to the account box. "*" (code 42) opens the bank lookup, stores
    ''' the chosen CODBANCO in Tag, and shows the bank number and name.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim codigo As Short = Asc(e.KeyChar)
        Const letras As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(Keys.Back) & Chr(Keys.Enter) & " "
        If InStr(letras, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then
                TextBox2.Focus()
            End If
        End If
        'BUSQUEDA DE TABLAS
        If codigo = 42 Then
            codigo = 0
            Buscar_Tabla("BANCO", "DESBANCO", "CAST(CODBANCO AS VARCHAR(5))", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            ' Campo_clave_tablas is 0 when the lookup ends without a choice, and that clears all
            ' three bank fields.
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label2.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label2.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
        End If
        If codigo = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same character filter as the bank box. "*" opens the account lookup with a filter
    ''' built from TextBox1.Tag: a Tag of 3 gives "CODBANCO = 3 AND CODEMPRESA = ", and an empty Tag
    ''' gives CODBANCO = 0 through Val.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim codigo As Short = Asc(e.KeyChar)
        Const letras As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(Keys.Back) & Chr(Keys.Enter) & " "
        If InStr(letras, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then
                TextBox6.Focus()
            End If
        End If
        'BUSQUEDA DE TABLAS
        If codigo = 42 Then
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "NUMCUENTA", "NUMCUENTA", "Buscar Cuenta", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' This lookup returns its result as text in Campo_numero_tablas, and "0" means nothing
            ' was chosen.
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label4.Text = ""
            Else
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
            End If
            codigo = 0
        End If
        If codigo = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Key filter for TextBox3, the upper bound of the movement range: only digits, "/", Backspace
    ''' and Enter pass, and any other key replaces the text with today's date. KeyPress runs before
    ''' the character is inserted, so with "12" in the box, typing "0" appends "/" first and gives
    ''' "12/0". The same happens at length 5, which builds the dd/mm/yyyy shape.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim codigo As Short = Asc(e.KeyChar)
        Const letras As Object = "/0123456789" & Chr(Keys.Back) & Chr(Keys.Enter)
        If InStr(letras, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then
                TextBox4.Focus()
            End If
        End If
        If codigo = 0 Then
            codigo = 0
            TextBox3.Text = funFecha()
        End If
        ' Backspace (8) and a typed "/" are excluded, so the user can delete back past a slash or
        ' type the slash by hand without getting two.
        If codigo <> 8 And e.KeyChar <> "/" And (TextBox3.Text.Trim().Length = 2 Or TextBox3.Text.Trim().Length = 5) Then
            TextBox3.AppendText("/")
        End If
        If codigo = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same date filter for TextBox4, the date stamped into FECHACONCILIACION1 of marked rows.
    ''' Enter moves focus to the Procesar button.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim codigo As Short = Asc(e.KeyChar)
        Const letras As Object = "/0123456789" & Chr(Keys.Back) & Chr(Keys.Enter)
        If InStr(letras, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then
                cmdGrabar.Focus()
            End If
        End If
        If codigo = 0 Then
            codigo = 0
            TextBox4.Text = funFecha()
        End If
        If codigo <> 8 And e.KeyChar <> "/" And (TextBox4.Text.Trim().Length = 2 Or TextBox4.Text.Trim().Length = 5) Then
            TextBox4.AppendText("/")
        End If
        If codigo = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter searches the loaded rows for the deposit number typed in this box.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim codigo As Short = Asc(e.KeyChar)
        If codigo = 13 Then
            buscar_cheque()
        End If
        If codigo = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Scans detConci in order for the first row whose trimmed COMPROBANTENRO equals the box text;
    ''' the box text itself is not trimmed. k counts from 1, so with three rows and a match in the
    ''' second, k stops at 2 and row index 1 is selected and marked with the TextBox4 date. With no
    ''' match or no rows, a message box appears. The box is emptied in both cases.
    ''' </summary>
    Private Sub buscar_cheque()
        Dim posicion, k, total As Integer
        Dim comprobante As String
        Dim bba As Integer = 0
        If detConci.Rows.Count > 0 Then
            total = detConci.Rows.Count
            k = 1
            While k <= total
                comprobante = Cadenas.AllTrim(detConci.Rows((k - 1)).Item("COMPROBANTENRO"))
                If comprobante = TextBox5.Text Then
                    bba = 1
                    Exit While
                End If
                k = k + 1
            End While
        End If
        If bba = 0 Then
            MsgBox("Numero de Deposito Inexistente")
        Else
            posicion = k
            ' Moves the grid's current cell to column 1 of the found row.
            Dim celda As DataGridCell = New DataGridCell((posicion - 1), 1)
            dgDetalle.Select((posicion - 1))
            dgDetalle.CurrentCell = celda
            detConci.Rows(posicion - 1)("CONCILIAR") = True
            detConci.Rows(posicion - 1)("FECHACONCILIACION1") = TextBox4.Text
        End If
        TextBox5.Text = ""
    End Sub

    ''' <summary>
    ''' The arrow keys move focus around bank, account, TextBox3 and TextBox4, wrapping at both
    ''' ends. TextBox6 is not in this cycle; its own handler sends Up to the account box and Down to
    ''' TextBox3.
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
                TextBox1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Stores the code for the typed bank number in Tag, which ArmarCondicion and the account
    ''' lookup read. It then passes the button, the box and Label2 to
    ''' validacion_codigo_tabla_dependiente and shows that result through Mensaje. Label2's text is
    ''' what Procesar later sends as the bank.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(Me.cmdGrabar, Me.TextBox1, Me.Label2, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))
    End Sub

    ''' <summary>
    ''' For a non-empty account, looks up its description and then its CODBANCO. A blank description
    ''' means the account number is unknown; a code that differs from TextBox1.Tag means the account
    ''' belongs to another bank. Both cases show a popup and return focus to the box, but neither
    ''' cancels validation.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If RTrim(TextBox2.Text) <> "" Then
            Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
            If Label4.Text = "" Then
                Mensaje("Codigo No Existe!")
                TextBox2.Focus()
            End If
            'verifica que el banco este relacionado a la cuenta bancaria
            If RTrim(TextBox1.Text) <> "" Then
                Dim codigoBanco As String = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
                If Val(codigoBanco) <> Val(TextBox1.Tag) Then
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
    ''' Leaving TextBox3 is what loads the grid: after the checks it calls ArmarCondicion, so every
    ''' validation of this box reloads. An empty box becomes today's date. Fewer than ten
    ''' characters, or a date earlier than TextBox6, stops the load. Text that CDate cannot parse
    ''' ends in the Catch with a generic popup.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If RTrim(TextBox3.Text) = "" Then
            TextBox3.Text = funFecha()
        End If
        Try
            If TextBox3.Text.Trim.Length < 10 Then
                Mensaje("Favor verifique la fecha")
                TextBox3.Focus()
                Exit Sub
            End If
            ' TextBox6 is the lower bound and TextBox3 the upper bound of FECHA_MOV in
            ' ArmarCondicion, so a reversed range is refused here. CDate reads both boxes with the
            ' current culture.
            If CDate(TextBox3.Text.Trim) < CDate(TextBox6.Text.Trim) Then
                Mensaje("El Desde no puede ser menor al hasta!")
                TextBox3.Focus()
                Exit Sub
            End If

            ArmarCondicion()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error, favor verificar!")
        End Try
    End Sub

    ''' <summary>
    ''' Only fills an empty box with today's date; unlike TextBox3, this box does not reload the
    ''' grid.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        If RTrim(TextBox4.Text) = "" Then
            TextBox4.Text = funFecha()
        End If
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Builds today's date as dd/MM/yyyy with a literal "/" separator. Day and month are
    ''' zero-padded, so the result is always ten characters, the length TextBox3_Validated requires.
    ''' </summary>
    Private Function funFecha() As String
        Dim Fecha As String = Format(Now, "dd")
        Fecha = Fecha & "/" & Format(Now, "MM")
        Fecha = Fecha & "/" & Format(Now, "yyyy")
        Return Fecha
    End Function

    ''' <summary>
    ''' Builds the DsDesconciliar filter from the bank code, the account number and the date range.
    ''' Text values are right-trimmed and single quotes are doubled so they stay inside their SQL
    ''' string literals. The bank code goes through Val, so an empty Tag becomes 0. The dates are
    ''' sent as text, exactly as typed.
    ''' </summary>
    Private Sub ArmarCondicion()
        condicion = ""
        condicion = " AND B.CODBANCO = " & Val(TextBox1.Tag) & " AND CB.NUMCUENTA = '" & Replace(RTrim(TextBox2.Text), "'", "''") & "' AND IDD.FECHA_MOV >= '" & Replace(RTrim(TextBox6.Text), "'", "''") & "' AND IDD.FECHA_MOV <= '" & Replace(RTrim(TextBox3.Text), "'", "''") & "' "
        AsignarDataBindsGrilla()
    End Sub

    Private Sub AsignarDataBindsGrilla()
        ' If DsDesconciliar throws, dtDetalle is still this emptied table, so the Finally sees
        ' zero rows and clears the grid. The grid lets go of detConci while it is refilled and
        ' takes it again in Finally: Mono's read-only DataGrid does not follow rows added to the
        ' table it shows, and a reload after a cell was made current then fails.
        dgDetalle.DataSource = Nothing
        dtDetalle.Rows.Clear()
        Try
            ' Each fetched row must supply COMPROBANTENRO, FECHA, TIPOCREDITO, CREDITO, DEBITO,
            ' MONEDA, CODCREDITO, LINEANUMERO, CONCILIADO, FECHACONCILIACION and DETALLE. A DBNull
            ' in any of them fails the String, Integer or Boolean assignment and stops the load in
            ' the Catch.
            dtDetalle = sentCredito.DsDesconciliar(condicion, EmpCodigo)
            detConci.Rows.Clear()
            Dim g As Integer
            For g = 0 To dtDetalle.Rows.Count - 1
                Boleta = dtDetalle.Rows(g).Item("COMPROBANTENRO")
                FechaEmision = dtDetalle.Rows(g).Item("FECHA")
                TipoCredito = dtDetalle.Rows(g).Item("TIPOCREDITO")
                ImporteEfe = dtDetalle.Rows(g).Item("CREDITO")
                ImporteChe = dtDetalle.Rows(g).Item("DEBITO")
                moneda = dtDetalle.Rows(g).Item("MONEDA")
                CodCredito = dtDetalle.Rows(g).Item("CODCREDITO")
                linea = dtDetalle.Rows(g).Item("LINEANUMERO")
                conciliar = dtDetalle.Rows(g).Item("CONCILIADO")
                FechaConcilia = dtDetalle.Rows(g).Item("FECHACONCILIACION")
                ' CheckBox5 is a hidden carrier: CONCILIADO passes through its Checked state, and
                ' makedataset copies that into CONCILIAR, so rows with CONCILIADO true start out
                ' marked.
                If conciliar = False Then
                    CheckBox5.Checked = False
                Else
                    CheckBox5.Checked = True
                End If
                ' GUARANIES amounts are formatted with no decimals, other currencies with
                ' CANDECIMALESIMPORTE places. The hidden TxtMoneda controls apply the format, and
                ' makedataset takes their Text as the shown CREDITO and DEBITO.
                If dtDetalle.Rows(g).Item("MONEDA") = "GUARANIES" Then
                    TxtMoneda1.TxtMonedaDecimales = CStr(0)
                    TxtMoneda2.TxtMonedaDecimales = CStr(0)
                Else
                    TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
                    TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
                End If
                Me.TxtMoneda1.Text = CStr(dtDetalle.Rows(g).Item("CREDITO"))
                Me.TxtMoneda2.Text = CStr(dtDetalle.Rows(g).Item("DEBITO"))
                TxtMoneda1.TextoSQL(Me.TxtMoneda1.Text)
                TxtMoneda2.TextoSQL(Me.TxtMoneda2.Text)
                Detalle = dtDetalle.Rows(g).Item("DETALLE")
                makedataset()
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' Finally runs after both success and failure, so the grid style is always rebuilt
            ' before the code decides whether to bind.
            MakeStyleDetalle()
            If dtDetalle.Rows.Count <> 0 Then
                dgDetalle.DataSource = detConci
                Dim l As Integer = detConci.Rows.Count - 1
                ' Cell (0, 0) makes the first row current after each load.
                Dim ln As DataGridCell = New DataGridCell(0, 0)
                dgDetalle.CurrentCell = ln
                cmdGrabar.Focus()
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row to detConci from the staged fields. Count + 1 taken before the add, minus 1
    ''' after it, is the new row's index: with 4 rows, i becomes 5 and the new row sits at index 4.
    ''' FECHA and EMISION hold the same value.
    ''' </summary>
    Private Sub makedataset()
        i = detConci.Rows.Count + 1
        newRow1 = detConci.NewRow()
        detConci.Rows.Add(newRow1)
        detConci.Rows(i - 1).Item("COMPROBANTENRO") = Boleta
        detConci.Rows(i - 1).Item("EMISION") = FechaEmision
        detConci.Rows(i - 1).Item("TIPOCREDITO") = TipoCredito
        detConci.Rows(i - 1).Item("CREDITO") = Me.TxtMoneda1.Text
        detConci.Rows(i - 1).Item("DEBITO") = Me.TxtMoneda2.Text
        detConci.Rows(i - 1).Item("MONEDA") = moneda
        detConci.Rows(i - 1).Item("CONCILIAR") = CheckBox5.Checked
        detConci.Rows(i - 1).Item("TIPOCREDITO") = TipoCredito
        detConci.Rows(i - 1).Item("CODCREDITO") = CodCredito
        detConci.Rows(i - 1).Item("FECHACONCILIACION1") = FechaConcilia
        detConci.Rows(i - 1).Item("DETALLE") = Detalle
        detConci.Rows(i - 1).Item("LINEA") = linea
        detConci.Rows(i - 1).Item("FECHA") = FechaEmision
    End Sub

    ''' <summary>
    ''' A click on a row toggles its CONCILIAR: marking stamps the TextBox4 date and unmarking
    ''' clears it. Every row's grid selection is then brought in line with its mark, and unmarked
    ''' rows lose their date. A click outside any row gives a HitTest row of -1, the row lookup
    ''' throws, and the empty Catch ignores the click.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Try
            Dim grilla As System.Windows.Forms.DataGrid = CType(sender, DataGrid)
            Dim punto As DataGrid.HitTestInfo = grilla.HitTest(e.X, e.Y)
            If detConci.Rows.Item(punto.Row).Item("CONCILIAR") = False Then
                detConci.Rows.Item(punto.Row).Item("CONCILIAR") = True
                detConci.Rows(punto.Row).Item("FECHACONCILIACION1") = TextBox4.Text.Trim()
            Else
                detConci.Rows.Item(punto.Row).Item("CONCILIAR") = False
                detConci.Rows(punto.Row).Item("FECHACONCILIACION1") = ""
            End If
            For i = 0 To detConci.Rows.Count - 1
                If detConci.Rows(i).Item("CONCILIAR") = True Then
                    dgDetalle.Select(i)
                Else
                    dgDetalle.UnSelect(i)
                    detConci.Rows(i).Item("FECHACONCILIACION1") = ""
                End If
            Next
        Catch ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Requires at least one marked row and asks for confirmation through frmMensaje. It then sends
    ''' the whole of detConci, marked and unmarked rows alike, to Desconciliar with the bank
    ''' description from Label2, the account number, the TextBox3 date and the user and company
    ''' codes. On success the grid reloads through ArmarCondicion; on failure a popup appears and
    ''' the grid stays as it was.
    ''' </summary>
    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        cantidad = 0
        If detConci.Rows.Count = 0 Then
            Mensaje("No Existen Depositos a Conciliar")
            Exit Sub
        End If
        ' comprueba que exista al menos un depósito marcado
        For i = 0 To detConci.Rows.Count - 1
            If detConci.Rows(i).Item("CONCILIAR") = True Then
                cantidad = cantidad + 1
            End If
        Next
        If cantidad = 0 Then
            Mensaje("No ha seleccionado ningun Depósito")
            Exit Sub
        End If
        Dim frmMsg As New frmMensaje
        frmMsg.lblMensaje.Text = "Está seguro de realizar este proceso?"
        frmMsg.ShowDialog()
        ' Only Yes goes on; any other result returns focus to Procesar.
        If frmMsg.DialogResult = Windows.Forms.DialogResult.Yes Then
            If sentCredito.Desconciliar(detConci, RTrim(Label2.Text), RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo, EmpCodigo) Then
                Mensaje("Proceso realizado correctamente")
            Else
                Mensaje("El proceso no se ha realizado")
                frmMsg.Dispose()
                Exit Sub
            End If
            ArmarCondicion()
        Else
            cmdGrabar.Focus()
        End If
        frmMsg.Dispose()
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Date filter for TextBox6, the lower bound of the range. It follows the same rules as
    ''' TextBox3_KeyPress, and Enter moves focus to TextBox3.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim codigo As Short = Asc(e.KeyChar)
        Const letras As Object = "/0123456789" & Chr(Keys.Back) & Chr(Keys.Enter)
        If InStr(letras, Chr(codigo)) = 0 Then
            codigo = 0
        Else
            If codigo = 13 Then
                TextBox3.Focus()
            End If
        End If
        If codigo = 0 Then
            codigo = 0
            TextBox6.Text = funFecha()
        End If
        If codigo <> 8 And e.KeyChar <> "/" And (TextBox6.Text.Trim().Length = 2 Or TextBox6.Text.Trim().Length = 5) Then
            TextBox6.AppendText("/")
        End If
        If codigo = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    ''' <summary>
    ''' Marks every loaded row, selects it in the grid and stamps it with the TextBox4 date.
    ''' </summary>
    Private Sub Btn_Marcar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Marcar.Click
        For i = 0 To detConci.Rows.Count - 1
            detConci.Rows(i).Item("CONCILIAR") = True
            dgDetalle.Select(i)
            detConci.Rows(i).Item("FECHACONCILIACION1") = TextBox4.Text
        Next
    End Sub

    ''' <summary>
    ''' Unmarks every row, clears its selection and empties its conciliation date, so Procesar then
    ''' refuses to run until a row is marked again.
    ''' </summary>
    Private Sub Btn_Desmarcar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Desmarcar.Click
        For i = 0 To detConci.Rows.Count - 1
            detConci.Rows(i).Item("CONCILIAR") = False
            dgDetalle.UnSelect(i)
            detConci.Rows(i).Item("FECHACONCILIACION1") = ""
        Next
    End Sub
End Class
