' Collects a bank, one of its accounts, an optional due-date range, a currency and an exchange
' rate, then shows a Crystal Reports account statement built from them. On load the form styles
' its child controls, clears the fields (which also fills in the default currency and its rate),
' sets the label captions and restores the saved window state and colours. Enter and the Up/Down
' arrows move focus around a ring of six fields, and '*' in a lookup field opens a search whose
' result fills the text, the Tag and a description label. Validated handlers turn typed numbers
' into codes and reject unknown ones, and the Mostrar button checks the fields before building the
' report from each field's Text and Tag.
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports System.Xml
Imports System.IO


Public Class RangoExtractoCuentas
    ''' <summary>
    ''' Builds the report's data source from the form's values in InformeExtractoCuentas.
    ''' </summary>
    Dim TalnoTec As New TalnoTec.Informes
    ''' <summary>
    ''' Runs the number, code and description lookups against the BANCO, CUENTABANCARIA and MONEDA
    ''' tables, always filtered by EmpCodigo.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion
    Dim condiciones As String = "", orden As String = ""
    Dim existencia As Long = 0
    Dim costo As Long = 0
    Dim moneda_informe As Long = 0
    ''' <summary>
    ''' Cleared by Limpiar.
    ''' </summary>
    Dim fecha_ingreso As Boolean

#Region "VARIABLES"
    Dim ann As New Funcion.Sistema
    Dim CargarDatos As Boolean = True
    Dim ds As New DataSet
    Dim Dsdetalle As New DataSet
    ''' <summary>
    ''' Colour names captured by ColorChanged and written back to ElriVo.xml when the form closes.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    ''' <summary>
    ''' candecimales is set by DecimalMoneda and passed to the report as the number of decimals for
    ''' amounts.
    ''' </summary>
    Dim decimales, candecimales As Integer

#End Region

#Region "COLORES"

    ''' <summary>
    ''' Repaints the gradient with the new colours and keeps their names so the Closing handler can
    ''' save them and Configuraciones can rebuild them with Color.FromName.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of a flat background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brush As Drawing.Brush = Nothing
        Try
            Try

                ' LinearGradientBrush throws for an empty rectangle, as when the form is
                ' minimised, and the inner Catch turns that into a skipped paint.
                brush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                    TopLeftColor.Color, _
                    BottomRightColor.Color, _
                    Drawing2D.LinearGradientMode.ForwardDiagonal)

                e.Graphics.FillRectangle(brush, Me.ClientRectangle)

            Catch ex As Exception

            End Try
        Finally
            ' The brush is released even when drawing failed, because the Finally runs after the
            ' swallowed exception.
            If brush IsNot Nothing Then brush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to the client rectangle, so a full repaint is needed whenever the form
    ''' changes size.
    ''' </summary>
    Private Sub Linea_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' Reads the form's saved window state and gradient colours from ElriVo.xml in the folder of
    ''' the executing assembly. A missing file, or a missing configuration or Usuario element, makes
    ''' this throw. Every add element must carry both key and value attributes, because GetNamedItem
    ''' returns Nothing for an absent one.
    ''' </summary>
    Public Sub Configuraciones()
        Dim miAssembly As Reflection.Assembly
        Dim strDirAssemblyOrigen As String
        Dim DirFile As String

        miAssembly = Reflection.Assembly.GetExecutingAssembly

        strDirAssemblyOrigen = miAssembly.Location

        DirFile = strDirAssemblyOrigen

        DirFile = Path.GetDirectoryName(strDirAssemblyOrigen)

        Dim inFile As New System.IO.FileInfo(DirFile & "\ElriVo.xml")

        Dim Doc As XmlDocument = New XmlDocument()


        Doc.Load(inFile.FullName)

        Dim node As XmlNode
        For Each node In Doc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "RangoExtractoCuentas" Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoExtractoCuentasColor1" Then
                    TopLeftColor.Color = System.Drawing.Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoExtractoCuentasColor2" Then
                    BottomRightColor.Color = System.Drawing.Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the window state and colours back into ElriVo.xml on close. It only updates add
    ''' elements that already exist. Keys absent from the file are never created, so those settings
    ''' are not stored.
    ''' </summary>
    Private Sub RangoExtractoCuentas_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim miAssembly As Reflection.Assembly
        Dim strDirAssemblyOrigen As String
        Dim DirFile As String

        miAssembly = Reflection.Assembly.GetExecutingAssembly

        strDirAssemblyOrigen = miAssembly.Location

        DirFile = strDirAssemblyOrigen

        DirFile = Path.GetDirectoryName(strDirAssemblyOrigen)

        Dim inFile As New System.IO.FileInfo(DirFile & "\ElriVo.xml")

        Dim Doc As XmlDocument = New XmlDocument()


        Doc.Load(inFile.FullName)

        Dim node As XmlNode
        For Each node In Doc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "RangoExtractoCuentas" Then
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If node.Attributes.GetNamedItem("key").Value = "RangoExtractoCuentasColor1" Then
                    node.Attributes.GetNamedItem("value").Value = Me.Color1
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoExtractoCuentasColor2" Then
                    node.Attributes.GetNamedItem("value").Value = Me.Color2
                End If

            End If
        Next
        Doc.Save(inFile.FullName)

    End Sub

#Region "FUNCIONES"

    ''' <summary>
    ''' Attached to every direct child by AsignarEventos, so Escape (ASCII 27) closes the form from
    ''' any of them, in addition to each field's own KeyPress handler.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only the direct children of elControl are visited, not controls nested in containers.
    ''' Matching is by the exact type name, so a subclass with another name is left unstyled.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)

        Dim funcion As New Funcion.Funcion
        ' Each font is the configured size plus a quarter point; for example a TAMANO1 of 8 gives
        ' 8.25-point text.
        Dim tamanoTextBox1 As Single = CDbl(TAMANO1) + 0.25
        Dim tamanoTextBox2 As Single = CDbl(TAMANO2) + 0.25
        Dim tamanoTextBox3 As Single = CDbl(TAMANO3) + 0.25
        Dim tamanoTextBox4 As Single = CDbl(TAMANO4) + 0.25

        For Each control As System.Windows.Forms.Control In elControl.Controls
            AddHandler control.KeyPress, AddressOf Salir


            If (control.GetType.Name = "TextBox") Or (control.GetType.Name = "RadioButton") Or (control.GetType.Name = "TxtConta") Or (control.GetType.Name = "ComboBox") Then
                control.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanoTextBox1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ' The colour is assembled from the separate red, green and blue parts that funcion
                ' extracts from the stored colour value.
                control.ForeColor = System.Drawing.Color.FromArgb(funcion.ColorRed(CONCOLOR1), funcion.ColorGreen(CONCOLOR1), funcion.ColorBlue(CONCOLOR1))
            End If

            If (control.GetType.Name = "Label") Or (control.GetType.Name = "GroupBox") Then
                control.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanoTextBox2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                control.ForeColor = System.Drawing.Color.FromArgb(funcion.ColorRed(CONCOLOR2), funcion.ColorGreen(CONCOLOR2), funcion.ColorBlue(CONCOLOR2))
            End If

            If (control.GetType.Name = "CheckBox") Then
                control.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanoTextBox1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                control.ForeColor = System.Drawing.Color.FromArgb(funcion.ColorRed(CONCOLOR4), funcion.ColorGreen(CONCOLOR4), funcion.ColorBlue(CONCOLOR4))
            End If

            If (control.GetType.Name = "Button") Then
                control.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanoTextBox3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                control.ForeColor = System.Drawing.Color.FromArgb(funcion.ColorRed(CONCOLOR3), funcion.ColorGreen(CONCOLOR3), funcion.ColorBlue(CONCOLOR3))
            End If

        Next
    End Sub

    ''' <summary>
    ''' The value "0" means there is nothing to show, so validation routines that return "0" on
    ''' success produce no popup. Any other text appears as a popup that shows and hides itself.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If Not mensaje_desplegar = "0" Then
            Me.WinPopup1.WinPopupTitulo = "ElriVo"
            Me.WinPopup1.WinPopupMensaje = mensaje_desplegar
            Me.WinPopup1.WinPopupAutoHide = True
            Me.WinPopup1.WinPopupGosthSpeed = 25
            Me.WinPopup1.WinPopupAutoShow = True
            Me.WinPopup1.WinPopupGosth = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Resets the form to a blank query. Fecha2 gets today's date before MonedaPredeterminada runs,
    ''' so the default currency's rate is looked up for today.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox19.Text = ""

        Label18.Text = ""

        Label30.Text = ""
        Label12.Text = ""

        ' Zeroed so a result left by an earlier lookup is not taken as a new selection.
        Campo_clave_tablas = 0
        fecha_ingreso = False
        Fecha2.Text = Today.ToShortDateString
        TextBox1.Focus()
        MonedaPredeterminada()
    End Sub

    Sub texto()
        Label1.Text = "Banco*"
        Label13.Text = "Nro. de Cuenta*"
        Label5.Text = "Desde Fecha Vcto."
        Label2.Text = "Hasta Fecha Vcto."
        Label38.Text = "Moneda*"
        Label39.Text = "Cotización"
        cmdActualiza.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
    End Sub

    ''' <summary>
    ''' AsignarEventos runs before Limpiar and texto so styling and the Escape handler are in place
    ''' first. Configuraciones runs last, so the saved window state and colours override the
    ''' designer defaults.
    ''' </summary>
    Private Sub RangoExtractoCuentas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Sets the shared search variables for CUENTABANCARIA, limited to the bank whose code is in
    ''' TextBox1.Tag, then opens the search dialog modally.
    ''' </summary>
    Sub Buscar_Cuenta()
        Dim BusquedaProducto As New BuscarProducto
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        BusquedaProducto.sentencia_where = " CODBANCO = " & TextBox1.Tag & " and CODEMPRESA = "
        BusquedaProducto.Text = "CUENTABANCARIA"
        BusquedaProducto.ShowDialog()
        If BusquedaProducto.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim VarResultadoBusqueda As New Parametros
            VarResultadoBusqueda = BusquedaProducto.ResultadoBusqueda

            ' On OK the chosen account number goes into the Tag, and the visible number and
            ' description are read back from CUENTABANCARIA by that number.
            TextBox2.Tag = VarResultadoBusqueda.CodBuscar

            If TextBox2.Tag <> "" Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo)
            End If
        End If
        BusquedaProducto.Dispose()
    End Sub

    ''' <summary>
    ''' Same search flow as Buscar_Cuenta, but over the Banco table with no extra filter. The chosen
    ''' code goes into TextBox1.Tag and a code of 0 leaves the fields unchanged.
    ''' </summary>
    Sub Buscar_Banco()
        Dim BusquedaProducto As New BuscarProducto
        BusquedaProducto.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        BusquedaProducto.ShowDialog()
        If BusquedaProducto.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Dim VarResultadoBusqueda As New Parametros
            VarResultadoBusqueda = BusquedaProducto.ResultadoBusqueda

            TextBox1.Tag = VarResultadoBusqueda.CodBuscar
            If TextBox1.Tag <> 0 Then
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
            End If
        End If
        BusquedaProducto.Dispose()
    End Sub

    ''' <summary>
    ''' Enter moves to the account field. '*' (ASCII 42) opens the bank lookup, which leaves its
    ''' result in Campo_clave_tablas, where 0 means nothing was chosen and the bank fields are
    ''' cleared.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If

        If KeyAscii = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label18.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            ' Zeroing KeyAscii marks the '*' as consumed, so e.Handled stops it from being typed
            ' into the box.
            KeyAscii = 0
        End If


        If KeyAscii = 0 Then e.Handled = True

    End Sub

    ''' <summary>
    ''' Only letters, accented vowels, digits, '/', '&amp;', '#', '@', '*', Backspace, Enter and
    ''' space are accepted; any other key is suppressed through KeyAscii = 0.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim NoValido

        NoValido = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(Keys.Back) & vbCr & " "

        If InStr(NoValido, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If
        End If

        If KeyAscii = 42 Then
            ' The lookup is limited to accounts of the selected bank. Val of an empty Tag gives 0,
            ' so with no bank chosen the filter reads CODBANCO = 0.
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " + CStr(Val(TextBox1.Tag)) + " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' Accounts are keyed by their number, so the result is read from Campo_numero_tablas,
            ' where the text "0" means nothing was chosen.
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label30.Text = ""
            Else
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
            End If
            KeyAscii = 0
        End If

        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' '*' here shows the date control's own message through Mensaje rather than opening a lookup,
    ''' and the key is not marked handled.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If

        If KeyAscii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then
            TextBox19.Focus()
        End If

        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' '*' opens the currency lookup, which works like the bank lookup. Enter moves to the
    ''' exchange-rate field.
    ''' </summary>
    Private Sub TextBox19_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox19.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TxtMoneda1.Focus()
        End If

        If KeyAscii = 42 Then
            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox19.Tag = 0
                TextBox19.Text = ""
                Label12.Text = ""
            Else
                TextBox19.Tag = Campo_clave_tablas
                TextBox19.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
                Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
            End If
            KeyAscii = 0
        End If

        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Keys are accepted only when they occur in StringCadena; anything else is suppressed. Enter
    ''' moves focus to the Mostrar button.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdActualiza.Focus()
            End If
        End If

        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Up and Down move through the ring TextBox1, TextBox2, Fecha1, Fecha2, TextBox19, TxtMoneda1,
    ''' and wrap at both ends, so Up from the bank goes to the rate field.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
            Case Keys.Down
                Fecha1.Focus()
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                Fecha2.Focus()
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
            Case Keys.Down
                TextBox19.Focus()
        End Select
    End Sub

    Private Sub TextBox19_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox19.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
            Case Keys.Down
                TxtMoneda1.Focus()
        End Select
    End Sub

    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox19.Focus()
            Case Keys.Down
                TextBox1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Validar_Tabla turns the typed bank number into its code in the Tag; a result of 0 means the
    ''' number does not exist, so the user is warned and focus returns to the field.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If Me.TextBox1.Text.Trim <> "" Then
            TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, EmpCodigo)
            Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
            If TextBox1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                TextBox1.Focus()
            End If
        Else
            Label18.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' An account counts as found when its description comes back non-empty. If a bank is filled
    ''' in, the account's CODBANCO must equal the bank code in TextBox1.Tag; both sides go through
    ''' Val, so "007" and 7 match.
    ''' </summary>
    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Dim Cod_banco As String
        If RTrim(TextBox2.Text) <> "" Then
            Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
            If Label30.Text = "" Then
                Mensaje("Codigo No Existe!!!")
                TextBox2.Focus()
            Else
                If RTrim(TextBox1.Text) <> "" Then
                    Cod_banco = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
                    If Val(Cod_banco) <> Val(TextBox1.Tag) Then
                        Mensaje("La Cuenta no corresponde al Banco ingresado")
                        TextBox2.Focus()
                    End If
                End If
            End If
        Else
            Label30.Text = ""
        End If
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    ''' <summary>
    ''' An empty end date is replaced by today, so the exchange-rate lookup and the report always
    ''' receive an end date.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)

        If Fecha2.FechaCadena = "" Then
            Fecha2.Text = Today.ToShortDateString
        End If
    End Sub

    ''' <summary>
    ''' The shared validation routine returns "0" when it has nothing to report. An emptied currency
    ''' falls back to the default one; otherwise the decimals and the rate are reloaded for the
    ''' typed currency.
    ''' </summary>
    Private Sub TextBox19_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdActualiza, TextBox19, Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))

        If TextBox19.Text = "" Then
            MonedaPredeterminada()
        Else
            DecimalMoneda()
            MonedaCotizacion()
        End If

    End Sub

    ''' <summary>
    ''' The report is built only when Validaciones returns True.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Validaciones() = True Then
            InformeExtractoCuentas()
        End If
    End Sub

    ''' <summary>
    ''' Shows the statement of the account between the two due dates, in the chosen currency at
    ''' the rate in TxtMoneda1.
    ''' </summary>
    Public Sub InformeExtractoCuentas()
        Dim ventana As New VerInformes
        Dim ruta As String = ann.AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        reporte = New Reportes.InfExtractoCuentas
        ' The bank goes in as its number, description and code (Tag), the account as number and
        ' description, and the currency as its code, with the rate text and candecimales. The
        ' dates are passed as strings, so an empty Fecha1 reaches the report as an empty string.
        reporte.SetDataSource(TalnoTec.InfExtractoCuentas(ruta & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, _
            TextBox1.Text, Label18.Text, TextBox1.Tag, TextBox2.Text, Label30.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, _
            Val(TextBox19.Tag), TxtMoneda1.Text, candecimales, Label12.Text))
        ' The viewer is shown without blocking, so the form stays usable and each click opens
        ' another viewer window.
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Bank and account are required, while both dates are optional. The order is only checked when
    ''' both are filled; for example Fecha1 10/05 and Fecha2 01/05 is rejected and focus goes to
    ''' Fecha2.
    ''' </summary>
    Function Validaciones() As Boolean
        If TextBox1.Text.Trim = "" Then
            Mensaje("Debe ingresar un banco..verifique..!")
            TextBox1.Focus()
            Return False
        End If

        If TextBox2.Text.Trim = "" Then
            Mensaje("Debe ingresar una cuenta..verifique..!")
            TextBox2.Focus()
            Return False
        End If


        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Return False
            End If
        End If

        Return True
        'True la validacion es correcta, false la validacion posee errores
    End Function

    ''' <summary>
    ''' Builds today's date as day/month/year with two-digit day and month and a four-digit year,
    ''' for example 05/03/2024.
    ''' </summary>
    Private Function funFecha() As String
        funFecha = Format(Now, "dd")
        funFecha = funFecha & "/" & Format(Now, "MM")
        funFecha = funFecha & "/" & Format(Now, "yyyy")
        Return funFecha
    End Function

    Private Sub cmdCerrar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes the first row of the default currency query for its code, number and description.
    ''' DecimalMoneda runs before MonedaCotizacion so the rate field's decimal places are set before
    ''' the rate is written.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        'colocar el name de la moneda predeterminada
        Try

            Dim DataTable As New DataTable

            DataTable = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo).Tables("Table")

            TextBox19.Tag = DataTable.Rows(0).Item("CODMONEDA")
            TextBox19.Text = DataTable.Rows(0).Item("NUMMONEDA")
            Label12.Text = DataTable.Rows(0).Item("DESMONEDA")

            DecimalMoneda()
            MonedaCotizacion()

        Catch ex As Exception
        Finally
            ' Any failure, such as the query returning no rows, is swallowed by the empty Catch.
            ' An empty currency field afterwards is the only sign of it and triggers the warning.
            If TextBox19.Text = "" Then
                Mensaje("No existe una moneda predeterminada, por favor ingrese una")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads the selling rate (COTIZACION1VENTA) of the currency in TextBox19.Tag for the date in
    ''' Fecha2, from the first row returned.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try

            Dim DataTable As New DataTable

            DataTable = funcion.Moneda_Cotizacion(EmpCodigo, CLng(TextBox19.Tag), Fecha2.FechaCadena).Tables("Table")

            TxtMoneda1.TextoSQL(DataTable.Rows(0).Item("COTIZACION1VENTA"))

        Catch e As Exception
            ' A failed lookup, for example no rate row for that date, leaves the rate field empty.
            TxtMoneda1.Text = ""
        Finally
            ' OrElse keeps CDbl from running on an empty field, so either an empty or a zero rate
            ' ends in the same warning.
            If TxtMoneda1.Text = "" OrElse CDbl(TxtMoneda1.Text) = 0 Then
                Mensaje("No existe una cotización cargada para la fecha " & Fecha2.FechaCadena & " , por favor ingrese una")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The two settings come from different sources. The rate field's decimals depend on the
    ''' company-wide flag from DecimalPrincipal, while candecimales depends on the currency's own
    ''' DECIMALES column.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.DecimalPrincipal(EmpCodigo) = False Then
            TxtMoneda1.TxtMonedaDecimales = 0
        Else
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        End If

        ' Only the exact text "0" gives zero decimals. For example, a currency with DECIMALES 0
        ' prints report amounts without decimals even if the rate field shows CANDECIMALESIMPORTE
        ' places.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", TextBox19.Tag, EmpCodigo) = "0" Then
            candecimales = 0
        Else
            candecimales = CANDECIMALESIMPORTE
        End If
    End Sub

End Class
