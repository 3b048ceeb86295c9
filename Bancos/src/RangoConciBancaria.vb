Imports System.IO
Imports System.Xml

''' <summary>
''' A Windows Forms form that collects a bank, one of its accounts and a date range, then opens a
''' bank reconciliation report for them in a viewer window. On load it styles the child controls,
''' clears the fields, sets the captions and applies the window state and background gradient
''' colours stored in ElriVo.xml beside the executing assembly; on closing it writes those same
''' settings back. The bank and account boxes share a pattern: typing '*' opens a lookup, Enter and
''' the arrow keys move focus, and Validated checks the typed code against the database through
''' sentFuncion. Messages appear through WinPopup1, and the report is built only after Validaciones
''' passes.
''' </summary>
Public Class RangoConciBancaria
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *        E S T I L O    D E    F O N D O          *
    '  *                                                 *
    '  ***************************************************
    '------------------------------------------------------
    Private TalnoTec As New TalnoTec.Informes
    ''' <summary>
    ''' Shared helper for the lookup and validation queries (Descripcion_Tabla, Validar_Tabla) used
    ''' by the key and Validated handlers.
    ''' </summary>
    Private sentFuncion As New Funcion.Funcion

    ''' <summary>
    ''' Names of the two gradient colours. Only ColorChanged sets them, and the closing handler
    ''' writes them to the configuration file.
    ''' </summary>
    Private color1, color2 As String

    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Repaints so OnPaintBackground builds a new brush with the new colours.
        Me.Refresh()
        ' Color.Name gives a known name such as "Red", or an ARGB hex string for other colours,
        ' which ColorDesdeNombre can read back.
        color1 = TopLeftColor.Color.Name.ToString()
        color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ''' <summary>
    ''' Replaces the default background with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor. The base method is not called, so nothing else is painted underneath.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brushFondo As Drawing.Brush = Nothing
        Try
            Try
                ' Building the brush throws when the client area has zero width or height, as when
                ' the form is minimized. The empty Catch then skips painting instead of failing
                ' the paint cycle.
                brushFondo = New Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
                e.Graphics.FillRectangle(brushFondo, Me.ClientRectangle)
            Catch
            End Try
        Finally
            ' The brush holds a GDI+ resource, so it is disposed whether or not painting
            ' succeeded.
            If brushFondo IsNot Nothing Then brushFondo.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The brush is sized from ClientRectangle, so a resize must repaint to stretch the gradient
    ''' over the new area.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *          C O N F I G U R A C I O N              *
    '  *                                                 *
    '  ***************************************************
    '------------------------------------------------------
    Public Sub Configuraciones()
        ' The settings file is looked for in the folder of the running assembly, not in the
        ' current directory.
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim fullPath As String = assembly.Location
        Dim path As String = fullPath
        path = System.IO.Path.GetDirectoryName(fullPath)

        Dim configFile As New System.IO.FileInfo(path + "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.Load(configFile.FullName)

        ' Only "add" children of configuration/Usuario are read, and an entry is applied only if
        ' its key matches one of the three keys below. Missing keys leave the designer defaults in
        ' place.
        For Each n As XmlNode In doc("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = "RangoConciBancaria" Then
                    ' Any value other than "1", including an empty one, gives a normal window.
                    If n.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If

                If n.Attributes.GetNamedItem("key").Value = "RangoConciBancariaColor1" Then
                    Me.TopLeftColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString())
                End If

                If n.Attributes.GetNamedItem("key").Value = "RangoConciBancariaColor2" Then
                    Me.BottomRightColor.Color = ColorDesdeNombre(n.Attributes.GetNamedItem("value").Value.ToString())

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns a stored colour string back into a Color. Known names come from Color.FromName.
    ''' Otherwise the string is read as hex ARGB: "ff336699" parses to a negative Integer whose top
    ''' byte ff becomes full alpha.
    ''' </summary>
    Private Function ColorDesdeNombre(ByVal nombre As String) As Color
        Dim c As Color = Color.FromName(nombre)
        If c.IsKnownColor Then Return c
        Dim argb As Integer
        If Integer.TryParse(nombre, System.Globalization.NumberStyles.HexNumber, Nothing, argb) Then Return Color.FromArgb(argb)
        ' Neither a known name nor valid hex, so the unmatched named colour from FromName is
        ' returned as is.
        Return c
    End Function

    ''' <summary>
    ''' Mirrors Configuraciones. It reloads the same file, changes only the value attributes of the
    ''' three existing keys and saves the file. Keys that are not already present are not added.
    ''' </summary>
    Private Sub RangoConciBancaria_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim fullPath As String = assembly.Location
        Dim path As String = fullPath
        path = System.IO.Path.GetDirectoryName(fullPath)

        Dim configFile As New System.IO.FileInfo(path + "\ElriVo.xml")
        Dim doc As New System.Xml.XmlDocument
        doc.Load(configFile.FullName)

        For Each n As XmlNode In doc("configuration")("Usuario")
            If n.Name = "add" Then
                If n.Attributes.GetNamedItem("key").Value = "RangoConciBancaria" Then
                    ' Stores "1" only for Maximized, so a minimized window is saved as "0" and
                    ' reopens normal.
                    If Me.WindowState = FormWindowState.Maximized Then
                        n.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        n.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If n.Attributes.GetNamedItem("key").Value = "RangoConciBancariaColor1" Then
                    n.Attributes.GetNamedItem("value").Value = Me.color1
                End If

                If n.Attributes.GetNamedItem("key").Value = "RangoConciBancariaColor2" Then
                    n.Attributes.GetNamedItem("value").Value = Me.color2
                End If
            End If
        Next
        ' Overwrites the file in place with the updated attributes.
        doc.Save(configFile.FullName)
    End Sub
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *                  S A L I R                      *
    '  *                                                 *
    '  ***************************************************
    '------------------------------------------------------
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' 27 is Escape. AsignarEventos attaches this to every direct child control, so Escape
        ' closes the form from any of them.
        Dim KeyAscii As Int16 = Asc(e.KeyChar)
        If KeyAscii = 27 Then Me.Close()
    End Sub
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *        T A M A Ñ O    D E    L A    F U E N T    *
    '  *           C O L O R    D E    T E X T O          *
    '  ***************************************************
    '------------------------------------------------------

    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        Dim sentFuncion As New Funcion.Funcion
        Dim t1, t2, t3, t4 As Single
        ' Each font size is the shared Principal size plus a quarter point, e.g. 8 becomes 8.25.
        t1 = Principal.TAMANO1 + 0.25
        t2 = Principal.TAMANO2 + 0.25
        t3 = Principal.TAMANO3 + 0.25
        t4 = Principal.TAMANO4 + 0.25

        ' Only the direct children of elControl are visited; controls nested inside a GroupBox or
        ' other container are not styled and do not get the Escape handler.
        For Each ctl As Control In elControl.Controls
            AddHandler ctl.KeyPress, AddressOf Salir

            ' Matching is by exact runtime type name, so a subclass with another name gets no
            ' styling. TxtConta is matched by name as a custom control.
            If ctl.GetType().Name = "TextBox" Or ctl.GetType().Name = "RadioButton" Or ctl.GetType().Name = "TxtConta" Or ctl.GetType().Name = "ComboBox" Then
                ctl.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ' Each channel is taken from the Principal colour setting through sentFuncion and
                ' converted with CByte, so a value outside 0–255 raises an overflow.
                ctl.ForeColor = Color.FromArgb(CByte(sentFuncion.ColorRed(Principal.CONCOLOR1)), CByte(sentFuncion.ColorGreen(Principal.CONCOLOR1)), CByte(sentFuncion.ColorBlue(Principal.CONCOLOR1)))
            End If

            If ctl.GetType().Name = "Label" Or ctl.GetType().Name = "GroupBox" Then
                ctl.Font = New Font("Microsoft Sans Serif", t2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = Color.FromArgb(CByte(sentFuncion.ColorRed(Principal.CONCOLOR2)), CByte(sentFuncion.ColorGreen(Principal.CONCOLOR2)), CByte(sentFuncion.ColorBlue(Principal.CONCOLOR2)))
            End If

            If ctl.GetType().Name = "CheckBox" Then
                ctl.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = Color.FromArgb(CByte(sentFuncion.ColorRed(Principal.CONCOLOR4)), CByte(sentFuncion.ColorGreen(Principal.CONCOLOR4)), CByte(sentFuncion.ColorBlue(Principal.CONCOLOR4)))
            End If

            If ctl.GetType().Name = "Button" Then
                ctl.Font = New Font("Microsoft Sans Serif", t3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ctl.ForeColor = Color.FromArgb(CByte(sentFuncion.ColorRed(Principal.CONCOLOR3)), CByte(sentFuncion.ColorGreen(Principal.CONCOLOR3)), CByte(sentFuncion.ColorBlue(Principal.CONCOLOR3)))
            End If

        Next
    End Sub
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *             M E N S A J E    P O P             *
    '  ***************************************************
    '------------------------------------------------------

    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        ' The literal "0" means there is nothing to show, so callers can pass a control's Mensaje
        ' without checking it first.
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            ' The popup shows itself at once, then fades out on its own at the given speed.
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *                L I M P I A R                    *
    '  *             C A M P O S   D E   L A             *
    '  *              P A N T A L L A                    *
    '  ***************************************************
    '------------------------------------------------------

    Public Sub Limpiar()
        ' Tag holds the chosen key of each box (bank code, account number); 0 means nothing is
        ' selected.
        TextBox1.Text = ""
        TextBox2.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()

        Label18.Text = ""
        Label30.Text = ""
        ' Resets the shared lookup result so an earlier search is not read as a new selection.
        MdBuscador.Campo_clave_tablas = 0

        ' The end date defaults to today, and only the start date is left empty.
        Fecha2.Text = Today.ToShortDateString
        TextBox1.Tag = 0
        TextBox2.Tag = 0

        TextBox1.Focus()
    End Sub

    Public Sub texto()
        ' The asterisk marks the two fields that Validaciones requires. The '&' in the button
        ' captions gives Alt+M and Alt+L shortcuts.
        Label1.Text = "Banco*"
        Label13.Text = "Nro. de Cuenta*"
        Label5.text = "Desde Fecha"
        Label2.text = "Hasta Fecha"

        cmdActualiza.text = "&Mostrar"
        cmdLimpiar.text = "&Limpiar"
    End Sub

    ''' <summary>
    ''' Configuraciones runs last, so the saved window state and colours override the designer
    ''' values after the fields are set up.
    ''' </summary>
    Private Sub RangoConciBancaria_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *        TECLAS PARA CARGAR LAS BUSQUEDAS         *
    '  *                                                 *
    '  ***************************************************
    '------------------------------------------------------

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Int16 = Asc(e.KeyChar)

        ' Enter moves to the account box; the key is not marked handled.
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        ' 42 is '*', which opens the bank lookup. A key of 0 from the lookup means the user picked
        ' nothing, so the box and label are cleared.
        If KeyAscii = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If MdBuscador.Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label18.Text = ""
            Else
                TextBox1.Tag = MdBuscador.Campo_clave_tablas
                ' The box shows the bank number (NUMBANCO) and the label its description, while
                ' Tag keeps the internal CODBANCO.
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", MdBuscador.Campo_clave_tablas, Principal.EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", MdBuscador.Campo_clave_tablas, Principal.EmpCodigo)
            End If
            ' Zeroing the key marks the '*' as handled, so it is not typed into the box.
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Int16 = Asc(e.KeyChar)
        Dim a As Object
        Dim sK As Object

        ' Allowed characters: letters including ñ and accented vowels, digits, a few symbols, '*',
        ' Backspace (8), Enter (13) and space. Any other key, such as '-', is zeroed and dropped.
        sK = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        a = InStr(sK, Chr(KeyAscii))
        If a = 0 Then
            KeyAscii = 0
        End If
        If KeyAscii = 13 Then
            Fecha1.Focus()
        End If
        If KeyAscii = 42 Then
            ' The lookup filter limits accounts to the bank in TextBox1.Tag; Val turns an empty or
            ' zero tag into 0.
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' This lookup returns an account number as a string, with "0" meaning no selection,
            ' unlike the numeric key used for banks.
            If MdBuscador.Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label30.Text = ""
            Else
                TextBox2.Tag = MdBuscador.Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", MdBuscador.Campo_numero_tablas, Principal.EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", MdBuscador.Campo_numero_tablas, Principal.EmpCodigo)
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub

    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Int16 = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If
        If KeyAscii = 42 Then
            ' '*' in a date box shows that control's own message instead of opening a lookup.
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Int16 = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            cmdActualiza.Focus()
        End If
        If KeyAscii = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *       TECLAS DE NAVEGACION CON LA FLECHAS       *
    '  *                                                 *
    '  ***************************************************
    '------------------------------------------------------

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' 38 is Up and 40 is Down. The fields form a loop: bank, account, start date, end date,
        ' then back to bank.
        Select Case e.KeyCode
            Case 38
                Fecha2.Focus()
            Case 40
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case 38
                TextBox1.Focus()
            Case 40
                Fecha1.Focus()
        End Select
    End Sub

    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case 38
                TextBox2.Focus()
            Case 40
                Fecha2.Focus()
        End Select
    End Sub

    Private Sub TextBox16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case 38
                Fecha1.Focus()
            Case 40
                TextBox1.Focus()
        End Select
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
        TextBox1.Focus()
    End Sub
    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *                V A L I D A C I O N E S          *
    '  *                                                 *
    '  ***************************************************
    '------------------------------------------------------

    Public Function Validaciones() As Boolean
        ' The result starts as False. Each failed check shows a message, focuses the field and
        ' exits with that False; True is returned only when all checks pass.
        Validaciones = False

        If TextBox1.Text.Trim = "" Then
            Mensaje("Debe ingresar un banco")
            TextBox1.Focus()
            Exit Function
        End If

        If TextBox2.Text.Trim.Length = 0 Then
            Mensaje("Debe ingresar un Numero de Cuenta")
            TextBox2.Focus()
            Exit Function
        End If

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese fecha desde")
            Fecha1.Focus()
            Exit Function
        End If

        If Fecha2.FechaCadena = "" Then
            Mensaje("Ingrese fecha hasta")
            Fecha2.Focus()
            Exit Function
        End If

        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' Only a strictly earlier end date fails, so a range of a single day is accepted.
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Exit Function
            End If
        End If
        Return True

    End Function

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If TextBox1.Text.Length = 0 Then
            TextBox1.Tag = 0
            Label18.Text = ""
        Else
            If TextBox1.Text.Trim <> "" Then
                ' Validar_Tabla turns the typed bank number into its CODBANCO for the current
                ' company; 0 means it was not found.
                TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, Principal.EmpCodigo)
                If TextBox1.Tag = 0 Then
                    Mensaje("Codigo No Existe!!!")
                    Label18.Text = ""
                    TextBox1.Focus()
                Else
                    Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "NUMBANCO", TextBox1.Text, Principal.EmpCodigo)
                End If
            Else
                ' Whitespace only: treated as empty, and focus is sent back to the box.
                TextBox1.Focus()
                TextBox1.Tag = 0
                Label18.Text = ""
            End If
        End If
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text.Trim <> "" Then
            ' The company argument carries an extra condition, so the account is only matched
            ' within the bank held in TextBox1.Tag. The returned account number becomes the Tag.
            TextBox2.Tag = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, Principal.EmpCodigo & " AND CODBANCO =" & TextBox1.Tag & " ")
            ' "0" or Nothing both mean no matching account.
            If TextBox2.Tag = "0" Or TextBox2.Tag = Nothing Then
                Mensaje("Numero de Cuenta no existe..")
                TextBox2.Focus()
                Label30.Text = ""
            Else
                If RTrim(TextBox1.Text) <> "" And RTrim(TextBox2.Text) <> "" Then
                    Dim va As String
                    ' Second check: the account's own CODBANCO must equal the selected bank code,
                    ' compared numerically with Val. On a mismatch the handler exits before the
                    ' description label is filled.
                    va = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, Principal.EmpCodigo)
                    If Val(va) = Val(TextBox1.Tag) Then
                    Else
                        Mensaje("La Cuenta no corresponde al Banco ingresado")
                        TextBox2.Focus()
                        Exit Sub
                    End If
                End If
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, Principal.EmpCodigo)
                ' Descripcion_Tabla gives "0" when nothing is found, so it is shown as blank.
                If Label30.Text = "0" Then
                    Label30.Text = ""
                End If
            End If
        End If
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        ' An empty end date falls back to today rather than staying empty.
        If Fecha2.FechaCadena = "" Then
            Fecha2.Text = Today.ToShortDateString
        End If
    End Sub

    '------------------------------------------------------
    '  ***************************************************
    '  *                                                 *
    '  *             A C T U A L I Z A C I O N           *
    '  *                                                 *
    '  ***************************************************
    '------------------------------------------------------

    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click

        ' The report is built only after every field check has passed.
        If Validaciones() = True Then
            InformeConcBancaria()
        End If
    End Sub

    ''' <summary>
    ''' Shows the summary of the account's reconciliation between the two dates.
    ''' </summary>
    Public Sub InformeConcBancaria()
        Dim ventana As New VerInformes
        ' AppPath ends in "bin" when run from the build folder. Removing the last four characters
        ' turns "C:\App\bin" into "C:\App", where DsBalance.xsd is read.
        Dim ruta As String = New Funcion.Sistema().AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        reporte = New Reportes.InfConciBancaria
        ' Passes the typed bank number, its description, the bank code from Tag, the account
        ' number and both dates as strings.
        reporte.SetDataSource(TalnoTec.InfConciBancaria(ruta & "\DsBalance.xsd", Principal.EmpCodigo, Principal.EmpDescripcion, _
            TextBox1.Text, Label18.Text, TextBox1.Tag, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena))
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ' The viewer is shown without blocking, so this form stays open while the report is
        ' displayed.
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

    Private Function funFecha() As String
        Dim sFecha As String
        ' Builds the current date as day/month/year with zero-padded two-digit day and month and a
        ' four-digit year. The "/" separator is added literally, so the result does not depend on
        ' the culture.
        sFecha = Format$(Now, "dd")
        sFecha = sFecha & "/" & Format$(Now, "MM")
        sFecha = sFecha & "/" & Format$(Now, "yyyy")
        Return sFecha
    End Function

    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
End Class
