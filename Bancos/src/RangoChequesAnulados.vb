Imports talnoTec
Imports funcion.clases
Public Class RangoChequesAnulados
    Inherits System.Windows.Forms.Form
    Dim TalnoTec As New TalnoTec.Informes
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Holds the SQL filter text that ArmarCondicion rebuilds from scratch on each run and
    ''' InformeRangoCheques passes to the report. Every clause starts with " AND ", and an empty
    ''' string means no filter.
    ''' </summary>
    Dim condiciones As String = ""
    Dim orden As String = ""
    Dim existencia As Long = 0
    Dim costo As Long = 0
    Dim moneda_informe As Long = 0
    Dim fecha_ingreso As Boolean
    Dim ann As New Funcion.Sistema ' Para configuraciones de usuario...
    Dim CargarDatos As Boolean = True
    Dim ds As New DataSet
    Dim Dsdetalle As New DataSet
    ''' <summary>
    ''' Color1 and Color2 hold the gradient colour names that _Closing writes back to the settings
    ''' file. Only ColorChanged assigns them.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Dim decimales As Integer
    ''' <summary>
    ''' Holds the number of decimals passed to the report. DecimalMoneda sets it to 0 or
    ''' CANDECIMALESIMPORTE, depending on the selected currency's DECIMALES column.
    ''' </summary>
    Dim candecimales As Integer
    ''' <summary>
    ''' Repaints first, so the gradient uses the new colour at once, and then records each colour's
    ''' name so the closing handler can save it.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' If drawing throws, the error is swallowed and the background is left as it was.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        Dim br As Brush
        Try
            br = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                TopLeftColor.Color, BottomRightColor.Color, _
                Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch ex As Exception

        Finally
            ' Disposes the brush in Finally, so the GDI object is released whether FillRectangle
            ' succeeded or not.
            If br IsNot Nothing Then br.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Resizing changes ClientRectangle, which is the gradient's extent, so the form is repainted
    ''' to stretch the gradient over the new size.
    ''' </summary>
    Private Sub _Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads per-user settings from ElriVo.xml beside the executing assembly. Under
    ''' configuration/Usuario, "add" entries keyed by the form Name control the window state ("1"
    ''' means maximized), and keys Name + "Color1" or "Color2" hold colour names. A missing file,
    ''' node or attribute throws out of Load.
    ''' </summary>
    Private Sub Configuraciones()
        Dim myAssembly As System.Reflection.Assembly
        Dim configFilePath As String
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        configFilePath = myAssembly.Location
        configFilePath = System.IO.Path.GetDirectoryName(configFilePath)
        Dim configFile As New System.IO.FileInfo(configFilePath & "\ElriVo.xml")
        Dim xmldoc As New System.Xml.XmlDocument
        xmldoc.Load(configFile.FullName)
        ' Only "add" children of the Usuario node are examined. One entry can match the form name
        ' itself (window state) and others can match the name plus "Color1" or "Color2".
        For Each hijo As Xml.XmlNode In xmldoc("configuration")("Usuario")
            If hijo.Name = "add" Then
                If (hijo.Attributes.GetNamedItem("key").Value) = Me.Name.ToString Then
                    If (hijo.Attributes.GetNamedItem("value").Value) = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If
                ' Color.FromName turns the stored name back into a Color. Assigning it to the
                ' colour control is what later restores the gradient in OnPaintBackground.
                If (hijo.Attributes.GetNamedItem("key").Value) = Me.Name.ToString + "Color1" Then TopLeftColor.Color = Color.FromName(hijo.Attributes.GetNamedItem("value").Value.ToString)
                If (hijo.Attributes.GetNamedItem("key").Value) = Me.Name.ToString + "Color2" Then BottomRightColor.Color = Color.FromName(hijo.Attributes.GetNamedItem("value").Value.ToString)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Mirrors Configuraciones in reverse: the same file is loaded and only existing entries whose
    ''' key matches are rewritten, and no new entries are added. The whole document is then saved
    ''' back, so the window state and colours persist for the next Load.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, _
  ByVal e As System.ComponentModel.CancelEventArgs) _
  Handles MyBase.Closing
        Dim myAssembly As System.Reflection.Assembly
        Dim configFilePath As String
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        configFilePath = myAssembly.Location
        configFilePath = System.IO.Path.GetDirectoryName(configFilePath)
        Dim configFile As New System.IO.FileInfo(configFilePath & "\ElriVo.xml")
        Dim xmldoc As New System.Xml.XmlDocument
        xmldoc.Load(configFile.FullName)
        For Each hijo As Xml.XmlNode In xmldoc("configuration")("Usuario")
            If hijo.Name = "add" Then
                If (hijo.Attributes.GetNamedItem("key").Value) = Me.Name.ToString Then
                    ' Window state is stored as "1" for maximized and "0" for any other state,
                    ' matching what Configuraciones reads.
                    If Me.WindowState = FormWindowState.Maximized Then
                        hijo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        hijo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                ' Writes the colour names captured by ColorChanged, not the current control
                ' colours, so the stored values are whatever ColorChanged last recorded.
                If hijo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color1" Then hijo.Attributes.GetNamedItem("value").Value = Color1
                If hijo.Attributes.GetNamedItem("key").Value = Me.Name.ToString + "Color2" Then hijo.Attributes.GetNamedItem("value").Value = Color2
            End If
        Next

        xmldoc.Save(configFile.FullName)
    End Sub
    ''' <summary>
    ''' Closes the form when Escape (character code 27) is typed. texto attaches it to the form's
    ''' own KeyPress event.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Styles only the direct children of elControl, since Controls is not walked recursively. Each
    ''' child is matched by the exact name of its runtime type. Inputs get size 1 and colour 1,
    ''' labels and containers size 2 and colour 2, check boxes size 1 and colour 4, and buttons size
    ''' 3 and colour 3.
    ''' </summary>
    Public Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        Dim unfuncion As New Funcion.Funcion
        ' Each configured font size is raised by a quarter point before use; for example, a
        ' TAMANO1 of 8 gives an 8.25-point font.
        Dim tamanoLetra1 As Single = TAMANO1 + 0.25
        Dim tamanoLetra2 As Single = TAMANO2 + 0.25
        Dim tamanoLetra3 As Single = TAMANO3 + 0.25
        Dim tamanoLetra4 As Single = TAMANO4 + 0.25

        For Each unControl As System.Windows.Forms.Control In elControl.Controls
            If unControl.GetType.Name = "TextBox" Or unControl.GetType.Name = "Fecha" Or unControl.GetType.Name = "TxtConta" Or unControl.GetType.Name = "TxtMoneda" Or unControl.GetType.Name = "ComboBox" Or unControl.GetType.Name = "FlatComboBox" Then
                unControl.Font = New Font("Microsoft Sans Serif", tamanoLetra1, FontStyle.Regular, GraphicsUnit.Point, 0)
                ' The configured colour value is split into red, green and blue parts by the
                ' helper, and Color.FromArgb rebuilds it as an opaque colour.
                unControl.ForeColor = Color.FromArgb(unfuncion.ColorRed(CONCOLOR1), unfuncion.ColorGreen(CONCOLOR1), unfuncion.ColorBlue(CONCOLOR1))
            End If
            If unControl.GetType.Name = "Label" Or unControl.GetType.Name = "GroupBox" Or unControl.GetType.Name = "RadioButton" Or unControl.GetType.Name = "Panel" Or unControl.GetType.Name = "DataGrid" Then
                unControl.Font = New Font("Microsoft Sans Serif", tamanoLetra2, FontStyle.Regular, GraphicsUnit.Point, 0)
                unControl.ForeColor = Color.FromArgb(unfuncion.ColorRed(CONCOLOR2), unfuncion.ColorGreen(CONCOLOR2), unfuncion.ColorBlue(CONCOLOR2))
            End If
            If unControl.GetType.Name = "CheckBox" Or unControl.GetType.Name = "FlatCheckBox" Then
                unControl.Font = New Font("Microsoft Sans Serif", tamanoLetra1, FontStyle.Regular, GraphicsUnit.Point, 0)
                unControl.ForeColor = Color.FromArgb(unfuncion.ColorRed(CONCOLOR4), unfuncion.ColorGreen(CONCOLOR4), unfuncion.ColorBlue(CONCOLOR4))
            End If

            If unControl.GetType.Name = "Button" Then
                unControl.Font = New Font("Microsoft Sans Serif", tamanoLetra3, FontStyle.Regular, GraphicsUnit.Point, 0)
                unControl.ForeColor = Color.FromArgb(unfuncion.ColorRed(CONCOLOR3), unfuncion.ColorGreen(CONCOLOR3), unfuncion.ColorBlue(CONCOLOR3))


            End If
            ' A Fecha control's separator is the third character of FORMATOFECHA; for example,
            ' "dd/MM/yyyy" gives "/". A format shorter than three characters makes Substring
            ' throw.
            If unControl.GetType.Name = "Fecha" Then
                CType(unControl, Fecha.Fecha).Separador = FORMATOFECHA.Substring(2, 1)
                unControl.Refresh()
            End If
        Next
    End Sub 'Fin de cambiar colores
    ''' <summary>
    ''' Shows a message in the popup control; the string "0" means there is nothing to show and the
    ''' call does nothing. The Fecha controls and validacion_codigo_tabla_dependiente return strings
    ''' that are passed straight in here.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar <> "0" Then
            Me.WinPopup1.WinPopupTitulo = "ElriVo" 'titulo
            Me.WinPopup1.WinPopupMensaje = mensaje_desplegar 'mensaje
            Me.WinPopup1.WinPopupAutoHide = True ' Ocultamiento
            Me.WinPopup1.WinPopupGosthSpeed = 25 ' Velocidad
            ' Setting AutoShow is what makes the popup appear; AutoHide and Gosth make it fade out
            ' on its own at the given speed.
            Me.WinPopup1.WinPopupAutoShow = True ' SI desaparece solo
            Me.WinPopup1.WinPopupGosth = True 'Fantasma
        End If
    End Sub
    ''' <summary>
    ''' Resets the filter fields to their empty state and clears the shared CAMPO_CLAVE_TABLAS, so a
    ''' later asterisk lookup does not reuse an earlier key.
    ''' </summary>
    Public Sub Limpiar()
        Me.TextBox1.Text = "" 'INICIO
        Me.TextBox2.Text = ""
        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.Label18.Text = ""
        Me.Label30.Text = ""
        Me.Label4.Text = ""
        Me.Label7.Text = ""
        CAMPO_CLAVE_TABLAS = 0
        fecha_ingreso = False
        ' Fecha2 must hold today's date before MonedaPredeterminada runs, because MonedaCotizacion
        ' looks up the exchange rate for Fecha2's date.
        Me.Fecha2.Text = Today.ToShortDateString
        MonedaPredeterminada()
        Me.TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Sets the caption texts and hooks the Escape handler. Because it only runs from Load, Salir
    ''' is attached once per form instance.
    ''' </summary>
    Public Sub texto()
        Me.Label1.Text = "Desde Banco*"
        Me.Label6.Text = "Hasta Banco*"
        Me.Label13.Text = "Desde Cuenta*"
        Me.Label3.Text = "Hasta Cuenta*"
        Me.Label5.Text = "Desde Fecha Venc"
        Me.Label2.Text = "Hasta Fecha Venc"
        Me.Label38.Text = "Moneda*"
        Me.Label39.Text = "Cotización"
        Me.cmdActualiza.Text = "&Mostrar"
        Me.cmdLimpiar.Text = "&Limpiar"

        ' The fields marked with an asterisk in their captions are the ones where typing "*" opens
        ' a lookup.
        AddHandler KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' Order matters here. Styling comes first, then Limpiar loads the default currency and rate,
    ''' then the captions are set, and Configuraciones runs last so the saved window state and
    ''' colours override the designer values.
    ''' </summary>
    Private Sub RangoDistriCheques_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' Enter moves to TextBox4, the upper end of the bank range. An asterisk opens the bank lookup,
    ''' which returns the chosen CODBANCO through the shared CAMPO_CLAVE_TABLAS, where 0 means the
    ''' search was cancelled.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then Me.TextBox4.Focus() ' enter...
        If tecla = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If CAMPO_CLAVE_TABLAS = 0 Then 'Si no quiso buscar
                Me.TextBox1.Tag = 0 'campo oculto
                Me.TextBox1.Text = "" 'campo visible
                Me.Label18.Text = ""
            Else
                ' Tag keeps the internal CODBANCO, while Text shows NUMBANCO. ArmarCondicion
                ' filters on Text, and the account lookups use Tag.
                Me.TextBox1.Tag = CAMPO_CLAVE_TABLAS
                Me.TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", CAMPO_CLAVE_TABLAS, EmpCodigo)
                Me.Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", CAMPO_CLAVE_TABLAS, EmpCodigo)
            End If
            ' Zeroing the key makes the next test set Handled, so the asterisk itself is never
            ' typed into the box.
            tecla = 0
        End If
        If tecla = 0 Then 'anular el sonido de "ding" del ENTER
            e.Handled = True
        End If
    End Sub
    'Busca los códigos
    Public Sub Buscar_Banco()
        Dim frm As New BuscarProducto
        frm.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        frm.ShowDialog()
        'Si goles un valor selecciónalo
        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim res As Parametros
            res = frm.ResultadoBusqueda
            Me.TextBox1.Tag = res.CodBuscar
            If Me.TextBox1.Tag <> 0 Then
                Me.TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Me.TextBox1.Tag, EmpCodigo)
                Me.Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Me.TextBox1.Tag, EmpCodigo)
            End If
        End If
        ' The dialog is disposed only after ResultadoBusqueda has been read, since the result
        ' lives on the form.
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Accepts only the characters listed in cadena: Spanish letters, accented vowels, digits, a
    ''' few symbols, the asterisk, backspace, Enter and space. Anything else is zeroed and
    ''' swallowed. Enter moves to TextBox3, the upper end of the account range.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        Dim cadena As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(Keys.Back) & Chr(Keys.Return) & " "

        If InStr(cadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then Me.TextBox3.Focus()
        End If
        If tecla = 42 Then 'ASTERISCO
            ' The account lookup is limited to the bank in TextBox1.Tag. Val turns an empty or
            ' non-numeric Tag into 0, so with no bank chosen the filter reads "C.CODBANCO = 0".
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", _
            "C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' For accounts, the result comes back as the string CAMPO_NUMERO_TABLAS, and "0" means
            ' cancelled. The Tag therefore holds the NUMCUENTA text rather than a numeric code.
            If CAMPO_NUMERO_TABLAS = "0" Then 'Si no quiso buscar
                Me.TextBox2.Tag = 0 'campo oculto
                Me.TextBox2.Text = "" 'campo visible
                Me.Label30.Text = ""
            Else
                Me.TextBox2.Tag = CAMPO_NUMERO_TABLAS
                Me.TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", CAMPO_NUMERO_TABLAS, EmpCodigo)
                Me.Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", CAMPO_NUMERO_TABLAS, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then 'anular el sonido de "ding" del ENTER
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Upper end of the bank range; it behaves exactly like TextBox1 but writes to TextBox4 and
    ''' Label7. Enter continues to the first account box.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then Me.TextBox2.Focus() ' enter...
        If tecla = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If CAMPO_CLAVE_TABLAS = 0 Then 'Si no quiso buscar
                Me.TextBox4.Tag = 0 'campo oculto
                Me.TextBox4.Text = "" 'campo visible
                Me.Label7.Text = ""
            Else
                Me.TextBox4.Tag = CAMPO_CLAVE_TABLAS
                Me.TextBox4.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", CAMPO_CLAVE_TABLAS, EmpCodigo)
                Me.Label7.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", CAMPO_CLAVE_TABLAS, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then 'anular el sonido de "ding" del ENTER
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to the upper date. An asterisk shows whatever message the Fecha control
    ''' currently reports.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        If Asc(e.KeyChar) = 13 Then Me.Fecha2.Focus() ' enter...
        If Asc(e.KeyChar) = 42 Then Mensaje(Me.Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        ' Enter leaves the date range for the currency code box.
        If Asc(e.KeyChar) = 13 Then Me.TextBox19.Focus() ' enter...
        If Asc(e.KeyChar) = 42 Then Mensaje(Me.Fecha2.Mensaje)
    End Sub
    ''' <summary>
    ''' Same dialog flow as Buscar_Banco, but for accounts of the bank in TextBox1.Tag. The chosen
    ''' NUMCUENTA is compared with "" because account codes are handled as text.
    ''' </summary>
    Public Sub Buscar_Cuenta()
        Dim frm As New BuscarProducto
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        frm.sentencia_where = " CODBANCO = " & Me.TextBox1.Tag & " and CODEMPRESA = "
        frm.Text = "CUENTABANCARIA"
        frm.ShowDialog()
        'Si goles un valor selecciónalo
        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim res As Parametros
            res = frm.ResultadoBusqueda
            Me.TextBox2.Tag = res.CodBuscar
            If Me.TextBox2.Tag <> "" Then
                Me.TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Tag, EmpCodigo)
                Me.Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo)
            End If
        End If
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Identical to Buscar_Cuenta except that the result fills the upper account bound, TextBox3
    ''' and Label4.
    ''' </summary>
    Public Sub Buscar_Cuenta1()
        Dim frm As New BuscarProducto
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        frm.sentencia_where = " CODBANCO = " & Me.TextBox1.Tag & " and CODEMPRESA = "
        frm.Text = "CUENTABANCARIA"
        frm.ShowDialog()
        'Si goles un valor selecciónalo
        If frm.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim res As Parametros
            res = frm.ResultadoBusqueda
            Me.TextBox3.Tag = res.CodBuscar
            If Me.TextBox3.Tag <> "" Then
                Me.TextBox3.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox3.Tag, EmpCodigo)
                Me.Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox3.Tag, EmpCodigo)
            End If
        End If
        frm.Dispose()
    End Sub
    ''' <summary>
    ''' Currency code box. Enter moves to the rate, and an asterisk opens the currency lookup
    ''' through CAMPO_CLAVE_TABLAS, in the same pattern as the bank boxes. The rate is not reloaded
    ''' here; that happens when the box is validated.
    ''' </summary>
    Private Sub TextBox19_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox19.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then Me.TxtMoneda1.Focus() ' enter...
        If tecla = 42 Then
            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")
            If CAMPO_CLAVE_TABLAS = 0 Then 'Si no quiso buscar
                Me.TextBox19.Tag = 0 'campo oculto
                Me.TextBox19.Text = "" 'campo visible
                Me.Label12.Text = ""
            Else
                Me.TextBox19.Tag = CAMPO_CLAVE_TABLAS
                Me.TextBox19.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", CAMPO_CLAVE_TABLAS, EmpCodigo)
                Me.Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", CAMPO_CLAVE_TABLAS, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then 'anular el sonido de "ding"
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The rate box accepts only characters found in StringCadena. Enter jumps to the Mostrar
    ''' button, which ends the Enter chain that starts at TextBox1.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then Me.cmdActualiza.Focus()
        End If
        If tecla = 0 Then 'Anular el sonido de "ding".
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' The Up and Down arrows walk a closed loop: TextBox1, TextBox4, TextBox2, TextBox3, Fecha1,
    ''' Fecha2, TextBox19, TxtMoneda1 and back to TextBox1. So Up here wraps to the rate box.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TxtMoneda1.Focus() 'Después de ingresar el valor del arriba
            Case Keys.Down
                Me.TextBox4.Focus() 'Después de ingresar el valor del abajo
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus() 'Después de ingresar el valor del arriba
            Case Keys.Down
                Me.TextBox3.Focus() 'Después de ingresar el valor del abajo
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus() 'Después de ingresar el valor del arriba
            Case Keys.Down
                Me.TextBox2.Focus() 'Después de ingresar el valor del abajo
        End Select
    End Sub
    Private Sub TextBox19_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox19.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha2.Focus() 'Después de ingresar el valor del arriba
            Case Keys.Down
                Me.TxtMoneda1.Focus() 'Después de ingresar el valor del abajo
        End Select
    End Sub
    ''' <summary>
    ''' Down wraps back to TextBox1, closing the arrow-key loop.
    ''' </summary>
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox19.Focus() 'Después de ingresar el valor del arriba
            Case Keys.Down
                Me.TextBox1.Focus() 'Después de ingresar el valor del abajo
        End Select
    End Sub
    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox3.Focus() 'Después de ingresar el valor del arriba
            Case Keys.Down
                Me.Fecha2.Focus() 'Después de ingresar el valor del abajo
        End Select
    End Sub
    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.Fecha1.Focus() 'Después de ingresar el valor del arriba
            Case Keys.Down
                Me.TextBox19.Focus() 'Después de ingresar el valor del abajo
        End Select
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub
    ''' <summary>
    ''' Checks that each range is not reversed, and only when both ends are filled. On the first
    ''' failure it shows a message, focuses the offending upper bound and returns False, so the
    ''' report is not built.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If Me.TextBox1.Text.Length <> 0 And Me.TextBox4.Text.Length <> 0 Then
            ' Bank numbers are compared as text, the same way ArmarCondicion compares them against
            ' NUMBANCO in quoted literals; for example, "10" sorts before "9".
            If Me.TextBox4.Text < Me.TextBox1.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique..")
                Me.TextBox4.Focus()
                Return False
            End If
        End If
        If Me.TextBox2.Text.Length <> 0 And Me.TextBox3.Text.Length <> 0 Then
            If Me.TextBox3.Text < Me.TextBox2.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique..")
                Me.TextBox3.Focus()
                Return False
            End If
        End If
        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then
            ' Dates are compared as real dates through FechaDate, not as the display strings.
            If Me.Fecha2.FechaDate < Me.Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Me.Fecha2.Focus()
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds condiciones from the six inputs. Each range side is optional: both ends give a closed
    ''' range, one end gives an open range, and none adds no clause. For example, TextBox1 "001"
    ''' with an empty TextBox4 yields " AND B.NUMBANCO &gt;= '001'".
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""
        If Me.TextBox1.Text.Length <> 0 And Me.TextBox4.Text.Length <> 0 Then
            ' Single quotes in the typed text are doubled so they stay inside the SQL string
            ' literal; for example, O'B becomes 'O''B'.
            condiciones = condiciones & " AND B.NUMBANCO >= '" & Me.TextBox1.Text.Replace("'", "''") & "' AND B.NUMBANCO <= '" & Me.TextBox4.Text.Replace("'", "''") & "' "
        End If
        If Me.TextBox1.Text.Length <> 0 And Me.TextBox4.Text.Length = 0 Then
            condiciones = condiciones & " AND B.NUMBANCO >= '" & Me.TextBox1.Text.Replace("'", "''") & "'"
        End If
        If Me.TextBox1.Text.Length = 0 And Me.TextBox4.Text.Length <> 0 Then
            condiciones = condiciones & " AND B.NUMBANCO <= '" & Me.TextBox4.Text.Replace("'", "''") & "'"
        End If
        If Me.TextBox2.Text.Length <> 0 And Me.TextBox3.Text.Length <> 0 Then
            condiciones = condiciones & " AND D.NUMCUENTA >= '" & Me.TextBox2.Text.Replace("'", "''") & "' AND D.NUMCUENTA <= '" & Me.TextBox3.Text.Replace("'", "''") & "' "
        End If
        If Me.TextBox2.Text.Length <> 0 And Me.TextBox3.Text.Length = 0 Then
            condiciones = condiciones & " AND D.NUMCUENTA >= '" & Me.TextBox2.Text.Replace("'", "''") & "'"
        End If
        If Me.TextBox2.Text.Length = 0 And Me.TextBox3.Text.Length <> 0 Then
            condiciones = condiciones & " AND D.NUMCUENTA <= '" & Me.TextBox3.Text.Replace("'", "''") & "' "
        End If
        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then
            ' The lower date is taken from 00:00:00 and the upper date to 23:59:59, so both end
            ' days are included in full. The date text is inserted as FechaCadena, in whatever
            ' format the control produces.
            condiciones = condiciones & " AND D.FECHAVENCIMIENTO >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) AND D.FECHAVENCIMIENTO <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If
        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND D.FECHAVENCIMIENTO >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) "
        End If
        If Me.Fecha1.FechaCadena = "" And Me.Fecha2.FechaCadena <> "" Then
            condiciones = condiciones & " AND D.FECHAVENCIMIENTO <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If

    End Sub
    ''' <summary>
    ''' Resolves the typed NUMBANCO to its CODBANCO in Tag and shows the bank name. A Tag of 0 means
    ''' no such bank: a message is shown and focus returns to the box.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If Me.TextBox1.Text.Trim <> "" Then
            Me.TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, EmpCodigo)
            Me.Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Me.TextBox1.Tag, EmpCodigo)
            If Me.TextBox1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!") '1
                Me.TextBox1.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' An account is looked up by its NUMCUENTA text. An empty description counts as not found.
    ''' When a lower bank is set, the account's own CODBANCO must equal TextBox1.Tag. Val makes both
    ''' sides numeric, so "5" and 5 match.
    ''' </summary>
    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If RTrim(Me.TextBox2.Text) <> "" Then
            Me.Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, EmpCodigo)
            If Me.Label30.Text = "" Then
                Mensaje("Codigo No Existe!!!") '1
                Me.TextBox2.Focus()
            Else
                If RTrim(Me.TextBox1.Text) <> "" Then
                    Dim mivalor As String
                    mivalor = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, EmpCodigo)
                    If Val(mivalor) <> Val(Me.TextBox1.Tag) Then
                        Mensaje("La Cuenta no corresponde al Banco ingresado")
                        Me.TextBox2.Focus()
                    End If
                End If
            End If
        Else
            ' Clearing the box also clears the shown description, so no stale name remains.
            Me.Label30.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Same resolution as TextBox1_Validated, for the upper bank bound in TextBox4, Tag and Label7.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        If Me.TextBox4.Text.Trim <> "" Then
            Me.TextBox4.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox4.Text, EmpCodigo)
            Me.Label7.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Me.TextBox4.Tag, EmpCodigo)
            If Me.TextBox4.Tag = 0 Then
                Mensaje("Codigo No Existe!!!") '1
                Me.TextBox4.Focus()
            End If
        End If
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Me.Fecha1.Mensaje)
    End Sub
    ''' <summary>
    ''' An empty upper date is reset to today after any control message, so the rate lookup and a
    ''' later report always have an end date.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Me.Fecha2.Mensaje)
        If Me.Fecha2.FechaCadena = "" Then Me.Fecha2.Text = Today.ToShortDateString

    End Sub
    ''' <summary>
    ''' Validates the currency code and shows any resulting message. A blank code falls back to the
    ''' default currency, which also reloads decimals and rate. Otherwise decimals are set before
    ''' the rate is fetched for Fecha2's date.
    ''' </summary>
    Private Sub TextBox19_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdActualiza, TextBox19, Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        If Me.TextBox19.Text = "" Then
            MonedaPredeterminada()
        Else
            DecimalMoneda()
            MonedaCotizacion()
        End If
    End Sub
    ''' <summary>
    ''' The filter is rebuilt only after validation passes, so the report never runs with a reversed
    ''' range.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Validaciones() Then
            ArmarCondicion()
            InformeRangoCheques()
        End If
    End Sub

    ''' <summary>
    ''' Shows the voided cheques of the banks, accounts and due dates that ArmarCondicion put into
    ''' condiciones, in the chosen currency at the rate in TxtMoneda1.
    ''' </summary>
    Public Sub InformeRangoCheques()
        Dim ventana As New VerInformes
        Dim ruta As String = ann.AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        reporte = New Reportes.InfRangoChequesAnulados
        ' The raw range texts, the currency code, name and rate, the decimal count and the account
        ' descriptions go to the report alongside condiciones. The data filter comes from
        ' condiciones, while the other values are passed for the report to use.
        reporte.SetDataSource(TalnoTec.InfRangoChequesAnulados(ruta & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, _
            Me.TextBox1.Text, Me.TextBox4.Text, Me.TextBox2.Text, Me.TextBox3.Text, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, condiciones, _
            Val(Me.TextBox19.Tag), Me.Label12.Text, Me.TextBox19.Text, Me.TxtMoneda1.Text, candecimales, Me.Label30.Text, Me.Label4.Text))
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ' The viewer is shown modeless and maximized, so this form stays usable for another run.
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Builds today's date as day/month/four-digit year; for example, the fifth of March gives
    ''' "05/03/" followed by the year.
    ''' </summary>
    Private Function funFecha() As String
        Dim fechita As String
        fechita = Format(Now, "dd")
        fechita = fechita & "/" + Format(Now, "MM")
        fechita = fechita & "/" + Format(Now, "yyyy")
        Return fechita
    End Function
    ''' <summary>
    ''' Closes the form when invoked.
    ''' </summary>
    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus() 'Después de ingresar el valor del arriba
            Case Keys.Down
                Me.Fecha1.Focus() 'Después de ingresar el valor del abajo
        End Select
    End Sub
    ''' <summary>
    ''' Upper account bound. Keys are filtered through StringCadena rather than the inline list used
    ''' by TextBox2, and Enter moves on to the first date. The asterisk lookup mirrors TextBox2 but
    ''' fills TextBox3 and Label4.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        Dim cadena As Object = StringCadena
        If InStr(cadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then Me.Fecha1.Focus()
        End If
        If tecla = 42 Then 'ASTERISCO
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", _
            "C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If CAMPO_NUMERO_TABLAS = "0" Then 'Si no quiso buscar
                Me.TextBox3.Tag = 0 'campo oculto
                Me.TextBox3.Text = "" 'campo visible
                Me.Label4.Text = ""
            Else
                Me.TextBox3.Tag = CAMPO_NUMERO_TABLAS
                Me.TextBox3.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", CAMPO_NUMERO_TABLAS, EmpCodigo)
                Me.Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", CAMPO_NUMERO_TABLAS, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then 'anular el sonido de "ding" del ENTER
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same lookup and bank-match check as TextBox2_Validated, for the upper account bound.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If RTrim(Me.TextBox3.Text) <> "" Then
            Me.Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox3.Text, EmpCodigo)
            If Me.Label4.Text = "" Then
                Mensaje("Codigo No Existe!")
                Me.TextBox3.Focus()
            Else
                If RTrim(Me.TextBox1.Text) <> "" Then
                    Dim mivalor As String
                    mivalor = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox3.Text, EmpCodigo)
                    If Val(mivalor) <> Val(Me.TextBox1.Tag) Then
                        Mensaje("La Cuenta no corresponde al Banco ingresado")
                        Me.TextBox3.Focus()
                    End If
                End If
            End If
        Else
            Me.Label4.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Loads the company's default currency from the first row returned. If there is no row,
    ''' Rows(0) throws; the exception is swallowed, and Finally warns only when the code box is
    ''' still empty.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo).Tables("Table")
            Me.TextBox19.Tag = dt.Rows(0).Item("CODMONEDA")
            Me.TextBox19.Text = dt.Rows(0).Item("NUMMONEDA")
            Me.Label12.Text = dt.Rows(0).Item("DESMONEDA")
            ' Decimals and rate are refreshed after the currency code is set, because both read
            ' TextBox19.Tag.
            DecimalMoneda()
            MonedaCotizacion()
        Catch
        Finally
            If Me.TextBox19.Text = "" Then
                Mensaje("No existe una moneda predeterminada, por favor ingrese una")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the selling rate for the currency in TextBox19.Tag on Fecha2's date. Any failure,
    ''' including a missing row, clears the rate. A blank or zero rate then triggers a message that
    ''' names the date.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim dt As New DataTable
            dt = funcion.Moneda_Cotizacion(EmpCodigo, Me.TextBox19.Tag, Fecha2.FechaCadena).Tables("Table")
            Me.TxtMoneda1.TextoSQL(dt.Rows(0).Item("COTIZACION1VENTA"))
        Catch ex As Exception
            Me.TxtMoneda1.Text = ""
        Finally
            If Me.TxtMoneda1.Text = "" OrElse Me.TxtMoneda1.Text = 0 Then
                Mensaje("No existe una cotización cargada para la fecha " & Fecha2.FechaCadena & " , por favor ingrese una")
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sets two separate decimal counts. The rate box follows the company-wide DecimalPrincipal
    ''' flag, while candecimales follows the currency's own DECIMALES column, where "0" means no
    ''' decimals and anything else means CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If funcion.DecimalPrincipal(EmpCodigo) = False Then
            Me.TxtMoneda1.TxtMonedaDecimales = 0
        Else
            Me.TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        End If
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Me.TextBox19.Tag, EmpCodigo) = "0" Then
            candecimales = 0
        Else
            candecimales = CANDECIMALESIMPORTE
        End If

    End Sub

End Class
