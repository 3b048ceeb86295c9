' Collects a bank, one of its accounts, a due-date range and a currency with its rate, then shows
' a Crystal report built from those choices. Load styles the controls, clears the fields to
' defaults, sets the labels and restores window state and gradient colours from ElriVo.xml, which
' Closing writes back. Lookups use the shared Buscar_Tabla results (Campo_clave_tablas,
' Campo_numero_tablas) or the sentFuncion description and code helpers. The Mostrar button runs
' Validaciones, then ArmarCondicion fills the condiciones field, then InformeObliPendientes passes
' that SQL fragment and the on-screen values to TalnoTec for the report data.
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Xml

Imports System.IO

Public Class RangoObliPendientes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the report's data source from the schema file, the filter fragment and the header
    ''' values in InformeObliPendientes.
    ''' </summary>
    Dim TalnoTec As New TalnoTec.Informes

    ''' <summary>
    ''' Shared lookup helper: Validar_Tabla turns a visible number into an internal code, and
    ''' Descripcion_Tabla reads one column for a key.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' SQL fragment of AND clauses on alias D, rebuilt by ArmarCondicion before each report and
    ''' read by InformeObliPendientes.
    ''' </summary>
    Dim condiciones As String = ""
    Dim orden As String = ""
    Dim existencia As Long = 0
    Dim costo As Long = 0
    Dim moneda_informe As Long = 0
    Dim fecha_ingreso As Boolean
    ''' <summary>
    ''' Used only for AppPath when locating DsBalance.xsd.
    ''' </summary>
    Dim ann As New Funcion.Sistema

    Dim CargarDatos As Boolean = True
    Dim ds As New DataSet
    Dim Dsdetalle As New DataSet

    ''' <summary>
    ''' Colour names written back to ElriVo.xml on Closing; they are set only in ColorChanged.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Dim decimales As Integer
    ''' <summary>
    ''' Decimals passed to the report; set by DecimalMoneda from the chosen currency's DECIMALES
    ''' column.
    ''' </summary>
    Dim candecimales As Integer
    ''' <summary>
    ''' Internal code of Principal.Tcheque in TIPODEBITO, looked up once on Load.
    ''' </summary>
    Dim ticheque As String

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Color Read"

    ''' <summary>
    ''' Repaints so OnPaintBackground draws the new gradient, and keeps the colour names that
    ''' Closing saves.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString

    End Sub

    ''' <summary>
    ''' Fills the client area with a diagonal gradient from TopLeftColor to BottomRightColor; a
    ''' failure while painting is swallowed, so the background is simply left unpainted, and the
    ''' brush is disposed in Finally on both paths.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim background_brush As System.Drawing.Brush
        Try

            background_brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(background_brush, Me.ClientRectangle)

        Catch

        Finally
            If Not background_brush Is Nothing Then
                background_brush.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Without a refresh on resize the gradient would keep its old extent and leave stale bands at
    ''' the new edges.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml beside the executing assembly and applies window state and gradient
    ''' colours. It expects configuration/Usuario with add elements carrying key and value. A
    ''' missing file, node or attribute throws, and Load does not catch it.
    ''' </summary>
    Sub Configuraciones()
    Dim asm As System.Reflection.Assembly
    Dim MiNombre As String
    Dim Ruta As String

    asm = System.Reflection.Assembly.GetExecutingAssembly()
    MiNombre = asm.Location
    Ruta = MiNombre
    Ruta = System.IO.Path.GetDirectoryName(MiNombre)

    Dim fic As New System.IO.FileInfo(Ruta & "\ElriVo.xml")
    Dim doc As New XmlDocument()
    doc.Load(fic.FullName)
    ' Only add elements under configuration/Usuario are read; the three keys are matched
    ' independently, so their order in the file does not matter.
    For Each nodo As XmlNode In doc("configuration")("Usuario")
        If nodo.Name = "add" Then
            If nodo.Attributes.GetNamedItem("key").Value = "RangoObliPendientes" Then
                ' Any value other than "1" gives a normal window, including an empty value.
                If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                    Me.WindowState = FormWindowState.Maximized
                Else
                    Me.WindowState = FormWindowState.Normal
                End If
            End If
            If nodo.Attributes.GetNamedItem("key").Value = "RangoObliPendientesColor1" Then
                Me.TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString())
            End If
            If nodo.Attributes.GetNamedItem("key").Value = "RangoObliPendientesColor2" Then
                Me.BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString())
            End If
        End If
    Next

    End Sub

    ''' <summary>
    ''' Mirror of Configuraciones: finds the same three keys and overwrites their values, then saves
    ''' the whole document over ElriVo.xml, so the next Load restores this window state and these
    ''' colours.
    ''' </summary>
    Private Sub RangoObliPendientes_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim asm As System.Reflection.Assembly
        Dim MiNombre As String
        Dim Ruta As String
        asm = System.Reflection.Assembly.GetExecutingAssembly()
        MiNombre = asm.Location
        Ruta = MiNombre
        Ruta = System.IO.Path.GetDirectoryName(MiNombre)

        Dim fic As New System.IO.FileInfo(Ruta & "\ElriVo.xml")
        Dim doc As New XmlDocument()
        doc.Load(fic.FullName)
        For Each nodo As XmlNode In doc("configuration")("Usuario")
            If nodo.Name = "add" Then
                If nodo.Attributes.GetNamedItem("key").Value = "RangoObliPendientes" Then

                    If Me.WindowState = FormWindowState.Maximized Then
                        nodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        nodo.Attributes.GetNamedItem("value").Value = "0"

                    End If
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "RangoObliPendientesColor1" Then
                    nodo.Attributes.GetNamedItem("value").Value = Color1
                End If
                If nodo.Attributes.GetNamedItem("key").Value = "RangoObliPendientesColor2" Then
                    nodo.Attributes.GetNamedItem("value").Value = Color2
                End If

            End If
        Next
        doc.Save(fic.FullName)
    End Sub


#End Region


#Region "Mantenimiento"
    ''' <summary>
    ''' Attached to every control by AsignarEventos, so pressing Esc (27) in any of them closes the
    ''' form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Walks only the direct children of elControl, not nested containers; each control gets the
    ''' Esc handler, and controls whose runtime type name matches exactly get a font size and colour
    ''' from Principal's settings.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim sentFuncion As New Funcion.Funcion
        ' Each configured size is increased by 0.25 points; for example a TAMANO1 of 8 gives
        ' 8.25-point text.
        Dim TamañoLetra1 As Single = CDbl(Principal.TAMANO1) + 0.25
        Dim TamañoLetra2 As Single = CDbl(Principal.TAMANO2) + 0.25
        Dim TamañoLetra3 As Single = CDbl(Principal.TAMANO3) + 0.25
        Dim TamañoLetra4 As Single = CDbl(Principal.TAMANO4) + 0.25

        For Each Ctrl As Control In elControl.Controls
            AddHandler Ctrl.KeyPress, AddressOf Salir

            ' Matching is by the plain type name, so a subclass with a different name keeps its
            ' designer font and colour.
            If Ctrl.GetType.Name = "TextBox" Or Ctrl.GetType.Name = "RadioButton" Or Ctrl.GetType.Name = "TxtConta" Or Ctrl.GetType.Name = "ComboBox" Then
                Ctrl.Font = New Font("Microsoft Sans Serif", TamañoLetra1, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(Principal.CONCOLOR1), sentFuncion.ColorGreen(Principal.CONCOLOR1), sentFuncion.ColorBlue(Principal.CONCOLOR1))
            End If
            If Ctrl.GetType.Name = "Label" Or Ctrl.GetType.Name = "GroupBox" Then
                Ctrl.Font = New Font("Microsoft Sans Serif", TamañoLetra2, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(Principal.CONCOLOR2), sentFuncion.ColorGreen(Principal.CONCOLOR2), sentFuncion.ColorBlue(Principal.CONCOLOR2))
            End If
            If Ctrl.GetType.Name = "CheckBox" Then
                Ctrl.Font = New Font("Microsoft Sans Serif", TamañoLetra1, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(Principal.CONCOLOR4), sentFuncion.ColorGreen(Principal.CONCOLOR4), sentFuncion.ColorBlue(Principal.CONCOLOR4))
            End If
            If Ctrl.GetType.Name = "Button" Then
                Ctrl.Font = New Font("Microsoft Sans Serif", TamañoLetra3, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctrl.ForeColor = Color.FromArgb(sentFuncion.ColorRed(Principal.CONCOLOR3), sentFuncion.ColorGreen(Principal.CONCOLOR3), sentFuncion.ColorBlue(Principal.CONCOLOR3))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A message of "0" means nothing to show, so callers can pass results such as Fecha1.Mensaje
    ''' or validacion_codigo_tabla_dependiente without checking them first.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar = "0" Then
            Exit Sub
        End If
        WinPopup1.WinPopupTitulo = "ElriVo"
        WinPopup1.WinPopupMensaje = mensaje_desplegar
        WinPopup1.WinPopupAutoHide = True
        WinPopup1.WinPopupGosthSpeed = 25
        WinPopup1.WinPopupAutoShow = True
        WinPopup1.WinPopupGosth = True
    End Sub

    ''' <summary>
    ''' Returns the form to its starting state; Campo_clave_tablas is shared with the lookup
    ''' dialogs, so it is reset to keep an old pick from being reused.
    ''' </summary>
    Public Sub Limpiar()

        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""

        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()

        Me.Label18.Text = ""
        Me.Label30.Text = ""

        Campo_clave_tablas = 0
        fecha_ingreso = False

        ' Fecha2 must hold today before MonedaPredeterminada runs, because MonedaCotizacion looks
        ' up the rate for Fecha2's date.
        Me.Fecha2.Text = Today.ToShortDateString
        MonedaPredeterminada()

        Me.TextBox1.Focus()

        Dim Ttcheque As String = Principal.Tcheque

    End Sub
#End Region

#Region "Mantenimiento al Iniciar el Formulario"
    Public Sub texto()
        Label1.Text = "Banco*"
        Label13.Text = "Nro. de Cuenta*"
        Label5.Text = "Desde Fecha  Vcto"
        Label2.Text = "Hasta Fecha  Vcto"

        Label38.Text = "Moneda*"
        Label39.Text = "Cotización"

        cmdActualiza.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
    End Sub
    ''' <summary>
    ''' Order matters: AsignarEventos styles the controls first, Limpiar loads the default currency
    ''' and rate, texto sets captions, and Configuraciones may then change the window state and
    ''' colours.
    ''' </summary>
    Private Sub RangoObliPendientes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        Me.ticheque = Me.sentFuncion.Validar_Tabla("CODTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", Principal.Tcheque, Principal.EmpCodigo)

    End Sub
#End Region

#Region "Buscador"
    ''' <summary>
    ''' Enter moves on to the account; '*' (42) opens the bank lookup, whose pick arrives in
    ''' Campo_clave_tablas, where 0 means nothing was chosen.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then TextBox2.Focus()
        If KeyAscii = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas = 0 Then
                Me.TextBox1.Tag = 0
                Me.TextBox1.Text = ""
                Me.Label18.Text = ""

            Else
                ' The Tag keeps the internal bank code while the box shows the bank number, which
                ' ArmarCondicion and the account lookup rely on.
                Me.TextBox1.Tag = Campo_clave_tablas
                Me.TextBox1.Text = Me.sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, Principal.EmpCodigo)
                Me.Label18.Text = Me.sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, Principal.EmpCodigo)
            End If
            ' Zeroing KeyAscii makes the final check set Handled, so the '*' is not typed into the
            ' box.
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Sets the shared search fields that the BuscarProducto dialog uses before it opens; a
    ''' returned code of 0 leaves the texts unchanged.
    ''' </summary>
    Sub Buscar_Banco()
        Dim Mibusqueda As New BuscarProducto
        Mibusqueda.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        Mibusqueda.ShowDialog()
        If Mibusqueda.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim miresultado As Parametros = Mibusqueda.ResultadoBusqueda
            TextBox1.Tag = miresultado.CodBuscar
            If TextBox1.Tag <> 0 Then
                TextBox1.Text = Me.sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox1.Tag, Principal.EmpCodigo)
                Label18.Text = Me.sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, Principal.EmpCodigo)
            End If
        End If
        Mibusqueda.Dispose()
    End Sub


    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Whitelist of accepted characters, including backspace (8), Enter (13), space and '*';
        ' any other key is swallowed, for example '!' gets KeyAscii 0 and Handled True.
        Dim Letras As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        If InStr(Letras, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then Me.Fecha1.Focus()
        End If
        If KeyAscii = 42 Then
            ' Accounts are limited to the bank in TextBox1.Tag; Val turns an empty tag into 0, so
            ' with no bank chosen the filter asks for bank 0.
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(Me.TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")


            ' Account picks come back as text in Campo_numero_tablas, so "0" rather than the
            ' number 0 means nothing was chosen.
            If Campo_numero_tablas = "0" Then
                Me.TextBox2.Tag = 0
                Me.TextBox2.Text = ""
                Me.Label30.Text = ""
            Else
                Me.TextBox2.Tag = Campo_numero_tablas
                Me.TextBox2.Text = Me.sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
                Me.Label30.Text = Me.sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
            End If


            KeyAscii = 0
        End If

        If KeyAscii = 0 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Same pattern as Buscar_Banco, but the search is narrowed to accounts of the bank in
    ''' TextBox1.Tag and an empty returned code means nothing was chosen.
    ''' </summary>
    Sub Buscar_Cuenta()
        Dim Mibusqueda As New BuscarProducto
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        Mibusqueda.sentencia_where = " CODBANCO = " & Me.TextBox1.Tag & " and CODEMPRESA = "
        Mibusqueda.Text = "CUENTABANCARIA"
        Mibusqueda.ShowDialog()
        If Mibusqueda.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim miresultado As Parametros = Mibusqueda.ResultadoBusqueda
            TextBox2.Tag = miresultado.CodBuscar

            If TextBox2.Tag <> "" Then
                TextBox2.Text = Me.sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, Principal.EmpCodigo)
                Label30.Text = Me.sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, Principal.EmpCodigo)
            End If
        End If
        Mibusqueda.Dispose()

    End Sub


    ''' <summary>
    ''' Enter moves to Fecha2, and '*' shows the date control's own message through Mensaje.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then Me.Fecha2.Focus()
        If KeyAscii = 42 Then Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' Enter moves focus from the end date to the currency number.
        If KeyAscii = 13 Then Me.TextBox19.Focus()
        If KeyAscii = 42 Then Mensaje(Fecha2.Mensaje)
    End Sub

    ''' <summary>
    ''' Same lookup pattern as the bank box, for the currency; the chosen code goes to TextBox19.Tag
    ''' and its description to Label12.
    ''' </summary>
    Private Sub TextBox19_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox19.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 13 Then Me.TxtMoneda1.Focus()
        If KeyAscii = 42 Then
            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                Me.TextBox19.Tag = 0
                Me.TextBox19.Text = ""
                Me.Label12.Text = ""

            Else
                Me.TextBox19.Tag = Campo_clave_tablas
                Me.TextBox19.Text = Me.sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, Principal.EmpCodigo)
                Me.Label12.Text = Me.sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, Principal.EmpCodigo)
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub


    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' StringCadena is the shared list of characters allowed in amounts; anything outside it is
        ' swallowed, and Enter moves to the Mostrar button.
        If InStr(StringCadena, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then Me.cmdActualiza.Focus()
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
#End Region

#Region "Desplazamiento con las flechas del teclado"
    ''' <summary>
    ''' The arrow handlers form a ring: Down goes TextBox1, TextBox2, Fecha1, Fecha2, TextBox19,
    ''' TxtMoneda1 and back to TextBox1, and Up goes the other way.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TxtMoneda1.Focus()
            Case Keys.Down
                Me.TextBox2.Focus()
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
            Case Keys.Down
                Me.Fecha1.Focus()
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
            Case Keys.Down
                Me.Fecha2.Focus()
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus()
            Case Keys.Down
                Me.TextBox19.Focus()
        End Select
    End Sub
    Private Sub TextBox19_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox19.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus()
            Case Keys.Down
                Me.TxtMoneda1.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox19.Focus()
            Case Keys.Down
                Me.TextBox1.Focus()
        End Select
    End Sub
#End Region

#Region "Principal Botones"

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Only the account is required here; the bank is checked when TextBox1 is left, and the date
    ''' order is checked only when both dates are filled.
    ''' </summary>
    Function Validaciones() As Boolean

        If Me.TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una Cuenta")
            Me.TextBox2.Focus()
            Return False
        End If

        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor") : Fecha2.Focus() : Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Every clause starts with AND so the receiving query can append the fragment to its own
    ''' WHERE; empty inputs add nothing, so with no dates all due dates are included.
    ''' </summary>
    Private Sub ArmarCondicion()

        condiciones = ""

        If Me.TextBox1.Text.Length <> 0 Then
            ' The test is on the visible text but the value comes from the Tag; for tag 5 this
            ' adds " AND D.CODBANCO =  5 ".
            condiciones = condiciones & " AND D.CODBANCO =  " & Val(Me.TextBox1.Tag) & " "
        End If

        If Me.TextBox2.Text.Length <> 0 Then
            ' Quotes are doubled so the number stays one SQL literal, for example 12'3 becomes
            ' '12''3'.
            condiciones = condiciones & " AND D.NUMCUENTA = '" & Replace(Me.TextBox2.Text, "'", "''") & "'"
        End If

        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then
            ' The start date is taken from midnight and the end date up to 23:59:59, so debits due
            ' on either end date are included.
            condiciones = condiciones & " AND D.FECHAVENCIMIENTO >= CAST('" & Me.Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) AND D.FECHAVENCIMIENTO <= CAST('" & Me.Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If
        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND D.FECHAVENCIMIENTO >= CAST('" & Me.Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) "
        End If
        If Me.Fecha1.FechaCadena = "" And Me.Fecha2.FechaCadena <> "" Then
            condiciones = condiciones & " AND D.FECHAVENCIMIENTO <= CAST('" & Me.Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If

    End Sub


#End Region

#Region "Validaciones"

    ''' <summary>
    ''' Turns the typed bank number into its internal code in the Tag; a Tag of 0 means the number
    ''' was not found and focus is sent back.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If RTrim(Me.TextBox1.Text.Trim) <> "" Then

            Me.TextBox1.Tag = Me.sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, Principal.EmpCodigo)
            Me.Label18.Text = Me.sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Me.TextBox1.Tag, Principal.EmpCodigo)

            If Me.TextBox1.Tag = 0 Then
                Mensaje("Codigo no Existe!!!")
                TextBox1.Focus()
            End If
        Else
            Me.Label18.Text = ""
            Mensaje("Ingrese un Banco")
            TextBox1.Focus()

        End If

    End Sub

    ''' <summary>
    ''' An empty description means the account number does not exist; otherwise, when a bank is
    ''' entered, the account's own CODBANCO must match TextBox1.Tag, for example an account of bank
    ''' 3 against a Tag of 5 is rejected.
    ''' </summary>
    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If RTrim(Me.TextBox2.Text) <> "" Then
            Me.Label30.Text = Me.sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, Principal.EmpCodigo)

            If Me.Label30.Text = "" Then
                Mensaje("Codigo no Existe!")
                Me.TextBox2.Focus()

            Else

                If RTrim(Me.TextBox1.Text) <> "" Then
                    Dim Verifica_codigo As String = Me.sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, Principal.EmpCodigo)
                    If Val(Verifica_codigo) <> Val(Me.TextBox1.Tag) Then
                        Mensaje("La Cuenta no corresponde al Banco ingresado")
                        Me.TextBox2.Focus()
                    End If
                End If
            End If

        Else
            Me.Label30.Text = ""
        End If
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    ''' <summary>
    ''' An emptied end date is refilled with today, so MonedaCotizacion always has a date to look up
    ''' a rate for.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        If Me.Fecha2.FechaCadena = "" Then Me.Fecha2.Text = Today.ToShortDateString
    End Sub

    ''' <summary>
    ''' An empty currency falls back to the company default; otherwise its decimals and the rate for
    ''' Fecha2 are reloaded.
    ''' </summary>
    Private Sub TextBox19_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(Me.cmdActualiza, Me.TextBox19, Me.Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", Principal.EmpCodigo))
        If Me.TextBox19.Text = "" Then
            MonedaPredeterminada()
        Else
            DecimalMoneda()
            MonedaCotizacion()
        End If
    End Sub

#End Region

#Region "Informes"


    ''' <summary>
    ''' Validaciones must pass before condiciones is rebuilt, so a rejected entry never reaches the
    ''' report.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click

        If Validaciones() = True Then
            ArmarCondicion()
            InformeObliPendientes()
        End If

    End Sub

    ''' <summary>
    ''' Shows the post-dated debits of the bank, account and due dates that ArmarCondicion put into
    ''' condiciones, in the chosen currency at the rate in TxtMoneda1.
    ''' </summary>
    Public Sub InformeObliPendientes()
        Dim ventana As New VerInformes
        Dim ruta As String = ann.AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        ' The report gets the header values as shown on screen (bank and account numbers, account
        ' description, date texts, currency and rate) alongside the filter fragment and
        ' candecimales.
        reporte = New Reportes.InfObliPendientes
        reporte.SetDataSource(TalnoTec.InfObliPendientes(ruta & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, _
            Me.TextBox1.Text, Me.TextBox2.Text, Me.Label30.Text, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, condiciones, _
            Val(Me.TextBox19.Tag), Me.TextBox19.Text, Me.Label12.Text, Me.TxtMoneda1.Text, candecimales))
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ' The viewer is shown without a modal wait, so this form stays usable and can open further
        ' reports.
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

