' Collects a bank ledger report request: one required bank and account, an optional second bank
' and account, a due-date range, and a currency with its exchange rate. It then builds the report
' and opens it in a separate viewer form. On load the form wires key and font handlers onto its
' direct children and clears the inputs, which also loads the default currency, its decimals and
' its rate. It then sets captions and applies the window state and gradient colours stored in an
' XML file beside the assembly; closing writes those settings back. Each input box moves on with
' Enter, opens a lookup with '*', cycles focus with the arrow keys and resolves its typed code
' when validated, and the Mostrar button runs Validaciones and, only when it passes,
' InformeLibroBancos.
Imports System.ComponentModel
Imports System.Xml
Imports System.IO
Imports Reportes.complementolegal.complementoLegal

''' <summary>
''' Bank and currency text boxes keep the database key in Tag and the visible number in Text, with
''' the description in the paired label. A Tag of 0 means nothing is selected, and that is what
''' Limpiar and the Validated handlers set when a box is empty or its code is not found. Account
''' boxes differ: their lookup key is the account number itself, so their Tag holds that number as
''' text.
''' </summary>
Public Class RangoIngEgreso
    Inherits System.Windows.Forms.Form

    Dim TalnoTec As New TalnoTec.Informes
    ''' <summary>
    ''' Helper for the code-to-description and code-to-key lookups that the bank and account
    ''' handlers make against BANCO and CUENTABANCARIA.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion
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
    ''' <summary>
    ''' Color1 and Color2 hold the Name of the two gradient colours as last captured by
    ''' ColorChanged, and are what the Closing handler saves. For a custom colour the Name is its
    ''' hex ARGB value, which ColorGuardado reads back.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Private decimales As Integer
    ''' <summary>
    ''' Decimal count handed to the report, set by DecimalMoneda from the selected currency's
    ''' DECIMALES column.
    ''' </summary>
    Private candecimales As Integer

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Repaints so the gradient shows the new colour at once, and records both colour names for
    ''' saving on close.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    'Evento propio del formulario para remarcar el color
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Fills the whole client area with a diagonal gradient from the top-left colour to the
        ' bottom-right colour instead of the plain background.
        Dim b As Brush = Nothing

        ' Brush errors are swallowed, so a failed paint leaves the background unpainted rather
        ' than raising. A zero-size client area, as when minimized, is one case where the gradient
        ' brush cannot be built.
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, ClientRectangle)
        Catch
        Finally

            ' The brush holds a GDI+ handle, so it is disposed on every path; when construction
            ' failed, b is still Nothing and is skipped.
            If Not b Is Nothing Then b.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' A full Refresh is needed because the gradient is computed from ClientRectangle. Without it
    ''' only newly exposed areas would repaint, and the gradient would not match the new size.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Refresh()
    End Sub
