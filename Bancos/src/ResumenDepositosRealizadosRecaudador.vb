' Collects filters for a per-collector summary of deposits made: bank, account range, collector
' range, date range, currency and closure status. It checks them and hands them to a report
' builder. On load, AsignarEventos styles the child controls and wires Escape to close the form.
' Limpiar then resets the filters and loads the default currency and its rate, texto sets
' captions, and Configuraciones applies the window state and gradient colours from ElriVo.xml,
' which Closing writes back. Both buttons run Validaciones, then ArmarCondicion fills the shared
' condiciones string, then one of two report methods reads it.
Imports Reportes
Public Class ResumenDepositosRealizadosRecaudador
    Dim TalnoTec As New TalnoTec.Informes
    ''' <summary>
    ''' Shared by the lookup and validation handlers. Its Validar_Tabla and Descripcion_Tabla calls
    ''' turn a typed number or a chosen key into the key, number or description shown in the boxes
    ''' and labels.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' SQL fragment that ArmarCondicion rebuilds on every button press. Each clause begins with "
    ''' AND ", so the string is either empty or a chain of AND clauses passed whole to the report
    ''' builder.
    ''' </summary>
    Dim condiciones As String = "", orden As String = ""
    Dim existencia As Long = 0, costo As Long = 0, moneda_informe As Long = 0, fecha_ingreso As Boolean
    Dim ann As New Funcion.Sistema
    Dim CargarDatos As Boolean = True
    Dim ds As New DataSet
    Dim Dsdetalle As New DataSet
    ''' <summary>
    ''' Colour names recorded by ColorChanged and written into ElriVo.xml by the Closing handler.
    ''' They remain Nothing until ColorChanged has run at least once.
    ''' </summary>
    Dim Color1, Color2 As String
    ''' <summary>
    ''' Decimal count handed to the report builder, set by DecimalMoneda from the selected currency.
    ''' It is 0 when that currency's DECIMALES column reads "0", otherwise
    ''' Principal.CANDECIMALESIMPORTE.
    ''' </summary>
    Dim decimales, candecimales As Integer

    ''' <summary>
    ''' Repaints so OnPaintBackground uses the new gradient endpoints. It also stores the colour
    ''' names so they can be saved when the form closes.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Color1 = Me.TopLeftColor.Color.Name.ToString
        Color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' instead of the plain background colour. The Using block disposes the brush. Any exception
    ''' while painting is discarded, and that area is left unpainted.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Try
            Using l As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
                e.Graphics.FillRectangle(l, Me.ClientRectangle)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is laid out over the full client rectangle, so after a resize the whole form
    ''' must be repainted, not only the newly exposed strip.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the running assembly. It is called last by the Load
    ''' handler, so the stored window state and colours override the designer values and anything
    ''' set by the earlier load steps.
    ''' </summary>
    Public Sub Configuraciones()
        Dim assem As System.Reflection.Assembly
        assem = System.Reflection.Assembly.GetExecutingAssembly
        Dim strAppFilename As String
        strAppFilename = assem.Location
        Dim strDirectoryName As String
        strDirectoryName = strAppFilename
        strDirectoryName = System.IO.Path.GetDirectoryName(strAppFilename)
        ' The path is joined with a literal backslash, so the file must sit directly beside the
        ' executing assembly under exactly this name.
        Dim xmlfile As System.IO.FileInfo = New System.IO.FileInfo(strDirectoryName + "\ElriVo.xml")
        Dim xmldoc As Xml.XmlDocument = New Xml.XmlDocument
        xmldoc.Load(xmlfile.FullName)
        'Ahora debemos recorrer las configuraciones .config en busca del color almacenado
        Dim node As Xml.XmlNode
        ' Reads the add entries under configuration/Usuario in ElriVo.xml, beside the executable.
        ' Value "1" maximizes and any other value gives normal size. Keys that are not present
        ' leave the designer defaults. A missing file or Usuario element raises an exception.
        For Each node In xmldoc.Item("configuration").Item("Usuario")
            ' Each add element is tested against all three keys independently. If a key appears
            ' twice, the later entry wins because it is applied last.
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "DepositosRealizados" Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "DepositosRealizadosColor1" Then
                    ' Color.FromName resolves known colour names such as "Red". For a name it does
                    ' not recognise, it yields a colour carrying that name with all components
                    ' zero.
                    Me.TopLeftColor.Color = Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If node.Attributes.GetNamedItem("key").Value = "DepositosRealizadosColor2" Then
                    Me.BottomRightColor.Color = Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the window state and the two colour names back into the same entries Configuraciones
    ''' reads, then saves the document. Only existing add entries are updated; a key that is absent
    ''' from the file is not created, so that setting is not stored.
    ''' </summary>
    Private Sub DepositosRealizados_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim assem As System.Reflection.Assembly
        assem = System.Reflection.Assembly.GetExecutingAssembly
        Dim strAppFilename As String
        strAppFilename = assem.Location
        Dim strDirectoryName As String
        strDirectoryName = strAppFilename
        strDirectoryName = System.IO.Path.GetDirectoryName(strAppFilename)
        Dim xmlfile As System.IO.FileInfo = New System.IO.FileInfo(strDirectoryName + "\ElriVo.xml")
        Dim xmldoc As Xml.XmlDocument = New Xml.XmlDocument
        xmldoc.Load(xmlfile.FullName)
        'Ahora debemos recorrer las configuraciones .config en busca del color almacenado
        Dim node As Xml.XmlNode
        For Each node In xmldoc.Item("configuration").Item("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "DepositosRealizados" Then
                    ' Every state other than Maximized, Minimized included, is stored as "0", so a
                    ' form closed while minimized reopens at normal size.
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else : node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "DepositosRealizadosColor1" Then
                    node.Attributes.GetNamedItem("value").Value = Color1
                End If
                If node.Attributes.GetNamedItem("key").Value = "DepositosRealizadosColor2" Then
                    node.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next
        ' Save overwrites the file in place. Any exception raised here, such as for a read-only
        ' file, propagates out of the Closing handler.
        xmldoc.Save(xmlfile.FullName)
    End Sub

    ''' <summary>
    ''' AsignarEventos attaches this handler to every direct child control, so Escape closes the
    ''' form from any of them. The Escape character code and Keys.Escape share the value 27, which
    ''' is why the Asc result can be compared with the enum.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Walks only the direct children of elControl, not controls nested inside containers. Controls
    ''' are matched by exact runtime type name, so a subclass with a different name is not styled.
    ''' Salir runs in addition to any KeyPress handler a control already has.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim eControl As Control
        Dim fun As New Funcion.Funcion
        Dim tamano1, tamano2, tamano3, tamano4 As Single
        ' Each size configured in Principal is enlarged by a quarter point. For example, a TAMANO1
        ' of 8 gives 8.25 pt for the input controls.
        tamano1 = Principal.TAMANO1 + 0.25
        tamano2 = Principal.TAMANO2 + 0.25
        tamano3 = Principal.TAMANO3 + 0.25
        tamano4 = Principal.TAMANO4 + 0.25

        For Each eControl In elControl.Controls
            AddHandler eControl.KeyPress, AddressOf Salir
            ' Text, radio, TxtConta and combo boxes get tamano1 with CONCOLOR1. Labels and group
            ' boxes get tamano2 with CONCOLOR2, check boxes tamano1 with CONCOLOR4, and buttons
            ' tamano3 with CONCOLOR3.
            If eControl.GetType.Name = "TextBox" Or eControl.GetType.Name = "RadioButton" Or eControl.GetType.Name = "TxtConta" Or eControl.GetType.Name = "ComboBox" Then
                eControl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamano1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                eControl.ForeColor = System.Drawing.Color.FromArgb(fun.ColorRed(Principal.CONCOLOR1), fun.ColorGreen(Principal.CONCOLOR1), fun.ColorBlue(Principal.CONCOLOR1))
            End If
            If eControl.GetType.Name = "Label" Or eControl.GetType.Name = "GroupBox" Then
                eControl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamano2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                eControl.ForeColor = System.Drawing.Color.FromArgb(fun.ColorRed(Principal.CONCOLOR2), fun.ColorGreen(Principal.CONCOLOR2), fun.ColorBlue(Principal.CONCOLOR2))
            End If
            If eControl.GetType.Name = "CheckBox" Then
                eControl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamano1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                eControl.ForeColor = System.Drawing.Color.FromArgb(fun.ColorRed(Principal.CONCOLOR4), fun.ColorGreen(Principal.CONCOLOR4), fun.ColorBlue(Principal.CONCOLOR4))
            End If
            If eControl.GetType.Name = "Button" Then
                eControl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamano3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                eControl.ForeColor = System.Drawing.Color.FromArgb(fun.ColorRed(Principal.CONCOLOR3), fun.ColorGreen(Principal.CONCOLOR3), fun.ColorBlue(Principal.CONCOLOR3))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the text in the WinPopup1 notification, which appears, fades and hides by itself. The
    ''' exact string "0" shows nothing, so callers can pass helper results such as Fecha1.Mensaje
    ''' straight through. An empty string is not filtered out.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar <> "0" Then
            Me.WinPopup1.WinPopupTitulo = "ElriVo"
            Me.WinPopup1.WinPopupMensaje = mensaje_desplegar
            Me.WinPopup1.WinPopupAutoHide = True
            Me.WinPopup1.WinPopupGosthSpeed = 25
            Me.WinPopup1.WinPopupAutoShow = True
            Me.WinPopup1.WinPopupGosth = True
        End If
    End Sub

    Public Sub Limpiar()

        Me.TextBox1.Text = ""
        Me.TextBox2.Text = ""
        Me.TextBox3.Text = ""
        Me.TextBox4.Text = ""
        Me.TextBox5.Text = ""
        Me.Fecha1.ResetText()
        Me.Fecha2.ResetText()
        Me.TextBox19.Text = ""
        Me.Label30.Text = ""
        Me.Label4.Text = ""
        Me.Label12.Text = ""

        Me.Label1.Text = ""
        Me.Label9.Text = ""
        Me.Label18.Text = ""
        Me.RadioButton3.Checked = True

        ' Campo_clave_tablas is read by the lookup handlers after Buscar_Tabla. Resetting it here
        ' clears any key left over from an earlier lookup.
        Campo_clave_tablas = CType(0, String)
        Me.fecha_ingreso = False
        ' Hasta Fecha must hold today's date before MonedaPredeterminada runs, because the
        ' exchange-rate lookup in MonedaCotizacion is made for Fecha2.FechaCadena.
        Me.Fecha2.Text = Today.ToShortDateString
        MonedaPredeterminada()

        Me.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Sets the visible captions at run time. The ampersands make Alt+M run Mostrar and Alt+L run
    ''' Limpiar.
    ''' </summary>
    Public Sub texto()

        Me.Label7.Text = "Banco*"
        Me.Label8.Text = "Desde Cuenta*"
        Me.Label6.Text = "Hasta Cuenta*"
        Me.Label13.Text = "Desde Recaudador"
        Me.Label3.Text = "Hasta Recaudador"
        Me.Label5.Text = "Desde Fecha"
        Me.Label2.Text = "Hasta Fecha"
        Me.Label38.Text = "Moneda*"
        Me.Label39.Text = "Cotización"
        Me.RadioButton1.Text = "Con Cierre"
        Me.RadioButton2.Text = "Sin Cierre"
        Me.RadioButton3.Text = "Todos"
        Me.cmdActualiza.Text = "&Mostrar"
        Me.cmdLimpiar.Text = "&Limpiar"
    End Sub

    ''' <summary>
    ''' The order matters. Controls are styled first, Limpiar then loads the default currency and
    ''' rate, and Configuraciones comes last so the stored window state and colours win.
    ''' </summary>
    Private Sub DepositosRealizados_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Enter (13) moves to the first account box, and "*" (42) opens a bank lookup. A
    ''' Campo_clave_tablas of 0 afterwards clears the bank. Any other value becomes the Tag, which
    ''' is the key used by ArmarCondicion and the account lookups, while the box shows the bank
    ''' number and Label1 its description. Other keys are not filtered here.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim TECLA As Short
        TECLA = Asc(e.KeyChar)
        If TECLA = 13 Then
            Me.TextBox4.Focus()
        End If
        If TECLA = 42 Then

            Buscar_Tabla("BANCO", "DESBANCO", "CAST(CODBANCO AS VARCHAR(5))", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                Me.TextBox1.Tag = CType(0, Integer)
                Me.TextBox1.Text = ""
                Me.Label1.Text = ""
            Else
                Me.TextBox1.Tag = Campo_clave_tablas
                Me.TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, Principal.EmpCodigo)
                Me.Label1.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, Principal.EmpCodigo)
            End If
            ' Setting TECLA to 0 marks the "*" as consumed, so it is not typed into the box.
            TECLA = 0
        End If
        If TECLA = 0 Then
            e.Handled = True  '// convierte la tecla presionada a nula
        End If
    End Sub

    ''' <summary>
    ''' Only the characters in cadena get through: letters including accented vowels and ñ, digits,
    ''' / &amp; # @ *, backspace, Enter and space. Any other key is swallowed through e.Handled.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim TECLA As Short
        Dim cadena As Object
        TECLA = Asc(e.KeyChar)
        cadena = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & Chr(32)        '---aca le estamos definiendo una cadena de caracteres
        If InStr(cadena, Chr(TECLA)) = 0 Then    '2----la funcion instr revisa que el valor que se ingrese debe ser igual al de la cadena
            TECLA = 0
        Else
            If TECLA = 13 Then
                Me.TextBox5.Focus()
            End If
        End If
        If TECLA = 42 Then

            ' The account lookup is limited to the bank held in TextBox1.Tag, and Val turns an
            ' empty Tag into 0. For example, a Tag of 3 gives the condition "C.CODBANCO = 3 AND
            ' C.CODEMPRESA = ".
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(Me.TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' Account lookups return their result as text in Campo_numero_tablas, and the account
            ' number is itself the key, so "0" means nothing was chosen.
            If Campo_numero_tablas = "0" Then
                Me.TextBox4.Tag = CType(0, Integer)
                Me.TextBox4.Text = ""
                Me.Label9.Text = ""
            Else
                Me.TextBox4.Tag = Campo_numero_tablas
                Me.TextBox4.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
                Me.Label9.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
            End If
            TECLA = 0
        End If

        If TECLA = 0 Then
            e.Handled = True  '// convierte la tecla presionada a nula
        End If
    End Sub

    ''' <summary>
    ''' Same filtering and lookup as TextBox4, but for the upper account bound. Enter moves on to
    ''' the first collector box, and the description goes to Label18.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim TECLA As Short
        Dim cadena As Object
        TECLA = Asc(e.KeyChar)
        cadena = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & Chr(32)        '---aca le estamos definiendo una cadena de caracteres
        If InStr(cadena, Chr(TECLA)) = 0 Then    '2----la funcion instr revisa que el valor que se ingrese debe ser igual al de la cadena
            TECLA = 0
        Else
            If TECLA = 13 Then
                Me.TextBox2.Focus()
            End If
        End If
        If TECLA = 42 Then

            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(Me.TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_numero_tablas = "0" Then
                Me.TextBox5.Tag = CType(0, Integer)
                Me.TextBox5.Text = ""
                Me.Label18.Text = ""
            Else
                Me.TextBox5.Tag = Campo_numero_tablas
                Me.TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
                Me.Label18.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
            End If
            TECLA = 0
        End If

        If TECLA = 0 Then
            e.Handled = True  '// convierte la tecla presionada a nula
        End If
    End Sub

    ''' <summary>
    ''' The allowed characters come from Principal.StringCadena instead of a local list. If that
    ''' string lacks "*", TECLA is already 0 by the time of the "*" test, and the lookup never
    ''' opens.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim TECLA As Short
        Dim cadena As Object
        TECLA = Asc(e.KeyChar)
        cadena = Principal.StringCadena
        If InStr(cadena, Chr(TECLA)) = 0 Then    '2----la funcion instr revisa que el valor que se ingrese debe ser igual al de la cadena
            TECLA = 0
        Else
            If TECLA = 13 Then
                Me.TextBox3.Focus()
            End If
        End If
        If TECLA = 42 Then
            TECLA = 0
            ' A nonzero Campo_clave_tablas becomes the Tag, while the box shows
            ' NUMUSUARIOCAUDALES. ArmarCondicion compares that number, not the Tag.
            Buscar_Tabla("USUARIOCAUDALES", "DESUSUARIOCAUDALES", "CODUSUARIOCAUDALES", "NUMUSUARIOCAUDALES", "Buscar Recaudador", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                Me.TextBox2.Tag = CType(0, Integer)
                Me.TextBox2.Text = ""
                Me.Label30.Text = ""
            Else
                Me.TextBox2.Tag = Campo_clave_tablas

                Me.TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMUSUARIOCAUDALES", "USUARIOCAUDALES", "CODUSUARIOCAUDALES", Campo_clave_tablas, Principal.EmpCodigo)
                Me.Label30.Text = sentFuncion.Descripcion_Tabla("DESUSUARIOCAUDALES", "USUARIOCAUDALES", "CODUSUARIOCAUDALES", Campo_clave_tablas, Principal.EmpCodigo)
            End If
        End If

        If TECLA = 0 Then
            e.Handled = True  '// convierte la tecla presionada a nula
        End If
    End Sub

    ''' <summary>
    ''' Upper collector bound, mirroring TextBox2. Enter moves to Desde Fecha, and the description
    ''' goes to Label4.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim TECLA As Short
        Dim cadena As Object
        TECLA = Asc(e.KeyChar)
        cadena = Principal.StringCadena
        If InStr(cadena, Chr(TECLA)) = 0 Then    '2----la funcion instr revisa que el valor que se ingrese debe ser igual al de la cadena
            TECLA = 0
        Else
            If TECLA = 13 Then
                Me.Fecha1.Focus()
            End If
        End If
        If TECLA = 42 Then
            TECLA = 0
            Buscar_Tabla("USUARIOCAUDALES", "DESUSUARIOCAUDALES", "CODUSUARIOCAUDALES", "NUMUSUARIOCAUDALES", "Buscar Recaudador", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                Me.TextBox3.Tag = CType(0, Integer)
                Me.TextBox3.Text = ""
                Me.Label4.Text = ""
            Else
                Me.TextBox3.Tag = Campo_clave_tablas

                Me.TextBox3.Text = sentFuncion.Descripcion_Tabla("NUMUSUARIOCAUDALES", "USUARIOCAUDALES", "CODUSUARIOCAUDALES", Campo_clave_tablas, Principal.EmpCodigo)
                Me.Label4.Text = sentFuncion.Descripcion_Tabla("DESUSUARIOCAUDALES", "USUARIOCAUDALES", "CODUSUARIOCAUDALES", Campo_clave_tablas, Principal.EmpCodigo)
            End If
        End If

        If TECLA = 0 Then
            e.Handled = True  '// convierte la tecla presionada a nula
        End If
    End Sub

    ''' <summary>
    ''' On "*" it passes Fecha1.Mensaje to the popup. The key is not marked handled, so the date
    ''' control still receives it.
    ''' </summary>
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim TECLA As Short
        TECLA = Asc(e.KeyChar)
        If TECLA = 13 Then
            Me.Fecha2.Focus()
        End If
        If TECLA = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If
    End Sub

    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim TECLA As Short
        TECLA = Asc(e.KeyChar)
        If TECLA = 13 Then
            Me.TextBox19.Focus()
        End If
        If TECLA = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If
    End Sub



    ''' <summary>
    ''' Currency code box. Enter goes to the rate box, and "*" opens a currency lookup with an empty
    ''' title. The lookup does not refresh the decimals or the rate; TextBox19_Validated does that
    ''' when focus leaves the box.
    ''' </summary>
    Private Sub TextBox19_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox19.KeyPress
        Dim TECLA As Short
        TECLA = Asc(e.KeyChar)
        If TECLA = 13 Then
            Me.TxtMoneda1.Focus()
        End If

        If TECLA = 42 Then

            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                Me.TextBox19.Tag = CType(0, Integer)
                Me.TextBox19.Text = ""
                Me.Label12.Text = ""
            Else
                Me.TextBox19.Tag = Campo_clave_tablas
                Me.TextBox19.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, Principal.EmpCodigo)
                Me.Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, Principal.EmpCodigo)
            End If
            TECLA = 0
        End If
        If TECLA = 0 Then
            e.Handled = True  '// convierte la tecla presionada a nula
        End If
    End Sub

    ''' <summary>
    ''' The rate box accepts only characters from Principal.StringCadena. Enter moves focus to the
    ''' Mostrar button.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim TECLA As Short
        TECLA = Asc(e.KeyChar)
        If InStr(Principal.StringCadena, Chr(TECLA)) = 0 Then    '2----la funcion instr revisa que el valor que se ingrese debe ser igual al de la cadena
            TECLA = 0
        Else
            If TECLA = 13 Then
                Me.cmdActualiza.Focus()
            End If
        End If
        If TECLA = 0 Then
            e.Handled = True  '// convierte la tecla presionada a nula
        End If
    End Sub

    ''' <summary>
    ''' Up and Down walk the same ring as Enter, but in both directions: TextBox1, TextBox4,
    ''' TextBox5, TextBox2, TextBox3, Fecha1, Fecha2, TextBox19, TxtMoneda1 and back to TextBox1.
    ''' The arrow key is not marked handled.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TxtMoneda1.Focus()
            Case Keys.Down
                Me.TextBox4.Focus()

        End Select


    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox1.Focus()
            Case Keys.Down
                Me.TextBox5.Focus()
        End Select
    End Sub

    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox4.Focus()
            Case Keys.Down
                Me.TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox5.Focus()
            Case Keys.Down
                Me.TextBox3.Focus()
        End Select
    End Sub


    Private Sub Fecha1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Fecha1.KeyDown
        Select Case e.KeyCode

            Case Keys.Down
                Me.Fecha2.Focus()
            Case Keys.Up
                Me.TextBox3.Focus()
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

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox2.Focus()
            Case Keys.Down
                Me.Fecha1.Focus()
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

    ''' <summary>
    ''' Down wraps from the rate box back to the bank box, which closes the focus ring.
    ''' </summary>
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Me.TextBox19.Focus()
            Case Keys.Down

                Me.TextBox1.Focus()
        End Select
    End Sub

    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Me.Limpiar()
    End Sub

    ''' <summary>
    ''' Checks only the ordering of each range, not whether fields are filled. A range is tested
    ''' only when both ends have values. The first failure shows a message, focuses the upper bound
    ''' and returns False, so later ranges are not checked.
    ''' </summary>
    Public Function Validaciones() As Boolean


        If Me.TextBox4.Text.Length <> 0 And Me.TextBox5.Text.Length <> 0 Then
            ' Account numbers are compared as text, not as numbers. For example, "10" counts as
            ' lower than "9", so the range 9 to 10 is rejected.
            If Me.TextBox5.Text < Me.TextBox4.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique..")
                Me.TextBox5.Focus()
                Return (False)
            End If
        End If

        If Me.TextBox2.Text.Length <> 0 And Me.TextBox3.Text.Length <> 0 Then
            If Me.TextBox3.Text < Me.TextBox2.Text Then
                Mensaje("El Hasta no puede ser menor al desde. Favor Verifique..")
                Me.TextBox3.Focus()
                Return (False)
            End If
        End If

        ' Dates are compared through FechaDate, and only when both FechaCadena values are
        ' non-empty. Equal dates pass.
        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then

            If Me.Fecha2.FechaDate < Me.Fecha1.FechaDate Then
                Mensaje("La fecha debe ser mayor")
                Me.Fecha2.Focus()
                Return (False)
            End If
        End If

        Return True

    End Function


    ''' <summary>
    ''' Rebuilds condiciones from empty on every call. Each range has four cases: both bounds give
    ''' &gt;= and &lt;=, only the lower bound gives &gt;=, only the upper bound gives &lt;=, and
    ''' neither adds nothing. Typed text has its single quotes doubled before being placed inside
    ''' quotes.
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciones = ""

        If Me.TextBox1.Text.Length <> 0 Then
            ' The bank is filtered by the key held in Tag whenever the box has text. For example,
            ' a Tag of 3 gives " AND C.CODBANCO =  3 ".
            condiciones = condiciones & " AND C.CODBANCO =  " & Me.TextBox1.Tag & " "
        End If

        If Me.TextBox4.Text.Length <> 0 And Me.TextBox5.Text.Length <> 0 Then
            ' For example, accounts 100 to 200 give " AND C.NUMCUENTA >= '100' AND C.NUMCUENTA <=
            ' '200' ", and a typed O'Hara is written as 'O''Hara'.
            condiciones = condiciones & " AND C.NUMCUENTA >= '" & Me.TextBox4.Text.Replace("'", "''") & "' AND C.NUMCUENTA <= '" & Me.TextBox5.Text.Replace("'", "''") & "' "
        End If
        If Me.TextBox4.Text.Length <> 0 And Me.TextBox5.Text.Length = 0 Then
            condiciones = condiciones & " AND C.NUMCUENTA >= '" & Me.TextBox4.Text.Replace("'", "''") & "'"
        End If

        If Me.TextBox4.Text.Length = 0 And Me.TextBox5.Text.Length <> 0 Then
            condiciones = condiciones & " AND C.NUMCUENTA <= '" & Me.TextBox5.Text.Replace("'", "''") & "' "
        End If


        If Me.TextBox2.Text.Length <> 0 And Me.TextBox3.Text.Length <> 0 Then
            ' The collector bounds compare TC.NUMUSUARIOCAUDALES, the number shown in the boxes,
            ' not the keys stored in their Tags.
            condiciones = condiciones & " AND TC.NUMUSUARIOCAUDALES >= '" & Me.TextBox2.Text.Replace("'", "''") & "' AND TC.NUMUSUARIOCAUDALES <= '" & Me.TextBox3.Text.Replace("'", "''") & "' "
        End If
        If Me.TextBox2.Text.Length <> 0 And Me.TextBox3.Text.Length = 0 Then
            condiciones = condiciones & " AND TC.NUMUSUARIOCAUDALES >= '" & Me.TextBox2.Text.Replace("'", "''") & "'"
        End If

        If Me.TextBox2.Text.Length = 0 And Me.TextBox3.Text.Length <> 0 Then
            condiciones = condiciones & " AND TC.NUMUSUARIOCAUDALES <= '" & Me.TextBox3.Text.Replace("'", "''") & "' "
        End If


        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena <> "" Then
            ' The range covers the first day from 00:00:00 through the last day up to 23:59:59.
            ' The FechaCadena text is inserted as returned, with no quote doubling.
            condiciones = condiciones & " AND CR.FECHA >= CAST('" & Me.Fecha1.FechaCadena & _
                                        " 00:00:00 ' AS DATETIME) AND CR.FECHA <= CAST('" & _
                                        Me.Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If

        If Me.Fecha1.FechaCadena <> "" And Me.Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND CR.FECHA >= CAST('" & Me.Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) "
        End If

        If Me.Fecha1.FechaCadena = "" And Me.Fecha2.FechaCadena <> "" Then
            condiciones = condiciones & " AND CR.FECHA <= CAST('" & Me.Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If

        ' "Con Cierre" keeps rows whose CC.NUMCIERRE is above 0, and "Sin Cierre" keeps rows where
        ' it is 0. ISNULL counts a NULL closure number as 0, so those rows fall under "Sin
        ' Cierre".
        If Me.RadioButton1.Checked Then
            condiciones += " AND ISNULL(CC.NUMCIERRE, 0) > 0 "
        End If
        If Me.RadioButton2.Checked Then
            condiciones += " AND ISNULL(CC.NUMCIERRE, 0) = 0 "
        End If

    End Sub


    ''' <summary>
    ''' An empty box returns at once and leaves Tag and Label1 as they were. ArmarCondicion checks
    ''' the text length, so it ignores that Tag. Otherwise the typed number is turned into its key;
    ''' a key of 0 means the bank was not found, which shows a message and returns focus.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If Me.TextBox1.Text.Length = 0 Then
            Exit Sub
        End If

        ' Only input made entirely of whitespace reaches the Else branch, which clears the
        ' description and keeps focus in the box.
        If Me.TextBox1.Text.Trim() <> "" Then
            Me.TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", Me.TextBox1.Text, Principal.EmpCodigo)
            Me.Label1.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Me.TextBox1.Tag, Principal.EmpCodigo)
            If Me.TextBox1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                Me.TextBox1.Focus()
            End If
        Else
            Me.Label1.Text = ""
            Me.TextBox1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The Tag is refreshed on every validation, even for empty text. For a non-empty account, an
    ''' empty description means it is unknown. Otherwise the account's CODBANCO is checked against
    ''' the bank key; for example, an account of bank 2 with a Tag of 3 gives Val 2 ≠ 3, shows the
    ''' mismatch message and returns focus.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Me.TextBox4.Tag = sentFuncion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox4.Text, Principal.EmpCodigo)
        If RTrim(Me.TextBox4.Text) <> "" Then
            Me.Label9.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox4.Text, Principal.EmpCodigo)

            If Me.Label9.Text = "" Then
                Mensaje("Codigo No Existe!!!")
                Exit Sub
            End If

            If RTrim(Me.TextBox1.Text) <> "" Then
                Dim nocla As String
                nocla = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox4.Text, Principal.EmpCodigo)
                If Val(nocla) <> Val(Me.TextBox1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")
                    Me.TextBox4.Focus()
                    Exit Sub
                Else
                End If
            Else
            End If
        Else
            Me.Label9.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Same checks as TextBox4_Validated, applied to the upper account. Here an unknown account
    ''' also returns focus to the box.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Me.TextBox5.Tag = sentFuncion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox5.Text, Principal.EmpCodigo)
        If RTrim(Me.TextBox5.Text) <> "" Then
            Me.Label18.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox5.Text, Principal.EmpCodigo)

            If Me.Label18.Text = "" Then
                Mensaje("Codigo No Existe!!!")

                Me.TextBox5.Focus()
                Exit Sub
            End If

            If RTrim(Me.TextBox1.Text) <> "" Then
                Dim nocla As String
                nocla = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox5.Text, Principal.EmpCodigo)
                If Val(nocla) <> Val(Me.TextBox1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")
                    Me.TextBox5.Focus()

                    Exit Sub
                Else

                End If
            Else

            End If
        Else
            Me.Label18.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Looking up the description and checking the range are left to descripcion_rango, which
    ''' receives the box and its label. Its returned text goes to Mensaje, where "0" shows nothing.
    ''' </summary>
    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(Principal.funcion.descripcion_rango(Me.TextBox2, Me.Label30, "NUMUSUARIOCAUDALES", "USUARIOCAUDALES", "DESUSUARIOCAUDALES", CType(Principal.EmpCodigo, String)))
    End Sub

    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub

    ''' <summary>
    ''' An emptied Hasta Fecha is reset to today, so once the field has been left the date range has
    ''' an upper bound. The exchange rate is not refetched for that date.
    ''' </summary>
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        If Fecha2.FechaCadena = "" Then
            Fecha2.Text = Today.ToShortDateString()
        End If

    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(Principal.funcion.descripcion_rango(Me.TextBox3, Me.Label4, "NUMUSUARIOCAUDALES", "USUARIOCAUDALES", "DESUSUARIOCAUDALES", CType(Principal.EmpCodigo, String)))
    End Sub

    ''' <summary>
    ''' After the helper validates the code, an empty box reloads the default currency. Otherwise
    ''' the decimals and rate are refreshed for the new currency. DecimalMoneda runs first, setting
    ''' TxtMoneda1's decimal count before MonedaCotizacion writes the rate into it.
    ''' </summary>
    Private Sub TextBox19_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.Validated
        Mensaje(Principal.funcion.validacion_codigo_tabla_dependiente(Me.cmdActualiza, Me.TextBox19, Me.Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", CType(Principal.EmpCodigo, String)))
        If Me.TextBox19.Text = "" Then
            Me.MonedaPredeterminada()
        Else

            Me.DecimalMoneda()
            MonedaCotizacion()

        End If

    End Sub

    ''' <summary>
    ''' Validation must pass before ArmarCondicion runs, and the report then reads the freshly built
    ''' condiciones.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Validaciones() Then
            ArmarCondicion()
            InformeDepositosRealizados()
        End If
    End Sub

    ''' <summary>
    ''' Finds DsBalance.xsd beside the application, dropping a trailing bin folder; for example,
    ''' "D:\App\bin" becomes "D:\App" and the schema path "D:\App\DsBalance.xsd". The data comes
    ''' from TalnoTec.Informes using both the raw filter texts and condiciones. The report is kept
    ''' in Principal.reporte and shown maximized in a new VerInformes window.
    ''' </summary>
    Public Sub InformeDepositosRealizados()
        Dim a As String
        Dim ventana As VerInformes
        Dim mFuncio As New Funcion.Sistema
        Dim inf As New TalnoTec.Informes
        Dim ve As New VerInformes
        a = mFuncio.AppPath(False)
        Dim direccion As String
        Try
            direccion = a.Substring((a.Length - 3), 3)
            If direccion = "bin" Then
                ' Cutting Length - 4 characters also removes the separator before "bin", so no
                ' double backslash appears when the file name is added.
                a = a.Substring(0, (a.Length - 4))
            End If
        Finally
        End Try
        a = a & "\DsBalance.xsd"
        ventana = New VerInformes
        Principal.reporte = New infResumenDepositosRealizadosRecaudadores
        ventana.MyCrystalReportViewer1.DisplayGroupTree = ventana.MyCrystalReportViewer1.DisplayGroupTree
        ' The arguments must follow the builder's parameter order. candecimales reflects the last
        ' DecimalMoneda call, and Label30 and Label4 pass the collector descriptions.
        Principal.reporte.SetDataSource(inf.InfResumenDepositosRealizadosRecaudador(a, Principal.EmpCodigo, Principal.UsuCodigo, Principal.EmpDescripcion, Principal.SucCodigo, _
        Principal.SucDescripcion, Me.TextBox1.Text, Me.TextBox2.Text, Me.TextBox3.Text, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, _
        CType(Me.TxtMoneda1.Text, String), Val(Me.TextBox19.Tag), Me.TextBox19.Text, Me.Label12.Text, candecimales, condiciones, Me.Label30.Text, Me.Label4.Text))
        ventana.MyCrystalReportViewer1.ReportSource = Principal.reporte
        ventana.WindowState = FormWindowState.Maximized
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Same flow as InformeDepositosRealizados, using the Planilla report class and builder method.
    ''' The rest of the setup is repeated, so changes to it must be made in both methods.
    ''' </summary>
    Public Sub InformeDepositosRealizadosPlanilla()
        Dim a As String
        Dim ventana As VerInformes
        Dim mFuncio As New Funcion.Sistema
        Dim inf As New TalnoTec.Informes
        Dim ve As New VerInformes
        a = mFuncio.AppPath(False)
        Dim direccion As String
        Try
            direccion = a.Substring((a.Length - 3), 3)
            If direccion = "bin" Then
                a = a.Substring(0, (a.Length - 4))
            End If
        Finally
        End Try
        a = a & "\DsBalance.xsd"
        ventana = New VerInformes
        Principal.reporte = New infResumenDepositosRealizadosRecaudadoresPlanilla
        ventana.MyCrystalReportViewer1.DisplayGroupTree = ventana.MyCrystalReportViewer1.DisplayGroupTree

        Principal.reporte.SetDataSource(inf.InfResumenDepositosRealizadosRecaudadorPlanilla(a, Principal.EmpCodigo, Principal.UsuCodigo, Principal.EmpDescripcion, Principal.SucCodigo, _
        Principal.SucDescripcion, Me.TextBox1.Text, Me.TextBox2.Text, Me.TextBox3.Text, Me.Fecha1.FechaCadena, Me.Fecha2.FechaCadena, _
        CType(Me.TxtMoneda1.Text, String), Val(Me.TextBox19.Tag), Me.TextBox19.Text, Me.Label12.Text, candecimales, condiciones, Me.Label30.Text, Me.Label4.Text))

        ventana.MyCrystalReportViewer1.ReportSource = Principal.reporte
        ventana.WindowState = FormWindowState.Maximized
        ventana.Show()
        ventana.TextBox1.Focus()
    End Sub

    Private Function funFecha() As String

        funFecha = Format(Now(), "dd")
        funFecha += "/" & Format(Now(), "MM")
        funFecha += "/" & Format(Now(), "yyyy")
    End Function


    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Me.Close()
    End Sub

    ''' <summary>
    ''' Loads the company's default currency from the first row of the "Table" result, then
    ''' refreshes the decimals and rate. A missing table or row raises an exception that the empty
    ''' Catch discards. Because Limpiar has already cleared TextBox19, an empty box in Finally means
    ''' no default was found, and the user is asked to enter one.
    ''' </summary>
    Private Sub MonedaPredeterminada()
        Try
            Dim dtPred As New DataTable
            dtPred = Principal.funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", Principal.EmpCodigo).Tables("Table")
            Me.TextBox19.Tag = dtPred.Rows(0)("CODMONEDA")
            Me.TextBox19.Text = dtPred.Rows(0)("NUMMONEDA")
            Me.Label12.Text = dtPred.Rows(0)("DESMONEDA")
            Me.DecimalMoneda()
            MonedaCotizacion()
        Catch
        Finally
            If Me.TextBox19.Text = "" Then
                Mensaje("No existe una moneda predeterminada, por favor ingrese una")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fetches the selling rate COTIZACION1VENTA for the currency in TextBox19.Tag on Hasta Fecha,
    ''' taken from the first row. Any failure empties the box, and Finally then warns when it is
    ''' empty or zero, naming the date used. Only MonedaPredeterminada and TextBox19_Validated call
    ''' this.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim dtMonCot As New DataTable
            dtMonCot = Principal.funcion.Moneda_Cotizacion(Principal.EmpCodigo, Me.TextBox19.Tag, Fecha2.FechaCadena).Tables("Table")
            Me.TxtMoneda1.TextoSQL(dtMonCot.Rows(0)("COTIZACION1VENTA"))
        Catch ex As Exception
            Me.TxtMoneda1.Text = ""
        Finally
            If Me.TxtMoneda1.Text = "" OrElse Me.TxtMoneda1.Text = 0 Then
                Mensaje("No existe una cotización cargada para la fecha " & Fecha2.FechaCadena & " , por favor ingrese una")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets two separate values. The rate box shows CANDECIMALESIMPORTE decimals only when the
    ''' company-wide DecimalPrincipal flag is on, otherwise 0. candecimales for the report follows
    ''' the currency's own DECIMALES column: 0 when it reads "0", otherwise CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        If Principal.funcion.DecimalPrincipal(Principal.EmpCodigo) = False Then
            Me.TxtMoneda1.TxtMonedaDecimales = CType(0, String)
        Else
            Me.TxtMoneda1.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        End If
        If Principal.funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Me.TextBox19.Tag, Principal.EmpCodigo) = "0" Then
            Me.candecimales = 0
        Else
            Me.candecimales = CType(Principal.CANDECIMALESIMPORTE, Integer)
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub GroupBox1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox1.Enter

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub


    ''' <summary>
    ''' Runs the same validation and condition steps as Mostrar, but opens the Planilla variant of
    ''' the report.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Validaciones() Then
            ArmarCondicion()
            InformeDepositosRealizadosPlanilla()
        End If
    End Sub
End Class
