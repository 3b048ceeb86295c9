' Collects a bank, one of that bank's accounts and a date range, then opens a report of the
' account's unreconciled movements in a separate viewer window. On load it styles and wires its
' child controls, clears the inputs, sets the captions and applies the window state and gradient
' colours saved in ElriVo.xml. On closing it writes those same settings back to the file. The bank
' and account fields are filled either from a '*' lookup or when they lose focus, and the bank
' code travels in TextBox1.Tag. The Show button runs Validaciones and calls InformeConcBancaria
' only when it returns True.
Imports Funcion.Sistema
Public Class RangoNoConcBancaria
    Inherits Form
    ''' <summary>
    ''' Builds the report data set in InformeConcBancaria.
    ''' </summary>
    Dim TalnoTec As New TalnoTec.Informes
    Dim sentFuncion As New Funcion.Funcion
    Dim condiciones As String = ""
    Dim orden As String = ""
    Dim existencia As Long = 0
    Dim costo As Long = 0
    Dim moneda_informe As Long = 0
    Dim fecha_ingreso As Boolean
    ''' <summary>
    ''' Supplies AppPath, which InformeConcBancaria uses to find the report schema.
    ''' </summary>
    Dim ann As New Funcion.Sistema
    Dim CargarDatos As Boolean = True
    Dim ds As New DataSet
    Dim Dsdetalle As New DataSet
    ''' <summary>
    ''' Colour names that the Closing handler writes back to ElriVo.xml. They are only set in
    ''' ColorChanged, from Color.Name.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Dim decimales As Integer
    Dim candecimales As Integer
    ''' <summary>
    ''' Passed to the report builder as its mode. InformeConcBancaria always sets it to 1 first.
    ''' </summary>
    Dim actual As Integer


    ''' <summary>
    ''' Both colour pickers share this handler. Refresh makes OnPaintBackground redraw the gradient
    ''' with the new colours.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        'set the backcolor of the form paint the background with the new colors
        Me.Refresh()
        ' For a known colour, Name gives a name such as "Red", which Configuraciones can turn back
        ' into a colour with Color.FromName.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor,
    ''' replacing the default flat background.
    ''' </summary>
    Protected Overloads Overrides Sub OnPaintBackground(ByVal e As _
   System.Windows.Forms.PaintEventArgs)
        Dim br As System.Drawing.Brush

        ' The empty Catch skips painting if building the brush fails, for example when the client
        ' rectangle is empty because the form is minimized. Finally still disposes a brush that
        ' was created.
        Try
            br = New _
      System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
      TopLeftColor.Color, BottomRightColor.Color, _
      System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so a resize must repaint the whole form or
    ''' stretched parts would keep the old gradient.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

