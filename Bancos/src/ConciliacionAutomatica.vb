' Lets the user pick a bank, an account, a date range and a reconciliation date, then either
' matches the imported statement against the recorded debits and credits or undoes that matching
' for the same bank, account and date. Both actions use SQL filter fragments that ArmarCondicion
' or ArmarCondicion1 write into shared form fields just before the calls that read them, so each
' builder must run right before its consumer. Procesar checks for pending work, asks for
' confirmation, reconciles debits and then credits, and opens the unreconciled report. Liberar
' undoes both and reports a count. On load the form restyles its controls, clears the inputs and
' reads gradient colors from an XML file for its background.
Imports System.Data.OleDb
Imports System.Data.SqlClient


Public Class ConciliacionAutomatica
    Inherits System.Windows.Forms.Form
    'Creamos un objeto para la clase funcion
    Dim sentFuncion As New Funcion.Funcion
    Dim sentcadena As New Funcion.Cadenas()
    ''' <summary>
    ''' Every reconcile, unreconcile and pre-check call below goes through this one object, the
    ''' credit operations included.
    ''' </summary>
    Dim sentDebito As New SentDebitos.SentDebitos
    Dim sentCredito As New SentCreditos.SentCreditos
    ''' <summary>
    ''' These fragments are rebuilt from the text boxes before each use. The debit and credit ones
    ''' begin with " AND " so they can be appended to an existing WHERE clause. condicionduplicado
    ''' and condicionid have no leading AND and stand alone. condicion is written only by
    ''' CondicionRpt.
    ''' </summary>
    Dim condiciondebito As String
    Dim condicion As String
    Dim condicioncredito As String
    Dim condicionid As String
    Dim condicionduplicado As String

