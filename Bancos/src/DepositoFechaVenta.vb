' Collects report filters (a bank-number range, a credit type, a sale-date range, and a currency
' with its rate) and shows a deposits-by-sale-date report built from them. On load, AsignarEventos
' styles the direct child controls and hooks Escape to close the form, Limpiar resets the fields
' and loads the default currency and its rate, texto sets the captions, and Configuraciones
' applies the window state and gradient colours saved in ElriVo.xml; closing writes those settings
' back. Enter, the arrow keys and '*' move focus or open lookups, and the Validated handlers turn
' typed codes into descriptions and Tag keys. Clicking Mostrar checks the dates, rebuilds the
' shared condiciones string, and hands everything to InformeDepositosRealizados.
Imports System.Windows.Forms
Imports Funcion
Imports BD
Imports System.Text 'StringBuilder
Imports System.drawing
Imports System.Drawing.Drawing2D
Imports Reportes


Public Class DepositoFechaVenta
    ''' <summary>
    ''' Builds the data set that InformeDepositosRealizados binds to the report.
    ''' </summary>
    Dim TalnoTec As New TalnoTec.Informes
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Filter text rebuilt from scratch by ArmarCondicion on each Mostrar click; every clause it
    ''' adds starts with " AND ".
    ''' </summary>
    Dim condiciones As String = ""
    Dim orden As String = ""
    Dim existencia As Long = 0
    Dim costo As Long = 0
    Dim moneda_informe As Long = 0
    Dim fecha_ingreso As Boolean
    Dim ann As New Funcion.Sistema
    Dim CargarDatos As Boolean = True
    Dim ds As New DataSet
    Dim Dsdetalle As New DataSet
    ' CARGO COLORES INICIALES DE LA FORMA EN VARIABLES LOCALES 
    Dim Color1 As String
    ''' <summary>
    ''' Color1 and Color2 hold Color.Name of the two gradient pickers, are set only in ColorChanged,
    ''' and are what the Closing handler writes to ElriVo.xml.
    ''' </summary>
    Dim Color2 As String
    Dim decimales As Integer
    ''' <summary>
    ''' Either 0 or CANDECIMALESIMPORTE, chosen by DecimalMoneda from the currency's DECIMALES
    ''' column, and passed to the report.
    ''' </summary>
    Dim candecimales As Integer

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repainting makes OnPaintBackground redraw with the new colours. Color.Name is a colour
        ' name for a known colour and a hexadecimal ARGB string such as "ff102030" for a custom
        ' one, which LeerColor can read back.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' Errors are swallowed, for example when a zero-size client rectangle makes the brush
    ''' constructor throw, and the brush is always disposed.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim XBrocha As Brush = Nothing
        Try
            XBrocha = New LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(XBrocha, Me.ClientRectangle)
        Catch
        Finally
            If XBrocha IsNot Nothing Then XBrocha.Dispose()
        End Try
    End Sub
    Private Sub Linea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A full refresh is needed because the gradient spans the whole client area, so repainting
        ' only the newly exposed strip would leave mismatched bands.
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. The file and its
    ''' configuration/Usuario element must exist, since Load and Item give no fallback. Only "add"
    ''' nodes are read, and each needs key and value attributes.
    ''' </summary>
    Public Sub Configuraciones()
        Dim thisAssembly As System.Reflection.Assembly
        thisAssembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim dir_ejec As String = thisAssembly.Location
        Dim directorio As String = dir_ejec
        directorio = IO.Path.GetDirectoryName(dir_ejec)
        Dim fInfo As New IO.FileInfo(directorio & "\ElriVo.xml")
        Dim xmlDoc As System.Xml.XmlDocument
        xmlDoc = New System.Xml.XmlDocument
        Dim xmlNode As System.Xml.XmlNode
        xmlDoc.Load(fInfo.FullName)
        ' Three keys are recognised: DepositosRealizados, where only "1" maximises and any other
        ' value restores normal size, and the two colour keys, whose values go through LeerColor.
        ' Other keys are ignored.
        For Each xmlNode In xmlDoc.Item("configuration").Item("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = "DepositosRealizados" Then
                    If xmlNode.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = "DepositosRealizadosColor1" Then
                    Me.TopLeftColor.Color = LeerColor(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = "DepositosRealizadosColor2" Then
                    Me.BottomRightColor.Color = LeerColor(xmlNode.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Reads a colour saved by its Name: a known colour name, or the hexadecimal ARGB name of a
    ''' custom colour.
    ''' </summary>
    Private Function LeerColor(ByVal valor As String) As System.Drawing.Color
        ' A known name such as "Red" is returned as is. Otherwise the text is tried as hex ARGB,
        ' so "ff102030" parses to a negative Integer and gives alpha FF, red 10, green 20 and blue
        ' 30. A value that is neither is returned as FromName produced it.
        Dim c As System.Drawing.Color = System.Drawing.Color.FromName(valor)
        Dim argb As Integer
        If Not c.IsKnownColor AndAlso Integer.TryParse(valor, System.Globalization.NumberStyles.HexNumber, Nothing, argb) Then c = System.Drawing.Color.FromArgb(argb)
        Return c
    End Function
    ''' <summary>
    ''' Opens the same ElriVo.xml and overwrites the value of the three keys in place before saving.
    ''' Keys missing from the file are not added, and this runs on Closing so WindowState still
    ''' shows how the user left the form.
    ''' </summary>
    Private Sub DepositosRealizados_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim thisAssembly As System.Reflection.Assembly
        thisAssembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim dir_ejec As String = thisAssembly.Location
        Dim directorio As String = dir_ejec
        directorio = IO.Path.GetDirectoryName(dir_ejec)
        'Se crea un objeto FileInfo para obtener informacion del archivo
        Dim fInfo As New IO.FileInfo(directorio & "\ElriVo.xml")
        'Declarar un nuevo documento del lenguaje Extensible Markup Language (XML).
        Dim xmlDoc As System.Xml.XmlDocument
        xmlDoc = New System.Xml.XmlDocument
        Dim xmlNode As System.Xml.XmlNode
        xmlDoc.Load(fInfo.FullName)
        For Each xmlNode In xmlDoc.Item("configuration").Item("Usuario")
            If xmlNode.Name = "add" Then
                If xmlNode.Attributes.GetNamedItem("key").Value = "DepositosRealizados" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        xmlNode.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xmlNode.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = "DepositosRealizadosColor1" Then
                    ' Stores whatever ColorChanged last put in Color1, in the same Name format
                    ' that LeerColor reads on the next load.
                    xmlNode.Attributes.GetNamedItem("value").Value = Color1
                End If
                If xmlNode.Attributes.GetNamedItem("key").Value = "DepositosRealizadosColor2" Then
                    xmlNode.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next

        'Finalmente guardar el documento XML.
        xmlDoc.Save(fInfo.FullName)
    End Sub

    ''' <summary>
    ''' Attached by AsignarEventos to every direct child control. Character 27 is Escape, which
    ''' closes the form from any of them.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Walks only the direct children of elControl, with no recursion, so controls nested inside a
    ''' GroupBox keep their own font and colour. Controls are matched by exact runtime type name,
    ''' and each family gets a font 0.25 points larger than its TAMANO setting and a fore colour
    ''' built from the red, green and blue parts of its CONCOLOR setting.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        Dim sentFuncion As New Funcion.Funcion
        Dim TAMANO11, TAMANO22, TAMANO33, TAMANO44 As Single

        TAMANO11 = TAMANO1 + 0.25
        TAMANO22 = TAMANO2 + 0.25
        TAMANO33 = TAMANO3 + 0.25
        TAMANO44 = TAMANO4 + 0.25
        Dim Controles As System.Windows.Forms.Control
        For Each Controles In elControl.Controls

            AddHandler Controles.KeyPress, AddressOf Salir
            ' Text inputs (TextBox, RadioButton, TxtConta and ComboBox) share size TAMANO1 and
            ' colour CONCOLOR1. Labels and group boxes use set 2, check boxes use size 1 with
            ' colour 4, and buttons use set 3.
            If Controles.GetType.Name = "TextBox" Or Controles.GetType.Name = "RadioButton" Or Controles.GetType.Name = "TxtConta" Or Controles.GetType.Name = "ComboBox" Then
                Controles.Font = New System.Drawing.Font("Microsoft Sans Serif", TAMANO11, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Controles.ForeColor = System.Drawing.Color.FromArgb(CInt(CByte(sentFuncion.ColorRed(CONCOLOR1))), CInt(CByte(sentFuncion.ColorGreen(CONCOLOR1))), CInt(CByte(sentFuncion.ColorBlue(CONCOLOR1))))
            End If
            If Controles.GetType.Name = "Label" Or Controles.GetType.Name = "GroupBox" Then
                Controles.Font = New System.Drawing.Font("Microsoft Sans Serif", TAMANO22, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Controles.ForeColor = System.Drawing.Color.FromArgb(CInt(CByte(sentFuncion.ColorRed(CONCOLOR2))), CInt(CByte(sentFuncion.ColorGreen(CONCOLOR2))), CInt(CByte(sentFuncion.ColorBlue(CONCOLOR2))))
            End If
            If Controles.GetType.Name = "CheckBox" Then
                Controles.Font = New System.Drawing.Font("Microsoft Sans Serif", TAMANO11, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Controles.ForeColor = System.Drawing.Color.FromArgb(CInt(CByte(sentFuncion.ColorRed(CONCOLOR4))), CInt(CByte(sentFuncion.ColorGreen(CONCOLOR4))), CInt(CByte(sentFuncion.ColorBlue(CONCOLOR4))))
            End If
            'button
            If Controles.GetType.Name = "Button" Then
                Controles.Font = New System.Drawing.Font("Microsoft Sans Serif", TAMANO33, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Controles.ForeColor = System.Drawing.Color.FromArgb(CInt(CByte(sentFuncion.ColorRed(CONCOLOR3))), CInt(CByte(sentFuncion.ColorGreen(CONCOLOR3))), CInt(CByte(sentFuncion.ColorBlue(CONCOLOR3))))
            End If
        Next
    End Sub
    ''' <summary>
    ''' The string "0" means there is nothing to report, so validation helpers that return "0" show
    ''' no popup. Any other text is shown in WinPopup1, which appears on its own and then fades and
    ''' hides.
    ''' </summary>
    Sub Mensaje(ByVal mensaje_desplegar As String)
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
    ''' Resets every filter to empty and Campo_clave_tablas to 0. The to-date is set to today before
    ''' MonedaPredeterminada runs because MonedaCotizacion looks up the rate for the date in Fecha2.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        TextBox19.Text = ""
        Label30.Text = ""
        Label4.Text = ""
        Label6.Text = ""
        Label12.Text = ""

        Campo_clave_tablas = 0
        fecha_ingreso = False
        Fecha2.Text = Today.ToShortDateString
        MonedaPredeterminada()

        TextBox1.Focus()

    End Sub
    Sub texto()
        Label13.Text = "Desde Tipo Crédito"
        Label1.Text = "Desde Banco"
        Label3.Text = "Hasta Banco"
        Label5.Text = "Desde Fecha Venta"
        Label2.Text = "Hasta Fecha Venta"

        Label38.Text = "Moneda*"
        Label39.Text = "Cotización"

        cmdActualiza.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
    End Sub
    ''' <summary>
    ''' Order matters: controls are styled first, then fields and currency are loaded, then captions
    ''' are set, and finally the saved window state and colours are applied.
    ''' </summary>
    Private Sub DepositosRealizados_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Keys absent from StringCadena are swallowed by setting KeyAscii to 0, which then marks
        ' the event handled. Enter moves on to Fecha1 only when it passes that filter.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then KeyAscii = 0 Else If KeyAscii = 13 Then Fecha1.Focus()
        ' Character 42 is '*', which opens the credit-type lookup. Campo_clave_tablas holds the
        ' key of the chosen row, or 0 when nothing was picked.
        If KeyAscii = 42 Then
            KeyAscii = 0
            MdBuscador.Buscar_Tabla("TIPOCREDITO", "DESTIPOCREDITO", "CODTIPOCREDITO", "NUMTIPOCREDITO", "Buscar Tipo de Crédito", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label30.Text = ""
            Else
                TextBox2.Tag = Campo_clave_tablas
                ' Tag keeps the internal key, while the box shows NUMTIPOCREDITO, the value
                ' ArmarCondicion filters on, and Label30 shows the description.
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", Campo_clave_tablas, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", Campo_clave_tablas, EmpCodigo)
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True

    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then Fecha2.Focus()
        ' '*' in a date box shows the control's own Mensaje again instead of opening a lookup.
        If KeyAscii = 42 Then Mensaje(Fecha1.Mensaje)

    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then TextBox19.Focus()
        If KeyAscii = 42 Then Mensaje(Fecha2.Mensaje)
    End Sub
    Private Sub TextBox19_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox19.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then TxtMoneda1.Focus()
        If KeyAscii = 42 Then
            ' Picking a currency here only fills the code and description. The decimals and rate
            ' are reloaded by TextBox19_Validated when focus leaves the box.
            MdBuscador.Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox19.Tag = 0
                TextBox19.Text = ""
                Label12.Text = ""
            Else
                TextBox19.Tag = Campo_clave_tablas
                TextBox19.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
                Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
            End If
            ' Clearing KeyAscii stops the '*' from being typed into the currency box.
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True

    End Sub
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Filtered through StringCadena the same way as TextBox2. Enter jumps to the Mostrar
        ' button.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then KeyAscii = 0 Else If KeyAscii = 13 Then cmdActualiza.Focus()
        If KeyAscii = 0 Then e.Handled = True
    End Sub


    ''' <summary>
    ''' Down arrow moves along TextBox1, TextBox3, TextBox2, Fecha1, Fecha2, TextBox19, TxtMoneda1,
    ''' and Up goes back. From TxtMoneda1, Down wraps to TextBox2, so TextBox1 is reached by arrows
    ''' only through Up from TextBox3.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode

            Case Keys.Up
                TxtMoneda1.Focus()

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

    ''' <summary>
    ''' Down wraps around to TextBox2, the credit-type box, not to TextBox1.
    ''' </summary>
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox19.Focus()

            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Dates are compared only when both are filled. Equal dates pass because the check is strict;
    ''' a to-date of the 9th with a from-date of the 10th fails, shows the message and returns focus
    ''' to Fecha2.
    ''' </summary>
    Function Validaciones() As Boolean
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then Mensaje("La fecha debe ser mayor") : Fecha2.Focus() : Return False
        End If

        Return True
    End Function
    Private Sub ArmarCondicion()
        ' Starts empty on each run so filters from an earlier click cannot build up.
        condiciones = ""

        ' Bank bounds are inclusive and compared on NUMBANCO. With only one box filled, just that
        ' side is bounded, and single quotes are doubled inside the literals.
        If TextBox1.Text.Length <> 0 And TextBox3.Text.Length <> 0 Then condiciones += " AND B.NUMBANCO >= '" & TextBox1.Text.Replace("'", "''") & "'  AND B.NUMBANCO <= '" & TextBox3.Text.Replace("'", "''") & "' "
        If TextBox1.Text.Length <> 0 And TextBox3.Text.Length = 0 Then condiciones += " AND B.NUMBANCO >= '" & TextBox1.Text.Replace("'", "''") & "'"
        If TextBox1.Text.Length = 0 And TextBox3.Text.Length <> 0 Then condiciones += " AND B.NUMBANCO <= '" & TextBox3.Text.Replace("'", "''") & "' "


        If TextBox2.Text.Length <> 0 Then condiciones += " AND E.NUMTIPOCREDITO = '" & TextBox2.Text.Replace("'", "''") & "' "
        ' The from-date starts at 00:00:00 and the to-date ends at 23:59:59, so both end days are
        ' included in full; equal dates cover that whole single day.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then condiciones += " AND CR.FECHAVENTA >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) AND CR.FECHAVENTA <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena = "" Then condiciones += " AND CR.FECHAVENTA >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) "
        If Fecha1.FechaCadena = "" And Fecha2.FechaCadena <> "" Then condiciones += " AND CR.FECHAVENTA <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        ' Always added, so rows without a sale date are excluded and the condition is never empty,
        ' even when no filter is filled.
        condiciones += " AND CR.FECHAVENTA IS NOT NULL"
    End Sub

    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' descripcion_rango fills Label30 from the typed code and returns the text to show, or "0"
        ' for nothing.
        Mensaje(funcion.descripcion_rango(TextBox2, Label30, "NUMTIPOCREDITO", "TIPOCREDITO", "DESTIPOCREDITO", Principal.EmpCodigo))
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        ' Leaving the to-date blank resets it to today, so the upper date bound is normally
        ' present.
        If Fecha2.FechaCadena = "" Then Fecha2.Text = Today.ToShortDateString
    End Sub

    Private Sub TextBox19_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.Validated
        ' An empty currency falls back to the default one. Otherwise the decimals are set before
        ' the rate, so TxtMoneda1 already has its decimal count when the rate is written.
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdActualiza, TextBox19, Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        If TextBox19.Text = "" Then
            MonedaPredeterminada()
        Else
            DecimalMoneda()
            MonedaCotizacion()

        End If
    End Sub

    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click

        ' In a single-line If, both statements after Then run only when Validaciones returns True.
        If Validaciones() Then ArmarCondicion() : InformeDepositosRealizados()

    End Sub

    ''' <summary>
    ''' Shows the deposits of the filter built by ArmarCondicion by sale date
    ''' (InfDepositosFechaVenta), in the currency of TextBox19 at the rate of TxtMoneda1.
    ''' </summary>
    Public Sub InformeDepositosRealizados()
        Dim path As String
        Dim frm As VerInformes
        Dim objSistema As New Funcion.Sistema
        path = objSistema.AppPath(False)
        ' DsBalance.xsd sits beside the program, or one folder up when it runs from a "bin" folder.
        If path.EndsWith("bin") Then path = path.Substring(0, path.Length - 4)
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfDepositosFechaVenta
        ' Val turns an empty or non-numeric currency Tag into 0. The report receives the display
        ' texts of the filters together with the condiciones string and the decimal count.
        reporte.SetDataSource(TalnoTec.InfDepositosFechaVenta(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, TxtMoneda1.Text, CLng(Val(TextBox19.Tag)), TextBox19.Text, Label12.Text, candecimales, condiciones, Label30.Text))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        ' Show is modeless, so several report windows can stay open while this form remains
        ' usable.
        frm.Show()
        frm.TextBox1.Focus()
    End Sub
    Private Function funFecha() As String
        Dim fechaActual As String
        ' Builds the current date as two-digit day, two-digit month and four-digit year separated
        ' by slashes, for example 05/03/ followed by the year.
        fechaActual = Format(Now, "dd")
        fechaActual = fechaActual & "/" & Format(Now, "MM")
        fechaActual = fechaActual & "/" & Format(Now, "yyyy")
        Return fechaActual
    End Function
    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub MonedaPredeterminada()
        Try
            Dim tabla As New DataTable
            ' Uses row 0 of the table named "Table". If no default currency exists, Rows(0)
            ' throws, the Catch swallows it, and TextBox19 stays empty.
            tabla = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo).Tables("Table")
            TextBox19.Tag = tabla.Rows(0).Item("CODMONEDA")
            TextBox19.Text = tabla.Rows(0).Item("NUMMONEDA")
            Label12.Text = tabla.Rows(0).Item("DESMONEDA")

            DecimalMoneda()
            MonedaCotizacion()

        Catch
        Finally
            ' Runs whether or not the load failed, so an empty currency box always produces the
            ' warning.
            If TextBox19.Text = "" Then
                Mensaje("No existe una moneda predeterminada, por favor ingrese una")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Loads the selling rate of the currency in TextBox19.Tag for the date in Fecha2. On any
    ''' failure TxtMoneda1 is cleared so no earlier rate remains.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim tabla As New DataTable
            tabla = funcion.Moneda_Cotizacion(EmpCodigo, TextBox19.Tag, Fecha2.FechaCadena).Tables("Table")
            TxtMoneda1.TextoSQL(tabla.Rows(0).Item("COTIZACION1VENTA"))
        Catch ex As Exception
            TxtMoneda1.Text = ""
        Finally
            ' OrElse means the numeric comparison with 0 runs only when the box has text. A rate
            ' that converts to zero triggers the same warning as a missing one.
            If TxtMoneda1.Text = "" OrElse TxtMoneda1.Text = 0 Then Mensaje("No existe una cotización cargada para la fecha " & Fecha2.FechaCadena & " , por favor ingrese una")
        End Try
    End Sub

    Private Sub DecimalMoneda()
        ' The rate box's decimals follow the company setting from DecimalPrincipal, while
        ' candecimales follows the selected currency: a DECIMALES value of "0" gives 0, and
        ' anything else gives CANDECIMALESIMPORTE.
        If funcion.DecimalPrincipal(EmpCodigo) = False Then TxtMoneda1.TxtMonedaDecimales = 0 Else TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", TextBox19.Tag, EmpCodigo) = "0" Then candecimales = 0 Else candecimales = CANDECIMALESIMPORTE
    End Sub


    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()

            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter moves to TextBox3. '*' opens the bank lookup and is not typed into the box.
        If KeyAscii = 13 Then TextBox3.Focus()
        If KeyAscii = 42 Then
            MdBuscador.Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label4.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label4.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If TextBox1.Text.Trim <> "" Then
            ' Looks up the typed number by NUMBANCO. A Tag of 0 from Validar_Tabla means the code
            ' does not exist, so the message is shown and focus returns to the box. ArmarCondicion
            ' still filters on the Text, not on the Tag.
            Label4.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
            TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
            If TextBox1.Tag = 0 Then Mensaje("Codigo No Existe!!!") : TextBox1.Focus()
        Else
            ' Clearing the box empties the label but leaves the Tag as it was.
            Label4.Text = ""
        End If
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()

            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter moves on to TextBox2. '*' opens the same bank lookup as TextBox1, but fills the
        ' upper bound and Label6.
        If KeyAscii = 13 Then TextBox2.Focus()
        If KeyAscii = 42 Then
            MdBuscador.Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox3.Tag = 0
                TextBox3.Text = ""
                Label6.Text = ""
            Else
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label6.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If TextBox3.Text.Trim <> "" Then

            ' Same check as TextBox1_Validated, applied to the upper bank bound, with Label6
            ' holding its description.
            Label6.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "NUMBANCO", TextBox3.Text, EmpCodigo)
            TextBox3.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox3.Text, EmpCodigo)
            If TextBox3.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                TextBox3.Focus()
            End If
        Else

            Label6.Text = ""
        End If
    End Sub


End Class