#End Region

    ''' <summary>
    ''' Reads per-user form settings from ElriVo.xml in the assembly's folder. The RangoIngEgreso
    ''' key gives maximized for "1" and normal for any other value, and the two colour keys set the
    ''' gradient corners. The file must exist and contain configuration/Usuario, and each add
    ''' element there is expected to carry key and value attributes, since none of these lookups is
    ''' guarded.
    ''' </summary>
    Public Sub Configuraciones()

        Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

        '// The location of our assembly
        Dim path As String = ass.Location

        Dim fi As FileInfo = New FileInfo(System.IO.Path.GetDirectoryName(path) & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        ' Clearing the resolver stops Load from fetching any external DTD or entity the file might
        ' reference.
        xmlDoc.XmlResolver = Nothing

        xmlDoc.Load(fi.FullName)

        ' Walks the direct children of configuration/Usuario; comments and other elements are
        ' skipped by the Name check on "add".
        For Each Xnodo As System.Xml.XmlNode In xmlDoc("configuration")("Usuario")

            If Xnodo.Name = "add" Then
                If Xnodo.Attributes.GetNamedItem("key").Value = "RangoIngEgreso" Then

                    If Xnodo.Attributes.GetNamedItem("value").Value = "1" Then

                        Me.WindowState = FormWindowState.Maximized

                    Else

                        Me.WindowState = FormWindowState.Normal

                    End If

                End If

                If Xnodo.Attributes.GetNamedItem("key").Value = "RangoIngEgresoColor1" Then

                    ' Known colour names and the hex ARGB names saved for custom colours are both
                    ' accepted.
                    Me.TopLeftColor.Color = ColorGuardado(Xnodo.Attributes.GetNamedItem("value").Value.ToString)

                End If

                If Xnodo.Attributes.GetNamedItem("key").Value = "RangoIngEgresoColor2" Then

                    Me.BottomRightColor.Color = ColorGuardado(Xnodo.Attributes.GetNamedItem("value").Value.ToString)

                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Turns a saved colour name back into a Color. A known name such as "Red" is returned as is;
    ''' anything else is tried as a hex ARGB number, so "FF102030" becomes alpha FF, red 10, green
    ''' 20, blue 30. A string that is neither leaves the unknown-name Color from FromName, whose
    ''' ARGB value is zero.
    ''' </summary>
    Private Function ColorGuardado(ByVal nombre As String) As Color
        Dim c As Color = Drawing.Color.FromName(nombre)
        Dim argb As Integer
        ' Values above 7FFFFFFF still parse, as negative Integers, and FromArgb uses only the bit
        ' pattern, so opaque custom colours round-trip.
        If Not c.IsKnownColor AndAlso Integer.TryParse(nombre, Globalization.NumberStyles.HexNumber, Globalization.CultureInfo.InvariantCulture, argb) Then
            c = Drawing.Color.FromArgb(argb)
        End If
        Return c
    End Function
    ''' <summary>
    ''' Writes the current window state and the colour names back into the same file before the form
    ''' closes. Only add elements that already exist are updated and a missing key is not created,
    ''' so the file must already list all three keys for a setting to persist.
    ''' </summary>
    Private Sub RangoLibroBancos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '//Si desea grabar un valor en el archivo de configuracion debe hacerlo de la siguiente manera
        Dim ass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

        '// The location of our assembly
        Dim path As String = ass.Location

        Dim fi As FileInfo = New FileInfo(System.IO.Path.GetDirectoryName(path) & "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument
        xmlDoc.XmlResolver = Nothing

        xmlDoc.Load(fi.FullName)

        For Each Xnodo As System.Xml.XmlNode In xmlDoc("configuration")("Usuario")

            If Xnodo.Name = "add" Then
                If Xnodo.Attributes.GetNamedItem("key").Value = "RangoIngEgreso" Then

                    If Me.WindowState = FormWindowState.Maximized Then

                        Xnodo.Attributes.GetNamedItem("value").Value = "1"

                    Else

                        Xnodo.Attributes.GetNamedItem("value").Value = "0"

                    End If

                End If

                If Xnodo.Attributes.GetNamedItem("key").Value = "RangoIngEgresoColor1" Then

                    Xnodo.Attributes.GetNamedItem("value").Value = Color1

                End If

                If Xnodo.Attributes.GetNamedItem("key").Value = "RangoIngEgresoColor2" Then

                    Xnodo.Attributes.GetNamedItem("value").Value = Color2

                End If

            End If

        Next
        ' Saving rewrites the whole document, keeping every other setting in the file as it was
        ' loaded.
        xmlDoc.Save(fi.FullName)
        '//Fin

    End Sub

    ''' <summary>
    ''' Attached to every direct child by AsignarEventos. The Escape key arrives as character 27,
    ''' the same value as Keys.Escape, and closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = Keys.Escape Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Restyles the direct children of elControl by runtime type name. Inputs get size TAMANO1 and
    ''' colour CONCOLOR1, labels and group boxes TAMANO2 and CONCOLOR2, check boxes TAMANO1 and
    ''' CONCOLOR4, and buttons TAMANO3 and CONCOLOR3. It does not descend into containers, so
    ''' controls inside a GroupBox keep their designer font and receive no Escape handler.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)

        Dim Padre As System.Windows.Forms.Control
        Dim objFuncion As New Funcion.Funcion
        ' Each configured size is enlarged by a quarter point; for example, a TAMANO1 of 8 gives
        ' 8.25-point text.
        Dim tamano1 As Single = CDbl(Principal.TAMANO1) + 0.25
        Dim tamano2 As Single = CDbl(Principal.TAMANO2) + 0.25
        Dim tamano3 As Single = CDbl(Principal.TAMANO3) + 0.25
        Dim tamano4 As Single = CDbl(Principal.TAMANO4) + 0.25
        For Each Padre In elControl.Controls

            AddHandler Padre.KeyPress, AddressOf Salir

            ' Matching is by exact GetType.Name, so a subclass under another name is not restyled.
            If CStr(Padre.GetType.Name) = "TextBox" Or CStr(Padre.GetType.Name) = "RadioButton" Or CStr(Padre.GetType.Name) = "TxtConta" Or CStr(Padre.GetType.Name) = "ComboBox" Then

                Padre.Font = New Font("Microsoft Sans Serif", tamano1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Padre.ForeColor = Color.FromArgb(objFuncion.ColorRed(Principal.CONCOLOR1), objFuncion.ColorGreen(Principal.CONCOLOR1), objFuncion.ColorBlue(Principal.CONCOLOR1))

            End If

            If CStr(Padre.GetType.Name) = "Label" Or CStr(Padre.GetType.Name) = "GroupBox" Then


                Padre.Font = New Font("Microsoft Sans Serif", tamano2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Padre.ForeColor = Color.FromArgb(objFuncion.ColorRed(Principal.CONCOLOR2), objFuncion.ColorGreen(Principal.CONCOLOR2), objFuncion.ColorBlue(Principal.CONCOLOR2))


            End If

            If CStr(Padre.GetType.Name) = "CheckBox" Then

                Padre.Font = New Font("Microsoft Sans Serif", tamano1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Padre.ForeColor = Color.FromArgb(objFuncion.ColorRed(Principal.CONCOLOR4), objFuncion.ColorGreen(Principal.CONCOLOR4), objFuncion.ColorBlue(Principal.CONCOLOR4))

            End If

            If CStr(Padre.GetType.Name) = "Button" Then


                Padre.Font = New Font("Microsoft Sans Serif", tamano3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Padre.ForeColor = Color.FromArgb(objFuncion.ColorRed(Principal.CONCOLOR3), objFuncion.ColorGreen(Principal.CONCOLOR3), objFuncion.ColorBlue(Principal.CONCOLOR3))

            End If

        Next


    End Sub
    ''' <summary>
    ''' Shows the text in the WinPopup1 notification with auto-hide. The string "0" stands for no
    ''' message, so callers can pass results such as Fecha1.Mensaje straight through and stay silent
    ''' when they are "0".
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
    ''' Returns the form to its start state. Fecha2 is set to today before MonedaPredeterminada
    ''' runs, because the default currency's rate is read for Fecha2's date. The currency code box
    ''' is not cleared here; MonedaPredeterminada overwrites it when a default exists.
    ''' </summary>
    Public Sub Limpiar()

        txtBanco1.Text = ""
        txtBanco1.Tag = 0
        txtNroCuenta1.Text = ""
        txtBanco2.Text = ""
        txtBanco2.Tag = 0
        txtNroCuenta2.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Fecha2.Text = Today.ToShortDateString
        lblBanco1.Text = ""
        lblNroCuenta1.Text = ""
        lblBanco2.Text = ""
        lblNroCuenta2.Text = ""
        Label12.Text = ""
        ' Resets the shared lookup result so a key left over from an earlier '*' search is not
        ' read as a new selection.
        MdBuscador.Campo_clave_tablas = 0
        fecha_ingreso = False
        MonedaPredeterminada()
        txtBanco1.Focus()
    End Sub
    Public Sub texto()

        Label1.Text = "Banco 1*"
        Label13.Text = "Nro. de Cuenta 1*"
        Label5.Text = "Desde Fecha  Vcto"
        Label2.Text = "Hasta Fecha  Vcto"
        Label38.Text = "Moneda*"
        Label39.Text = "Cotización"
        cmdActualiza.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"


    End Sub

    ''' <summary>
    ''' Order matters: handlers and fonts come first, then Limpiar loads the currency and rate, then
    ''' the captions are set, and finally the saved window state and colours are applied.
    ''' </summary>
    Private Sub RangoLibroBancos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()

    End Sub

    ''' <summary>
    ''' Enter moves to the account box and '*' (42) opens the bank lookup. After Buscar_Tabla,
    ''' Campo_clave_tablas holds the chosen key, and 0 clears the bank. Setting KeyAscii to 0 marks
    ''' the key handled, so the '*' is not typed into the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBanco1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            txtNroCuenta1.Focus()

        End If
        If KeyAscii = 42 Then

            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                txtBanco1.Tag = 0
                txtBanco1.Text = ""
                lblBanco1.Text = ""
            Else
                txtBanco1.Tag = Campo_clave_tablas
                txtBanco1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                lblBanco1.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)

            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Alternative bank search through the BuscarProducto dialog. The table and column names are
    ''' set in the module-level *Bus values before ShowDialog, and only an OK result updates bank 1.
    ''' </summary>
    Public Sub Buscar_Banco()
        Dim X As New BuscarProducto
        X.Text = "BANCOS"
        CodigoBus = "CODBANCO"
        NumCodigoBus = "NUMBANCO"
        DescripcionBus = "DESBANCO"
        NombretablaBus = "BANCO"
        X.ShowDialog()
        If X.DialogResult = DialogResult.OK Then
            Dim Arreglo As Parametros
            Arreglo = X.ResultadoBusqueda
            txtBanco1.Tag = Arreglo.CodBuscar
            txtBanco1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", txtBanco1.Tag, EmpCodigo)
            lblBanco1.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", txtBanco1.Tag, EmpCodigo)

        End If
        X.Dispose()
    End Sub

    ''' <summary>
    ''' Only the listed letters, digits, accented vowels, a few symbols, space, Backspace and Enter
    ''' reach the box; any other key is swallowed. '*' opens an account search limited to the bank
    ''' in txtBanco1.Tag: Tag 5 gives the filter "C.CODBANCO = 5 AND C.CODEMPRESA = ", and Val turns
    ''' an empty Tag into 0.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNroCuenta1.KeyPress
        Dim var As Object
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        'Se limita la entrada a solo estos caracteres
        var = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" + vbBack + vbCr + " "
        If InStr(CStr(var), Microsoft.VisualBasic.Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                txtBanco2.Focus()

            End If

        End If
        If Keyascii = 42 Then

            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(txtBanco1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")

            ' Account searches report through Campo_numero_tablas, a string in which "0" means
            ' nothing was picked.
            If Campo_numero_tablas = "0" Then
                txtNroCuenta1.Tag = 0
                txtNroCuenta1.Text = ""
                lblNroCuenta1.Text = ""
            Else
                txtNroCuenta1.Tag = Campo_numero_tablas
                txtNroCuenta1.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                lblNroCuenta1.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)

            End If
            Keyascii = 0
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If


    End Sub
    ''' <summary>
    ''' Dialog-based account search restricted to bank 1. A blank CodBuscar shows a message and
    ''' leaves the text and label as they were.
    ''' </summary>
    Public Sub Buscar_Cuenta()
        Dim X As New BuscarProducto
        X.Text = "CUENTABANCARIA"
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        X.sentencia_where = " CODBANCO = " & txtBanco1.Tag & " and CODEMPRESA = "
        X.ShowDialog()
        If X.DialogResult = DialogResult.OK Then
            Dim Arreglo As Parametros
            Arreglo = X.ResultadoBusqueda
            txtNroCuenta1.Tag = Arreglo.CodBuscar
            If txtNroCuenta1.Tag = "" Then
                Mensaje("no se que pasa")
            Else
                txtNroCuenta1.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", txtNroCuenta1.Tag, EmpCodigo)
                lblNroCuenta1.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", txtNroCuenta1.Text, EmpCodigo)
            End If
        End If
        X.Dispose()
    End Sub
    ''' <summary>
    ''' Currency code box. A '*' lookup fills the code, Tag and description but not the decimals or
    ''' rate; those are refreshed only by TextBox19_Validated when focus leaves the box.
    ''' </summary>
    Private Sub TextBox19_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox19.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TxtMoneda1.Focus()

        End If
        If KeyAscii = 42 Then

            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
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
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' '*' here shows the date control's own message. Unlike in the text boxes, the key is not
    ''' marked handled, so it still reaches the control.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress

        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If


        If KeyAscii = 42 Then

            Mensaje(Fecha1.Mensaje)

        End If


    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            TextBox19.Focus()
        End If

        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If

    End Sub


    ''' <summary>
    ''' Keys not found in StringCadena are swallowed, and Enter jumps straight to the Mostrar
    ''' button.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If InStr(StringCadena, Microsoft.VisualBasic.Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdActualiza.Focus()
            End If

        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Up and Down move focus around a ring: txtBanco1, txtNroCuenta1, txtBanco2, txtNroCuenta2,
    ''' Fecha1, Fecha2, TextBox19, TxtMoneda1 and back to txtBanco1. Each KeyDown handler below
    ''' holds its two neighbours in that ring.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBanco1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up

                TxtMoneda1.Focus()

            Case Keys.Down

                txtNroCuenta1.Focus()


            Case Else


        End Select

    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNroCuenta1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up

                txtBanco1.Focus()

            Case Keys.Down

                txtBanco2.Focus()


            Case Else


        End Select

    End Sub

    Private Sub TextBox19_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox19.KeyDown

        Select Case e.KeyCode
            Case Keys.Up

                Fecha2.Focus()

            Case Keys.Down

                TxtMoneda1.Focus()


            Case Else


        End Select

    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up

                txtNroCuenta2.Focus()

            Case Keys.Down

                Fecha2.Focus()


            Case Else


        End Select

    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up

                Fecha1.Focus()

            Case Keys.Down

                TextBox19.Focus()


            Case Else


        End Select
    End Sub

    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown

        Select Case e.KeyCode
            Case Keys.Up

                TextBox19.Focus()

            Case Keys.Down

                txtBanco1.Focus()


            Case Else


        End Select

    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, which shows a message and focuses
    ''' the field: bank 1, account 1, account 2 when bank 2 is given, date order, then the start
    ''' date. Bank 2 is optional, and the currency and an empty end date are not checked here. Equal
    ''' dates pass because the comparison is strict, while a Fecha1 later than Fecha2 fails.
    ''' </summary>
    Public Function Validaciones() As Boolean


        If txtBanco1.Text.Trim = "" Then
            Mensaje("Debe ingresar un banco..verifique..!")
            txtBanco1.Focus()

            Return False
        End If
        If txtNroCuenta1.Text.Trim = "" Then
            Mensaje("Debe ingresar una cuenta..verifique..!")
            txtNroCuenta1.Focus()

            Return False
        End If

        If txtBanco2.Text.Trim <> "" Then
            If txtNroCuenta2.Text.Trim = "" Then
                Mensaje("Debe ingresar una cuenta para el segundo banco... Verifique...!")
                txtNroCuenta2.Focus()

                Return False
            End If

        End If

        ' Both strings must be non-empty before FechaDate is compared. And evaluates both sides,
        ' which is harmless for these string tests.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Me.Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()

                Return False
            End If
        End If

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese la fecha desde")
            Fecha1.Focus()

            Return False
        End If


        Return True
    End Function
    ''' <summary>
    ''' Resolves a typed bank number: the label gets DESBANCO and Tag gets CODBANCO, with 0 meaning
    ''' the number is unknown. Calling Focus inside Validated only moves focus back; leaving the box
    ''' is not cancelled and the typed value stays.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBanco1.Validated

        If txtBanco1.Text.Trim <> "" Then
            lblBanco1.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "NUMBANCO", txtBanco1.Text, EmpCodigo)
            txtBanco1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", txtBanco1.Text, EmpCodigo)
            If txtBanco1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                txtBanco1.Focus()

            End If
        Else
            lblBanco1.Text = ""
            txtBanco1.Tag = 0
        End If

    End Sub

    ''' <summary>
    ''' Looks up a typed account's description, treating an empty result as unknown, then checks
    ''' that the account's CODBANCO equals bank 1's Tag. Val compares both as numbers, so "12" and
    ''' 12 match. The account Tag is not updated here; the report reads the account's Text.
    ''' </summary>
    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNroCuenta1.Validated
        Dim banco As String

        If RTrim(txtNroCuenta1.Text) <> "" Then
            lblNroCuenta1.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", txtNroCuenta1.Text, EmpCodigo)
            If lblNroCuenta1.Text = "" Then
                Mensaje("Codigo No Existe!!!")

                txtNroCuenta1.Focus()

            End If
            If RTrim(txtBanco1.Text) <> "" Then
                banco = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", txtNroCuenta1.Text, EmpCodigo)
                If Val(banco) <> Val(txtBanco1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")

                    txtNroCuenta1.Focus()

                End If
            End If
        Else

            lblNroCuenta1.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Shows the date control's validation message; "0" means none.
    ''' </summary>
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated

        Mensaje(Fecha1.Mensaje)

    End Sub

    ''' <summary>
    ''' An empty end date becomes today, so the report always receives an end date.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated

        Mensaje(Fecha2.Mensaje)
        If Fecha2.FechaCadena = "" Then
            Fecha2.Text = Today.ToShortDateString
        End If

    End Sub

    ''' <summary>
    ''' Validates the currency code through the shared helper and shows whatever it returns. An
    ''' empty box falls back to the default currency; otherwise the decimals and rate are reloaded
    ''' for the new code.
    ''' </summary>
    Private Sub TextBox19_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.Validated
        Mensaje(Principal.funcion.validacion_codigo_tabla_dependiente(cmdActualiza, TextBox19, Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        If TextBox19.Text = "" Then

            MonedaPredeterminada()

        Else

            DecimalMoneda()
            MonedaCotizacion()
        End If


    End Sub

    ''' <summary>
    ''' The report is built only when Validaciones passes.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Validaciones() Then
            InformeLibroBancos()
        End If
    End Sub

    ''' <summary>
    ''' Builds the report data from the form's fields and opens it in a new, non-modal, maximized
    ''' VerInformes window. This form stays open, so each click opens another viewer.
    ''' </summary>
    Public Sub InformeLibroBancos()
        Dim path As String
        Dim frm, frmVer As VerInformes
        Dim sentInf As TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        sentInf = New TalnoTec.Informes
        frmVer = New VerInformes
        path = objSistema.AppPath(False)

        Dim carpeta As String
        Try
            ' When the application path ends in "bin", the last four characters ("\bin") are cut
            ' so the schema is taken from the parent folder. A path ending in \Programa\bin
            ' therefore resolves to \Programa\DsBalance.xsd.
            carpeta = path.Substring(path.Length - 3, 3)
            If carpeta = "bin" Then
                path = path.Substring(0, path.Length - 4)
            End If
        Finally
        End Try
        path = path & "\DsBalance.xsd"

        frm = New VerInformes

        reporte = New Reportes.InfIngEgreso

        frm.MyCrystalReportViewer1.DisplayGroupTree = frm.MyCrystalReportViewer1.DisplayGroupTree

        ' Bank 1 is passed by Tag as a string and by number and description, and account 1 by
        ' Text. The currency Tag goes through Val, so an empty Tag becomes 0, and bank 2's Tag is
        ' 0 when no second bank was entered. candecimales comes from DecimalMoneda.
        reporte.SetDataSource(sentInf.InfRangoIngEgreso(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, CStr(txtBanco1.Tag), txtBanco1.Text, lblBanco1.Text, txtNroCuenta1.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, candecimales, CLng(Val(TextBox19.Tag)), TxtMoneda1.Text, Label12.Text, lblNroCuenta1.Text.Trim, CInt(txtBanco2.Tag), txtNroCuenta2.Text.Trim, lblBanco2.Text.Trim, lblNroCuenta2.Text.Trim))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()


    End Sub

    ''' <summary>
    ''' Builds today's date as day/month/year with a two-digit day and month and a four-digit year,
    ''' whatever the machine's culture, unlike the ToShortDateString used elsewhere in the form.
    ''' </summary>
    Private Function funFecha() As String

        funFecha = Format(Now, "dd")
        funFecha = funFecha & "/" & Format(Now, "MM")
        funFecha = funFecha & "/" & Format(Now, "yyyy")

    End Function


    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Loads the company's default currency from the first row returned, then its decimals and
    ''' rate. Any failure, such as no rows, is swallowed, and the Finally step warns whenever the
    ''' code box is still empty.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim tabla As New DataTable
            tabla = Principal.funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo).Tables("Table")
            TextBox19.Tag = tabla.Rows(0).Item("CODMONEDA")
            TextBox19.Text = tabla.Rows(0).Item("NUMMONEDA")
            Label12.Text = tabla.Rows(0).Item("DESMONEDA")

            ' Decimals are set before the rate is written, so TxtMoneda1 has its decimal count
            ' when TextoSQL fills it.
            DecimalMoneda()
            MonedaCotizacion()


        Catch

        Finally

            If TextBox19.Text = "" Then
                Mensaje("No existe una moneda predeterminada, por favor ingrese una")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills TxtMoneda1 with COTIZACION1VENTA for the selected currency at Fecha2's date.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim tabla As New DataTable
            ' The rate is read for Fecha2's date, so Fecha2 must be set before this runs. When no
            ' rows come back, Rows(0) throws and the Catch empties the rate box.
            tabla = Principal.funcion.Moneda_Cotizacion(EmpCodigo, TextBox19.Tag, Fecha2.FechaCadena).Tables("Table")

            TxtMoneda1.TextoSQL(tabla.Rows(0).Item("COTIZACION1VENTA"))

        Catch ex As Exception
            TxtMoneda1.Text = ""
        Finally
            ' OrElse keeps CDbl from running on an empty box; a blank rate and a zero rate both
            ' trigger the warning naming the date.
            If TxtMoneda1.Text = "" OrElse CDbl(TxtMoneda1.Text) = 0 Then
                Mensaje("No existe una cotización cargada para la fecha " & Fecha2.FechaCadena & " , por favor ingrese una")

            End If


        End Try

    End Sub
    ''' <summary>
    ''' Sets two decimal counts independently. The rate box uses CANDECIMALESIMPORTE only when the
    ''' company's DecimalPrincipal flag is on, and the report's candecimales uses it unless the
    ''' currency's DECIMALES column is "0". A currency with DECIMALES "0" therefore sends 0 decimals
    ''' to the report even if the rate box shows decimals.
    ''' </summary>
    Private Sub DecimalMoneda()

        If Not Principal.funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = 0
        Else
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        End If

        If Principal.funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", TextBox19.Tag, EmpCodigo) = "0" Then
            candecimales = 0
        Else
            candecimales = CANDECIMALESIMPORTE
        End If

    End Sub


    Private Sub txtBanco2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBanco2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up

                txtNroCuenta1.Focus()

            Case Keys.Down

                txtNroCuenta2.Focus()


            Case Else


        End Select
    End Sub

    ''' <summary>
    ''' Same lookup as for bank 1, but it fills the second bank and Enter moves to the second
    ''' account.
    ''' </summary>
    Private Sub txtBanco2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBanco2.KeyPress
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 13 Then
            txtNroCuenta2.Focus()

        End If
        If KeyAscii = 42 Then

            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                txtBanco2.Tag = 0
                txtBanco2.Text = ""
                lblBanco2.Text = ""
            Else
                txtBanco2.Tag = Campo_clave_tablas
                txtBanco2.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                lblBanco2.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)

            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same resolution as for bank 1. An empty box resets Tag to 0, which is what the report
    ''' receives when no second bank is wanted.
    ''' </summary>
    Private Sub txtBanco2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBanco2.Validated
        If txtBanco2.Text.Trim <> "" Then
            lblBanco2.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "NUMBANCO", txtBanco2.Text, EmpCodigo)
            txtBanco2.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", txtBanco2.Text, EmpCodigo)
            If txtBanco2.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                txtBanco2.Focus()

            End If
        Else
            lblBanco2.Text = ""
            txtBanco2.Tag = 0
        End If
    End Sub

    Private Sub txtNroCuenta2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtNroCuenta2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up

                txtBanco2.Focus()

            Case Keys.Down

                Fecha1.Focus()


            Case Else


        End Select

    End Sub

    ''' <summary>
    ''' Same character filter and account search as account 1, filtered by the second bank's Tag;
    ''' Enter moves on to the start date.
    ''' </summary>
    Private Sub txtNroCuenta2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNroCuenta2.KeyPress
        Dim var As Object
        Dim Keyascii As Short = CShort(Asc(e.KeyChar))
        'Se limita la entrada a solo estos caracteres
        var = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" + vbBack + vbCr + " "
        If InStr(CStr(var), Microsoft.VisualBasic.Chr(Keyascii)) = 0 Then
            Keyascii = 0
        Else
            If Keyascii = 13 Then
                Fecha1.Focus()
            End If
        End If
        If Keyascii = 42 Then

            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(txtBanco2.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_numero_tablas = "0" Then
                txtNroCuenta2.Tag = 0
                txtNroCuenta2.Text = ""
                lblNroCuenta2.Text = ""
            Else
                txtNroCuenta2.Tag = Campo_numero_tablas
                txtNroCuenta2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                lblNroCuenta2.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)

            End If
            Keyascii = 0
        End If
        If Keyascii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same checks as account 1, comparing the account's bank with txtBanco2.Tag.
    ''' </summary>
    Private Sub txtNroCuenta2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNroCuenta2.Validated
        Dim banco As String

        If RTrim(txtNroCuenta2.Text) <> "" Then
            lblNroCuenta2.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", txtNroCuenta2.Text, EmpCodigo)
            If lblNroCuenta2.Text = "" Then
                Mensaje("Codigo No Existe!!!")

                txtNroCuenta2.Focus()

            End If
            If RTrim(txtBanco2.Text) <> "" Then
                banco = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", txtNroCuenta2.Text, EmpCodigo)
                If Val(banco) <> Val(txtBanco2.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")

                    txtNroCuenta2.Focus()

                End If
            End If
        Else

            lblNroCuenta2.Text = ""
        End If
    End Sub
End Class