#Region " Código generado por el Diseñador de Windows Forms "

    ''' <summary>
    ''' Only the designer setup runs here. Styling, clearing and color loading wait for the Load
    ''' event.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Only "add" nodes under
    ''' configuration/Usuario with key BancoColor1 or BancoColor2 are used. A name that
    ''' Color.FromName does not know yields a color with ARGB 0.
    ''' </summary>
    Public Sub Configuraciones()
        ' Locates the settings file in the folder of the running assembly, not in the current
        ' working directory.
        Dim currentAssem As System.Reflection.Assembly
        currentAssem = System.Reflection.Assembly.GetExecutingAssembly
        Dim codeLoc As String
        codeLoc = currentAssem.Location
        Dim tempStr As String = codeLoc
        tempStr = System.IO.Path.GetDirectoryName(codeLoc)
        Dim appFile As System.IO.FileInfo = New System.IO.FileInfo(tempStr + "\ElriVo.xml")
        'Cargar el documento XML
        Dim objDoc As New System.Xml.XmlDocument
        ' Nothing here catches an exception, so a missing or malformed file ends the Load handler
        ' with that exception.
        objDoc.Load(appFile.FullName)

        ' The file needs a configuration root with a Usuario child element. Comments and text
        ' nodes among its children fail the Name check and are skipped.
        For Each ngc As System.Xml.XmlNode In objDoc("configuration").Item("Usuario")
            If ngc.Name = "add" Then
                ' Each matching add element overwrites the color, so if a key appears twice the
                ' later one wins. Each add element needs both a key and a value attribute, because
                ' the Value of a missing attribute is read without a check.
                If ngc.Attributes.GetNamedItem("key").Value = "BancoColor1" Then TopLeftColor.Color = System.Drawing.Color.FromName(ngc.Attributes.GetNamedItem("value").Value.ToString())
                If ngc.Attributes.GetNamedItem("key").Value = "BancoColor2" Then BottomRightColor.Color = System.Drawing.Color.FromName(ngc.Attributes.GetNamedItem("value").Value.ToString())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Paints the whole client area with a diagonal gradient from the two colors set by
    ''' Configuraciones, replacing the default background fill.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim paintBrush As System.Drawing.Brush = Nothing
        ' LinearGradientBrush throws when the rectangle has zero width or height, as with a
        ' minimized form. The empty Catch then leaves that paint pass without a background.
        Try
            'Creamos el objeto LinearGradientBrush de las dimensiones de nuestro formulario
            paintBrush = New Drawing2D.LinearGradientBrush( _
                Me.ClientRectangle, _
                    TopLeftColor.Color, _
                    BottomRightColor.Color, _
                System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)

            'Creamos la imagen que representará nuestro formulario
            e.Graphics.FillRectangle(paintBrush, Me.ClientRectangle)
        Catch
            'En caso de algún error no hacemos nada
        Finally
            'Borramos la figura anterior para evitar memory leaks
            If Not paintBrush Is Nothing Then paintBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Only the direct children of elControl are visited, with no recursion. Controls placed inside
    ''' a GroupBox or panel get neither the Esc handler nor the styling.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)

        'INSTANCIAMOS LA BIBLIOTECA FUNCION
        Dim Funcion As New Funcion.Funcion

        ' Each size is the shared setting plus a quarter point. For example, 8 becomes 8.25 pt.
        Dim tamanoFuente1 As Single = Principal.TAMANO1 + 0.25
        Dim tamanoFuente2 As Single = Principal.TAMANO2 + 0.25
        Dim tamanoFuente3 As Single = Principal.TAMANO3 + 0.25
        Dim tamanoFuente4 As Single = Principal.TAMANO4 + 0.25

        ' Every child gets Salir on KeyPress, so Esc closes the form from any of them. Text boxes
        ' that also have their own KeyPress handlers run both. The method is called only from
        ' Load, so Salir is attached once.
        For Each c As Control In elControl.Controls
            AddHandler c.KeyPress, AddressOf Salir

            ' Matching uses the exact runtime type name. A subclass with any other name gets no
            ' styling. Input controls get size 1 and color 1.
            If c.GetType().Name = "TextBox" Or c.GetType().Name = "RadioButton" Or c.GetType().Name = "TxtConta" Or c.GetType().Name = "ComboBox" Or c.GetType().Name = "TxtMoneda" Or c.GetType().Name = "DataGrid" Then
                c.Font = New Font("Microsoft Sans Serif", tamanoFuente1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(Funcion.ColorRed(Principal.CONCOLOR1), Funcion.ColorGreen(Principal.CONCOLOR1), Funcion.ColorBlue(Principal.CONCOLOR1))
            End If

            ' Labels and group boxes get size 2 and color 2.
            If c.GetType().Name = "Label" Or c.GetType().Name = "GroupBox" Then
                c.Font = New Font("Microsoft Sans Serif", tamanoFuente2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(Funcion.ColorRed(Principal.CONCOLOR2), Funcion.ColorGreen(Principal.CONCOLOR2), Funcion.ColorBlue(Principal.CONCOLOR2))
            End If

            ' Check boxes share the input font size but take color 4.
            If c.GetType().Name = "CheckBox" Then
                c.Font = New Font("Microsoft Sans Serif", tamanoFuente1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(Funcion.ColorRed(Principal.CONCOLOR4), Funcion.ColorGreen(Principal.CONCOLOR4), Funcion.ColorBlue(Principal.CONCOLOR4))
            End If

            ' Buttons get size 3 and color 3.
            If c.GetType().Name = "Button" Then
                c.Font = New Font("Microsoft Sans Serif", tamanoFuente3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(Funcion.ColorRed(Principal.CONCOLOR3), Funcion.ColorGreen(Principal.CONCOLOR3), Funcion.ColorBlue(Principal.CONCOLOR3))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closes the form on Esc, which is code 27. Other keys are left unhandled, so the control's
    ''' own handler still decides what to do with them.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Select Case Asc(e.KeyChar)
            Case 27 'SALIR CON ESQ
                Me.Close()
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' The order matters. Styling comes first, then Limpiar clears the inputs and focuses TextBox1,
    ''' then the colors are read before the form is first painted.
    ''' </summary>
    Private Sub ConciliacionAutomatica_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Configuraciones()
    End Sub

    ''' <summary>
    ''' Builds the reconcile filters from the current inputs. Val turns the bank tag into a number,
    ''' so a tag of "12" gives "CODBANCO = 12" and a non-numeric tag gives 0. Single quotes are
    ''' doubled so the text stays inside its SQL literal: an account typed as O'1 becomes 'O''1'.
    ''' The dates go in exactly as typed.
    ''' </summary>
    Private Sub ArmarCondicion()
        condiciondebito = ""
        condiciondebito = " AND D.CODBANCO = " & Val(TextBox1.Tag) & " AND D.NUMCUENTA = '" & RTrim(TextBox2.Text).Replace("'", "''") & "' AND D.FECHAVENCIMIENTO BETWEEN '" & RTrim(TextBox3.Text).Replace("'", "''") & "' AND  '" & RTrim(TextBox4.Text).Replace("'", "''") & "' "

        condicioncredito = ""
        ' Credits are limited by C.FECHA and to rows whose FECHACONCILIACION is still null, so
        ' credits already reconciled are excluded. Debits are filtered by D.FECHAVENCIMIENTO
        ' instead.
        condicioncredito = " AND C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.NUMCUENTA = '" & RTrim(TextBox2.Text).Replace("'", "''") & "' AND C.FECHA BETWEEN '" & RTrim(TextBox3.Text).Replace("'", "''") & "' AND  '" & RTrim(TextBox4.Text).Replace("'", "''") & "' AND C.FECHACONCILIACION IS NULL "
        condicionduplicado = ""
        condicionduplicado = " C1.CODBANCO = " & Val(TextBox1.Tag) & " AND C1.NUMCUENTA = '" & RTrim(TextBox2.Text).Replace("'", "''") & "' AND C1.FECHA BETWEEN '" & RTrim(TextBox3.Text).Replace("'", "''") & "' AND  '" & RTrim(TextBox4.Text).Replace("'", "''") & "'"
        condicionid = ""
        ' Identifies the import header by bank, account and a FECHA equal to the reconciliation
        ' date in TextBox5. Unlike the other dates, this text is not right-trimmed.
        condicionid = "CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA = '" & RTrim(TextBox2.Text).Replace("'", "''") & "' AND FECHA = '" & TextBox5.Text.Replace("'", "''") & "' "
    End Sub
    ''' <summary>
    ''' Builds the filters used to undo reconciliation. The debit fragment is the same as in
    ''' ArmarCondicion. The credit fragment instead keeps rows whose REALIZADO is not null.
    ''' condicionduplicado is not rebuilt here, and the unreconcile calls do not take it.
    ''' </summary>
    Private Sub ArmarCondicion1()
        condiciondebito = ""
        condiciondebito = " AND D.CODBANCO = " & Val(TextBox1.Tag) & " AND D.NUMCUENTA = '" & RTrim(TextBox2.Text).Replace("'", "''") & "' AND D.FECHAVENCIMIENTO BETWEEN '" & RTrim(TextBox3.Text).Replace("'", "''") & "' AND  '" & RTrim(TextBox4.Text).Replace("'", "''") & "' "

        condicioncredito = ""
        condicioncredito = " AND C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.NUMCUENTA = '" & RTrim(TextBox2.Text).Replace("'", "''") & "' AND C.FECHA BETWEEN '" & RTrim(TextBox3.Text).Replace("'", "''") & "' AND  '" & RTrim(TextBox4.Text).Replace("'", "''") & "' AND REALIZADO IS NOT  NULL "
        condicionid = ""
        condicionid = "CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA = '" & RTrim(TextBox2.Text).Replace("'", "''") & "' AND FECHA = '" & TextBox5.Text.Replace("'", "''") & "' "
    End Sub


    ''' <summary>
    ''' Report filter on alias I. RTRIM is applied to the stored account, so trailing spaces in the
    ''' column still match the trimmed input.
    ''' </summary>
    Private Sub CondicionRpt()
        condicion = ""
        condicion = " AND I.CODBANCO = " & Val(TextBox1.Tag) & " AND RTRIM(I.NUMCUENTA) = '" & RTrim(TextBox2.Text).Replace("'", "''") & "' AND I.FECHA = '" & RTrim(TextBox5.Text).Replace("'", "''") & "'  "
    End Sub

    ''' <summary>
    ''' Runs the automatic reconciliation: it checks for pending rows, asks for confirmation,
    ''' reconciles debits and then credits, and finally shows the unreconciled report.
    ''' </summary>
    Private Sub Procesar()
        Dim frmMensajes As New frmMensaje
        Dim Dt As New DataTable
        ' The where text ends in "AND CODBANCO", and the bank tag is passed as the value for that
        ' column. This follows the key-column-and-value pattern of the other Descripcion_Tabla
        ' calls. The lookup runs before the confirmation, so it happens even when the user
        ' declines.
        Dim Noperacion As String = Principal.funcion.Descripcion_Tabla("NUMOPERACION", "IMPORTARDATOS", "NUMCUENTA = '" & TextBox2.Text.Trim.Replace("'", "''") & "'" _
                                                                        & " AND FECHA = '" & TextBox5.Text.Replace("'", "''") & "' AND CODBANCO", TextBox1.Tag, Principal.EmpCodigo)
        Dt.Rows.Clear()
        ' With no rows returned for this bank and account, the method stops with a message before
        ' any confirmation is asked.
        Dt = sentDebito.DsValidar(Val(TextBox1.Tag), TextBox2.Text)

        If Dt.Rows.Count = 0 Then
            Principal.Mensaje("Noy hay  procesos para conciliar", Nothing)
            Exit Sub
        End If

        frmMensajes.lblMensaje.Text = "Está seguro de realizar este proceso?"
        frmMensajes.ShowDialog()
        ' Only a Yes answer proceeds. Any other result returns focus to the accept button.
        If frmMensajes.DialogResult = DialogResult.Yes Then
            ' The fragments must be rebuilt here, because a previous Liberar would have left
            ' ArmarCondicion1's different credit filter in the shared fields.
            Call ArmarCondicion()

            ' Debits and credits run independently. A False from the debit step does not stop the
            ' credit step, so the user can see two messages in a row.
            If sentDebito.ConciliarDebitos_Automatico(TextBox5.Text, TextBox1.Tag, TextBox2.Text, TextBox4.Text, Principal.UsuCodigo, Principal.EmpCodigo, condiciondebito, Noperacion) = True Then
                Principal.Mensaje("Proceso realizado correctamente", Nothing)
            Else
                Principal.Mensaje("Noy hay  procesos para conciliar en debitos", Nothing)
            End If
            ' The credit step also receives the header filter and the duplicate filter that
            ' ArmarCondicion built.
            If sentDebito.ConciliarCreditos_Automatico(TextBox5.Text, TextBox1.Tag, TextBox2.Text, TextBox4.Text, Principal.UsuCodigo, Principal.EmpCodigo, condicioncredito, condicionid, condicionduplicado, Noperacion) = True Then
                Principal.Mensaje("Proceso realizado correctamente", Nothing)
            Else
                Principal.Mensaje("Noy hay  procesos para conciliar en creditos", Nothing)
            End If
            ' The unreconciled report opens after both steps, whatever they returned.
            InformeNoConciliados()

        Else
            cmdAceptar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Undoes the automatic reconciliation for the same bank, account and dates after confirmation,
    ''' then reports a count for the import.
    ''' </summary>
    Private Sub Liberar()
        Dim frmMensajes As New frmMensaje
        Dim Cant As String

        frmMensajes.lblMensaje.Text = "Está seguro de realizar este proceso?"
        frmMensajes.ShowDialog()
        If frmMensajes.DialogResult = DialogResult.Yes Then
            ' ArmarCondicion1 supplies the credit filter based on REALIZADO that the unreconcile
            ' calls need.
            Call ArmarCondicion1()

            If sentDebito.DesConciliarDebitos_Automatico(TextBox5.Text, TextBox1.Tag, TextBox2.Text, TextBox4.Text, Principal.UsuCodigo, Principal.EmpCodigo, condiciondebito, condicionid) = True Then
                Principal.Mensaje("Proceso realizado correctamente", Nothing)
            Else
                Principal.Mensaje("Noy hay  procesos para desconciliar en Debitos", Nothing)
            End If
            If sentDebito.DesConciliarCreditos_Automatico(TextBox5.Text, TextBox1.Tag, TextBox2.Text, TextBox4.Text, Principal.UsuCodigo, Principal.EmpCodigo, condicioncredito, condicionid) = True Then
                Principal.Mensaje("Proceso realizado correctamente", Nothing)
            Else
                Principal.Mensaje("Noy hay  procesos para desconciliar en Creditos", Nothing)
            End If
            ' Counts every detail row of the import whose REALIZADO is null after the undo,
            ' whether it was released now or never matched. The subquery is compared with =, so it
            ' must yield at most one header for the bank, account and date. With none, no detail
            ' row matches.
            Cant = Principal.funcion.CONTADOR("CODOPERACION", "IMPORTARDATOSDETALLE", "REALIZADO IS NULL AND CODOPERACION = (SELECT CODOPERACION FROM IMPORTARDATOS WHERE " & condicionid & " )")
            Principal.Mensaje("CANTIDAD LIBERADA  " & Cant & " !!!! ", Nothing)
        Else
            cmdAceptar.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The slashes are literal, so the result is always dd/MM/yyyy with two-digit day and month,
    ''' whatever the culture's date separator. Day 5 of month 3 starts "05/03/".
    ''' </summary>
    Private Function funFecha() As String
        funFecha = Format(Now, "dd")
        funFecha = funFecha & "/" & Format(Now, "MM")
        funFecha = funFecha & "/" & Format(Now, "yyyy")
    End Function
    ''' <summary>
    ''' Only the text is cleared. TextBox1.Tag and TextBox2.Tag keep their old values until a lookup
    ''' or validation assigns new ones.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""

        Label2.Text = ""
        Label4.Text = ""
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Characters outside the allowed set become 0 and are swallowed. Enter moves to the account
    ''' field, and '*' (code 42) opens the bank lookup and is swallowed as well.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Validos As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "

        If InStr(Validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox2.Focus()
        End If

        Select Case KeyAscii
            Case 42
                KeyAscii = 0

                Call Buscar_Tabla("BANCO", "DESBANCO", "CAST(CODBANCO AS VARCHAR(5))", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")

                ' A lookup result of 0 clears the bank. Any other result puts the numeric code in
                ' Tag, the bank number in the text and its description in Label2.
                Select Case Campo_clave_tablas
                    Case 0
                        Me.TextBox1.Tag = 0
                        Me.TextBox1.Text = ""
                        Me.Label2.Text = ""
                    Case Else
                        Me.TextBox1.Tag = Campo_clave_tablas
                        Me.TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, Principal.EmpCodigo)
                        Me.Label2.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, Principal.EmpCodigo)
                End Select
        End Select

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as the bank field. The lookup is limited to the bank code in TextBox1.Tag, so
    ''' the bank should be chosen first; with no bank the filter uses 0.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Validos As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "

        If InStr(Validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox3.Focus()
        End If

        Select Case KeyAscii
            Case 42
                Call Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "NUMCUENTA", "NUMCUENTA", "Buscar Cuenta", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")

                ' The result is compared as text, so "0" means nothing was chosen. Here Tag holds
                ' the account number as a string, not a numeric code.
                Select Case CType(Campo_numero_tablas, String)
                    Case "0"
                        Me.TextBox2.Tag = 0
                        Me.TextBox2.Text = ""
                        Me.Label4.Text = ""
                    Case Else
                        Me.TextBox2.Tag = CType(Campo_numero_tablas, String)
                        Me.TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
                        Me.Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
                End Select
                KeyAscii = 0
        End Select

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Accepts digits, '/', backspace and Enter. Any other key is swallowed and also replaces the
    ''' text with today's date.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Validos As Object = "/0123456789" & Chr(8) & Chr(13)

        If InStr(Validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox4.Focus()
        End If

        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox3.Text = funFecha()
        End If

        ' When the trimmed text already has 2 or 5 characters, a slash is appended before the
        ' typed character lands. For example, with "12" typed, pressing "0" gives "12/0".
        ' Backspace and a typed '/' skip this, so deleting does not add slashes back.
        If Not (KeyAscii = 8) And e.KeyChar <> "/" And (TextBox3.Text.Trim.Length = 2 Or TextBox3.Text.Trim.Length = 5) Then
            TextBox3.AppendText("/")
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same date entry as TextBox3, but Enter moves to the reconciliation date.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Validos As Object = "/0123456789" & Chr(8) & Chr(13)

        If InStr(Validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then TextBox5.Focus()
        End If

        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox4.Text = funFecha()
        End If

        If Not (KeyAscii = 8) And e.KeyChar <> "/" And (TextBox4.Text.Trim.Length = 2 Or TextBox4.Text.Trim.Length = 5) Then
            TextBox4.AppendText("/")
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the range dates, an invalid key clears this field instead of filling in today, so the
    ''' reconciliation date is never defaulted.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim Validos As Object = "/0123456789" & Chr(8) & Chr(13)

        If InStr(Validos, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then cmdAceptar.Focus()
        End If

        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox5.Text = ""
        End If

        If Not (KeyAscii = 8) And e.KeyChar <> "/" And (TextBox5.Text.Trim.Length = 2 Or TextBox5.Text.Trim.Length = 5) Then
            TextBox5.AppendText("/")
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Up and Down move through the five fields as a ring, so Up from the first field wraps to the
    ''' last.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox4.Focus()
        End Select
    End Sub

    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox5.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Down from the last field wraps back to the bank field.
    ''' </summary>
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
            Case Keys.Down
                TextBox1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Tag is set from the typed bank number before the dependent check runs, so a number typed by
    ''' hand gets the same code as one picked with '*'. The check's result is passed to Mensaje.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, Principal.EmpCodigo)
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdAceptar, TextBox1, Label2, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", Principal.EmpCodigo))
    End Sub

    ''' <summary>
    ''' An unknown account shows a message and keeps focus here. When a bank is set, the account's
    ''' CODBANCO is compared with the bank tag numerically, so "7" and 7 count as equal. An empty
    ''' account only clears its description.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If RTrim(TextBox2.Text) <> "" Then
            Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, Principal.EmpCodigo)
            If Label4.Text = "" Then
                Mensaje("Codigo No Existe!", Nothing)
                TextBox2.Focus()
            End If
            If RTrim(TextBox1.Text) <> "" Then
                Dim BANCO As String = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox2.Text, Principal.EmpCodigo)
                If Val(BANCO) <> Val(TextBox1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado", Nothing)
                    TextBox2.Focus()
                Else
                End If
            End If
        Else
            Label4.Text = ""
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' An empty start date defaults to today's date.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If RTrim(TextBox3.Text) = "" Then
            TextBox3.Text = funFecha()
        End If
    End Sub

    ''' <summary>
    ''' An empty end date defaults to today's date.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        If RTrim(TextBox4.Text) = "" Then
            TextBox4.Text = funFecha()
        End If
    End Sub


    ''' <summary>
    ''' The reconciliation date gets no default; leaving it empty shows a message and returns focus
    ''' to it.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        If RTrim(TextBox5.Text) = "" Then
            Mensaje("INGRESE FECHA DE CONCILIACION", Nothing)
            TextBox5.Focus()
        Else
        End If

    End Sub

    ''' <summary>
    ''' Cancel only clears the inputs; the form stays open.
    ''' </summary>
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' Runs the reconciliation, which asks for confirmation itself.
    ''' </summary>
    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Procesar()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        InformeNoConciliados()
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        InformeConciliados()
    End Sub

    ''' <summary>
    ''' Shows the lines of the statement imported for the bank, account and reconciliation date
    ''' (CondicionRpt) that are still unmatched, moved up to the end date of TextBox4, and why.
    ''' </summary>
    Public Sub InformeNoConciliados()
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes

        ' The filter is rebuilt first so the report reflects the current fields even when opened
        ' from the link.
        CondicionRpt()
        frm = New VerInformes
        reporte = New Reportes.InfNoConciliados
        ' The report data uses the I-alias filter plus the end date in TextBox4 as its own
        ' argument.
        reporte.SetDataSource(sentInf.infRangoNOCONCILIADOSEXPORTAR(condicion, TextBox4.Text))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        ' The viewer opens without blocking, so this returns at once and several report windows
        ' can be open together.
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Shows the debits and deposits of the bank and account reconciled on the reconciliation date
    ''' of TextBox5 (InfConcBancaria, reconciled view), with the running book balance.
    ''' </summary>
    Public Sub InformeConciliados()
        Dim path As String
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        ' The folder returned here is trimmed when it ends in "bin". For example, "C:\App\bin"
        ' loses its last four characters, "\bin", and becomes "C:\App".
        path = objSistema.AppPath(False)
        ' DsBalance.xsd sits beside the program, or one folder up when it runs from a "bin" folder.
        If path.EndsWith("bin") Then path = path.Substring(0, path.Length - 4)
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfConciliados
        ' The reconciliation date is passed as both range bounds, so the report covers that single
        ' day. The bank is sent as its typed number, its description and its numeric tag.
        reporte.SetDataSource(sentInf.InfConcBancaria(path, Principal.EmpCodigo, Principal.EmpDescripcion, Principal.SucCodigo, Principal.SucDescripcion, TextBox1.Text, Label2.Text, CStr(Val(TextBox1.Tag)), TextBox2.Text.Trim, TextBox5.Text, TextBox5.Text, 0, Principal.UsuDescripcion))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Undoes the reconciliation for the current inputs after confirmation.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Liberar()
    End Sub

    Private Sub LinkLabel3_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub
End Class