#Region "Configuraciones "

    ''' <summary>
    ''' Reads ElriVo.xml from the executable's folder. It expects a configuration/Usuario element
    ''' whose "add" children each carry key and value attributes. Only the three RangoConcBancaria
    ''' keys are used, and any other key is ignored.
    ''' </summary>
    Public Sub Configuraciones()

        ' Same path lookup as the Closing handler: the directory of the running assembly holds
        ' ElriVo.xml.
        Dim dirApp As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        '2. Obtenemos la ruta completa del ejecutable para despues extraer el 
        'directorio
        Dim strRutaArchivoEjecuable As String = dirApp.Location
        'PASO 3: Creamos una cadena de caracteres que inicialmente contenga 
        'solo la ruta del ejecutable:
        Dim strRutaArchivoConfig As String = strRutaArchivoEjecuable
        strRutaArchivoConfig = System.IO.Path.GetDirectoryName(strRutaArchivoEjecuable) 'Extraemos solo el directorio
        Dim ArchivoXMLUsuario As New IO.FileInfo(strRutaArchivoConfig & "\ElriVo.xml")
        Dim doc2 As New Xml.XmlDocument
        doc2.Load(ArchivoXMLUsuario.FullName)
        Dim node As Xml.XmlNode
        ' If the file, the configuration element or the Usuario element is missing, Load or the
        ' For Each throws, and the exception reaches the Load handler. An "add" node without a key
        ' or value attribute also throws here.
        For Each node In doc2("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancaria" Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancariaColor1" Then
                    ' An unknown colour name does not raise an error. FromName returns a colour
                    ' whose ARGB values are all zero.
                    TopLeftColor.Color = System.Drawing.Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancariaColor2" Then
                    BottomRightColor.Color = System.Drawing.Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirrors Configuraciones. It rewrites only the three RangoConcBancaria values inside the
    ''' loaded document and saves the whole file, so other keys keep their values.
    ''' </summary>
    Private Sub RangoConcBancaria_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing


        Dim dirApp As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        '2. Obtenemos la ruta completa del ejecutable para despues extraer el 
        'directorio
        Dim strRutaArchivoEjecuable As String = dirApp.Location
        'PASO 3: Creamos una cadena de caracteres que inicialmente contenga 
        'solo la ruta del ejecutable:
        Dim strRutaArchivoConfig As String = strRutaArchivoEjecuable
        strRutaArchivoConfig = System.IO.Path.GetDirectoryName(strRutaArchivoEjecuable) 'Extraemos solo el directorio
        Dim ArchivoXMLUsuario As New IO.FileInfo(strRutaArchivoConfig & "\ElriVo.xml")
        Dim doc2 As New Xml.XmlDocument
        doc2.Load(ArchivoXMLUsuario.FullName)
        Dim node As Xml.XmlNode
        For Each node In doc2("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancaria" Then
                    ' The state is stored as "1" for maximized and "0" otherwise, the same
                    ' encoding Configuraciones reads. A minimized form is saved as "0".
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancariaColor1" Then
                    node.Attributes.GetNamedItem("value").Value = Color1
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancariaColor2" Then
                    node.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next
        doc2.Save(ArchivoXMLUsuario.FullName)
    End Sub
#End Region

    ''' <summary>
    ''' AsignarEventos attaches this to every direct child, so pressing Escape (code 27) in any of
    ''' them closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        If keyascii = 27 Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Walks only the direct children of elControl, not controls nested inside containers, and
    ''' matches them by exact type name. A derived control with another type name is left unchanged.
    ''' Each group gets its configured size plus 0.25 points, so a TAMANO1 of 8 gives 8.25.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        'Variables para los tamaños de letra
        Dim sentFuncion As New Funcion.Funcion
        Dim tamaño, tamaño1, tamaño2, tamaño3 As Single
        tamaño = TAMANO1 + 0.25
        tamaño1 = TAMANO2 + 0.25
        tamaño2 = TAMANO3 + 0.25
        tamaño3 = TAMANO4 + 0.25
        Dim elControl1 As Windows.Forms.Control


        For Each elControl1 In elControl.Controls
            AddHandler elControl1.KeyPress, AddressOf Salir
            ' Input controls get size TAMANO1 and colour CONCOLOR1. Labels and group boxes use
            ' TAMANO2 and CONCOLOR2, check boxes use TAMANO1 with CONCOLOR4, and buttons use
            ' TAMANO3 with CONCOLOR3.
            If elControl1.GetType().Name = "TextBox" Or elControl1.GetType().Name = "RadioButton" Or elControl1.GetType().Name = "TxtConta" Or elControl1.GetType().Name = "ComboBox" Then
                elControl1.Font = New Font("Microsoft Sans Serif", tamaño, FontStyle.Regular, GraphicsUnit.Point, 0)
                elControl1.ForeColor = System.Drawing.Color.FromArgb(sentFuncion.ColorRed(CONCOLOR1), sentFuncion.ColorGreen(CONCOLOR1), sentFuncion.ColorBlue(CONCOLOR1))
            End If

            If elControl1.GetType().Name = "Label" Or elControl1.GetType().Name = "GroupBox" Then
                elControl1.Font = New Font("Microsoft Sans Serif", tamaño1, FontStyle.Regular, GraphicsUnit.Point, 0)
                elControl1.ForeColor = System.Drawing.Color.FromArgb(sentFuncion.ColorRed(CONCOLOR2), sentFuncion.ColorGreen(CONCOLOR2), sentFuncion.ColorBlue(CONCOLOR2))
            End If

            If elControl1.GetType().Name = "CheckBox" Then
                elControl1.Font = New Font("Microsoft Sans Serif", tamaño, FontStyle.Regular, GraphicsUnit.Point, 0)
                elControl1.ForeColor = System.Drawing.Color.FromArgb(sentFuncion.ColorRed(CONCOLOR4), sentFuncion.ColorGreen(CONCOLOR4), sentFuncion.ColorBlue(CONCOLOR4))
            End If

            If elControl1.GetType().Name = "Button" Then
                elControl1.Font = New Font("Microsoft Sans Serif", tamaño2, FontStyle.Regular, GraphicsUnit.Point, 0)
                elControl1.ForeColor = System.Drawing.Color.FromArgb(sentFuncion.ColorRed(CONCOLOR3), sentFuncion.ColorGreen(CONCOLOR3), sentFuncion.ColorBlue(CONCOLOR3))
            End If
        Next
    End Sub


    ''' <summary>
    ''' The string "0" means there is nothing to show, so callers can pass a date control's Mensaje
    ''' straight through. Any other text appears in an auto-hiding, fading popup.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)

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
    ''' Resets the module-wide Campo_clave_tablas too, so a later lookup does not see an old
    ''' selection. Venci is checked here before texto runs, so the first captions refer to the due
    ''' date.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Label18.Text = ""
        Label30.Text = ""
        Venci.Checked = True
        Campo_clave_tablas = 0
        fecha_ingreso = False
        ' The end date defaults to today, while the start date stays empty.
        Fecha2.Text = Today.ToShortDateString
        TextBox1.Focus()
    End Sub

    Public Sub texto()

        Label1.Text = "Banco*"
        Label13.Text = "Nro. de Cuenta*"

        Venci.Text = "Vencimiento"
        Movi.Text = "Emision"

        ' Only the initial captions are set here. Later switches between Venci and Movi are
        ' handled by their CheckedChanged events.
        If Venci.Checked Then
            Label5.Text = "Desde Fecha " & Venci.Text
            Label2.Text = "Hasta Fecha " & Venci.Text
        Else
            Label5.Text = "Desde Fecha " & Movi.Text
            Label2.Text = "Hasta Fecha " & Movi.Text
        End If

        cmdActualiza.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"

    End Sub

    ''' <summary>
    ''' The order matters: controls are styled before being cleared, Limpiar sets Venci before texto
    ''' reads it, and Configuraciones runs last so the saved state and colours override the
    ''' defaults.
    ''' </summary>
    Private Sub RangoConcBancaria_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        ' Enter (13) moves to the account field. '*' (42) opens the bank lookup instead of typing
        ' the character.
        If keyascii = 13 Then
            TextBox2.Focus()
        End If
        If keyascii = 42 Then
            Buscar_Tabla("BANCO",
                                "DESBANCO", "CODBANCO",
                                "NUMBANCO", "Buscar Banco",
                                "", "", "", "", "", "", "", "", "", "", "", "")
            ' Buscar_Tabla reports the chosen key through Campo_clave_tablas, and 0 means nothing
            ' was chosen. Otherwise Tag keeps CODBANCO, the text shows NUMBANCO and Label18 shows
            ' DESBANCO.
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label18.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO",
                                            "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO",
                                            "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            ' Zeroing the key makes the next check set Handled, so the '*' never reaches the text
            ' box.
            keyascii = 0
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Dialog-based bank search. It fills the search variables (code, number, description, table)
    ''' before ShowDialog, and reads ResultadoBusqueda only after an OK result.
    ''' </summary>
    Sub Buscar_Banco()
        Dim buscador As New BuscarProducto
        buscador.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        buscador.ShowDialog()
        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim dato As Parametros
            dato = buscador.ResultadoBusqueda
            TextBox1.Tag = dato.CodBuscar
            ' A code of 0 from the dialog leaves the text and label as they were.
            If TextBox1.Tag <> 0 Then
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO",
                                    "CODBANCO", TextBox1.Tag, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO",
                            "CODBANCO", TextBox1.Tag, EmpCodigo)
            End If
        End If
        buscador.Dispose()
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        Dim scaracter
        ' Whitelist of letters (including Spanish accents and ñ), digits, a few symbols,
        ' backspace, Enter and space. Any other key gets code 0 and is swallowed below.
        scaracter = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        If InStr(scaracter, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                Fecha1.Focus()
            End If
        End If
        If keyascii = 42 Then
            ' The account lookup is limited to the bank whose code is in TextBox1.Tag. Val turns
            ' an empty or non-numeric tag into 0.
            Buscar_Tabla("CUENTABANCARIA C",
                            "C.DESCRIPCION", "C.NUMCUENTA",
                            "C.NUMCUENTA", "Buscar Cuenta",
                            "C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.CODEMPRESA = ",
                            "", "", "", "", "", "", "", "", "", "", "")
            ' Account numbers are strings, so this lookup reports through Campo_numero_tablas and
            ' uses "0" for no selection. The chosen NUMCUENTA becomes both the Tag and the key for
            ' the description.
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label30.Text = ""
            Else
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA",
                                            "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA",
                                            "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
            End If
            keyascii = 0
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as Buscar_Banco, but the search is limited to the current bank through
    ''' sentencia_where. The result is an account number, so "no result" is an empty string rather
    ''' than 0.
    ''' </summary>
    Sub Buscar_Cuenta()
        Dim buscador As New BuscarProducto
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        buscador.sentencia_where = " CODBANCO = " & TextBox1.Tag & " and CODEMPRESA = "
        buscador.Text = "CUENTABANCARIA"
        buscador.ShowDialog()
        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim dato As Parametros
            dato = buscador.ResultadoBusqueda
            TextBox2.Tag = dato.CodBuscar
            If TextBox2.Tag <> "" Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA",
                                    "NUMCUENTA", TextBox2.Tag, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA",
                            "NUMCUENTA", TextBox2.Tag, EmpCodigo)
            End If
        End If
        buscador.Dispose()
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))

        If keyascii = 13 Then
            Fecha2.Focus()
        End If

        ' '*' in a date field shows that control's own message through Mensaje.
        If keyascii = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If

    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim keyascii As Short = CShort(Asc(e.KeyChar))

        If keyascii = 13 Then
            cmdActualiza.Focus()
        End If

        If keyascii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If

    End Sub

    ''' <summary>
    ''' The Up and Down arrows move along the field order TextBox1, TextBox2, Fecha1, Fecha2,
    ''' cmdActualiza. Pressing Up in the first field wraps to the button.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                cmdActualiza.Focus()

            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                'Bancos
                TextBox1.Focus()

            Case Keys.Down
                Fecha1.Focus()
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                'cUENTA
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
                cmdActualiza.Focus()
        End Select
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Checks run in screen order and stop at the first failure, moving focus to the field at
    ''' fault. The dates are compared only when both are filled, and equal dates pass.
    ''' </summary>
    Function Validaciones() As Boolean

        'validar banco
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un banco")
            TextBox1.Focus()
            Return False
        End If

        'validar cuenta
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una Cuenta")
            TextBox2.Focus()
            Return False
        End If

        'validar fecha
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Converts the typed NUMBANCO into CODBANCO with Validar_Tabla and stores it in Tag. A Tag of
    ''' 0 means the number is unknown, but the label is still refreshed, so it ends up with whatever
    ''' description matches code 0.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If TextBox1.Text.Length = 0 Then
            Exit Sub
        End If
        If TextBox1.Text.Trim <> "" Then
            TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO",
                                                        "NUMBANCO", TextBox1.Text, EmpCodigo)
            Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO",
                                        "CODBANCO", TextBox1.Tag, EmpCodigo)
            ' Focus is sent back so that the user corrects the bank before moving on.
            If TextBox1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                TextBox1.Focus()
            End If
        Else
            TextBox1.Focus()
        End If
    End Sub
    ''' <summary>
    ''' An account is checked in two steps: it must exist (its description is not empty), and when a
    ''' bank is entered the account's own CODBANCO must match the bank code in TextBox1.Tag.
    ''' </summary>
    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text.Trim <> "" Then
            If RTrim(TextBox2.Text) <> "" Then
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA",
                                                            "NUMCUENTA", TextBox2.Text, EmpCodigo)
                If Label30.Text = "" Then
                    Mensaje("Codigo no Existe")
                    TextBox2.Focus()
                End If
                If RTrim(TextBox1.Text) <> "" Then
                    Dim cod As String
                    cod = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA",
                                                        "NUMCUENTA", TextBox2.Text, EmpCodigo)
                    ' Val compares both sides as numbers, so a code read back as the text "7"
                    ' equals a tag holding 7. An empty tag counts as 0.
                    If Val(cod) <> Val(TextBox1.Tag) Then
                        Mensaje("La Cuenta no corresponde al Banco ingresado")
                        TextBox2.Focus()
                    Else
                    End If
                Else
                End If
            Else
                Label30.Text = ""
            End If
        Else
        End If
    End Sub


    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    ''' <summary>
    ''' A blank end date is replaced with today when the field loses focus, so the report usually
    ''' receives an end date.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        If Fecha2.FechaCadena = "" Then
            Fecha2.Text = Today.ToShortDateString
        End If
    End Sub


    ''' <summary>
    ''' The report is built only after every check in Validaciones passes.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Validaciones() Then InformeConcBancaria()

    End Sub

    ''' <summary>
    ''' Shows the movements of the account in the date range that are not reconciled
    ''' (InfConcBancaria's Actual 1).
    ''' </summary>
    Public Sub InformeConcBancaria()
        Dim ventana As New VerInformes
        Dim ruta As String = ann.AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        actual = 1
        reporte = New Reportes.InfConcBancaria
        ' Passes the bank by its number (text), description (Label18) and code (Tag), plus the
        ' account number text and the raw date strings. An empty start date is passed as an empty
        ' string.
        reporte.SetDataSource(TalnoTec.InfConcBancaria(ruta & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, _
            TextBox1.Text, Label18.Text, TextBox1.Tag, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, actual, UsuDescripcion))
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ' Show is modeless, so each click opens a new viewer window and this form stays usable.
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Builds the current date as day/month/four-digit year, whatever the regional settings. Day 5
    ''' of month 3 gives "05/03/" followed by the year.
    ''' </summary>
    Private Function funFecha() As String
        Dim cadena As String
        cadena = Format(Now, "dd")
        cadena = cadena & "/" & Format(Now, "MM")
        cadena = cadena & "/" & Format(Now, "yyyy")
        Return cadena
    End Function

    ''' <summary>
    ''' Uses the same character whitelist as TextBox2. Enter moves to the Show button, and '*' is
    ''' swallowed without starting any lookup.
    ''' </summary>
    Private Sub FlatComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim keyascii As Short = CShort(Asc(e.KeyChar))
        Dim scaracter
        scaracter = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        If InStr(scaracter, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                cmdActualiza.Focus()
            End If
        End If
        If keyascii = 42 Then
            keyascii = 0

        End If
        If keyascii = 0 Then
            e.Handled = True ' Disable the keypress
        End If
    End Sub

    ''' <summary>
    ''' A radio switch raises CheckedChanged on both buttons. Only the one becoming checked rewrites
    ''' the captions, so the labels always name the active date type.
    ''' </summary>
    Private Sub Movi_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Movi.CheckedChanged
        If Movi.Checked = True Then
            Label5.Text = "Desde Fecha " & Movi.Text
            Label2.Text = "Hasta Fecha " & Movi.Text
        End If
    End Sub

    Private Sub Venci_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Venci.CheckedChanged
        If Venci.Checked = True Then
            Label5.Text = "Desde Fecha " & Venci.Text
            Label2.Text = "Hasta Fecha " & Venci.Text
        End If
    End Sub

End Class
