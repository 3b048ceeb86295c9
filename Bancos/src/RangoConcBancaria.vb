' Filter form for a bank reconciliation report: the user picks a bank, one of its accounts, an
' optional date range and a kind of listing, and the form passes them to a report builder and
' opens the result in a viewer window. Bank and account codes travel in TextBox1.Tag and
' TextBox2.Tag, which are filled by the '*' searches or by the Validated handlers, and the account
' is checked against the chosen bank. Load styles the controls, clears the fields, sets captions
' and then restores window state and gradient colours from an XML file beside the assembly;
' Closing writes those settings back. Enter and the Up/Down arrows move focus between the five
' input controls.
Imports Reportes
Public Class RangoConcBancaria
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Builds the data source for the report in InformeConcBancaria from the filter values.
    ''' </summary>
    Dim TalnoTec As New TalnoTec.Informes
    Private sentFuncion As New Funcion.Funcion
    Dim condiciones As String = ""
    Dim orden As String = ""
    Dim existencia As Long = 0
    Dim costo As Long = 0
    Dim moneda_informe As Long = 0
    Dim fecha_ingreso As Boolean
    Dim ann As New Funcion.Sistema
    Private CargarDatos As Boolean = True
    Private ds As New DataSet
    Private Dsdetalle As New DataSet
    ''' <summary>
    ''' Colour names recorded by ColorChanged; Closing writes them back to the settings file, so
    ''' they hold whatever the last ColorChanged stored.
    ''' </summary>
    Dim Color1 As String
    Dim Color2 As String
    Dim decimales As Integer
    Dim candecimales As Integer
    ''' <summary>
    ''' Listing kind last sent to the report, copied from FlatComboBox1.SelectedIndex just before
    ''' the report is built.
    ''' </summary>
    Dim actual As Integer
    ''' <summary>
    ''' Repaints so OnPaintBackground picks up the new gradient, then records both colour names for
    ''' Closing to save.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString() 'Graba los colores
        Color2 = BottomRightColor.Color.Name.ToString() 'Graba los colores

    End Sub

    ''' <summary>
    ''' Replaces the normal background with a diagonal gradient over the whole client area, from
    ''' TopLeftColor to BottomRightColor; any drawing error is swallowed, and Finally releases the
    ''' brush whether or not the fill succeeded.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush
        Try
            b = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
        Finally
            If Not b Is Nothing Then b.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The gradient brush is sized to ClientRectangle, so without a full repaint a resized form
    ''' would show the old gradient stretched or cut off.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        'Cuando se cambie el tamaño de la pantalla dibuja de nuevo
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads the XML file next to the executing assembly and applies only the add entries under
    ''' configuration/Usuario whose key belongs to this form: value "1" maximizes and any other
    ''' value gives a normal window, and the two colour keys set the gradient ends by colour name. A
    ''' missing file, element or key attribute raises an exception that nothing here catches.
    ''' </summary>
    Public Sub Configuraciones()
        Dim dllAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim assem As String = dllAssembly.Location
        Dim FICHERO_INI As String = assem
        FICHERO_INI = System.IO.Path.GetDirectoryName(assem)
        Dim fiArch As New System.IO.FileInfo(FICHERO_INI + "\ElriVo.xml")
        Dim document As System.Xml.XmlDocument = New Xml.XmlDocument()
        document.Load(fiArch.FullName)
        For Each node As Xml.XmlNode In (document.Item("configuration").Item("Usuario"))
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancaria" Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal

                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancariaColor1" Then
                    TopLeftColor.Color = Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString())
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancariaColor2" Then
                    BottomRightColor.Color = Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString())
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirror of Configuraciones: rewrites the value of each matching key (1 or 0 for maximized,
    ''' then the two colour names) and saves the whole document. Keys absent from the file are not
    ''' added, so nothing is saved for them.
    ''' </summary>
    Private Sub RangoConcBancaria_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim dllAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim assem As String = dllAssembly.Location
        Dim FICHERO_INI As String = assem
        FICHERO_INI = System.IO.Path.GetDirectoryName(assem)
        Dim fiArch As New System.IO.FileInfo(FICHERO_INI + "\ElriVo.xml")
        Dim document As System.Xml.XmlDocument = New Xml.XmlDocument()
        document.Load(fiArch.FullName)
        For Each node As Xml.XmlNode In (document.Item("configuration").Item("Usuario"))
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancaria" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancariaColor1" Then
                    node.Attributes.GetNamedItem("value").Value = Me.Color1
                End If
                If node.Attributes.GetNamedItem("key").Value = "RangoConcBancariaColor2" Then
                    node.Attributes.GetNamedItem("value").Value = Me.Color2
                End If
            End If
        Next
        document.Save(fiArch.FullName)
    End Sub
    ''' <summary>
    ''' ESC handler attached by AsignarEventos to each direct child control; key code 27 closes the
    ''' form and other keys pass through.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 27 Then ' ASCII 27 = ESC
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Styles the direct children of elControl by exact runtime type name and hooks ESC on each of
    ''' them. There is no recursion, so controls nested inside a GroupBox or panel get neither the
    ''' font nor ESC. A control whose type has any other name, even a subclass, keeps its own look.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim sent As New Funcion.Funcion
        ' Each size comes from the shared size setting plus a quarter point, e.g. a setting of "8"
        ' gives 8.25 pt. Text inputs and check boxes use size 1, labels and group boxes size 2,
        ' buttons size 3.
        Dim tamanoLetra1 As Single = CDbl(TAMANO1) + 0.25
        Dim tamanoLetra2 As Single = CDbl(TAMANO2) + 0.25
        Dim tamanoLetra3 As Single = CDbl(TAMANO3) + 0.25
        Dim tamanoLetra4 As Single = CDbl(TAMANO4) + 0.25
        Dim c As Control
        For Each c In elControl.Controls
            AddHandler c.KeyPress, AddressOf Salir 'Agrega la funcion para salir con ESC
            If c.GetType.Name = "TextBox" Or c.GetType.Name = "RadioButton" Or c.GetType.Name = "TxtConta" Or c.GetType.Name = "ComboBox" Then
                c.Font = New Font("Microsoft Sans Serif", tamanoLetra1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ' Each colour channel is converted through Byte, so the value returned for the
                ' shared colour setting must fit 0 to 255 or the conversion throws.
                c.ForeColor = Color.FromArgb(CType(CType(sent.ColorRed(CONCOLOR1), Byte), Integer), CType(CType(sent.ColorGreen(CONCOLOR1), Byte), Integer), CType(CType(sent.ColorBlue(CONCOLOR1), Byte), Integer))
            End If
            If c.GetType.Name = "Label" Or c.GetType.Name = "GroupBox" Then
                c.Font = New Font("Microsoft Sans Serif", tamanoLetra2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(CType(CType(sent.ColorRed(CONCOLOR2), Byte), Integer), CType(CType(sent.ColorGreen(CONCOLOR2), Byte), Integer), CType(CType(sent.ColorBlue(CONCOLOR2), Byte), Integer))

            End If
            If c.GetType.Name = "CheckBox" Then
                c.Font = New Font("Microsoft Sans Serif", tamanoLetra1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(CType(CType(sent.ColorRed(CONCOLOR4), Byte), Integer), CType(CType(sent.ColorGreen(CONCOLOR4), Byte), Integer), CType(CType(sent.ColorBlue(CONCOLOR4), Byte), Integer))
            End If
            If c.GetType.Name = "Button" Then
                c.Font = New Font("Microsoft Sans Serif", tamanoLetra3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(CType(CType(sent.ColorRed(CONCOLOR3), Byte), Integer), CType(CType(sent.ColorGreen(CONCOLOR3), Byte), Integer), CType(CType(sent.ColorBlue(CONCOLOR3), Byte), Integer))
            End If
        Next
    End Sub
    '-------------------------------------------------------------------------------
    'Procedimiento para el despliegue de mensajes
    '-------------------------------------------------------------------------------

    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        ' "0" means there is nothing to show; the date controls' Mensaje values go through this
        ' check.
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
    '-------------------------------------------------------------------------------
    'procedimiento que limpia los objetos del formulario
    '-------------------------------------------------------------------------------
    Public Sub Limpiar()
        ' Puts the form back to its starting state: no bank code (Tag 0), empty account and
        ' descriptions, listing index 2 and the shared search result cleared. Fecha2 is reset and
        ' then set to today, so the default range ends today with no start date.
        Me.TextBox1.Text = ""
        Me.TextBox1.Tag = 0
        Me.TextBox2.Text = ""
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.Label18.Text = ""
        Me.Label30.Text = ""
        Me.FlatComboBox1.SelectedIndex = 2
        Campo_clave_tablas = 0
        fecha_ingreso = False
        Me.Fecha2.Text = Today.ToShortDateString()
        Me.TextBox1.Focus()

    End Sub
    Public Sub texto()
        Me.Label1.Text = "Banco*"
        Me.Label13.Text = "Nro. de Cuenta*"
        Me.Label5.Text = "Desde Fecha Conc."
        Me.Label2.Text = "Hasta Fecha Conc."
        Me.Label3.Text = "Tipo de Listado"
        Me.cmdActualiza.Text = "&Mostrar"
        Me.cmdLimpiar.Text = "&Limpiar"
    End Sub

    ''' <summary>
    ''' Order matters: styling first, then clearing, captions, and last the saved window state and
    ''' colours, which would otherwise not be in effect when the form first shows.
    ''' </summary>
    Private Sub RangoConcBancaria_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()

    End Sub

    ''' <summary>
    ''' Enter (13) moves to the account; '*' (42) opens the bank search. A search result of 0 clears
    ''' the bank, otherwise the code goes into Tag and the bank number and description are looked up
    ''' for it. Setting tecla to 0 marks the key as handled so the '*' is not typed into the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Me.TextBox2.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                Me.TextBox1.Tag = 0
                Me.TextBox1.Text = ""
                Me.Label18.Text = ""
            Else
                Me.TextBox1.Tag = Campo_clave_tablas
                Me.TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Me.Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    '-------------------------------------------------------------------------------
    'Procedimiento que permite buscar el numero de banco
    '-------------------------------------------------------------------------------
    Public Sub Buscar_Banco()
        ' Dialog-based bank search. The shared search fields are assigned before ShowDialog; on OK
        ' the chosen code goes into TextBox1.Tag and the number and description are filled only
        ' for a nonzero code. Cancel leaves the fields as they were, and the dialog is disposed
        ' explicitly because ShowDialog does not dispose it.
        Dim Busca As New BuscarProducto
        Busca.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        Busca.ShowDialog()
        If Busca.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim Res As Parametros
            Res = Busca.ResultadoBusqueda
            Me.TextBox1.Tag = Res.CodBuscar
            If Me.TextBox1.Tag <> 0 Then
                Me.TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Me.TextBox1.Tag, EmpCodigo)
                Me.Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Me.TextBox1.Tag, EmpCodigo)
            End If
        End If
        Busca.Dispose()
    End Sub
    '-------------------------------------------------------------------------------
    'Procedimiento que elimina caracteres invalidos 
    '-------------------------------------------------------------------------------
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        ' Only letters, accented vowels, digits, space, backspace, Enter and / & # @ * get
        ' through; any other key (for example '-') becomes 0 and is suppressed. '*' passes the
        ' filter and then starts the account search instead of being typed.
        Dim tecla As Short = Asc(e.KeyChar)
        Dim car_validos
        car_validos = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        If InStr(car_validos, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                Me.Fecha1.Focus()
            End If

        End If
        If tecla = 42 Then
            ' The search is limited to accounts of the bank code in TextBox1.Tag; Val turns an
            ' empty or non-numeric Tag into 0.
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(Me.TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' Account numbers are strings, so "0" rather than the number 0 signals that nothing
            ' was chosen.
            If Campo_numero_tablas = "0" Then
                Me.TextBox2.Tag = 0
                Me.TextBox2.Text = ""
                Me.Label30.Text = ""
            Else
                Me.TextBox2.Tag = Campo_numero_tablas
                Me.TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                Me.Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub
    '-------------------------------------------------------------------------------
    'Procedimiento que permite buscar una cuenta bancaria
    '-------------------------------------------------------------------------------
    Public Sub Buscar_Cuenta()
        ' Same pattern as Buscar_Banco, but the filter ties the search to the bank already in
        ' TextBox1.Tag and the result is an account number, so an empty Tag rather than 0 means
        ' nothing was picked.
        Dim Busca As New BuscarProducto
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        Busca.sentencia_where = " CODBANCO = " & Val(Me.TextBox1.Tag) & " and CODEMPRESA = "
        Busca.Text = "CUENTABANCARIA"
        Busca.ShowDialog()
        If Busca.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim Res As Parametros
            Res = Busca.ResultadoBusqueda
            Me.TextBox2.Tag = Res.CodBuscar
            If Me.TextBox2.Tag <> "" Then
                Me.TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Tag, EmpCodigo)
                Me.Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Tag, EmpCodigo)
            End If
        End If
        Busca.Dispose()
    End Sub

    ''' <summary>
    ''' Enter moves on to Fecha2; '*' shows the date control's own message, which Mensaje ignores
    ''' when it is "0".
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Me.Fecha2.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Me.Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            Me.FlatComboBox1.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Me.Fecha2.Mensaje)
        End If
    End Sub

    ''' <summary>
    ''' Up (38) and Down (40) move through bank, account, start date, end date and listing kind; Up
    ''' from the bank wraps to the listing kind, and Down from Fecha2 goes back to the combo.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.FlatComboBox1.Focus()
            Case 40
                Me.TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox1.Focus()
            Case 40
                Me.Fecha1.Focus()
        End Select
    End Sub

    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.TextBox2.Focus()
            Case 40
                Me.Fecha2.Focus()
        End Select
    End Sub

    Private Sub Fecha2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha2.KeyDown
        Select Case e.KeyCode
            Case 38
                Me.Fecha1.Focus()
            Case 40
                Me.FlatComboBox1.Focus()
        End Select
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Checks the visible texts, not the codes in Tag, so a typed bank that failed lookup still
    ''' passes here. Either date may be left empty; the range is checked only when both are filled.
    ''' </summary>
    Public Function Validaciones() As Boolean


        If Me.TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un banco")
            Me.TextBox1.Focus()
            Return False
        End If
        If Me.TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una Cuenta")
            Me.TextBox2.Focus()
            Return False
        End If
        If Fecha1.FechaCadena <> "" And Fecha2.FechaCadena <> "" Then
            ' Strictly earlier is rejected; equal start and end dates are allowed, so a single-day
            ' range is valid.
            If (Fecha2.FechaDate < Fecha1.FechaDate) Then
                Mensaje("La fecha debe ser mayor")
                Me.Fecha2.Focus()
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Converts the typed bank number into its code via the lookup and shows the description; a Tag
    ''' of 0 after the lookup means it was not found and focus is kept on the box.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If Me.TextBox1.Text.Length = 0 Then
            Me.TextBox1.Tag = 0
            Return
        End If
        If Me.TextBox1.Text.Trim <> "" Then
            Me.TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, EmpCodigo)
            Me.Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Me.TextBox1.Tag, EmpCodigo)
            If Me.TextBox1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                Me.TextBox1.Focus()
            End If
        Else
            ' Reached only for whitespace-only text such as "  ": the length is nonzero but the
            ' trimmed text is empty.
            Me.TextBox1.Focus()
        End If
    End Sub

    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If Me.TextBox2.Text.Trim <> "" Then
            If RTrim(Me.TextBox2.Text) <> "" Then
                ' An empty description means the account number was not found; that shows a
                ' message but still goes on to the bank check below.
                Me.Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, EmpCodigo)
                If Me.Label30.Text = "" Then
                    Mensaje("Codigo no Existe")
                    Me.TextBox2.Focus()
                End If
                'Validamos si la cuenta ingresada pertenece al banco seleccionado  anteriormente --------------------
                If RTrim(Me.TextBox1.Text) <> "" Then
                    ' Reads the bank code stored with the account and compares it numerically with
                    ' TextBox1.Tag; e.g. an account whose bank code is "3" while Tag is 5 is
                    ' rejected and focus returns to the account.
                    Dim codigo_banco_res As String = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, EmpCodigo)

                    If Val(codigo_banco_res) <> Val(Me.TextBox1.Tag) Then
                        Mensaje("La Cuenta no corresponde al Banco ingresado")
                        Me.TextBox2.Focus()
                        Exit Sub
                    End If
                End If
                ' -------------------------------------------------------------------------------------------------------
            Else
                Me.Label30.Text = ""
            End If
        End If

    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Me.Fecha1.Mensaje)
    End Sub

    ''' <summary>
    ''' A blank end date is replaced by today, so the report gets an upper bound; a blank start date
    ''' stays empty and is sent as an empty string.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Me.Fecha2.Mensaje)
        If Me.Fecha2.FechaCadena = "" Then
            Me.Fecha2.Text = Today.ToShortDateString
        End If

    End Sub
    ''' <summary>
    ''' The report is built only when Validaciones passes; each failing check has already shown its
    ''' message and moved focus.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Validaciones() Then
            InformeConcBancaria()

        End If
    End Sub

    ''' <summary>
    ''' Shows the movements of the account in the date range: the kind of listing chosen in
    ''' FlatComboBox1 (0 reconciled, 1 not reconciled, 2 all) is InfConcBancaria's Actual.
    ''' </summary>
    Public Sub InformeConcBancaria()
        Dim ventana As New VerInformes
        ' The trim drops the last four characters, e.g. X\bin becomes X; EndsWith is
        ' case-sensitive, so a folder named Bin is left as it is.
        Dim ruta As String = ann.AppPath(False)
        ' As InformeLibroBancos (RangoIngEgreso): run from its bin folder, the schema is one level up.
        If ruta.EndsWith("bin") Then ruta = ruta.Substring(0, ruta.Length - 4)
        actual = Me.FlatComboBox1.SelectedIndex
        reporte = New Reportes.InfConcBancaria
        ' Both the bank number text and its code in Tag are passed, along with the description,
        ' the account text, the dates as strings (possibly empty) and the listing index.
        reporte.SetDataSource(TalnoTec.InfConcBancaria(ruta & "\DsBalance.xsd", EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, _
            Me.TextBox1.Text, Me.Label18.Text, Me.TextBox1.Tag, Me.TextBox2.Text, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, actual, UsuDescripcion))
        ventana.MyCrystalReportViewer1.ReportSource = reporte
        ventana.WindowState = FormWindowState.Maximized
        ' Show is not modal, so each Mostrar click opens a separate viewer window.
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub
 
    ''' <summary>
    ''' Builds today's date as day/month/four-digit year by hand, whatever the current culture, e.g.
    ''' day 7 of month 3 gives 07/03 followed by the year.
    ''' </summary>
    Private Function funFecha() As String
        Dim Fecha As String
        Fecha = Format(Now, "dd")
        Fecha = Fecha & "/" & Format(Now, "MM")
        Fecha = Fecha & "/" & Format(Now, "yyyy")
        Return Fecha
    End Function

    ''' <summary>
    ''' Uses the same character filter as the account box, so unlisted keys never reach the combo;
    ''' Enter moves focus to the Mostrar button.
    ''' </summary>
    Private Sub FlatComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        Dim car_validos
        car_validos = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        If InStr(car_validos, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                Me.cmdActualiza.Focus()
            End If

        End If
        ' '*' has no search here, so it is only suppressed.
        If tecla = 42 Then
            tecla = 0
        End If
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub


End Class
