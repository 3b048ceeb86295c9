' Collects a bank, a bank account, a movement date range and a report currency with its exchange
' rate, checks them, and shows the issued-cheques report in a Crystal Reports viewer. On Load the
' direct child controls get fonts, colours and an Esc-to-close handler, the fields are cleared
' (which loads the default currency and its rate), captions are set, and the saved window state
' and gradient colours are read from ElriVo.xml; Closing writes them back. Enter moves focus along
' a fixed chain, '*' opens a lookup, and Up/Down cycle through the fields. Mostrar runs
' Validaciones, then ArmarCondicion fills the shared field condiciones, then
' InformeChequesEmitidos passes that filter and candecimales to TalnoTec.InfChequesEmitidos.
Imports System.Data.SqlClient
Imports CrystalDecisions.Windows.Forms
Imports System.IO
Imports System.Xml
Imports System.Reflection.Assembly
Imports System.ComponentModel
Public Class ChequesEmitidos
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Report-data builder; InformeChequesEmitidos calls its InfChequesEmitidos to get the data
    ''' source for the report.
    ''' </summary>
    Dim TalnoTec As New TalnoTec.Informes
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' SQL filter fragment rebuilt from scratch by ArmarCondicion on every Mostrar; each clause
    ''' begins with " AND ", so it is meant to be appended to an existing WHERE on alias D.
    ''' </summary>
    Protected condiciones As String = ""
    Dim orden As String = ""
    Dim existencia As Long = 0
    Dim costo As Long = 0
    Dim moneda_informe As Long = 0
    ''' <summary>
    ''' Reset to False by Limpiar.
    ''' </summary>
    Dim fecha_ingreso As Boolean
    Dim ann As New Funcion.Sistema
    Dim CargarDatos As Boolean = True
    Private ds As New DataSet

    Private Dsdetalle As New DataSet
    ''' <summary>
    ''' Names of the two gradient colours, set only in ColorChanged and written to ElriVo.xml by the
    ''' Closing handler.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
    Private decimales As Integer
    ''' <summary>
    ''' Decimal places handed to the report: 0 when the chosen currency's DECIMALES column is "0",
    ''' otherwise CANDECIMALESIMPORTE, as set by DecimalMoneda.
    ''' </summary>
    Protected candecimales As Integer

    ''' <summary>
    ''' Repaints with the new colours and keeps their names, which the Closing handler writes back
    ''' to ElriVo.xml.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Replaces the plain background with a diagonal gradient from TopLeftColor at the top left to
    ''' BottomRightColor at the bottom right, filling the whole client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Brush As Brush
        ' A zero-width or zero-height client rectangle, as when the form is minimized, makes the
        ' LinearGradientBrush constructor throw; the Catch then leaves the background unpainted.
        Try
            Brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(Brush, Me.ClientRectangle)
        Catch
            'don't paint anything
        Finally
            ' Brush stays Nothing when the constructor throws, so it is disposed only when it was
            ' created.
            If Brush IsNot Nothing Then Brush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the whole form on every resize so the gradient is stretched across the new size
    ''' instead of being drawn only over the newly exposed strip.
    ''' </summary>
    Private Sub Linea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly; Doc.Load throws if the file is
    ''' missing. Only "add" nodes under configuration/Usuario are used, and keys not present leave
    ''' the designer defaults.
    ''' </summary>
    Public Sub Configuraciones()
        Dim stubAsm As System.Reflection.Assembly
        Dim nombre As String
        Dim load As String
        stubAsm = System.Reflection.Assembly.GetExecutingAssembly
        nombre = stubAsm.Location
        load = nombre
        ' The assembly's file path is replaced by its folder, so ElriVo.xml is looked up beside
        ' the program file.
        load = System.IO.Path.GetDirectoryName(nombre)

        Dim archivo As New FileInfo(load & "\ElriVo.xml")
        Dim Doc As New XmlDocument
        Doc.Load(archivo.FullName)
        Dim MiNodo As XmlNode
        For Each MiNodo In Doc.Item("configuration").Item("Usuario")
            If (MiNodo.Name = "add") Then

                ' An "add" node without a "key" or "value" attribute makes GetNamedItem return
                ' Nothing and the next .Value throws; the loop does not skip such nodes.
                If MiNodo.Attributes.GetNamedItem("key").Value = Me.Name Then
                    ' Only the exact value "1" maximizes; any other value gives a normal window.
                    If MiNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                ' The colour keys are the form name plus a suffix, so a form named X reads X,
                ' XColor1 and XColor2.
                If MiNodo.Attributes.GetNamedItem("key").Value = Me.Name & "Color1" Then
                    TopLeftColor.Color = Color.FromName(MiNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If MiNodo.Attributes.GetNamedItem("key").Value = Me.Name & "Color2" Then
                    BottomRightColor.Color = Color.FromName(MiNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Writes the window state and colours back into ElriVo.xml. Only existing "add" entries are
    ''' updated, so a key that is not in the file is never created.
    ''' </summary>
    Private Sub ChequesEmitidos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim stubAsm As System.Reflection.Assembly
        Dim nombre As String
        Dim load As String
        stubAsm = System.Reflection.Assembly.GetExecutingAssembly
        nombre = stubAsm.Location
        load = nombre
        load = System.IO.Path.GetDirectoryName(nombre)

        Dim archivo As New FileInfo(load & "\ElriVo.xml")
        Dim Doc As New XmlDocument
        Doc.Load(archivo.FullName)
        Dim MiNodo As XmlNode
        For Each MiNodo In Doc.Item("configuration").Item("Usuario")
            If (MiNodo.Name = "add") Then

                If MiNodo.Attributes.GetNamedItem("key").Value = Me.Name Then
                    ' A minimized window is stored as "0", the same as a normal one.
                    If Me.WindowState = FormWindowState.Maximized Then
                        MiNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        MiNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If MiNodo.Attributes.GetNamedItem("key").Value = Me.Name & "Color1" Then
                    MiNodo.Attributes.GetNamedItem("value").Value = Color1
                End If
                If MiNodo.Attributes.GetNamedItem("key").Value = Me.Name & "Color2" Then
                    MiNodo.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next

        ' The file is saved even when no entry matched, rewriting it unchanged.
        Doc.Save(archivo.FullName)
    End Sub
    ''' <summary>
    ''' Attached by AsignarEventos to the KeyPress of each direct child control; character 27 is
    ''' Esc.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short = Asc(e.KeyChar)

        If tecla = 27 Then
            Me.Close()
        End If
    End Sub
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)

        Dim funcion As New Funcion.Funcion
        ' Each font size is the size configured in Principal plus a quarter point.
        Dim t1 As Single = CDbl(Principal.TAMANO1) + 0.25
        Dim t2 As Single = CDbl(Principal.TAMANO2) + 0.25
        Dim t3 As Single = CDbl(Principal.TAMANO3) + 0.25
        Dim t4 As Single = CDbl(Principal.TAMANO4) + 0.25
        Dim Ctl As System.Windows.Forms.Control
        ' Only the direct children of the passed control are visited; controls nested in a
        ' GroupBox or panel get neither the Esc handler nor the styling.
        For Each Ctl In elControl.Controls
            AddHandler Ctl.KeyPress, AddressOf Salir
            ' Controls are matched by the exact runtime type name, so a subclass with another name
            ' keeps its designer font and colour.
            If Ctl.GetType.Name = "TextBox" Or _
            Ctl.GetType.Name = "RadioButton" Or Ctl.GetType.Name = "TxtConta" Or Ctl.GetType.Name = "ComboBox" Then
                Ctl.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, 0)
                ' Each channel of Principal.CONCOLOR1 goes through CByte, which throws an
                ' OverflowException for a channel outside 0 to 255.
                Ctl.ForeColor = Color.FromArgb(CByte(funcion.ColorRed(Principal.CONCOLOR1)), CByte(funcion.ColorGreen(Principal.CONCOLOR1)), CByte(funcion.ColorBlue(Principal.CONCOLOR1)))
            End If
            If Ctl.GetType.Name = "Label" Or Ctl.GetType.Name = "GroupBox" Then
                Ctl.Font = New Font("Microsoft Sans Serif", t2, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctl.ForeColor = Color.FromArgb(CByte(funcion.ColorRed(Principal.CONCOLOR2)), CByte(funcion.ColorGreen(Principal.CONCOLOR2)), CByte(funcion.ColorBlue(Principal.CONCOLOR2)))
            End If
            If Ctl.GetType.Name = "CheckBox" Then
                Ctl.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctl.ForeColor = Color.FromArgb(CByte(funcion.ColorRed(Principal.CONCOLOR4)), CByte(funcion.ColorGreen(Principal.CONCOLOR4)), CByte(funcion.ColorBlue(Principal.CONCOLOR4)))
            End If
            If Ctl.GetType.Name = "Button" Then
                Ctl.Font = New Font("Microsoft Sans Serif", t3, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctl.ForeColor = Color.FromArgb(CByte(funcion.ColorRed(Principal.CONCOLOR3)), CByte(funcion.ColorGreen(Principal.CONCOLOR3)), CByte(funcion.ColorBlue(Principal.CONCOLOR3)))
            End If
        Next
    End Sub
    ''' <summary>
    ''' The text "0" means there is nothing to say, so a status string such as the result of
    ''' validacion_codigo_tabla_dependiente can be passed straight through without showing a popup.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If Not mensaje_desplegar = "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
    Public Overridable Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        Fecha1.ResetText()
        Fecha2.ResetText()
        Label18.Text = ""
        Label30.Text = ""
        ' Fecha2 defaults to today while Fecha1 stays empty, so an untouched form filters only by
        ' an upper date bound.
        Fecha2.Text = Today.ToShortDateString
        ' Shared lookup result read after Buscar_Tabla; clearing it keeps a previous selection
        ' from carrying over.
        Campo_clave_tablas = 0
        fecha_ingreso = False
        ' Runs after Fecha2 is set, so the default currency's rate is looked up for today's date.
        MonedaPredeterminada()
        TextBox1.Focus()
    End Sub
    Public Overridable Sub texto()
        Label1.Text = "Banco*"
        Label13.Text = "Nro. de Cuenta*"
        Label5.Text = "Desde Fecha  Mov"
        Label2.Text = "Hasta Fecha  Mov"
        Label38.Text = "Moneda*"
        Label39.Text = "Cotización"
        cmdActualiza.Text = "&Mostrar"
        cmdLimpiar.Text = "&Limpiar"
    End Sub

    ''' <summary>
    ''' Configuraciones runs last so the saved window state and colours override the designer
    ''' defaults and the styling applied by AsignarEventos.
    ''' </summary>
    Private Sub ChequesEmitidos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Enter moves to the account; '*' opens the bank lookup. Tag keeps the CODBANCO key, Text the
    ''' visible NUMBANCO and Label18 the bank description.
    ''' </summary>
    Protected Overridable Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then
            TextBox2.Focus()
        End If
        If tecla = 42 Then
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            ' A key of 0 means the lookup closed with nothing chosen, so all three bank fields are
            ' cleared.
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label18.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            ' Setting tecla to 0 marks the '*' as handled so it is not typed into the box; Enter
            ' is not swallowed.
            tecla = 0
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Lookup through the BuscarProducto dialog; the shared CodigoBus, NumCodigoBus, DescripcionBus
    ''' and NombretablaBus values must be set before ShowDialog because the dialog reads them.
    ''' </summary>
    Public Sub Buscar_Banco()
        Dim f As New BuscarProducto
        f.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        f.ShowDialog()
        If f.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim f2 As New Parametros
            f2 = f.ResultadoBusqueda
            TextBox1.Tag = f2.CodBuscar
            ' A Tag of 0 after an OK result leaves the visible text and description untouched.
            If Not TextBox1.Tag = 0 Then
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
            End If
        End If
        f.Dispose()
    End Sub
    Protected Overridable Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        Dim str As Object
        ' Whitelist of accepted characters, including backspace (8), Enter (13), space and '*';
        ' any other key is swallowed.
        str = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                Fecha1.Focus()
            End If
        End If
        If tecla = 42 Then
            ' The lookup is limited to accounts of the bank in TextBox1.Tag; Val turns an empty
            ' Tag into 0.
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' Account keys are text (NUMCUENTA), so the result comes from Campo_numero_tablas,
            ' where "0" means nothing was chosen, and Tag holds the account number itself.
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label30.Text = ""
            Else
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Public Sub Buscar_Cuenta()
        Dim f As New BuscarProducto
        f.Text = "CUENTABANCARIA"
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        ' Limits the dialog to accounts of the chosen bank; the Tag is concatenated as it stands.
        f.sentencia_where = " CODBANCO = " & TextBox1.Tag & " and CODEMPRESA = "
        f.ShowDialog()
        If f.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim f2 As New Parametros
            f2 = f.ResultadoBusqueda
            TextBox2.Tag = f2.CodBuscar
            ' Unlike the bank lookup, the account key is a string, so "no selection" is an empty
            ' Tag rather than 0.
            If Not TextBox2.Tag = "" Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Tag, EmpCodigo)
            End If
        End If
        f.Dispose()
    End Sub
    Private Sub TextBox19_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox19.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)


        If tecla = 13 Then
            TxtMoneda1.Focus()
        End If
        ' '*' opens the currency lookup; the key goes to Tag and the NUMMONEDA code and
        ' description to the text box and Label12.
        If tecla = 42 Then
            Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox19.Tag = 0
                TextBox19.Text = ""

                Label12.Text = ""
            Else
                TextBox19.Tag = Campo_clave_tablas
                TextBox19.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
                Label12.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)

        ' Accepted characters come from the shared StringCadena; anything else is swallowed, and
        ' Enter moves to the Mostrar button.
        If InStr(StringCadena, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                cmdActualiza.Focus()
            End If
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub Fecha1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)

        If tecla = 13 Then
            Fecha2.Focus()
        End If
        ' '*' shows the date control's own message through the popup; the key itself is not
        ' swallowed.
        If tecla = 42 Then
            Mensaje(Fecha1.Mensaje)
        End If

    End Sub
    Private Sub Fecha2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Fecha2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)

        If tecla = 13 Then
            TextBox19.Focus()
        End If
        If tecla = 42 Then
            Mensaje(Fecha2.Mensaje)
        End If

    End Sub

    ''' <summary>
    ''' Up and Down cycle TextBox1, TextBox2, Fecha1, Fecha2, TextBox19, TxtMoneda1 and wrap back to
    ''' TextBox1, matching the Enter chain of the KeyPress handlers.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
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
    Private Sub TextBox19_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox19.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha2.Focus()
            Case Keys.Down
                TxtMoneda1.Focus()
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
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox19.Focus()
            Case Keys.Down
                TextBox1.Focus()
        End Select
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    Overridable Function Validaciones() As Boolean
        ' Only the account is required here; the bank is checked when TextBox1 is left.
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una Cuenta")
            TextBox2.Focus()
            Return False
        Else
            ' The order check needs both dates; equal dates pass, and a Fecha2 one day before
            ' Fecha1 is refused with focus put on Fecha2.
            If Not Fecha1.FechaCadena = "" And Not Fecha2.FechaCadena = "" Then
                If Fecha2.FechaDate < Fecha1.FechaDate Then
                    Mensaje("La fecha debe ser mayor")
                    Fecha2.Focus()
                    Return False
                End If
            End If

            Return True
        End If
    End Function
    Protected Overridable Sub ArmarCondicion()
        condiciones = ""
        If Not TextBox1.Text.Length = 0 Then
            ' The bank clause uses the key kept in Tag, not the visible number, and is added only
            ' when the text box is not empty.
            condiciones = condiciones & " AND D.CODBANCO =  " & TextBox1.Tag & " "
        End If
        If Not TextBox2.Text.Length = 0 Then
            ' Single quotes are doubled so an account number such as O'1 becomes 'O''1' inside the
            ' SQL literal.
            condiciones = condiciones & " AND D.NUMCUENTA = '" & TextBox2.Text.Replace("'", "''") & "'"
        End If
        ' The three date branches exclude one another: both dates give an inclusive range from
        ' 00:00:00 of Fecha1 to 23:59:59 of Fecha2, one date gives a single bound, and no dates
        ' add nothing.
        If Not Fecha1.FechaCadena = "" And Not Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND D.FECHA >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) AND D.FECHA <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If
        If Not Fecha1.FechaCadena = "" And Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND D.FECHA >= CAST('" & Fecha1.FechaCadena & " 00:00:00 ' AS DATETIME) "
        End If
        If Fecha1.FechaCadena = "" And Not Fecha2.FechaCadena = "" Then
            condiciones = condiciones & " AND D.FECHA <= CAST('" & Fecha2.FechaCadena & " 23:59:59 ' AS DATETIME) "
        End If
    End Sub

    Protected Overridable Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If Not RTrim(TextBox1.Text.Trim) = "" Then
            ' Validar_Tabla maps the typed NUMBANCO to its CODBANCO key, with 0 when no bank
            ' matches.
            TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
            Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
            If TextBox1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                ' Focus is moved back in Validated, which runs after leaving, so the move away is
                ' not cancelled.
                TextBox1.Focus()
            End If
        Else
            Label18.Text = ""
            Mensaje("Ingrese un Banco")
            TextBox1.Focus()
        End If
    End Sub
    Protected Overridable Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' Tag is refreshed before the empty check, so an empty box still gets whatever
        ' Validar_Tabla returns for an empty number.
        TextBox2.Tag = sentFuncion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
        If Not RTrim(TextBox2.Text) = "" Then
            Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
            ' An empty description is taken to mean the account does not exist.
            If Label30.Text = "" Then
                Mensaje("Codigo No Existe!!!")
                TextBox2.Focus()
            End If
            If Not RTrim(TextBox1.Text) = "" Then
                Dim codigo As String
                codigo = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
                ' The account's own CODBANCO is compared with the bank key through Val, so a text
                ' "5" equals a numeric 5; the check is skipped when no bank is entered.
                If Not Val(codigo) = Val(TextBox1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")
                    TextBox2.Focus()
                Else

                End If
            End If
        Else
            Label30.Text = ""
        End If
    End Sub
    Private Sub TextBox19_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.Validated
        ' The returned status text goes straight to Mensaje, which ignores "0".
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdActualiza, TextBox19, Label12, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
        If TextBox19.Text = "" Then
            MonedaPredeterminada()
        Else
            ' Decimals are set before the rate is loaded so TxtMoneda1 formats the new rate with
            ' the new decimal count.
            DecimalMoneda()
            MonedaCotizacion()
        End If
    End Sub
    Private Sub Fecha1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha1.Validated
        Mensaje(Fecha1.Mensaje)
    End Sub
    Private Sub Fecha2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fecha2.Validated
        Mensaje(Fecha2.Mensaje)
        ' An empty end date is put back to today, so the upper date bound is only missing until
        ' Fecha2 is left.
        If Fecha2.FechaCadena = "" Then
            Fecha2.Text = Today.ToShortDateString
        End If
    End Sub
    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        ' ArmarCondicion must run before InformeChequesEmitidos, which reads the condiciones field
        ' it fills.
        If Validaciones() Then
            ArmarCondicion()
            InformeChequesEmitidos()
        End If
    End Sub

    ''' <summary>
    ''' Shows the cheques of the filter built by ArmarCondicion, by debit type, those still to be
    ''' debited apart from those debited, in the currency of TextBox19 at the rate of TxtMoneda1.
    ''' </summary>
    Public Overridable Sub InformeChequesEmitidos()
        Dim path As String
        Dim frm As VerInformes
        Dim objSistema As New Funcion.Sistema
        path = objSistema.AppPath(False)
        ' DsBalance.xsd sits beside the program, or one folder up when it runs from a "bin" folder.
        If path.EndsWith("bin") Then path = path.Substring(0, path.Length - 4)
        ' Length - 4 drops the four characters "\bin", so a folder ending in \App\bin becomes \App
        ' before the schema file name is added.
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfChequesEmitidos
        ' Both the raw field texts and the built condiciones are passed; the currency key goes
        ' through Val and CLng, so an empty Tag sends 0, and the rate is passed as the typed text.
        reporte.SetDataSource(TalnoTec.InfChequesEmitidos(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox1.Text, TextBox2.Text, Fecha1.FechaCadena, Fecha2.FechaCadena, CLng(Val(TextBox19.Tag)), TxtMoneda1.Text, condiciones, candecimales, Label12.Text, Label30.Text))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        ' Show is non-modal, so each Mostrar opens a further viewer while this form stays usable.
        frm.Show()
        frm.TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Builds two-digit day, two-digit month and four-digit year joined by literal slashes, so the
    ''' separator does not follow the culture's date separator.
    ''' </summary>
    Private Function funFecha() As String
        Dim dia As String
        dia = Format(Now, "dd")
        dia = dia & "/" & Format(Now, "MM")
        dia = dia & "/" & Format(Now, "yyyy")
        funFecha = dia

    End Function
    Private Sub cmdCerrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    Private Sub MonedaPredeterminada()
        Try
            Dim dt As New DataTable
            ' Only the first row of the default-currency result is used; an empty table makes
            ' Rows(0) throw, which skips the decimal and rate loading.
            dt = funcion.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", EmpCodigo).Tables("Table")
            TextBox19.Tag = dt.Rows(0).Item("CODMONEDA")
            TextBox19.Text = dt.Rows(0).Item("NUMMONEDA")
            Label12.Text = dt.Rows(0).Item("DESMONEDA")
            DecimalMoneda()
            MonedaCotizacion()
        Catch

        Finally
            ' Runs whether or not the load failed, so a missing default currency is reported
            ' instead of the swallowed exception.
            If TextBox19.Text = "" Then Mensaje("No existe una moneda predeterminada, por favor ingrese una")
        End Try
    End Sub
    Private Sub MonedaCotizacion()
        Try
            Dim dt As New DataTable
            ' The rate is the one for the end date in Fecha2, read only when the currency is
            ' validated or the default is reloaded.
            dt = funcion.Moneda_Cotizacion(EmpCodigo, TextBox19.Tag, Fecha2.FechaCadena).Tables("Table")
            TxtMoneda1.TextoSQL(dt.Rows(0).Item("COTIZACION1VENTA"))
        Catch ex As Exception
            TxtMoneda1.Text = ""
        Finally
            ' A missing row clears the rate, and an empty or zero rate asks the user
            ' to enter one.
            If TxtMoneda1.Text = "" OrElse CDbl(TxtMoneda1.Text) = 0 Then Mensaje("No existe una cotización cargada para la fecha " & Fecha2.FechaCadena & " , por favor ingrese una")
        End Try
    End Sub
    Private Sub DecimalMoneda()
        ' The rate box's decimals follow the company-wide setting from DecimalPrincipal,
        ' independent of the currency.
        If Not funcion.DecimalPrincipal(EmpCodigo) Then
            TxtMoneda1.TxtMonedaDecimales = 0
        Else
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
        End If

        ' The report's decimals follow the currency's DECIMALES column: "0" gives 0, and any other
        ' value, including an empty result, gives CANDECIMALESIMPORTE.
        If funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", TextBox19.Tag, EmpCodigo) = "0" Then
            candecimales = 0
        Else
            candecimales = CANDECIMALESIMPORTE
        End If
    End Sub


End Class
