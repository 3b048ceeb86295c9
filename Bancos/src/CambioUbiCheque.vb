' Records a new location for an existing, non-annulled bank cheque, which the user finds by bank,
' then account, then cheque number. Load styles the controls, clears the fields, sets the captions
' and then restores the window state and gradient colours from ElriVo.xml; _Closing writes those
' settings back. Each key text box keeps the database key in Tag and the visible number in Text,
' and 0 in Tag means nothing is selected. Validating the cheque fills its details through
' datosCheque, and cmdAnular_Click asks for confirmation and sends the Tags and texts to
' ModificarUbicacion.
Imports BD
Imports Reportes
Imports SentDebitos
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Reflection
Imports System.IO

Public Class CambioUbiCheque

    ''' <summary>
    ''' Only builds the designer controls. Styling, captions and saved settings are applied later in
    ''' _Load, so they are not in place until the form is loaded.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' sentDebito supplies the cheque dataset in datosCheque, and sentFuncion serves the location
    ''' lookups in the TextBox23 handlers.
    ''' </summary>
    Dim sentDebito As New SentDebitos.SentDebitos
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Holds the dataset from the most recent cheque lookup and is replaced on each call to
    ''' datosCheque.
    ''' </summary>
    Dim DsMover As New DataSet

    Private Color1 As String, Color2 As String
    ''' <summary>
    ''' The colour names are kept so _Closing can write them back to ElriVo.xml. Color1 and Color2
    ''' are set only in this handler.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged
        Me.Refresh()
        Me.Color1 = TopLeftColor.Color.Name.ToString()
        Me.Color2 = BottomRightColor.Color.Name.ToString()
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' in place of the normal background.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' LinearGradientBrush cannot be built from an empty rectangle, such as when the form is
        ' minimized, so painting stops here in that case.
        If Me.ClientRectangle.Width = 0 OrElse Me.ClientRectangle.Height = 0 Then Return
        Using b As System.Drawing.Brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            Try
                e.Graphics.FillRectangle(b, Me.ClientRectangle)
            Catch
            End Try
        End Using
        ' Do not call the base class
    End Sub

    ''' <summary>
    ''' The gradient is sized to ClientRectangle, so the whole form is repainted after a resize to
    ''' stretch it over the new area.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads per-form settings from ElriVo.xml in the assembly's folder. Only "add" nodes under
    ''' configuration/Usuario are read. The key equal to the form name holds the window state ("1"
    ''' means maximized), and the form name plus "Color1" or "Color2" holds a colour name for
    ''' Color.FromName. Example: key "CambioUbiCheque" with value "1" opens the form maximized.
    ''' </summary>
    Private Sub Configuraciones()

        Dim NombredeEsteEnsamblado As System.Reflection.Assembly
        NombredeEsteEnsamblado = System.Reflection.Assembly.GetExecutingAssembly
        Dim sAux, DirectorioActual As String
        sAux = NombredeEsteEnsamblado.Location
        DirectorioActual = sAux
        DirectorioActual = System.IO.Path.GetDirectoryName(sAux)
        Dim fic As FileInfo = New FileInfo(DirectorioActual + "\ElriVo.xml")

        Dim doc As New XmlDocument

        ' ElriVo.xml must exist next to the assembly and be well formed, because XmlDocument.Load
        ' throws otherwise.
        doc.Load(fic.FullName)
        Dim ieDatos As XmlNode
        ' Every "add" node under Usuario needs both a key and a value attribute, because .Value is
        ' read directly from GetNamedItem.
        For Each ieDatos In doc("configuration")("Usuario")
            If ieDatos.Name = "add" Then
                If ieDatos.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If ieDatos.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If ieDatos.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    Me.TopLeftColor.Color = Color.FromName(ieDatos.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If ieDatos.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    Me.BottomRightColor.Color = Color.FromName(ieDatos.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reopens ElriVo.xml and overwrites the value of each matching key with "1" or "0" for the
    ''' window state and with the stored colour names, then saves the file. Only keys already in the
    ''' file are updated and no new nodes are added, so a form without entries saves nothing.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim NombredeEsteEnsamblado As System.Reflection.Assembly
        NombredeEsteEnsamblado = System.Reflection.Assembly.GetExecutingAssembly
        Dim sAux, DirectorioActual As String
        sAux = NombredeEsteEnsamblado.Location
        DirectorioActual = sAux
        DirectorioActual = System.IO.Path.GetDirectoryName(sAux)
        Dim fic As FileInfo = New FileInfo(DirectorioActual + "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(fic.FullName)
        Dim ieDatos As XmlNode
        For Each ieDatos In doc("configuration")("Usuario")
            If ieDatos.Name = "add" Then
                If ieDatos.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                    If Me.WindowState() = FormWindowState.Maximized Then
                        ieDatos.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        ieDatos.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If

                If ieDatos.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ieDatos.Attributes.GetNamedItem("value").Value = Me.Color1
                End If

                If ieDatos.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    ieDatos.Attributes.GetNamedItem("value").Value = Me.Color2
                End If
            End If
        Next

        doc.Save(fic.FullName)
    End Sub
    ''' <summary>
    ''' Attached to the form's KeyPress in texto. Character code 27 (Escape) closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Walks only the direct children of elControl, not nested containers, and sets font and fore
    ''' colour by the exact runtime type name. A control whose class has another name, even a
    ''' subclass, is left unchanged.
    ''' </summary>
    Public Sub AsignarEventos(ByVal elControl As Control)
        Dim Funcions As New Funcion.Funcion
        Dim Tam1 As Single, Tam2 As Single, Tam3 As Single, Tam4 As Single
        ' Each global size gets 0.25 points added; for example, TAMANO1 = "8" gives a Tam1 of
        ' 8.25.
        Tam1 = CSng(CDbl(TAMANO1) + 0.25) : Tam2 = CSng(CDbl(TAMANO2) + 0.25) : Tam3 = CSng(CDbl(TAMANO3) + 0.25) : Tam4 = CSng(CDbl(TAMANO4) + 0.25)
        Dim oControl As Control
        For Each oControl In elControl.Controls
            If oControl.GetType.Name = "TextBox" Or oControl.GetType.Name = "Fecha" Or oControl.GetType.Name = "TxtConta" Or oControl.GetType.Name = "TxtMoneda" Or oControl.GetType.Name = "ComboBox" Or oControl.GetType.Name = "FlatComboBox" Then
                oControl.Font = New Font("Microsoft Sans Serif", Tam1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                oControl.ForeColor = Color.FromArgb(Funcions.ColorRed(CONCOLOR1), Funcions.ColorGreen(CONCOLOR1), Funcions.ColorBlue(CONCOLOR1))
            End If
            If oControl.GetType.Name = "Label" Or oControl.GetType.Name = "GroupBox" Or oControl.GetType.Name = "RadioButton" Or oControl.GetType.Name = "Panel" Or oControl.GetType.Name = "DataGrid" Then
                oControl.Font = New Font("Microsoft Sans Serif", Tam2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                oControl.ForeColor = Color.FromArgb(Funcions.ColorRed(CONCOLOR2), Funcions.ColorGreen(CONCOLOR2), Funcions.ColorBlue(CONCOLOR2))
            End If
            If oControl.GetType.Name = "CheckBox" Or oControl.GetType.Name = "FlatCheckBox" Then
                oControl.Font = New Font("Microsoft Sans Serif", Tam1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                oControl.ForeColor = Color.FromArgb(Funcions.ColorRed(CONCOLOR4), Funcions.ColorGreen(CONCOLOR4), Funcions.ColorBlue(CONCOLOR4))
            End If
            If oControl.GetType.Name = "Button" Then
                oControl.Font = New Font("Microsoft Sans Serif", Tam3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                oControl.ForeColor = Color.FromArgb(Funcions.ColorRed(CONCOLOR3), Funcions.ColorGreen(CONCOLOR3), Funcions.ColorBlue(CONCOLOR3))
            End If
            ' A Fecha control has already received a font in the first block. The separator is the
            ' third character of FORMATOFECHA, so "dd/MM/yyyy" gives "/", and a format shorter
            ' than three characters makes Substring throw.
            If oControl.GetType.Name = "Fecha" Then
                CType(oControl, Fecha.Fecha).Separador = FORMATOFECHA.Substring(2, 1)
                oControl.Refresh()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Also resets Campo_clave_tablas to "0", so a later lookup check does not pick up a key left
    ''' over from the previous search. Focus returns to the bank box.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = "" : TextBox1.Tag = 0
        TextBox2.Text = "" : TextBox2.Tag = 0
        TextBox3.Text = "" : TextBox3.Tag = 0
        TextBox4.Text = ""
        TextBox23.Text = ""
        TextBox4.Tag = 0
        Label2.Text = ""
        Label4.Text = ""
        Label9.Text = ""
        Label30.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        Fecha1.ResetText()
        Campo_clave_tablas = CStr(0)
        TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Overridable so a derived form can change the captions. Vencimiento and importe become
    ''' read-only because datosCheque fills them. The currency and the two cotizaciones are hidden
    ''' but are still filled and sent to ModificarUbicacion.
    ''' </summary>
    Public Overridable Sub texto()
        Label1.Text = "Banco*"
        Label3.Text = "Cuenta*"
        Label5.Text = "Nº Cheque*"
        Label6.Text = "Vencimiento"
        Label8.Text = "Importe"
        Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        TxtMoneda1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        TextBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        TextBox3.ForeColor = Color.IndianRed
        Fecha1.ReadOnly = True
        TxtMoneda1.ReadOnly = True
        TextBox4.Visible = False
        TxtMoneda2.Visible = False
        TxtMoneda3.Visible = False
        cmdAnular.Text = "&Grabar Nueva Ubicacion"

        Me.Tool1.SetToolTip(Me.cmdAnular, "Modifica la Ubicacion del Cheque")
        AddHandler Me.KeyPress, AddressOf Salir
    End Sub
    ''' <summary>
    ''' The order matters. AsignarEventos sets the base fonts first, and texto then replaces them
    ''' with 12-point bold on Label5, Label8, TxtMoneda1 and TextBox3; reversing the two would lose
    ''' the bold. Configuraciones runs last and applies the saved window state and colours.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' Validaciones only checks that the three key boxes hold text. Existence was checked earlier
    ''' by their Validated handlers.
    ''' </summary>
    Protected Overridable Sub cmdAnular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnular.Click
        If Validaciones() Then
            Dim F As New frmMensaje
            F.lblMensaje.Text = "Esta seguro de que desea modificar la ubicacion del cheque Nº " & TextBox3.Text & " ?"
            F.ShowDialog()
            If F.DialogResult = DialogResult.Yes Then
                ' The cheque key comes from TextBox3.Tag and the new location key from
                ' TextBox23.Tag. The other arguments are the displayed values that datosCheque
                ' loaded, plus the session user and company. On success the form is cleared for
                ' the next cheque.
                If New SentTransferencia.SentTransferencia().ModificarUbicacion(CLng(TextBox3.Tag), TextBox3.Text, Label2.Text.Trim, TextBox2.Text, Label9.Text.Trim, TxtMoneda1.TxtMonedaBase, Fecha1.FechaCadena, TextBox4.Text.Trim, TxtMoneda2.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, UsuCodigo, EmpCodigo, CStr(TextBox23.Tag)) Then
                    Mensaje("Ubicacion del Cheque Modificado")
                    Limpiar()
                Else
                    Mensaje("La Ubicacion del Cheque no fue Modificado")
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Characters not found in StringCadena are dropped by setting KeyAscii to 0 and Handled. Enter
    ''' and "*" (code 42) must themselves be in StringCadena to reach their branches. Enter moves to
    ''' the account box, and "*" opens the bank lookup.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim i As Integer = InStr(StringCadena, Chr(KeyAscii))
        If i = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
                ' Campo_clave_tablas is held as a string and compared with 0 numerically. A
                ' non-zero value means a row was chosen, so its key, number and description are
                ' copied into the form.
                If Not Campo_clave_tablas = 0 Then
                    TextBox1.Tag = Campo_clave_tablas
                    TextBox1.Text = Campo_numero_tablas
                    Label2.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Same filtering as the bank box. The lookup is limited to the selected bank through
    ''' Val(TextBox1.Tag), so with no bank chosen it searches CODBANCO = 0.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim i As Integer = InStr(StringCadena, Chr(KeyAscii))
        If i = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "NUMCUENTA", "NUMCUENTA", "Buscar Cuenta", " CODBANCO = " & Val(TextBox1.Tag) & "  AND  CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
                If Not Campo_clave_tablas = "0" Then
                    TextBox2.Tag = Campo_clave_tablas
                    TextBox2.Text = Campo_numero_tablas
                    Label4.Text = Campo_descripcion_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' The cheque lookup is filtered by bank, by account (single quotes doubled for the SQL
    ''' literal) and by ANULADO not set. The issue and due dates show as dd/mm/yyyy (style 103), and
    ''' NUMBOLETA is shown as the number. The details are loaded afterwards by TextBox3_Validated.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim i As Integer = InStr(StringCadena, Chr(KeyAscii))
        If i = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdAnular.Focus()
            End If
            If KeyAscii = 42 Then
                Buscar_Tabla("DEBITOS", "NOMBREBENE", "CODDEBITO", "CONVERT(VARCHAR(18),NUMBOLETA)", "Buscar Débito", "CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA = '" & TextBox2.Text.Trim.Replace("'", "''") & "'  AND ISNULL(ANULADO, 0) = 0 AND CODEMPRESA = ", "", "", "CONVERT(VARCHAR(10), FECHA, 103)", "Fecha", "CONVERT(VARCHAR(10),FECHAVENCIMIENTO,103)", "Vencimiento", "", "", "", "", "")
                If Not Campo_clave_tablas = 0 Then
                    TextBox3.Tag = Campo_clave_tablas
                    TextBox3.Text = Campo_numero_tablas
                End If
                KeyAscii = 0
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Up and Down move around the three key boxes in a loop: bank, account, cheque and back to
    ''' bank.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox2.Focus()
                e.Handled = True
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox3.Focus()
                e.Handled = True

        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
                e.Handled = True
            Case Keys.Down
                TextBox1.Focus()
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' The message from the dependent-code check is shown. If no bank key remains, the whole form
    ''' is cleared, because the account and cheque depend on the bank.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        Mensaje(Principal.funcion.validacion_codigo_tabla_dependiente(cmdAnular, TextBox1, Label2, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))
        If Val(TextBox1.Tag) = 0 Then
            Limpiar()
        End If
    End Sub
    ''' <summary>
    ''' An empty account skips the check. An account that does not exist for the selected bank
    ''' clears the account and every field that depends on it, then returns focus to the account
    ''' box.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If TextBox2.Text.Trim <> "" Then
            Dim DESBANCO As String = Principal.funcion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", " CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA", TextBox2.Text, EmpCodigo)
            If DESBANCO.Length = 0 Then
                Mensaje("Codigo no existe")
                TextBox2.Text = "" : TextBox2.Tag = 0
                TextBox3.Text = "" : TextBox3.Tag = 0
                TextBox4.Text = "" : TextBox4.Tag = 0
                Label4.Text = ""
                Label9.Text = ""
                TxtMoneda1.Text = ""
                TxtMoneda2.Text = ""
                TxtMoneda3.Text = ""
                Fecha1.ResetText()
                TextBox2.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks the cheque number against the selected bank and account, and only among cheques that
    ''' are not annulled. A valid key loads the cheque's details; otherwise the details and the
    ''' current location are cleared.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(Principal.funcion.validacion_codigo_tabla_dependiente(cmdAnular, TextBox3, Label9, "CODDEBITO", "DEBITOS", "NOMBREBENE", "CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA = '" & TextBox2.Text.Trim.Replace("'", "''") & "' AND ISNULL(ANULADO, 0) = 0 AND NUMBOLETA", EmpCodigo))
        If Not Val(TextBox3.Tag) = 0 Then
            datosCheque(CLng(Val(TextBox3.Tag)))
        Else
            TextBox4.Text = "" : TextBox4.Tag = 0
            TextBox23.Text = "" : TextBox23.Tag = 0
            Label30.Text = ""
            Label9.Text = ""
            TxtMoneda1.Text = ""
            TxtMoneda2.Text = ""
            TxtMoneda3.Text = ""
            Fecha1.ResetText()
        End If
    End Sub
    ''' <summary>
    ''' Bindings are used only to copy the first row of "Table" into the controls and are removed at
    ''' the end. As a result, later edits are not written back into DsMover and the next cheque
    ''' starts with no bindings.
    ''' </summary>
    Private Sub datosCheque(ByVal debito As Long)
        ' Adding a second binding to a property that is already bound raises an exception, so the
        ' previous cheque's bindings must be removed first.
        LimpiarDataBindings()
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentDebito.DsRecorrerDescripcion(CStr(Val(TextBox3.Tag)), EmpCodigo)
        Fecha1.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAVENCIMIENTO"))
        Label9.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBREBENE"))
        TextBox4.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        TextBox23.DataBindings.Add(New Binding("tag", DsMover, "Table.CODUBICACION"))
        TextBox23.DataBindings.Add(New Binding("text", DsMover, "Table.NUMUBICACION"))
        Label30.DataBindings.Add(New Binding("text", DsMover, "Table.DESUBICACION"))
        ' This needs TextBox4.Tag, so it comes after the currency binding. It must also come
        ' before the amount bindings so that they format with the right precision. DECIMALES = 1
        ' uses CANDECIMALESIMPORTE, and any other value uses 0 decimals.
        Dim Decimales As Long = CLng(Principal.funcion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", CStr(TextBox4.Tag), EmpCodigo))
        If Decimales = 1 Then
            TxtMoneda1.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda2.TxtMonedaDecimales = CANDECIMALESIMPORTE
            TxtMoneda3.TxtMonedaDecimales = CANDECIMALESIMPORTE
        Else
            TxtMoneda1.TxtMonedaDecimales = CStr(0)
            TxtMoneda2.TxtMonedaDecimales = CStr(0)
            TxtMoneda3.TxtMonedaDecimales = CStr(0)
        End If

        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)

        LimpiarDataBindings()
    End Sub
    Private Sub LimpiarDataBindings()
        Fecha1.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox23.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label9.DataBindings.Clear()
        Label30.DataBindings.Clear()

    End Sub
    ''' <summary>
    ''' Checks the fields in screen order, focuses the first empty one and returns False. Only the
    ''' text is checked, not the Tag key.
    ''' </summary>
    Public Function Validaciones() As Boolean
        If TextBox1.Text.Trim = "" Then
            Mensaje("Ingrese un Banco")
            TextBox1.Focus()
            Return False
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una Cuenta")
            TextBox2.Focus()
            Return False
        End If
        If TextBox3.Text.Trim = "" Then
            Mensaje("Ingrese un Cheque")
            TextBox3.Focus()
            Return False
        End If
        Return True
    End Function
    Private Sub TextBox23_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox23.TextChanged

    End Sub

    ''' <summary>
    ''' Up goes to the read-only amount and Down wraps round to the bank box.
    ''' </summary>
    Private Sub TextBox23_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox23.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
            Case Keys.Down
                TextBox1.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Filters input the same way as the other key boxes. A "*" lookup that returns key 0 clears
    ''' the location; otherwise the number and description are fetched again by key through
    ''' sentFuncion.
    ''' </summary>
    Private Sub TextBox23_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox23.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        Dim StringCadena2 As Object
        StringCadena2 = StringCadena
        Dim i As Integer = InStr(CStr(StringCadena2), Chr(KeyAscii))
        If i = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdAnular.Focus()
            End If
        End If
        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_Tabla("UBICACIONCHEQUE", "DESUBICACION", "CODUBICACION", "NUMUBICACION", "Buscar Ubicacion cheque", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox23.Tag = 0
                TextBox23.Text = ""
                Label30.Text = ""
            Else
                TextBox23.Tag = Campo_clave_tablas
                TextBox23.Text = sentFuncion.Descripcion_Tabla("NUMUBICACION", "UBICACIONCHEQUE", "CODUBICACION", Campo_clave_tablas, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESUBICACION", "UBICACIONCHEQUE", "CODUBICACION", Campo_clave_tablas, EmpCodigo)
            End If
        End If
        If KeyAscii = 0 Then e.Handled = True
    End Sub


    ''' <summary>
    ''' Sets the Tag from the location key found for the typed number, then shows the result of the
    ''' dependent-code check for the location.
    ''' </summary>
    Private Sub TextBox23_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox23.Validated
        TextBox23.Tag = sentFuncion.Validar_Tabla("CODUBICACION", "UBICACIONCHEQUE", "NUMUBICACION", TextBox23.Text, EmpCodigo)
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdAnular, TextBox23, Label30, "CODUBICACION", "UBICACIONCHEQUE", "DESUBICACION", "NUMUBICACION", EmpCodigo))

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub
End Class