#End Region

#Region "FUNCIONES"

    ''' <summary>
    ''' Builds today's date as dd/MM/yyyy by joining the parts with a literal slash, whatever the
    ''' regional date separator is.
    ''' </summary>
    Private Function funFecha() As String
        funFecha = Format(Now, "dd")
        funFecha = funFecha & "/" & Format(Now, "MM")
        funFecha = funFecha & "/" & Format(Now, "yyyy")
    End Function

    ''' <summary>
    ''' Loads the first row of the company's default currency; if there is none, Rows(0) throws, the
    ''' empty Catch swallows it, and Finally warns when TextBox19 is still empty.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", Principal.EmpCodigo).Tables("Table")

            Me.TextBox19.Tag = dt.Rows(0).Item("CODMONEDA")
            Me.TextBox19.Text = dt.Rows(0).Item("NUMMONEDA")
            Me.Label12.Text = dt.Rows(0).Item("DESMONEDA")
            DecimalMoneda()
            MonedaCotizacion()
        Catch
        Finally
            If Me.TextBox19.Text = "" Then Mensaje("No existe una moneda predeterminada, por favor ingrese una")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the COTIZACION1VENTA rate of the currency in TextBox19.Tag for Fecha2's date; any
    ''' failure, including no row for that date, clears the rate box.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim dt As New DataTable
            dt = funcion.Moneda_Cotizacion(Principal.EmpCodigo, Me.TextBox19.Tag, Me.Fecha2.FechaCadena).Tables("Table")
            Me.TxtMoneda1.TextoSQL(CStr(dt.Rows(0).Item("COTIZACION1VENTA")))
        Catch ex As Exception
            Me.TxtMoneda1.Text = ""
        Finally
            ' OrElse keeps the numeric comparison from running on an empty text, so both an empty
            ' and a zero rate produce the warning.
            If Me.TxtMoneda1.Text = "" OrElse Me.TxtMoneda1.Text = 0 Then Mensaje("No existe una cotización cargada para la fecha " & Me.Fecha2.FechaCadena & " , por favor ingrese una")
        End Try
    End Sub

    ''' <summary>
    ''' Two separate settings: the rate box's decimals follow the company-wide DecimalPrincipal
    ''' flag, while candecimales for the report follows the chosen currency.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.DecimalPrincipal(Principal.EmpCodigo) = False Then
            Me.TxtMoneda1.TxtMonedaDecimales = 0
        Else
            Me.TxtMoneda1.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        End If

        ' A currency whose DECIMALES column is "0" reports whole amounts; any other value uses
        ' Principal.CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Me.TextBox19.Tag, Principal.EmpCodigo) = "0" Then
            Me.candecimales = 0
        Else
            Me.candecimales = CInt(Principal.CANDECIMALESIMPORTE)
        End If
    End Sub

#End Region

End Class
