' Lists bank deposits for one bank account and date range in a grid, lets the user tick some of
' them, and sends the table to SentCreditos.Desconciliar. The bank and account boxes resolve
' through lookups and validation into TextBox1.Tag and TextBox2.Text. Leaving the end-date box
' builds a SQL fragment in ArmarCondicion, and AsignarDataBindsGrilla then copies DsDesconciliar's
' rows one by one into the form-level table detConci, which the read-only grid shows. After
' loading, ticks in detConci's CONCILIAR column change only through grid clicks or a
' deposit-number search. Processing sends the table and then reloads it with the current inputs.
Option Explicit On 
Imports System.Data
Imports System.IO
Imports System.Xml

Public Class DesconciliacionCreditos
    Inherits System.Windows.Forms.Form
    Private sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Supplies both the query that fills the grid (DsDesconciliar) and the processing call
    ''' (Desconciliar).
    ''' </summary>
    Private sentCredito As New SentCreditos.SentCreditos
    Private sentcadena As New Funcion.Cadenas
    'Variables usadas para colores
    Private color1 As String
    Private color2 As String
    ''' <summary>
    ''' Raw rows of the last query. buscar_cheque searches here and uses the position found in
    ''' detConci, which works because each query row adds one detConci row in the same order.
    ''' </summary>
    Dim dtDetalle As New DataTable
    ''' <summary>
    ''' i is shared: Makedataset, dgDetalle_MouseUp and cmdGrabar_Click all write it.
    ''' </summary>
    Dim i, cantidad As Integer
    ''' <summary>
    ''' SQL fragment from the last ArmarCondicion; AsignarDataBindsGrilla reuses it on every reload.
    ''' </summary>
    Dim condicion As String
    ''' <summary>
    ''' Table bound to the grid. It is created only by MakeTable, called from texto during Load, so
    ''' it is Nothing before that.
    ''' </summary>
    Dim detConci As DataTable
    ''' <summary>
    ''' Scratch values for the row being copied. AsignarDataBindsGrilla sets them and Makedataset
    ''' reads them, so they must be filled before each Makedataset call.
    ''' </summary>
    Dim Boleta, FechaEmision, FechaConciliacion, TipoCredito, ImporteEfe, ImporteChe, moneda, CodCredito As String
    Dim conciliar As Boolean = False
    Dim newRow1 As DataRow
