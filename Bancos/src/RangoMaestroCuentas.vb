' Form that collects a range of bank codes and a report currency with its exchange rates, then
' shows an accounts-master report for that range. On load it styles the top-level controls, clears
' the inputs, loads the default currency with today's rates, and applies the saved window state
' and gradient colours from an XML settings file beside the executable; closing writes them back.
' The bank and currency boxes accept '*' to open a lookup, and Enter and the arrow keys move focus
' in a fixed cycle. Validated handlers turn each typed code into the key held in that box's Tag.
' The show button builds the SQL fragment in condiciones from the bank range and passes it, with
' the Tag keys, rates and labels, to the report data source.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports TalnoTec.Informes
Imports System.Xml
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms.Screen
Imports Funcion.Funcion
Imports Funcion.Sistema
Imports Reportes
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Public Class RangoMaestroCuentas
    Dim TalnoTec As New TalnoTec.Informes
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' SQL fragment of AND clauses on B.NUMBANCO. ArmarConsulta rebuilds it on each show and it is
    ''' passed to the report builder; an empty string means no bank filter.
    ''' </summary>
    Dim condiciones As String = ""
    Dim orden As String = ""
    Dim existencia As Long = 0
    Dim costo As Long = 0
    Dim moneda_informe As Long = 0
    Dim fecha_ingreso As Boolean
    Dim ann As New Funcion.Sistema
    Dim CargarDatos As Boolean = True
    Dim ds As New Data.DataSet
    Dim Dsdetalle As New Data.DataSet
    ''' <summary>
    ''' Colour names of the two gradient ends. ColorChanged sets them, and they are written to the
    ''' settings file when the form closes.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Dim decimales As Integer
    Dim candecimales As Integer
    ''' <summary>
    ''' Currency code values loaded in Limpiar from MONEDA1 and MONEDA2. mon1 seeds TextBox3.Tag in
    ''' cargamoneda, and both are handed to the report.
    ''' </summary>
    Dim mon1 As String
    Dim mon2 As String
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) _
     Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        ' Refresh redraws the whole background, so the gradient takes the new colour at once.
        Me.Refresh()
        ' Name is a known colour's name or, for a custom colour, its hex ARGB text, which
        ' ColorDesdeNombre reads back when the settings load.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the client area as a diagonal gradient between the two colour pickers instead of a
    ''' flat back colour.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim b As Brush = Nothing
        ' The empty Catch keeps painting from failing, for example when the form is minimised and
        ' the client rectangle has zero size, which the gradient brush constructor rejects. The
        ' Finally still disposes any brush that was made.
        Try
            b = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then b.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' A resize only invalidates the newly exposed strip, so the whole form is refreshed to stretch
    ''' the gradient across the new size.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly and applies the add entries
    ''' under configuration/Usuario. A value of "1" maximises the form and any other value leaves it
    ''' normal. Colours are stored by name for Color.FromName. A missing file, a missing Usuario
    ''' element, or an add node without key or value attributes throws here.
    ''' </summary>
    Public Sub Configuraciones()
        ' The settings file is looked up in the folder of the running assembly, not in the working
        ' directory.
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim strRutaEjec As String = asm.Location

        Dim startPath As String = strRutaEjec
        startPath = Path.GetDirectoryName(strRutaEjec)
        Dim direxe000 As New FileInfo(startPath & "\ElriVo.xml")
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.Load(direxe000.FullName)
        Dim xmlserver As XmlNode
        For Each xmlserver In xmlDoc.Item("configuration").Item("Usuario")
            ' Only add nodes are read. Each key is compared on its own, so keys for other forms in
            ' the same section are passed over.
            If xmlserver.Name = "add" Then
                If xmlserver.Attributes.GetNamedItem("key").Value = "RangoMaestroCuentas" Then
                    If xmlserver.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If xmlserver.Attributes.GetNamedItem("key").Value = "RangoMaestroCuentasColor1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(xmlserver.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If xmlserver.Attributes.GetNamedItem("key").Value = "RangoMaestroCuentasColor2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(xmlserver.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Resolves a stored colour name. A custom colour is stored as its hex ARGB name, which
    ''' Color.FromName does not know, so that name is read back as an ARGB value.
    ''' </summary>
    Private Function ColorDesdeNombre(ByVal nombre As String) As Color
        Dim c As Color = Color.FromName(nombre)
        Dim argb As Integer
        If Not c.IsKnownColor AndAlso Integer.TryParse(nombre, Globalization.NumberStyles.HexNumber, Nothing, argb) Then
            c = Color.FromArgb(argb)
        End If
        Return c
    End Function
    ''' <summary>
    ''' Mirrors Configuraciones: it loads the same file, overwrites the value attributes of this
    ''' form's three keys and saves. A key missing from the file is not added, so it is never saved.
    ''' </summary>
    Private Sub RangoMaestroCuentas_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim strRutaEjec As String = asm.Location

        Dim startPath As String = strRutaEjec
        startPath = Path.GetDirectoryName(strRutaEjec)
        Dim direxe000 As New FileInfo(startPath & "\ElriVo.xml")
        Dim xmlDoc As XmlDocument = New XmlDocument
        xmlDoc.Load(direxe000.FullName)
        Dim xmlserver As XmlNode
        For Each xmlserver In xmlDoc.Item("configuration").Item("Usuario")
            If xmlserver.Name = "add" Then
                If xmlserver.Attributes.GetNamedItem("key").Value = "RangoMaestroCuentas" Then
                    ' Maximised is stored as "1". Normal and minimised both store "0", so a form
                    ' closed while minimised reopens normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        xmlserver.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        xmlserver.Attributes.GetNamedItem("value").Value = "0"
                    End If

                End If
                If xmlserver.Attributes.GetNamedItem("key").Value = "RangoMaestroCuentasColor1" Then
                    xmlserver.Attributes.GetNamedItem("value").Value = Color1
                End If
                If xmlserver.Attributes.GetNamedItem("key").Value = "RangoMaestroCuentasColor2" Then
                    xmlserver.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next
        ' The whole document is saved, so entries for other keys stay as they were.
        xmlDoc.Save(direxe000.FullName)
    End Sub
    ''' <summary>
    ''' AsignarEventos attaches this to every top-level control's KeyPress, so Escape pressed in any
    ''' of them closes the form. Keys.Escape is 27, the same as the Escape character code.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub
    'Procedimiento que recorre los controles del Formulario y les asigna eventos
    Private Sub AsignarEventos(ByVal elControl As Control)
        ' Applies font and colour by exact type name to the direct children of elControl only.
        ' Controls inside a GroupBox or panel are not visited, and a subclass whose type name
        ' differs gets only the Escape handler.
        Dim funcionColor As New Funcion.Funcion
        ' Each configured size grows by a quarter point; for example, a TAMANO1 of 8 gives 8.25.
        Dim fuente1 As Single = CType(TAMANO1 + 0.25, Single)
        Dim fuente2 As Single = CType(TAMANO2 + 0.25, Single)
        Dim fuente3 As Single = CType(TAMANO3 + 0.25, Single)
        Dim fuente4 As Single = CType(TAMANO4 + 0.25, Single)

        Dim ctrl As Control
        For Each ctrl In elControl.Controls
            AddHandler ctrl.KeyPress, AddressOf Salir
            If ctrl.GetType().Name = "TextBox" Or ctrl.GetType().Name = "RadioButton" Or ctrl.GetType().Name = "TxtConta" Or ctrl.GetType().Name = "ComboBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", fuente1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ' The shared helper splits each CONCOLOR value into red, green and blue parts,
                ' which are rebuilt here as an opaque colour.
                ctrl.ForeColor = Color.FromArgb(funcionColor.ColorRed(CONCOLOR1), funcionColor.ColorGreen(CONCOLOR1), funcionColor.ColorBlue(CONCOLOR1))
            End If
            If ctrl.GetType().Name = "Label" Or ctrl.GetType().Name = "GroupBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", fuente2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(funcionColor.ColorRed(CONCOLOR2), funcionColor.ColorGreen(CONCOLOR2), funcionColor.ColorBlue(CONCOLOR2))
            End If
            If ctrl.GetType().Name = "CheckBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", fuente1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(funcionColor.ColorRed(CONCOLOR4), funcionColor.ColorGreen(CONCOLOR4), funcionColor.ColorBlue(CONCOLOR4))
            End If
            If ctrl.GetType().Name = "Button" Then
                ctrl.Font = New Font("Microsoft Sans Serif", fuente3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctrl.ForeColor = Color.FromArgb(funcionColor.ColorRed(CONCOLOR3), funcionColor.ColorGreen(CONCOLOR3), funcionColor.ColorBlue(CONCOLOR3))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The text "0" is treated as no message; any other text is shown in the auto-hiding popup.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar = "0" Then
        Else
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True ' Boolean
            WinPopup1.WinPopupGosthSpeed = 25 ' Integer
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True ' Boolean
        End If
    End Sub
    ''' <summary>
    ''' Resets the inputs to the default report currency. mon1 and mon2 are looked up from MONEDA1
    ''' and MONEDA2, cargamoneda fills TextBox3 from mon1 and loads its rates, and focus returns to
    ''' the first bank box. The shared lookup result Campo_clave_tablas is cleared too.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TxtMoneda2.Text = ""
        Label18.Text = ""
        Label30.Text = ""
        TxtMoneda3.Text = ""
        Campo_clave_tablas = 0
        fecha_ingreso = False
        mon1 = sentFuncion.Descripcion_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", MONEDA1, EmpCodigo)
        mon2 = sentFuncion.Descripcion_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", MONEDA2, EmpCodigo)
        cargamoneda()
        MonedaCotizacion()

        TextBox1.Focus()
        ' The second-rate box is shown again here, even though TextBox3_Validated hides it for
        ' currencies other than GS.
        Label5.Visible = True
        TxtMoneda3.Visible = True
    End Sub
    Public Sub texto()
        Label1.Text = "Desde Banco*"
        Label13.Text = "Hasta Banco*"
        Label2.Text = "Moneda*"
        Label4.Text = "Cotizacion1"
        Label5.Text = "Cotizacion2"
        cmdActualiza.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
    End Sub
    ''' <summary>
    ''' Controls are styled before their text is reset, and the saved window state and colours are
    ''' applied last.
    ''' </summary>
    Private Sub RangoMaestroCuentas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' Enter moves to the upper bank box. '*' (code 42) opens the bank lookup, whose chosen key
    ''' comes back in the shared Campo_clave_tablas, or 0 when nothing was picked. The key code is
    ''' then set to 0 so that Handled swallows the '*' instead of typing it.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyascii As Short = Asc(e.KeyChar)
        If keyascii = 13 Then
            TextBox2.Focus()
        End If
        If keyascii = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", String.Empty)
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label18.Text = ""
            Else
                ' Tag keeps the bank key, while the box shows the bank number and Label18 its
                ' description.
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            keyascii = 0
        End If

        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The lookup dialog reads the shared CodigoBus, NumCodigoBus, DescripcionBus and
    ''' NombretablaBus values, so they must be set before ShowDialog. The picked key comes back in
    ''' ResultadoBusqueda.CodBuscar; a key of 0 leaves the text and label as they were.
    ''' </summary>
    Public Sub Buscar_Banco()

        Dim f2 As New BuscarProducto
        f2.Text = "BANCOS"
        CodigoBus = "Codbanco" ' a diferencia de los textbox, se refiere al campo de la Tabla
        NumCodigoBus = "NumBanco" 'Tabla.campo
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        ' Show the dialog, and wait for the response.
        f2.ShowDialog()

        ' Check for the proper return value.
        If f2.DialogResult = DialogResult.OK Then
            Dim r As Parametros
            r = f2.ResultadoBusqueda
            TextBox1.Tag = r.CodBuscar
            If TextBox1.Tag <> 0 Then
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
            End If
        End If

        ' Dispose.
        f2.Dispose()
    End Sub
    ''' <summary>
    ''' Only the characters in Cadena pass; any other key is set to 0 and swallowed. Enter moves to
    ''' the currency box, and '*' opens the bank lookup for the upper end of the range, as in
    ''' TextBox1_KeyPress.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim AsciiChars As Short = Asc(e.KeyChar)
        Dim Cadena As Object
        Cadena = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(System.Windows.Forms.Keys.Back) & Chr(System.Windows.Forms.Keys.Enter) & " "
        If InStr(Cadena, Chr(AsciiChars)) = 0 Then
            AsciiChars = 0
        Else
            If AsciiChars = 13 Then '-- si se presiona enter para pasar al siguiente control
                TextBox3.Focus()
            End If
        End If
        If AsciiChars = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", String.Empty)
            If Campo_clave_tablas = 0 Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label30.Text = ""
            Else
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            AsciiChars = 0
        End If
        If AsciiChars = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Binds TextBox3 to the NUMCODIGO column of the row found for mon1, so the box shows that
    ''' currency's number. mon1 is then stored in Tag as the key that MonedaCotizacion and the
    ''' report read.
    ''' </summary>
    Private Sub cargamoneda()
        Dim ds As New Data.DataSet
        ds.Dispose()
        ds.Clear()
        ' Existing bindings are cleared first, because adding a second binding to the same Text
        ' property throws, and Limpiar runs this on every reset.
        TextBox3.DataBindings.Clear()
        ds = sentFuncion.DsRecorrerTabla(" RTRIM (NUMMONEDA)", "MONEDA", "CODMONEDA", mon1, EmpCodigo)
        TextBox3.Tag = mon1
        TextBox3.DataBindings.Add(New Binding("Text", ds, "Table.NUMCODIGO"))
        ' This binding is left in place, unlike the rate boxes in MonedaCotizacion, whose bindings
        ' are removed at once.
        TextBox3.Text = TextBox3.Text.Trim
        TextBox3.Text = TextBox3.Text.ToUpper
        Label3.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", mon1, EmpCodigo)
        MonedaCotizacion()

    End Sub

    ''' <summary>
    ''' Same lookup as Buscar_Banco, but it fills the upper bank box and Label30.
    ''' </summary>
    Public Sub Buscar_Banco1()

        Dim f2 As New BuscarProducto
        f2.Text = "BANCOS"
        CodigoBus = "Codbanco" ' a diferencia de los textbox, se refiere al campo de la Tabla
        NumCodigoBus = "NumBanco" 'Tabla.campo
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        ' Show the dialog, and wait for the response.
        f2.ShowDialog()

        ' Check for the proper return value.
        If f2.DialogResult = DialogResult.OK Then
            Dim r As Parametros
            r = f2.ResultadoBusqueda
            TextBox2.Tag = r.CodBuscar
            If TextBox2.Tag <> 0 Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox2.Tag, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox2.Tag, EmpCodigo)
            End If
        End If

        ' Dispose.
        f2.Dispose()
    End Sub
    ''' <summary>
    ''' Lookup over bank accounts, filtered by the lower bank key in TextBox1.Tag. The picked
    ''' account number becomes TextBox2.Tag and is compared as text, not with 0.
    ''' </summary>
    Public Sub Buscar_Cuenta()

        Dim f2 As New BuscarProducto
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta" 'Tabla.campo
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        f2.sentencia_where = " CODBANCO = " & TextBox1.Tag & " and CODEMPRESA = "
        f2.Text = "CUENTABANCARIA"
        ' Show the dialog, and wait for the response.
        f2.ShowDialog()

        ' Check for the proper return value.
        If f2.DialogResult = DialogResult.OK Then
            Dim r As Parametros
            r = f2.ResultadoBusqueda
            TextBox2.Tag = r.CodBuscar
            If TextBox2.Tag <> "" Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo)
            End If
        End If

        ' Dispose.
        f2.Dispose()
    End Sub
    ''' <summary>
    ''' Arrow keys move focus around the cycle TextBox1, TextBox2, TextBox3, TxtMoneda2, TxtMoneda3
    ''' and back. Up from the first box wraps to the second rate.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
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
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()

    End Sub

    Public Sub actualizaComprobantes()

    End Sub
    ''' <summary>
    ''' Always returns True, so cmdActualiza_Click always builds the query and shows the report.
    ''' </summary>
    Public Function Validaciones() As Boolean
        Validaciones = True

    End Function
    ''' <summary>
    ''' Turns the typed bank number into its key: Validar_Tabla returns the CODBANCO that matches
    ''' NUMBANCO. A result of 0 means no match, which shows a message and keeps focus here with the
    ''' text selected. An empty box exits before Tag is touched.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        TextBox1.Text = TextBox1.Text.Trim
        Label18.Text = ""
        If TextBox1.Text.Length = 0 Then
            Exit Sub
        End If

        TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        If TextBox1.Tag = 0 Then
            Mensaje("El Código de Banco no existe...Verifique!!!")
            TextBox1.Focus()
            SeleccionaTexto(Me.TextBox1)
        Else
            TextBox1.Text = TextBox1.Text.ToUpper
            TextBox1.Text = TextBox1.Text.Trim
            Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        End If

    End Sub
    ''' <summary>
    ''' Same check as TextBox1_Validated for the upper bank of the range, filling Label30.
    ''' </summary>
    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        TextBox2.Text = TextBox2.Text.Trim
        Label30.Text = ""
        If TextBox2.Text.Length = 0 Then
            Exit Sub
        End If

        TextBox2.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox2.Text, EmpCodigo)
        If TextBox2.Tag = 0 Then
            Mensaje("El Código de Banco no existe...Verifique!!!")
            TextBox2.Focus()
            SeleccionaTexto(Me.TextBox2)
        Else
            TextBox2.Text = TextBox2.Text.ToUpper
            TextBox2.Text = TextBox2.Text.Trim
            Label30.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "NUMBANCO", TextBox2.Text, EmpCodigo)
        End If

    End Sub
    ''' <summary>
    ''' condiciones must be rebuilt before the report reads it, so ArmarConsulta runs first.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Validaciones() = True Then
            ArmarConsulta()
            '------ Imprimir el Reporte

            InformeExtractoCuentas()
        End If
    End Sub

    ''' <summary>
    ''' Shows the balance of every account of the banks in the range (condiciones), in the report
    ''' currency of TextBox3: an account in the main currency (mon1) is divided by the report
    ''' currency's rate (TxtMoneda2), one in the second currency multiplied by its rate (TxtMoneda3).
    ''' </summary>
    Public Sub InformeExtractoCuentas()
        Dim ventana As New VerInformes
        Dim ruta As String = ann.AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        ' With ruta C:\App\bin, the four characters \bin are cut, so the schema is read from
        ' C:\App\DsBalance.xsd.
        reporte = New Reportes.InfMaestroCuentas
        ' The data set is built from the schema, the company and branch, both bank keys and
        ' numbers with their descriptions, the filter, and the currency number, rates, key and
        ' description, plus mon1 and mon2.
        reporte.SetDataSource(TalnoTec.InfMaestroCuentas(ruta & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, _
            TextBox1.Tag, TextBox2.Tag, TextBox1.Text, TextBox2.Text, Label18.Text, Label30.Text, condiciones, TextBox3.Text, _
            TxtMoneda2.Text, TxtMoneda3.Text, TextBox3.Tag, Label3.Text, mon1, mon2))
        ' The viewer window is shown modeless and maximised, so this form stays usable behind it.
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Builds the bank-range filter from the typed numbers, not the Tag keys. Each clause starts
    ''' with AND so it can follow an existing condition, and single quotes are doubled so a typed
    ''' quote stays inside the literal. With both ends, A1 and B9 give "AND B.NUMBANCO &gt;= 'A1'
    ''' AND B.NUMBANCO &lt;= 'B9' "; one end alone gives only that comparison, and neither leaves
    ''' condiciones empty. Text comparison means '10' sorts before '9'.
    ''' </summary>
    Public Sub ArmarConsulta()
        condiciones = ""
        If TextBox1.Text.Trim.Length <> 0 And TextBox2.Text.Trim.Length <> 0 Then
            condiciones = condiciones & "AND B.NUMBANCO >= '" & TextBox1.Text.Trim.Replace("'", "''") & "' AND B.NUMBANCO <= '" & TextBox2.Text.Trim.Replace("'", "''") & "' "
        End If
        If TextBox1.Text.Trim.Length <> 0 And TextBox2.Text.Trim.Length = 0 Then
            condiciones = condiciones & "AND B.NUMBANCO >= '" & TextBox1.Text.Trim.Replace("'", "''") & "' "
        End If
        If TextBox1.Text.Trim.Length = 0 And TextBox2.Text.Trim.Length <> 0 Then
            condiciones = condiciones & "AND B.NUMBANCO  <= '" & TextBox2.Text.Trim.Replace("'", "''") & "' "
        End If
    End Sub
    ''' <summary>
    ''' Builds today's date as day/month/year, with a two-digit day and month and a four-digit year,
    ''' whatever the culture's date order.
    ''' </summary>
    Private Function funFecha() As String
        Dim fech As String = Format(Now, "dd")
        fech = fech & "/" & Format(Now, "MM")
        fech = fech & "/" & Format(Now, "yyyy")
        funFecha = fech
    End Function
    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    ''' <summary>
    ''' Selects the whole text so the next keystroke replaces it, then focuses the box.
    ''' </summary>
    Private Sub SeleccionaTexto(ByRef cajaTexto As System.Windows.Forms.TextBox)
        cajaTexto.SelectionStart = 0
        cajaTexto.SelectionLength = Len(cajaTexto.Text)
        cajaTexto.Focus()
    End Sub


    ''' <summary>
    ''' Enter moves to the first rate box with its text selected. '*' opens the currency lookup and,
    ''' when a currency is picked, fills TextBox3 and Label3.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim AsciiChars As Short = Asc(e.KeyChar)
        Dim Cadena As Object
        Cadena = ",.-;:_´ç¨Ç`+^*¡ºª!·$%&/()=?¿¡\|@#~€¬[]{}<>abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ@0123456789" & Chr(System.Windows.Forms.Keys.Back) & Chr(System.Windows.Forms.Keys.Enter) & " *"
        If InStr(Cadena, Chr(AsciiChars)) = 0 Then
            AsciiChars = 0
        Else
            If AsciiChars = 13 Then
                TxtMoneda2.Focus() 'cotizacion
                SeleccionaTexto(Me.TxtMoneda2)
            End If
        End If
        If AsciiChars = 42 Then
            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", String.Empty)
            If Campo_clave_tablas = 0 Then
                TextBox3.Tag = 0
                TextBox3.Text = ""
                Label3.Text = ""
            Else
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
                Label3.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)

            End If
            AsciiChars = 0
        End If
        If AsciiChars = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Validates the currency number into its CODMONEDA key in Tag and, on a match, reloads today's
    ''' rates for it. An empty box exits at once and keeps the current label, Tag and rate-box
    ''' visibility.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If TextBox3.Text.Length = 0 Then
            Exit Sub
        End If
        Label3.Text = ""
        TextBox3.Tag = sentFuncion.Validar_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", TextBox3.Text, EmpCodigo)
        If TextBox3.Tag = 0 Then
            Mensaje("El Código de Moneda no existe...Verifique!!!")
            TextBox3.Focus()
            SeleccionaTexto(Me.TextBox3)
        Else
            TextBox3.Text = TextBox3.Text.ToUpper
            Label3.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "NUMMONEDA", TextBox3.Text, EmpCodigo)
            MonedaCotizacion()
        End If
        ' The second rate is shown only for the GS currency. On a match the text was upper-cased
        ' just above, so gs typed in lower case also counts, while any unmatched code hides it.
        If TextBox3.Text = "GS" Then
            Label5.Visible = True
            TxtMoneda3.Visible = True
        Else
            Label5.Visible = False
            TxtMoneda3.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Loads today's rates for the currency whose code is in TextBox3.Tag. Adding a binding and
    ''' clearing it at once serves only to copy the first row's Cotizacion1Compra and
    ''' Cotizacion2Compra into the boxes. Clearing also keeps later calls from stacking bindings on
    ''' the same Text property. The rate boxes are emptied first, so a failure or a missing row
    ''' leaves them blank and a message is shown.
    ''' </summary>
    Private Sub MonedaCotizacion()

        Try
            TxtMoneda2.Text = ""
            TxtMoneda3.Text = ""
            Dim ds As New Data.DataSet
            ' Rates are requested for today only. The currency key comes from TextBox3.Tag, which
            ' cargamoneda, a lookup or TextBox3_Validated sets.
            ds = sentFuncion.Moneda_Cotizacion(EmpCodigo, TextBox3.Tag, Date.Today)

            TxtMoneda2.DataBindings.Clear()
            TxtMoneda3.DataBindings.Clear()
            TxtMoneda2.DataBindings.Add(New Binding("text", ds, "Table.Cotizacion1Compra"))
            TxtMoneda3.DataBindings.Add(New Binding("text", ds, "Table.Cotizacion2Compra"))
            TxtMoneda2.DataBindings.Clear()
            TxtMoneda3.DataBindings.Clear()
            ' After the copy, each rate box is passed its own text through TextoSQL. The catch
            ' does the same with blanks, so both paths leave the boxes handled alike.
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)

        Catch ex As Exception
            TxtMoneda2.Text = ""
            TxtMoneda3.Text = ""
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
            Mensaje("No se pudo obtener la cotizacion de la moneda..verifique")
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Currency lookup that uses the shared search values. The chosen key goes to TextBox3.Tag, and
    ''' the box and Label3 are filled from it.
    ''' </summary>
    Public Sub Buscar_Moneda()
        Dim f1 As New BuscarProducto
        f1.Text = "BANCOS"
        CodigoBus = "CodMoneda" ' a diferencia de los textbox, se refiere al campo de la Tabla
        NumCodigoBus = "NumMoneda" 'Tabla.campo
        DescripcionBus = "DesMoneda"
        NombretablaBus = "Moneda"
        ' Show the dialog, and wait for the response.
        f1.ShowDialog()

        ' Check for the proper return value.
        If f1.DialogResult = DialogResult.OK Then
            Dim r As Parametros
            r = f1.ResultadoBusqueda
            TextBox3.Tag = r.CodBuscar
            If TextBox3.Tag <> 0 Then
                TextBox3.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox3.Tag, EmpCodigo)
                Label3.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox3.Tag, EmpCodigo)
            End If
        End If

        ' Dispose.
        f1.Dispose()
    End Sub

    ''' <summary>
    ''' Only digits, both decimal separators, space, Backspace and Enter are accepted; Enter jumps
    ''' to the show button.
    ''' </summary>
    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim AsciiChars As Short = Asc(e.KeyChar)
        Dim Cadena As Object
        Cadena = ".,0123456789" & Chr(System.Windows.Forms.Keys.Back) & Chr(System.Windows.Forms.Keys.Enter) & " " & Chr(Keys.Back)
        If InStr(Cadena, Chr(AsciiChars)) = 0 Then
            AsciiChars = 0
        Else
            If AsciiChars = 13 Then '-- si se presiona enter para pasar al siguiente control
                cmdActualiza.Focus()
            End If
        End If
        If AsciiChars = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' A currency is required before a rate, so with TextBox3 empty, focus goes back there.
    ''' </summary>
    Private Sub TxtMoneda2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda2.Validated
        If TextBox3.Text.Length = 0 Then
            Mensaje("Debe ingresar un Tipo de Moneda..verifique")
            TextBox3.Focus()
            Exit Sub
        End If
        TxtMoneda2.Text = TxtMoneda2.Text.Trim
        ' OrElse matters here. The blank and lone-separator cases are caught before the numeric
        ' comparison, which under Option Strict Off converts the text to a number and would throw
        ' on them. Text that still isn't a number is caught by IsNumeric before that comparison.
        If TxtMoneda2.Text = "" OrElse TxtMoneda2.Text = "." OrElse TxtMoneda2.Text = "," OrElse Not IsNumeric(TxtMoneda2.Text) OrElse TxtMoneda2.Text < 0 Then
            ' Blank, negative or non-numeric input becomes 0; for example, "-2" passes IsNumeric
            ' but fails the sign test and is reset.
            TxtMoneda2.Text = 0
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        End If

        If TextBox3.Text <> "" Then
            ' Under Option Strict Off the text is compared as a number, so 0, or any text equal to
            ' zero, asks for a rate and keeps focus here.
            If TxtMoneda2.Text = 0 Then
                Mensaje("Debe ingresar una cotizacion..verifique")
                TxtMoneda2.Focus()
                SeleccionaTexto(Me.TxtMoneda2)
            End If
        End If

    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TxtMoneda2.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Down skips the second rate box when it is hidden for a currency other than GS and wraps to
    ''' the first bank box.
    ''' </summary>
    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                If TxtMoneda3.Visible = True Then
                    TxtMoneda3.Focus()
                Else
                    TextBox1.Focus()
                End If
        End Select
    End Sub

    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda2.Focus()
            Case Keys.Down
                TextBox1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Same filter as TxtMoneda2_KeyPress, with '*' also let through; it opens no lookup here and
    ''' is typed as is.
    ''' </summary>
    Private Sub TxtMoneda3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        Dim AsciiChars As Short = Asc(e.KeyChar)
        Dim Cadena As Object
        Cadena = ",.0123456789" & Chr(Keys.Back) & Chr(Keys.Enter) & " *"
        If InStr(Cadena, Chr(AsciiChars)) = 0 Then
            AsciiChars = 0
        Else
            If AsciiChars = 13 Then '-- si se presiona enter para pasar al siguiente control
                cmdActualiza.Focus()
            End If
        End If
        If AsciiChars = 0 Then
            e.Handled = True
        End If

    End Sub

End Class
