' A bank, an account and a due-date range are collected, and SentActualizaCheDif.Actualiza then
' selects the matching cheques. Mostrar (cmdActualiza) lists those cheques in a report, and
' Procesar sends one batch of UPDATE statements that set their debitado flag to 0. TextBox1.Tag
' holds the bank code found by lookup or validation; while it is 0 (999 or no bank), both callers
' send the typed text to Actualiza instead. Load styles the controls, clears the fields, sets the
' captions and then applies the saved window and colour settings, which Closing writes back. Enter
' and the arrow keys move focus, * opens a lookup or a date message, and Escape closes the form.
Imports BD.Bd
Imports Funcion.Funcion
Imports Funcion.Sistema
Imports SentBancos.Bancos
Imports TalnoTec.Informes
Imports Reportes.VerInformes

''' <summary>
''' Form that marks post-dated cheques as not yet debited, for one bank (or the code 999 for all
''' banks), an account and a due-date range, with its window state and gradient colours kept in
''' ElriVo.xml.
''' </summary>
Public Class ActualizaCheDif

    ''' <summary>
    ''' Built and run only by procesar, on the connection opened there.
    ''' </summary>
    Dim cmd As SqlClient.SqlCommand
    Dim SentActualizaCheDif As New SentActualizaCheDif.ActualizaCheDif
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Rebuilt from scratch on each report as an SQL fragment restricting the report to the
    ''' selected debit codes.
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
    ''' <summary>
    ''' Colour names captured by ColorChanged; Closing writes these two strings back to the settings
    ''' file, so they hold the colours as of the last change event.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Dim decimales As Integer
    Dim candecimales As Integer

    ''' <summary>
    ''' Refresh repaints the gradient straight away, and Color.Name is the form that Configuraciones
    ''' later reads back through Color.FromName.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' The whole client area is filled with a diagonal gradient from TopLeftColor to
    ''' BottomRightColor, and the base background is not painted.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim br As Drawing.Brush
        Try
            ' A zero-sized client area (for example while minimized) makes the brush constructor
            ' throw; the empty Catch absorbs that and nothing is painted.
            br = New Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' br stays Nothing when the constructor throws, so Dispose is only called on a brush
            ' that was actually created.
            If Not br Is Nothing Then
                br.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Repainting on every resize stretches the gradient to the new client size instead of leaving
    ''' the old one in place.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. XmlDocument.Load throws if the
    ''' file is missing, and every add element under configuration/Usuario needs both key and value
    ''' attributes. A value of "1" maximizes the window; any other value leaves it normal.
    ''' </summary>
    Sub Configuraciones()
        ' The settings file is looked up next to the running assembly, not in the current working
        ' directory.
        Dim Settings As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim sPath As String = Settings.Location
        Dim sAux As String = sPath

        sAux = System.IO.Path.GetDirectoryName(sPath)


        Dim fXml As New System.IO.FileInfo(sAux + "\ElriVo.xml")


        Dim xmlDoc As New Xml.XmlDocument

        ' Cargamos el archivo de configuración en el objeto xmlDoc
        xmlDoc.Load(fXml.FullName)


        ' Recorremos los elementos add de la sección Usuario
        Dim Hijos As Xml.XmlNode
        ' xmlDoc("configuration")("Usuario") returns Nothing if either element is missing, and the
        ' loop then throws. Nodes other than add elements, such as XML comments, are skipped.
        For Each Hijos In xmlDoc("configuration")("Usuario")

            ' Si es un elmento add
            If Hijos.Name = "add" Then
                'Validamos la clave para poder obtener el valor adecuado
                If Hijos.Attributes.GetNamedItem("key").Value = "ActualizaCheDif" Then
                    If Hijos.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                    Else
                        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                    End If
                End If
                If Hijos.Attributes.GetNamedItem("key").Value = "ActualizaCheDifColor1" Then
                    ' Color.FromName turns the stored name back into a colour; Configuraciones
                    ' runs last in Load, so these colours replace whatever the controls had
                    ' before.
                    TopLeftColor.Color = System.Drawing.Color.FromName(Hijos.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If Hijos.Attributes.GetNamedItem("key").Value = "ActualizaCheDifColor2" Then
                    BottomRightColor.Color = System.Drawing.Color.FromName(Hijos.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The file is reloaded and only existing add elements with the three keys are rewritten; a key
    ''' absent from the file is not added. This also runs when Escape closes the form through Salir.
    ''' </summary>
    Private Sub ActualizaCheDif_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Settings As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim sPath As String = Settings.Location
        Dim sAux As String = sPath

        sAux = System.IO.Path.GetDirectoryName(sPath)


        Dim fXml As New System.IO.FileInfo(sAux + "\ElriVo.xml")

        Dim xmlDoc As New Xml.XmlDocument
        ' Cargamos el archivo de configuración en el objeto xmlDoc
        xmlDoc.Load(fXml.FullName)


        ' Recorremos los elementos add de la sección Usuario
        Dim Hijos As Xml.XmlNode
        For Each Hijos In xmlDoc("configuration")("Usuario")

            ' Si es un elmento add
            If Hijos.Name = "add" Then
                'Validamos la clave para poder obtener el valor adecuado
                If Hijos.Attributes.GetNamedItem("key").Value = "ActualizaCheDif" Then
                    If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                        Hijos.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Hijos.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Hijos.Attributes.GetNamedItem("key").Value = "ActualizaCheDifColor1" Then
                    Hijos.Attributes.GetNamedItem("value").Value = Color1
                End If
                If Hijos.Attributes.GetNamedItem("key").Value = "ActualizaCheDifColor2" Then
                    Hijos.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next

        ' The whole document is written back over the same file, keeping every other entry as it
        ' was loaded.
        xmlDoc.Save(fXml.FullName)
    End Sub

    ''' <summary>
    ''' Hooked to every control by AsignarEventos; key code 27 (Escape) closes the form from any of
    ''' them.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim Tecla As Short = Asc(e.KeyChar)
        If Tecla = 27 Then
            Me.Close()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Only the direct children of elControl are visited; controls placed inside a GroupBox are not
    ''' reached by this loop.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)

        Dim sentFuncion As New Funcion.Funcion
        ' Each configured size gains a quarter point, so a TAMANO1 of 8 gives an 8.25-point font.
        Dim Tamaño1 As Single = CType(Principal.TAMANO1, Double) + 0.25
        Dim Tamaño2 As Single = CType(Principal.TAMANO2, Double) + 0.25
        Dim Tamaño3 As Single = CType(Principal.TAMANO3, Double) + 0.25
        Dim Tamaño4 As Single = CType(Principal.TAMANO4, Double) + 0.25

        For Each cDato As Control In elControl.Controls
            AddHandler cDato.KeyPress, AddressOf Salir
            ' Matching is on the exact runtime type name, so a control class with any other name
            ' gets the Escape handler but no font or colour.
            If cDato.GetType.Name = "TextBox" Or cDato.GetType.Name = "RadioButton" Or cDato.GetType.Name = "TxtConta" Or cDato.GetType.Name = "ComboBox" Then
                cDato.Font = New System.Drawing.Font("Microsoft Sans Serif", Tamaño1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                ' Each component is converted to Byte, so it must be in 0–255 or the conversion
                ' throws.
                cDato.ForeColor = System.Drawing.Color.FromArgb(CType(CType(sentFuncion.ColorRed(Principal.CONCOLOR1), Byte), Integer), CType(CType(sentFuncion.ColorGreen(Principal.CONCOLOR1), Byte), Integer), CType(CType(sentFuncion.ColorBlue(Principal.CONCOLOR1), Byte), Integer))
            End If
            If cDato.GetType.Name = "Label" Or cDato.GetType.Name = "GroupBox" Then
                cDato.Font = New System.Drawing.Font("Microsoft Sans Serif", Tamaño2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                cDato.ForeColor = System.Drawing.Color.FromArgb(CType(CType(sentFuncion.ColorRed(Principal.CONCOLOR2), Byte), Integer), CType(CType(sentFuncion.ColorGreen(Principal.CONCOLOR2), Byte), Integer), CType(CType(sentFuncion.ColorBlue(Principal.CONCOLOR2), Byte), Integer))
            End If
            If cDato.GetType.Name = "CheckBox" Then
                cDato.Font = New System.Drawing.Font("Microsoft Sans Serif", Tamaño1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                cDato.ForeColor = System.Drawing.Color.FromArgb(CType(CType(sentFuncion.ColorRed(Principal.CONCOLOR4), Byte), Integer), CType(CType(sentFuncion.ColorGreen(Principal.CONCOLOR4), Byte), Integer), CType(CType(sentFuncion.ColorBlue(Principal.CONCOLOR4), Byte), Integer))
            End If
            If cDato.GetType.Name = "Button" Then
                cDato.Font = New System.Drawing.Font("Microsoft Sans Serif", Tamaño3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                cDato.ForeColor = System.Drawing.Color.FromArgb(CType(CType(sentFuncion.ColorRed(Principal.CONCOLOR3), Byte), Integer), CType(CType(sentFuncion.ColorGreen(Principal.CONCOLOR3), Byte), Integer), CType(CType(sentFuncion.ColorBlue(Principal.CONCOLOR3), Byte), Integer))
            End If
        Next
    End Sub

    Sub Mensaje(ByVal mensaje_desplegar As String)
        ' "0" means no message, so Fecha1_Validated and Fecha2_Validated can pass the date
        ' control's Mensaje straight in.
        If mensaje_desplegar = "0" Then Exit Sub
        WinPopup1.WinPopupTitulo = "ElriVo"
        WinPopup1.WinPopupMensaje = mensaje_desplegar

        'Autohide
        WinPopup1.WinPopupAutoHide = True
        'velocidad de aparicion del mensaje
        WinPopup1.WinPopupGosthSpeed = 25
        'Permite que cuando el mensaje este visible al pasar por encima del el reste
        'el codigo de duracion del mensaje
        WinPopup1.WinPopupAutoShow = True
        'permite que se vea la sombra en flotante
        WinPopup1.WinPopupGosth = True
    End Sub

    ''' <summary>
    ''' Resetting Campo_clave_tablas and the bank key in TextBox1.Tag keeps an earlier lookup
    ''' result from being reused (999, all banks, is not looked up). Hasta defaults to today.
    ''' </summary>
    Public Sub Limpiar()

        TextBox1.Text = "" 'Banco
        TextBox1.Tag = 0
        TextBox2.Text = "" 'Nro. de Cuenta
        Fecha1.ResetText()
        Fecha2.ResetText()
        ' ResetText clears the control first, and Hasta is then filled with today's short date as
        ' its default.
        Fecha2.Text = Today.ToShortDateString
        Label18.Text = ""
        Label30.Text = ""

        ' The shared lookup result is zeroed so the next * search starts from nothing chosen.
        Campo_clave_tablas = 0
        fecha_ingreso = False
        TextBox1.Focus()
    End Sub

    Sub texto()
        Label1.Text = "Banco*"
        Label13.Text = "Nro. de Cuenta*"
        Label5.Text = "Desde Fecha Venc"
        Label2.Text = "Hasta Fecha Venc"
        Label3.Text = "Para actualizar los cheques de todos los bancos ingrese 999 en Banco"
        Label3.ForeColor = System.Drawing.Color.White
        cmdActualiza.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
        ' procesar compares its button caption with this exact string, so changing the caption
        ' here also changes whether Procesar runs.
        CmdProcesa.Text = "&Procesar"
    End Sub

    ''' <summary>
    ''' The order matters: styling first, then clearing, then captions (Label3's white overrides the
    ''' label colour just applied), and saved settings last so they win.
    ''' </summary>
    Private Sub ActualizaCheDif_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Salir also handles this key, since AsignarEventos attached it to every child.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            TextBox2.Focus()
        End If
        If KeyAscii = 42 Then 'ASTERISCO BUSCAR
            ' Buscar_Tabla leaves the chosen CODBANCO in Campo_clave_tablas; 0 means the search
            ' was left without a choice.
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label18.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo) 'Trae el numero 
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo) 'Trae la descripcion 
            End If
            ' Zeroing the key marks it handled below, so the * never reaches the text.
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The four *Bus values are assigned before the dialog opens, and ResultadoBusqueda is read
    ''' only when it returns OK.
    ''' </summary>
    Sub Buscar_Banco()
        Dim f As New BuscarProducto

        f.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"

        f.ShowDialog()

        If f.DialogResult = DialogResult.OK Then
            Dim res As Parametros = f.ResultadoBusqueda
            TextBox1.Tag = res.CodBuscar
            TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo) 'Trae el numero 
            Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo) 'Trae la descripcion 
        End If
        f.Dispose()
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Whitelist of accepted characters; any other key, such as "-", gives InStr 0 and is
        ' swallowed. Enter and Backspace are included so navigation and editing still work.
        Dim Numeros As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(Keys.Back) & Chr(Keys.Enter) & " " 'Caracteres autorizados 
        If InStr(Numeros, Chr(KeyAscii)) = 0 Then 'Si el valor es diferente de los caracteres autorizados 
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                Fecha1.Focus()
            End If
        End If
        If KeyAscii = 42 Then 'ASTERISCO BUSCAR
            ' The account search is limited to the bank code in TextBox1.Tag; with 999 or no bank
            ' that code is 0.
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label30.Text = ""
            Else
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo) 'Trae el numero 
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo) 'Trae la descripcion 
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter moves on to Hasta; * only shows the date control's message and is not marked handled.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            Fecha2.Focus()
        End If

        If KeyAscii = 42 Then 'ASTERISCO MENSAJE
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            CmdProcesa.Focus()
        End If

        If KeyAscii = 42 Then 'ASTERISCO MENSAJE
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub

    Sub Buscar_Cuenta()
        Dim f As New BuscarProducto

        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"

        ' The filter ends at "CODEMPRESA = ", the same open ending used by the * search in
        ' TextBox2_KeyPress.
        f.sentencia_where = " CODBANCO = " & TextBox1.Tag & " and CODEMPRESA = "
        f.Text = "CUENTABANCARIA"
        f.ShowDialog()

        If f.DialogResult = DialogResult.OK Then
            Dim res As Parametros = f.ResultadoBusqueda
            TextBox2.Tag = res.CodBuscar
            If TextBox2.Tag <> "" Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo) 'Trae el numero 
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo)  'Trae la descripcion 
            End If
        End If
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Up and Down cycle focus in the ring TextBox1, TextBox2, Fecha1, Fecha2 and back to TextBox1;
    ''' the other KeyDown handlers complete the same ring.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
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
    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                Fecha2.Focus()
        End Select
    End Sub
    Private Sub TextBox16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
            Case Keys.Down
                TextBox1.Focus()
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
                TextBox1.Focus()
        End Select
    End Sub


    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Returns False, the default, as soon as one check fails. The bank and the account are not
    ''' a range, so they are not compared with each other.
    ''' </summary>
    Function Validaciones() As Boolean
        ' An empty date skips the comparison. For example, Desde 10 and Hasta 1 of the same month
        ' shows the message, focuses Hasta and returns False.
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            If Fecha2.FechaDate < Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Fecha2.Focus()
                Exit Function
            End If
        End If


        Validaciones = True
    End Function

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If TextBox1.Text.Length = 0 Then
            Exit Sub
        End If
        ' Both 999 and text of only spaces take the Else branch; a bank number is mapped from
        ' NUMBANCO to CODBANCO.
        If TextBox1.Text.Trim <> "" And TextBox1.Text.Trim <> "999" Then
            TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo) 'Trae el codigo 
            Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo) 'Trae la descripcion 
            ' Validar_Tabla gives 0 for an unknown number; Tag stays 0, so later calls send the
            ' typed text as if no bank had been found.
            If TextBox1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                Label18.Text = ""
                TextBox1.Focus()
            End If
        Else
            ' Tag 0 is the all-banks marker read by procesar and InformeActualizaCheDif; the
            ' account is cleared because it could belong to any bank.
            TextBox1.Tag = 0
            Label18.Text = ""
            TextBox2.Text = ""
            Label30.Text = ""
        End If
    End Sub


    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text.Length = 0 Then
            Exit Sub
        End If
        Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
        ' The bank check runs only for a specific bank. The account's own CODBANCO is compared
        ' through Val, so "12" and 12 match.
        If RTrim(TextBox1.Text) <> "" And RTrim(TextBox1.Text) <> "999" Then
            Dim codbancoanterior As String
            codbancoanterior = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
            ' On a mismatch the account text is kept but its description is cleared and focus
            ' returns to it.
            If Val(codbancoanterior) <> Val(TextBox1.Tag) Then
                Mensaje("La Cuenta no corresponde al Banco ingresado")
                Label30.Text = ""

                TextBox2.Focus()
            End If
        End If

    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        ' An empty Hasta falls back to today, while an empty Desde is left empty and procesar then
        ' rejects it.
        If Fecha2.FechaCadena = "" Then
            Fecha2.Text = Today.ToShortDateString
        End If
    End Sub

    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Validaciones() = False Then Exit Sub
        InformeActualizaCheDif()
    End Sub

    ''' <summary>
    ''' Actualiza is queried again here, so the report lists the cheques as they stand now, not as
    ''' of any earlier Procesar.
    ''' </summary>
    Sub InformeActualizaCheDif()
        Dim Printer As String

        Dim Sys As New Funcion.Sistema
        Dim ObjReportes As New TalnoTec.Informes
        Dim frm As New VerInformes
        Printer = Sys.AppPath(False)
        Try
            ' An application path ending in "bin" loses its last four characters, so "C:\App\bin"
            ' becomes "C:\App" before the schema file name is added.
            Dim temp As String = Printer.Substring(Printer.Length - 3, 3)
            If temp = "bin" Then Printer = Printer.Substring(0, Printer.Length - 4)
        Finally
        End Try
        ' Esta ultima condicion es para el Setup instalador de VS, no mas
        Printer += "\DsBalance.xsd"

        ' The screen's condition is Procesar's: the cheques that Actualiza selects for the bank
        ' (999, every bank), the account and the due-date range. 0 is no debit's code.
        condiciones = " AND D.CODDEBITO IN (0"
        For Each cheque As DataRow In SentActualizaCheDif.Actualiza(If(TextBox1.Tag = 0, TextBox1.Text, TextBox1.Tag), TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo).Tables("Table").Rows
            ' For debit rows 15 and 22 the result is " AND D.CODDEBITO IN (0, 15, 22)"; with no
            ' rows it stays "IN (0)".
            condiciones &= ", " & cheque("CODDEBITO")
        Next
        condiciones &= ")"
        reporte = New Reportes.InfObliPendientes
        ' The typed bank and account texts and the account description go to the report as they
        ' appear on screen.
        reporte.SetDataSource(ObjReportes.InfObliPendientes(Printer, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox1.Text, TextBox2.Text, Label30.Text, _
            Fecha1.FechaCadena, Fecha2.FechaCadena, condiciones, moneda_informe, "", "", "1", CANDECIMALESIMPORTE))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        ' The viewer is shown without blocking, so this form stays usable while the report is
        ' open.
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Each part is formatted separately and joined with "/", so the result is always dd/MM/yyyy
    ''' whatever the regional settings; day 5 of month 3 gives "05/03/" followed by the four-digit
    ''' year.
    ''' </summary>
    Private Function funFecha() As String
        funFecha = Format(Now(), "dd")
        funFecha += "/" & Format(Now(), "MM")
        funFecha += "/" & Format(Now(), "yyyy")
    End Function

    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub CmdProcesa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdProcesa.Click
        procesar()
    End Sub

    ''' <summary>
    ''' Only the presence of both dates is checked here; the order check in Validaciones is applied
    ''' only by Mostrar.
    ''' </summary>
    Private Sub procesar()
        If Fecha1.FechaCadena = "" Then
            Mensaje("Debe cargar Desde Fecha de Vencimiento")
            Fecha1.Focus()
            Exit Sub
        End If
        If Fecha2.FechaCadena = "" Then
            Mensaje("Debe cargar Hasta Fecha de Vencimiento")
            Fecha2.Focus()
            Exit Sub
        End If

        If CmdProcesa.Text = "&Procesar" Then
            Dim Cadena As String = ""
            Dim Cadena_actualizar As String = ""
            Cadena_actualizar = "update debitos set debitado = 0 where coddebito = "
            ' VB names ignore case, so this local Ds hides the form's ds field.
            Dim Ds As New DataSet
            ' The same Tag rule as in the report: the typed text ("999") when Tag is 0, otherwise
            ' the bank code.
            If TextBox1.Tag = 0 Then
                Ds = SentActualizaCheDif.Actualiza(TextBox1.Text, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo)
            Else
                Ds = SentActualizaCheDif.Actualiza(TextBox1.Tag, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, UsuCodigo, EmpCodigo)
            End If
            Dim Abd As New BD.ABD
            Dim cnav As New SqlClient.SqlConnection
            Dim i As Integer
            ' The connection is opened before the Try, and the Finally below closes it whether the
            ' update succeeds or throws.
            cnav = Abd.Abrir()
            Try
            Dim Encontrado As Integer = 0
            ' An empty selection only shows a message, and no command is sent.
            If Ds.Tables("Table").Rows.Count = 0 Then
                Mensaje("No existen datos a Procesar")
            Else
                For i = 0 To Ds.Tables("Table").Rows.Count - 1
                    Encontrado = 1
                    Dim Debito As Long
                    Dim Banco As Long
                    ' A null Coddebito or Codbanco makes this assignment throw; the outer Finally
                    ' still closes the connection.
                    Debito = Ds.Tables("Table").Rows(i).Item("Coddebito")
                    Banco = Ds.Tables("Table").Rows(i).Item("Codbanco")
                    Try
                        ' One UPDATE line per row, each matching both the debit code and the bank.
                        ' Rows (15, 3) and (22, 3) give two lines ending "coddebito = 15 AND
                        ' codbanco = 3" and "coddebito = 22 AND codbanco = 3".
                        Cadena = Cadena & Cadena_actualizar & Debito & " AND codbanco = " & Banco & vbCrLf
                    Catch ex As Exception
                        Mensaje("Error en el proceso")
                    End Try
                Next i
                If Encontrado = 0 Then
                    Mensaje("No Existen Datos para Procesar")
                Else
                    ' All the accumulated statements go to the server as a single batch in one
                    ' ExecuteNonQuery call.
                    cmd = New SqlClient.SqlCommand(Cadena, cnav)
                    cmd.ExecuteNonQuery()
                    Mensaje("El Proceso se realizo con Exito")
                End If
            End If
            Finally
            ' Close is followed by the helper's own Cerrar, so the connection is handed back
            ' through the same object that opened it.
            cnav.Close()
            Abd.Cerrar(cnav)
            End Try
        Else
            Mensaje("No Existen Datos para Procesar")
        End If
    End Sub

End Class