#Region " Código generado por el Diseñador de Windows Forms "
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly and applies the add key/value
    ''' entries under configuration/Usuario. A missing file throws from Load, and a missing
    ''' configuration or Usuario element hands Nothing to the For Each, which throws as well; _Load
    ''' catches neither.
    ''' </summary>
    Public Sub Configuraciones()
        Dim assembly As System.Reflection.Assembly
        assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim ruta As String = assembly.Location
        Dim directorio As String = ruta
        directorio = Path.GetDirectoryName(ruta)
        Dim archivo As FileInfo = New FileInfo(directorio & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        xmlDoc.Load(archivo.FullName)
        Dim xmlNode As XmlNode

        For Each xmlNode In xmlDoc("configuration")("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = "ConciliacionDepositos" Then
                    If xmlNode.Attributes.GetNamedItem("value").Value = "1" Then
                        ' A value of "1" maximizes and any other value for this key gives a normal
                        ' window; without the key, the designer's window state stays.
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = "ConciliacionDepositosColor1" Then
                    ' Colours are looked up by name; a name the platform does not know gives a
                    ' colour whose components are all zero.
                    TopLeftColor.Color = System.Drawing.Color.FromName(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = "ConciliacionDepositosColor2" Then
                    BottomRightColor.Color = System.Drawing.Color.FromName(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Paints a diagonal gradient over the whole client area, from TopLeftColor at the top left to
    ''' BottomRightColor at the bottom right, instead of the base background. With a zero-width or
    ''' zero-height client area, as when minimized, the brush constructor throws, and the empty
    ''' Catch skips painting. Finally frees the brush either way.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Create a linear gradient brush.
        Dim lgBrush As Brush = Nothing
        Try
            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush( _
                Me.ClientRectangle, _
                TopLeftColor.Color, _
                BottomRightColor.Color, _
                System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)

        Catch
        Finally
            If Not IsNothing(lgBrush) Then lgBrush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Visits only the direct children of the given control, with no recursion, so controls inside
    ''' a GroupBox keep their own font, colour and Escape handling. Matching is by exact runtime
    ''' type name, so a subclass with another name gets no style. Font sizes are the TAMANO values
    ''' plus a quarter point, so 8 becomes 8.25. Colours come from the CONCOLOR values through
    ''' Funcion's ColorRed, ColorGreen and ColorBlue.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim sentfuncio As New Funcion.Funcion
        Dim tam1, tam2, tam3, tam4 As Single
        tam1 = TAMANO1 + 0.25
        tam2 = TAMANO2 + 0.25
        tam3 = TAMANO3 + 0.25
        tam4 = TAMANO4 + 0.25
        For Each temporal As Control In elControl.Controls
            ' Every direct child, whatever its type, gets Salir, so Escape closes the form from
            ' any of them.
            AddHandler temporal.KeyPress, AddressOf Salir
            If temporal.GetType.Name = "TextBox" Or _
            temporal.GetType.Name = "RadioButton" Or _
            temporal.GetType.Name = "TxtConta" Or _
            temporal.GetType.Name = "ComboBox" Or _
            temporal.GetType.Name = "TxtMoneda" Or _
            temporal.GetType.Name = "DataGrid" Then
                temporal.Font = New System.Drawing.Font("Microsoft Sans Serif", tam1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                temporal.ForeColor = System.Drawing.Color.FromArgb(CInt(sentfuncio.ColorRed(CONCOLOR1)), CInt(sentfuncio.ColorGreen(CONCOLOR1)), CInt(sentfuncio.ColorBlue(CONCOLOR1)))
            End If
            If temporal.GetType.Name = "Label" Or temporal.GetType.Name = "GroupBox" Then
                temporal.Font = New System.Drawing.Font("Microsoft Sans Serif", tam2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                temporal.ForeColor = System.Drawing.Color.FromArgb(CInt(sentfuncio.ColorRed(CONCOLOR2)), CInt(sentfuncio.ColorGreen(CONCOLOR2)), CInt(sentfuncio.ColorBlue(CONCOLOR2)))
            End If
            If temporal.GetType.Name = "CheckBox" Then
                temporal.Font = New System.Drawing.Font("Microsoft Sans Serif", tam1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                temporal.ForeColor = System.Drawing.Color.FromArgb(CInt(sentfuncio.ColorRed(CONCOLOR4)), CInt(sentfuncio.ColorGreen(CONCOLOR4)), CInt(sentfuncio.ColorBlue(CONCOLOR4)))
            End If
            If temporal.GetType.Name = "Button" Then
                temporal.Font = New System.Drawing.Font("Microsoft Sans Serif", tam3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                temporal.ForeColor = System.Drawing.Color.FromArgb(CInt(sentfuncio.ColorRed(CONCOLOR3)), CInt(sentfuncio.ColorGreen(CONCOLOR3)), CInt(sentfuncio.ColorBlue(CONCOLOR3)))
            End If
        Next
    End Sub
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Escape arrives as character 27, the same number as Keys.Escape, so the character code
        ' can be compared with the key value.
        If KeyAscii = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Order matters here. texto calls MakeTable, which creates detConci, so it must run before any
    ''' handler touches that table. Configuraciones runs last, so if it throws, the styles and
    ''' cleared inputs are already in place.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub
    Private Sub _Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Releases the form and its controls as soon as it has closed.
        Dispose(True)
    End Sub
#End Region
    Sub Mensaje(ByVal mensaje_desplegar As String)
        ' The text "0" means there is nothing to report, so the results of the validation helpers
        ' can be passed straight in. Any other text appears in the popup, which hides itself.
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
    ''' Builds detConci first, then sets the captions; the ampersands make P and C the access keys
    ''' of the two buttons.
    ''' </summary>
    Sub texto()
        MakeTable()

        Label1.Text = "Banco*"
        Label3.Text = "Nro Cuenta*"
        Label5.Text = "Hasta Fecha"
        Label6.Text = "Busqueda de Comprobante"
        Label7.Text = "Desde Fecha"

        cmdGrabar.Text = "&Procesar"
        cmdCancelar.Text = "&Cancelar"
    End Sub
    Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        ' The end date defaults to today in the machine's short date format, which can differ from
        ' the dd/MM/yyyy that funFecha writes when a date box is blanked or receives a rejected
        ' key.
        TextBox3.Text = Today.ToShortDateString
        TextBox4.Text = ""
        TextBox5.Text = ""
        Label2.Text = ""
        Label4.Text = ""
        ' Only the query result and the binding are cleared here; detConci keeps its rows.
        dtDetalle.Rows.Clear()
        dgDetalle.DataSource = Nothing
        TextBox1.Focus()
    End Sub
    Private Sub MakeTable()
        ' The table name must stay "detConci", because MakeStyleDetalle's style is matched to the
        ' bound table by that name; with another name, the grid falls back to default columns.
        detConci = New DataTable("detConci")
        detConci.Clear()

        Dim BoletaColumn As New DataColumn("NUMBOLETA", GetType(String))
        Dim EmisionColumn As New DataColumn("EMISION", GetType(String))
        Dim TipoCreditoColumn As New DataColumn("TIPOCREDITO", GetType(String))
        ' Amounts are stored as the formatted text taken from the TxtMoneda controls, not as
        ' numbers; only CONCILIAR is typed, as Boolean, for the check-box column.
        Dim ImporteEfectivoColumn As New DataColumn("IMPORTEEFECTIVO", GetType(String))
        Dim ImporteChequeColumn As New DataColumn("IMPORTECHEQUE", GetType(String))
        Dim MonedaColumn As New DataColumn("MONEDA", GetType(String))
        Dim ConciliarColumn As New DataColumn("CONCILIAR", GetType(Boolean))
        Dim FechaConciliacionColumn As New DataColumn("FECHACONCILIACION", GetType(String))
        Dim CodCreditoColumn As New DataColumn("CODCREDITO", GetType(String))

        detConci.Columns.Add(BoletaColumn)
        detConci.Columns.Add(EmisionColumn)
        detConci.Columns.Add(TipoCreditoColumn)
        detConci.Columns.Add(ImporteEfectivoColumn)
        detConci.Columns.Add(ImporteChequeColumn)
        detConci.Columns.Add(MonedaColumn)
        detConci.Columns.Add(ConciliarColumn)
        detConci.Columns.Add(FechaConciliacionColumn)
        detConci.Columns.Add(CodCreditoColumn)

    End Sub
    Private Sub MakeTableDetalle()
        dtDetalle = New DataTable
        dtDetalle.Clear()
        Dim CodigoDataColumn As New DataColumn("CODCREDITO", GetType(Int64))
        Dim TipoCreditoDataColumn As New DataColumn("TIPOCREDITO", GetType(String))
        Dim DepositoDataColumn As New DataColumn("NUMDEPOSITO", GetType(String))
        Dim FechaDataColumn As New DataColumn("FECHA", GetType(String))
        Dim ImporteEfectivoDataColumn As New DataColumn("IMPORTEEFECTIVO", GetType(String))
        Dim ImporteChequeDataColumn As New DataColumn("IMPORTECHEQUE", GetType(String))
        Dim MonedaDataColumn As New DataColumn("MONEDA", GetType(String))
        Dim FechaConciliacionColumn As New DataColumn("FECHACONCILIACION", GetType(String))
        Dim ConciliadoColumn As Object = New DataColumn("CONCILIADO", GetType(Byte))

        dtDetalle.Columns.Add(CodigoDataColumn)
        dtDetalle.Columns.Add(TipoCreditoDataColumn)
        dtDetalle.Columns.Add(DepositoDataColumn)
        dtDetalle.Columns.Add(FechaDataColumn)
        dtDetalle.Columns.Add(ImporteEfectivoDataColumn)
        dtDetalle.Columns.Add(ImporteChequeDataColumn)
        dtDetalle.Columns.Add(MonedaDataColumn)
        dtDetalle.Columns.Add(FechaConciliacionColumn)
        dtDetalle.Columns.Add(ConciliadoColumn)

    End Sub
    ''' <summary>
    ''' Rebuilt on every reload. The grid shows eight columns in the order they are added.
    ''' CODCREDITO has no column style, so it stays hidden but still travels with the table to
    ''' Desconciliar. FECHACONCILIACION is headed Conciliado and CONCILIAR is headed Desconciliar.
    ''' </summary>
    Private Sub MakeStyleDetalle()
        Dim TablaEstilo As New DataGridTableStyle
        TablaEstilo.MappingName = "detConci"
        TablaEstilo.AlternatingBackColor = Color.LightGray
        Dim ColumnaNumCheque As New DataGridTextBoxColumn
        Dim ColumnaEmision As New DataGridTextBoxColumn
        Dim ColumnaImporteEfe As New DataGridTextBoxColumn
        Dim ColumnaImporteChe As New DataGridTextBoxColumn
        Dim ColumnaMoneda As New DataGridTextBoxColumn
        Dim ColumnaConciliado As New DataGridTextBoxColumn
        Dim ColumnaTipoCredito As New DataGridTextBoxColumn
        Dim ColumnaConciliar As New DataGridBoolColumn


        ColumnaNumCheque.MappingName = "NUMBOLETA"
        ColumnaNumCheque.HeaderText = "Nro Depósito"
        ColumnaNumCheque.Width = 100
        ColumnaNumCheque.ReadOnly = False
        TablaEstilo.GridColumnStyles.Add(ColumnaNumCheque)

        ColumnaEmision.MappingName = "EMISION"
        ColumnaEmision.HeaderText = "Fecha"
        ColumnaEmision.Width = 90
        ColumnaEmision.ReadOnly = False
        TablaEstilo.GridColumnStyles.Add(ColumnaEmision)

        ColumnaImporteEfe.MappingName = "IMPORTEEFECTIVO"
        ColumnaImporteEfe.HeaderText = "Importe Efectivo"
        ColumnaImporteEfe.Width = 110
        ColumnaImporteEfe.ReadOnly = False
        TablaEstilo.GridColumnStyles.Add(ColumnaImporteEfe)

        ColumnaImporteChe.MappingName = "IMPORTECHEQUE"
        ColumnaImporteChe.HeaderText = "Importe Cheque"
        ColumnaImporteChe.Width = 110
        ColumnaImporteChe.ReadOnly = False
        TablaEstilo.GridColumnStyles.Add(ColumnaImporteChe)

        ColumnaMoneda.MappingName = "MONEDA"
        ColumnaMoneda.HeaderText = "Moneda"
        ColumnaMoneda.Width = 100
        ColumnaMoneda.ReadOnly = False
        TablaEstilo.GridColumnStyles.Add(ColumnaMoneda)

        ColumnaConciliado.MappingName = "FECHACONCILIACION"
        ColumnaConciliado.HeaderText = "Conciliado"
        ColumnaConciliado.Width = 85
        ColumnaConciliado.ReadOnly = False
        TablaEstilo.GridColumnStyles.Add(ColumnaConciliado)

        ColumnaConciliar.MappingName = "CONCILIAR"
        ColumnaConciliar.HeaderText = "Desconciliar"
        ColumnaConciliar.Width = 85
        ColumnaConciliar.Alignment = HorizontalAlignment.Center
        ColumnaConciliar.ReadOnly = True
        TablaEstilo.GridColumnStyles.Add(ColumnaConciliar)

        ColumnaTipoCredito.MappingName = "TIPOCREDITO"
        ColumnaTipoCredito.HeaderText = "Tipo de Crédito"
        ColumnaTipoCredito.Width = 180
        ColumnaTipoCredito.ReadOnly = True
        TablaEstilo.GridColumnStyles.Add(ColumnaTipoCredito)

        TablaEstilo.SelectionBackColor = Color.SteelBlue
        TablaEstilo.HeaderFont = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)

        '-- Asignamos los Estilos del Grid
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(TablaEstilo)
        ' Grid-level read-only overrides the columns' ReadOnly = False, so no cell can be edited;
        ' ticks change through dgDetalle_MouseUp and buscar_cheque.
        dgDetalle.ReadOnly = True

        '-- No se puede ordenar por columnas
        TablaEstilo.AllowSorting = False

    End Sub
#Region "Controles"
    ''' <summary>
    ''' Accepts letters including Spanish accented ones, digits, a few symbols, space, backspace and
    ''' Enter; any other key is swallowed. Enter moves to the account box, and '*' (code 42) opens
    ''' the bank lookup instead of being typed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim temporalC
        temporalC = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(temporalC, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then
                TextBox2.Focus()
            End If
        End If
        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            ' The lookup's choice is read from Campo_clave_tablas, where 0 means nothing was
            ' picked and the bank box and description are cleared. Otherwise the Tag keeps
            ' CODBANCO, the box shows NUMBANCO and Label2 shows DESBANCO.
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label2.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, CStr(EmpCodigo))
                Label2.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, CStr(EmpCodigo))
            End If
        End If
        ' Setting Handled keeps a rejected or consumed key, including '*', out of the box.
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim temporalC
        temporalC = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(temporalC, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then
                TextBox5.Focus()
            End If
        End If
        If KeyAscii = 42 Then
            ' The account list is filtered by the code in TextBox1.Tag; Val turns an empty or
            ' missing tag into 0.
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "NUMCUENTA", "NUMCUENTA", "Buscar Cuenta", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' The chosen account number comes back as text in Campo_numero_tablas, with "0"
            ' meaning no choice; the account number itself goes into the Tag.
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label4.Text = ""
            Else
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, CStr(EmpCodigo))
                Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, CStr(EmpCodigo))
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Date mask for the end date: only digits, '/', backspace and Enter get through. Any other key
    ''' replaces the whole text with today's date from funFecha and is swallowed.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim temporalC
        temporalC = "/0123456789" & vbBack & vbCr
        If InStr(temporalC, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then
                cmdGrabar.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox3.Text = funFecha()
        End If
        ' KeyPress runs before the character is inserted, so the slash lands in front of it. With
        ' "12" typed, pressing 0 gives "12/" and then "12/0"; at "12/03", pressing 2 gives
        ' "12/03/2". Backspace and a typed '/' never add one.
        If KeyAscii <> Keys.Back And e.KeyChar <> "/" And (TextBox3.Text.Trim.Length = 2 Or TextBox3.Text.Trim.Length = 5) Then
            TextBox3.AppendText("/")
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Arrow keys move around a ring. Down goes bank, account, start date, end date and back to
    ''' bank; Up walks the ring backwards.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
            Case Keys.Down
                TextBox5.Focus()
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox1.Focus()
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox1.Focus()
        End Select
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        ' Turns the typed bank number into its CODBANCO for the Tag, which the account lookup, the
        ' account check and ArmarCondicion all read.
        TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, CStr(EmpCodigo))
        ' The helper's returned text goes to Mensaje, which shows it unless it is "0".
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox1, Label2, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", CStr(EmpCodigo)))
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Dim CodBa As String
        If RTrim(TextBox2.Text) <> "" Then
            Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, CStr(EmpCodigo))
            ' An empty description means the account number was not found; focus goes back so the
            ' user can correct it.
            If Label4.Text = "" Then
                Mensaje("Codigo No Existe!")
                TextBox2.Focus()
            End If
            If RTrim(TextBox1.Text) <> "" Then
                CodBa = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, CStr(EmpCodigo))
                ' Val on both sides compares numbers, so "007" and 7 match. The check runs only
                ' when a bank has been typed.
                If Val(CodBa) <> Val(TextBox1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")
                    TextBox2.Focus()
                End If
            End If
        Else
            Label4.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Leaving the end-date box is what runs the query. An empty box first gets today's date, then
    ''' ArmarCondicion rebuilds the condition from all inputs and reloads the grid.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If RTrim(TextBox3.Text) = "" Then
            TextBox3.Text = funFecha()
        End If
        ArmarCondicion()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Limpiar()
        ' The deposits listed and their ticks go too, so Procesar has none to send.
        detConci.Rows.Clear()
    End Sub
#End Region
   
    ''' <summary>
    ''' Today's date as a two-digit day, two-digit month and four-digit year joined by slashes,
    ''' whatever the machine's short date format.
    ''' </summary>
    Private Function funFecha() As String
        Dim datosfecha As String
        datosfecha = Format(Now, "dd")
        datosfecha = datosfecha & "/" & Format(Now, "MM")
        datosfecha = datosfecha & "/" & Format(Now, "yyyy")
        Return datosfecha
    End Function
    Private Sub ArmarCondicion()
        condicion = ""
        ' Each text value is trimmed and its single quotes doubled before it goes between quotes,
        ' so AB'C becomes 'AB''C'. The bank code goes through Val and ends up a number, 0 when the
        ' Tag is empty. The fragment starts with AND and names columns through alias C; an empty
        ' start date is sent as ''.
        condicion = " AND C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.NUMCUENTA = '" & Replace(RTrim(TextBox2.Text), "'", "''") & "' AND C.FECHA >= '" & Replace(RTrim(TextBox5.Text), "'", "''") & "' AND C.FECHA <= '" & Replace(RTrim(TextBox3.Text), "'", "''") & "' "
        AsignarDataBindsGrilla()
    End Sub
    Private Sub AsignarDataBindsGrilla()
        ' The grid lets go of detConci while it is refilled: Mono's read-only DataGrid does not
        ' follow rows added to the table it shows, and a reload after a cell was made current fails.
        dgDetalle.DataSource = Nothing
        dtDetalle.Rows.Clear()
        Try
            ' If this call throws, detConci has not been cleared yet, so Finally binds the rows
            ' from the previous load again.
            dtDetalle = sentCredito.DsDesconciliar(condicion, EmpCodigo)
            detConci.Rows.Clear()
            ' This loop declares its own i, so Makedataset's writes to the form-level i do not
            ' disturb the count.
            For i As Integer = 0 To dtDetalle.Rows.Count - 1
                Boleta = CStr(dtDetalle.Rows(i).Item("NUMDEPOSITO"))
                FechaEmision = CStr(dtDetalle.Rows(i).Item("FECHA"))
                ' CStr fails on a database null. The Catch then shows the error, and Finally still
                ' shows the rows copied so far.
                FechaConciliacion = CStr(dtDetalle.Rows(i).Item("FECHACONCILIACION"))

                TipoCredito = CStr(dtDetalle.Rows(i).Item("TIPOCREDITO"))
                ImporteEfe = CStr(dtDetalle.Rows(i).Item("IMPORTEEFECTIVO"))
                ImporteChe = CStr(dtDetalle.Rows(i).Item("IMPORTECHEQUE"))
                moneda = CStr(dtDetalle.Rows(i).Item("MONEDA"))
                CodCredito = CStr(dtDetalle.Rows(i).Item("CODCREDITO"))
                conciliar = CBool(dtDetalle.Rows(i).Item("CONCILIADO"))


                ' CheckBox5 only carries the CONCILIADO value to Makedataset; any nonzero
                ' CONCILIADO byte makes the row start ticked.
                If conciliar = False Then
                    CheckBox5.Checked = False
                Else
                    CheckBox5.Checked = True
                End If

                ' GUARANIES amounts get no decimals and every other currency gets
                ' CANDECIMALESIMPORTE. The TxtMoneda controls act as formatters: the amount is
                ' written in, TextoSQL is called, and Makedataset copies their Text into the row.
                If dtDetalle.Rows(i).Item("MONEDA") = "GUARANIES" Then
                    TxtMoneda1.TxtMonedaDecimales = CStr(0)
                    TxtMoneda2.TxtMonedaDecimales = CStr(0)
                Else
                    TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
                    TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
                End If

                TxtMoneda1.Text = CStr(dtDetalle.Rows(i).Item("IMPORTEEFECTIVO"))
                TxtMoneda2.Text = CStr(dtDetalle.Rows(i).Item("IMPORTECHEQUE"))
                TxtMoneda1.TextoSQL(TxtMoneda1.Text)
                TxtMoneda2.TextoSQL(TxtMoneda2.Text)
                Makedataset()
            Next
        Catch Ex As Exception
            MsgBox(Ex.ToString)
        Finally
            ' Runs on success and on failure. The style is rebuilt, and the table is bound only
            ' when it has rows, with the first cell made current; an empty result clears the
            ' styles and leaves the grid unbound.
            MakeStyleDetalle()
            If detConci.Rows.Count <> 0 Then
                dgDetalle.DataSource = detConci
                Dim i As Integer
                i = detConci.Rows.Count - 1
                Dim mDataGridCell As DataGridCell = New DataGridCell(0, 0)
                dgDetalle.CurrentCell = mDataGridCell
                cmdGrabar.Focus()
            Else
                dgDetalle.TableStyles.Clear()
                dgDetalle.DataSource = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row built from the scratch fields, CheckBox5 and the two TxtMoneda texts. i is
    ''' taken before the add, so it is one past the new row's index: with 3 rows, i becomes 4 and
    ''' the new row is Rows(3).
    ''' </summary>
    Private Sub Makedataset()
        i = detConci.Rows.Count + 1
        newRow1 = detConci.NewRow
        detConci.Rows.Add(newRow1)

        detConci.Rows(i - 1).Item("NUMBOLETA") = Boleta
        detConci.Rows(i - 1).Item("EMISION") = FechaEmision
        detConci.Rows(i - 1).Item("FECHACONCILIACION") = FechaConciliacion

        detConci.Rows(i - 1).Item("TIPOCREDITO") = TipoCredito
        detConci.Rows(i - 1).Item("IMPORTEEFECTIVO") = TxtMoneda1.Text
        detConci.Rows(i - 1).Item("IMPORTECHEQUE") = TxtMoneda2.Text
        detConci.Rows(i - 1).Item("MONEDA") = moneda
        detConci.Rows(i - 1).Item("CONCILIAR") = CheckBox5.Checked
        detConci.Rows(i - 1).Item("TIPOCREDITO") = TipoCredito
        detConci.Rows(i - 1).Item("CODCREDITO") = CodCredito
    End Sub

    ''' <summary>
    ''' A click anywhere on a row flips its CONCILIAR tick; sorting is off, so the hit-test row
    ''' number is the table row. A click on a header or empty area gives row -1, Rows(-1) throws,
    ''' and the empty Catch ignores it. Afterwards each ticked row is selected and the rest
    ''' unselected, so the highlight mirrors the ticks.
    ''' </summary>
    Private Sub dgDetalle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgDetalle.MouseUp
        Try
            Dim dg As DataGrid = CType(sender, DataGrid)
            Dim hti As DataGrid.HitTestInfo = dg.HitTest(e.X, e.Y)
            If detConci.Rows(hti.Row).Item("CONCILIAR") = False Then
                detConci.Rows(hti.Row).Item("CONCILIAR") = True
            Else
                detConci.Rows(hti.Row).Item("CONCILIAR") = False
            End If
            For i = 0 To detConci.Rows.Count - 1
                If detConci.Rows(i).Item("CONCILIAR") = True Then
                    dgDetalle.Select(i)
                Else
                    dgDetalle.UnSelect(i)
                End If
            Next
        Catch Ex As Exception
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when the table is empty. With rows but no tick, it tells the user and sends
    ''' nothing. After confirmation, the whole table goes to Desconciliar, ticked and unticked rows
    ''' alike, with Label2's bank description, the account, the end date, the user and the company.
    ''' </summary>
    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Dim mostrar As frmMensaje
        cantidad = 0
        If detConci.Rows.Count = 0 Then Exit Sub
        For i = 0 To detConci.Rows.Count - 1
            If detConci.Rows(i).Item("CONCILIAR") = True Then
                cantidad = cantidad + 1
            End If
        Next
        If cantidad = 0 Then
            Mensaje("No ha seleccionado ningun Depósito")
            Exit Sub
        End If
        mostrar = New frmMensaje
        mostrar.lblMensaje.Text = "Está seguro de realizar este proceso?"
        mostrar.ShowDialog()
        If mostrar.DialogResult = DialogResult.Yes Then
            If sentCredito.Desconciliar(detConci, RTrim(Label2.Text), RTrim(TextBox2.Text), RTrim(TextBox3.Text), UsuCodigo, EmpCodigo) = True Then
                Mensaje("Proceso realizado correctamente")
            Else
                Mensaje("El proceso no se ha realizado")
            End If
            ' The grid reloads whatever the result, using a condition rebuilt from the current
            ' inputs.
            ArmarCondicion()
        Else
            cmdGrabar.Focus()
        End If
        mostrar.Dispose()
    End Sub

    ''' <summary>
    ''' Looks up the typed number among the last query's deposit numbers, trimming only the table
    ''' side. Exit For leaves item at the 1-based position of the match, so j - 1 is the row index,
    ''' valid in detConci too while both tables hold the same rows in the same order. A match is
    ''' selected, made current and ticked, never unticked, and the box is emptied either way.
    ''' </summary>
    Private Sub buscar_cheque()
        Dim j, item As Integer
        Dim cheque As String
        Dim Encontro As Integer
        Encontro = 0
        If dtDetalle.Rows.Count > 0 Then
            For item = 1 To dtDetalle.Rows.Count
                cheque = Global.Funcion.Cadenas.AllTrim(CStr(dtDetalle.Rows(item - 1).Item("numdeposito")))
                If cheque = TextBox4.Text Then
                    Encontro = 1
                    Exit For
                End If
            Next
        End If

        ' Also reached when dtDetalle is empty, which always reports the number as missing.
        If Encontro = 0 Then
            MsgBox("Numero de Cheque Inexistente")
        Else
            j = item
            Dim mDataGridCell As DataGridCell = New DataGridCell(j - 1, 1)
            dgDetalle.Select(j - 1)
            dgDetalle.CurrentCell = mDataGridCell
            detConci.Rows(j - 1).Item("CONCILIAR") = True
        End If

        TextBox4.Text = ""
    End Sub
    ''' <summary>
    ''' Runs on Validated as well as on Enter; since each search empties the box, a validation that
    ''' follows an Enter search looks for empty text.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        buscar_cheque()
    End Sub

    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = Keys.Enter Then
            buscar_cheque()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Same date mask as the end-date box, used for the start date; Enter moves on to the end date.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim temporalC
        temporalC = "/0123456789" & vbBack & vbCr
        If InStr(temporalC, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = Keys.Enter Then
                TextBox3.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox5.Text = funFecha()
        End If
        If KeyAscii <> Keys.Back And e.KeyChar <> "/" And (TextBox5.Text.Trim.Length = 2 Or TextBox5.Text.Trim.Length = 5) Then
            TextBox5.AppendText("/")
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
    End Sub
End Class
