' Writes one bank account's movement rows to a new Excel workbook. The user chooses a bank and an
' account in the first two boxes, by typing or by pressing "*" to open a lookup. Three date boxes
' accept only digits and slashes, and they fall back to today's date. The export button builds the
' SQL filter in the shared condicion field from the bank, the account and the TextBox5 date. It
' then asks for a file name, gets the rows from the report helper and fills a worksheet. On load
' the form styles its direct child controls, clears the fields and reads its gradient colors from
' an XML file next to the assembly.
Imports System.IO
Imports System.Xml
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Public Class ExportarDatosPlanilla
    Dim sentFuncion As New Funcion.Funcion
    Dim sentcadena As New Funcion.Cadenas
    Dim sentDebito As New SentDebitos.SentDebitos
    Dim sentCredito As New SentCreditos.SentCreditos
    Dim informe As New TalnoTec.Informes
    Dim ds As New DataSet
    ''' <summary>
    ''' These hold SQL fragments that start with " AND " so they can be appended to a WHERE clause;
    ''' condicionid is the exception and has no leading AND. CondicionRpt fills condicion and
    ''' InformeExcel reads it, so they must run in that order.
    ''' </summary>
    Dim condiciondebito, condicion, condicioncredito, condicionid As String

    ''' <summary>
    ''' Loads ElriVo.xml from the folder of the running assembly and walks the children of
    ''' configuration/Usuario. Only "add" elements with key BancoColor1 or BancoColor2 change the
    ''' two gradient colors, and every other key is ignored. A missing file or a missing
    ''' configuration/Usuario element raises an exception out of the Load handler.
    ''' </summary>
    Public Sub Configuraciones()
        Dim ensamblado As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim ruta As String = ensamblado.Location
        Dim carpeta As String = ruta
        carpeta = Path.GetDirectoryName(ruta)
        Dim archivo As New FileInfo(carpeta & "\ElriVo.xml")
        Dim docXml As New XmlDocument
        docXml.Load(archivo.FullName)
        Dim nodo As XmlNode
        For Each nodo In docXml("configuration")("Usuario")
            If nodo.Name = "add" Then
                ' Color.FromName takes a color by name, such as "SteelBlue", rather than by
                ' numeric value.
                If nodo.Attributes.GetNamedItem("key").Value = "BancoColor1" Then TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString())
                If nodo.Attributes.GetNamedItem("key").Value = "BancoColor2" Then BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString())
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor.
    ''' A zero-sized client area, as when the form is minimized, makes the brush constructor throw;
    ''' the exception is swallowed and nothing is painted. The Finally block still disposes any
    ''' brush that was created.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim brocha As Brush = Nothing
        Try
            brocha = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(brocha, Me.ClientRectangle)
        Catch ex As Exception
        Finally
            If Not brocha Is Nothing Then brocha.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Styles only the direct children of elControl, since there is no recursion, so controls
    ''' placed inside a GroupBox are not visited. Every child gets Salir as a KeyPress handler
    ''' whatever its type. Each font size is the configured size plus a quarter point, so TAMANO1 =
    ''' 8 gives 8.25.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        Dim NuevoEventoKeys As New Funcion.Funcion
        Dim tam1, tam2, tam3, tam4 As Single
        tam1 = TAMANO1 + 0.25
        tam2 = TAMANO2 + 0.25
        tam3 = TAMANO3 + 0.25
        tam4 = TAMANO4 + 0.25
        For Each elControl_Loopvariable As Control In elControl.Controls
            With elControl_Loopvariable
                AddHandler elControl_Loopvariable.KeyPress, AddressOf Me.Salir
                ' The match is on the runtime type name, so a derived control whose class has
                ' another name gets no font or color.
                If elControl_Loopvariable.GetType.Name = "TextBox" Or elControl_Loopvariable.GetType.Name = "RadioButton" Or elControl_Loopvariable.GetType.Name = "TxtConta" _
                Or elControl_Loopvariable.GetType.Name = "ComboBox" Or elControl_Loopvariable.GetType.Name = "TxtMoneda" Or elControl_Loopvariable.GetType.Name = "DataGrid" Then
                    elControl_Loopvariable.Font = New Font("Microsoft Sans Serif", tam1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                    ' Each channel passes through CType to Byte, so ColorRed, ColorGreen and
                    ' ColorBlue must return 0 to 255, or an OverflowException is raised.
                    elControl_Loopvariable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(NuevoEventoKeys.ColorRed(CONCOLOR1), Byte), Integer), CType(CType(NuevoEventoKeys.ColorGreen(CONCOLOR1), Byte), Integer), CType(CType(NuevoEventoKeys.ColorBlue(CONCOLOR1), Byte), Integer))
                End If
                If elControl_Loopvariable.GetType.Name = "Label" Or elControl_Loopvariable.GetType.Name = "GroupBox" Then
                    elControl_Loopvariable.Font = New Font("Microsoft Sans Serif", tam2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                    elControl_Loopvariable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(NuevoEventoKeys.ColorRed(CONCOLOR2), Byte), Integer), CType(CType(NuevoEventoKeys.ColorGreen(CONCOLOR2), Byte), Integer), CType(CType(NuevoEventoKeys.ColorBlue(CONCOLOR2), Byte), Integer))
                End If
                If elControl_Loopvariable.GetType.Name = "CheckBox" Then
                    elControl_Loopvariable.Font = New Font("Microsoft Sans Serif", tam1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                    elControl_Loopvariable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(NuevoEventoKeys.ColorRed(CONCOLOR4), Byte), Integer), CType(CType(NuevoEventoKeys.ColorGreen(CONCOLOR4), Byte), Integer), CType(CType(NuevoEventoKeys.ColorBlue(CONCOLOR4), Byte), Integer))
                End If
                If elControl_Loopvariable.GetType.Name = "Button" Then
                    elControl_Loopvariable.Font = New Font("Microsoft Sans Serif", tam3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                    elControl_Loopvariable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(NuevoEventoKeys.ColorRed(CONCOLOR3), Byte), Integer), CType(CType(NuevoEventoKeys.ColorGreen(CONCOLOR3), Byte), Integer), CType(CType(NuevoEventoKeys.ColorBlue(CONCOLOR3), Byte), Integer))
                End If
            End With
        Next elControl_Loopvariable
    End Sub
    ''' <summary>
    ''' Closes the form when Escape (ASCII 27) is pressed in any child wired by AsignarEventos.
    ''' </summary>
    Private Sub Salir(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'instruccion agregado para key press
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Styling and clearing run before the colors are read, so the gradient from Configuraciones
    ''' shows at the next background paint.
    ''' </summary>
    Private Sub ConciliacionAutomatica_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        Configuraciones()
    End Sub
    ''' <summary>
    ''' Builds the debit filter (alias D) and the credit filter (alias C). The bank code comes from
    ''' TextBox1.Tag through Val, which yields 0 for an empty or non-numeric tag. The account and
    ''' cut-off date come from TextBox2 and TextBox4, with single quotes doubled so each stays
    ''' inside its SQL literal. For example, Tag 12 and account 0045 give a debit filter beginning "
    ''' AND D.CODBANCO = 12 AND D.NUMCUENTA = '0045'". Both filters also require FECHACONCILIACION
    ''' to be null.
    ''' </summary>
    Private Sub ArmarCondicion()
        '**************Debito/Credito  
        condiciondebito = ""
        condiciondebito = " AND D.CODBANCO = " & Val(TextBox1.Tag) & " AND D.NUMCUENTA = '" & Replace(RTrim(TextBox2.Text), "'", "''") & _
         "' AND D.FECHAVENCIMIENTO <= '" & Replace(RTrim(TextBox4.Text), "'", "''") & "' AND D.FECHACONCILIACION IS NULL "

        condicioncredito = ""
        condicioncredito = " AND C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.NUMCUENTA = '" & Replace(RTrim(TextBox2.Text), "'", "''") & _
         "' AND C.FECHAVENTA <= '" & Replace(RTrim(TextBox4.Text), "'", "''") & "' AND C.FECHACONCILIACION IS NULL "

    End Sub
    ''' <summary>
    ''' Builds the same debit and credit filters as ArmarCondicion but without the null
    ''' FECHACONCILIACION test. It also builds condicionid, which matches FECHA against the TextBox5
    ''' text.
    ''' </summary>
    Private Sub ArmarCondicion1()
        '**************Debito/Credito  
        condiciondebito = ""
        condiciondebito = " AND D.CODBANCO = " & Val(TextBox1.Tag) & " AND D.NUMCUENTA = '" & Replace(RTrim(TextBox2.Text), "'", "''") & _
         "' AND D.FECHAVENCIMIENTO <= '" & Replace(RTrim(TextBox4.Text), "'", "''") & "' "

        condicioncredito = ""
        condicioncredito = " AND C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.NUMCUENTA = '" & Replace(RTrim(TextBox2.Text), "'", "''") & _
         "' AND C.FECHAVENTA <= '" & Replace(RTrim(TextBox4.Text), "'", "''") & "' "

        condicionid = ""
        condicionid = "CODBANCO = " & Val(TextBox1.Tag) & " AND NUMCUENTA = '" & Replace(RTrim(TextBox2.Text), "'", "''") & _
         "' AND FECHA = '" & Replace(TextBox5.Text, "'", "''") & "' "

    End Sub
    ''' <summary>
    ''' Builds the export filter over alias I. The stored account is right-trimmed before comparing,
    ''' and the date goes in as the literal text of TextBox5 with no conversion.
    ''' </summary>
    Private Sub CondicionRpt()
        condicion = ""
        condicion = " AND I.CODBANCO = " & Val(TextBox1.Tag) & " AND RTRIM(I.NUMCUENTA) = '" & Replace(RTrim(TextBox2.Text), "'", "''") & _
            "' AND I.FECHA = '" & Replace(RTrim(TextBox5.Text), "'", "''") & "'  "

    End Sub
    ''' <summary>
    ''' Joins day, month and four-digit year with a literal slash whatever the culture, so day 5 of
    ''' month 3 gives "05/03/" followed by the year. Limpiar instead uses ToShortDateString, which
    ''' follows the current culture.
    ''' </summary>
    Private Function funFecha() As String
        Dim d As String
        d = Format(Now, "dd")
        d = d + "/" + Format(Now, "MM")
        d = d + "/" + Format(Now, "yyyy")

        Return d
    End Function
    ''' <summary>
    ''' TextBox5 starts at today's short date, while TextBox3 and TextBox4 stay blank until they are
    ''' validated. The Tag values are not reset here.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = Today.ToShortDateString
        Label2.Text = ""
        Label4.Text = ""
        TextBox1.Focus()
    End Sub
    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        'Instruccion agregado para los key press
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim car As Object

        ' The allowed set includes "*", Backspace, Enter and space, and any other key zeroes the
        ' local KeyAscii. KeyAscii is only a copy of the key, so the character is suppressed
        ' solely by setting e.Handled at the end.
        car = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(car, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
        End If
        ' "*" (42) opens the bank lookup, which returns its choice in Campo_clave_tablas. A value
        ' of 0 means nothing was chosen and clears the bank. Otherwise the Tag gets the code, the
        ' box shows NUMBANCO and Label2 shows DESBANCO.
        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_Tabla("BANCO", "DESBANCO", "CAST(CODBANCO AS VARCHAR(5))", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label2.Text = ""
            Else
                TextBox1.Tag = Campo_clave_tablas
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label2.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
        End If
        ' A rejected key, or the "*" already used for the lookup, is kept out of the box by
        ' marking the event handled.
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        'Instruccion agregado para los key press
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim car As Object

        car = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & vbBack & vbCr & " "
        If InStr(car, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
        End If
        If KeyAscii = 42 Then
            ' The account lookup is limited to the bank code in TextBox1.Tag. The choice comes
            ' back as text in Campo_numero_tablas, where "0" means none.
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "NUMCUENTA", "NUMCUENTA", "Buscar Cuenta", "CODBANCO = " & Val(TextBox1.Tag) & " AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label4.Text = ""
            Else
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
            End If
            KeyAscii = 0
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        'Instruccion agregado para los key press
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim car As Object

        ' Only digits, slash, Backspace and Enter are allowed. Any other key is suppressed and
        ' also replaces the whole field with today's date from funFecha.
        car = "/0123456789" & vbBack & vbCr
        If InStr(car, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox3.Text = funFecha()
        End If
        ' KeyPress fires before the character is inserted, so the slash is appended once two or
        ' five characters are already present. Typing 1, 2, 0, 3, 2 gives "12/0" and then
        ' "12/03/2". Enter also triggers the slash at those lengths, because only Backspace and
        ' slash are excluded.
        If Not KeyAscii = 8 And Not e.KeyChar = "/" And (TextBox3.Text.Trim.Length = 2 Or TextBox3.Text.Trim.Length = 5) Then
            TextBox3.AppendText("/")
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        'Instruccion agregado para los key press
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim car As Object

        ' Same masking as TextBox3, with Enter moving on to TextBox5.
        car = "/0123456789" & vbBack & vbCr
        If InStr(car, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox4.Text = funFecha()
        End If
        If Not KeyAscii = 8 And Not e.KeyChar = "/" And (TextBox4.Text.Trim.Length = 2 Or TextBox4.Text.Trim.Length = 5) Then
            TextBox4.AppendText("/")
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        'Instruccion agregado para los key press
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        Dim car As Object

        ' Same masking again, with Enter moving to the export button.
        car = "/0123456789" & vbBack & vbCr
        If InStr(car, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdexportar.Focus()
            End If
        End If
        If KeyAscii = 0 Then
            KeyAscii = 0
            TextBox5.Text = funFecha()
        End If
        If Not KeyAscii = 8 And Not e.KeyChar = "/" And (TextBox5.Text.Trim.Length = 2 Or TextBox5.Text.Trim.Length = 5) Then
            TextBox5.AppendText("/")
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' Key codes 38 and 40 are Up and Down arrow. The five boxes form a ring: Down from
        ' TextBox5 wraps to TextBox1, while Up from TextBox1 goes to TextBox4.
        Select Case e.KeyCode
            Case 38
                TextBox4.Focus()
            Case 40
                TextBox2.Focus()
        End Select
    End Sub
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case 38
                TextBox1.Focus()
            Case 40
                TextBox3.Focus()
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case 38
                TextBox2.Focus()
            Case 40
                TextBox4.Focus()
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case 38
                TextBox3.Focus()
            Case 40
                TextBox5.Focus()
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case 38
                TextBox4.Focus()
            Case 40
                TextBox1.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Turns the typed bank number (NUMBANCO) into CODBANCO and keeps it in the Tag, where the
    ''' filters read it through Val. It then shows whatever message the dependent-table validation
    ''' returns.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdexportar, TextBox1, Label2, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Checks that the typed account exists and belongs to the bank in TextBox1.Tag, and returns
    ''' focus to the account box after either failure. A blank account just clears Label4.
    ''' </summary>
    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Dim X As String
        If RTrim(TextBox2.Text) <> "" Then
            Label4.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
            If Label4.Text = "" Then
                Mensaje("Codigo No Existe!")
                TextBox2.Focus()
            End If
            '*** Validacion de Cuenta, Codigo Banco
            If Not RTrim(TextBox1.Text) = "" Then
                X = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
                ' Val turns an empty result or empty tag into 0, so a lookup that finds no bank
                ' code is compared as 0.
                If Not Val(X) = Val(TextBox1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")
                    TextBox2.Focus()
                Else
                End If
            End If
        Else
            Label4.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' A blank date is filled with today's date when focus leaves the box.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If RTrim(TextBox3.Text) = "" Then
            TextBox3.Text = funFecha()
        End If
    End Sub
    Private Sub TextBox4_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        If RTrim(TextBox4.Text) = "" Then
            TextBox4.Text = funFecha()
        End If
    End Sub
    Private Sub TextBox5_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        If RTrim(TextBox5.Text) = "" Then
            TextBox5.Text = funFecha()
        End If
    End Sub
    ''' <summary>
    ''' If the dialog is cancelled, myDir stays empty and only a message is shown. Otherwise the
    ''' export passes condicion, built by CondicionRpt, and the raw TextBox4 text to the report
    ''' helper.
    ''' </summary>
    Private Sub InformeExcel()
        Dim myDir As String = ""
        If dlExportar.ShowDialog() = Windows.Forms.DialogResult.OK Then
            myDir = dlExportar.FileName
        End If
        If myDir = "" Then
            Mensaje("No ha Seleccionado directorio para exportar")
        Else
            Dim dsEx As New DataSet
            dsEx = informe.infRangoNOCONCILIADOSEXPORTAR(condicion, TextBox4.Text)
            CreaObjetoExcel(dsEx, myDir)
        End If
    End Sub
    ''' <summary>
    ''' Starts Excel through late-bound COM, so Excel must be installed on the machine. It adds a
    ''' workbook and fills its first sheet, and after saving to fileName it leaves Excel visible and
    ''' running.
    ''' </summary>
    Public Sub CreaObjetoExcel(ByVal dsEx As DataSet, ByVal fileName As String)
        Dim tab As New DataTable()
        Dim aplicacion As Excel.Application
        Dim libro As Excel.Workbook
        Dim hoja1 As Excel.Worksheet
        Dim i, j As Long
        'crear objeto excel
        aplicacion = CreateObject("Excel.Application")
        'Crear libro', agregarle hoja
        libro = aplicacion.Workbooks.Add
        hoja1 = libro.Worksheets(1)
        i = 0
        ' Row 1 holds the header, so the first line goes to row 2.
        j = 1
        'escribir datos
        dsEx.Tables("Detalle").DefaultView.Sort = "campo3"
        ' With no rows the loop body never runs, so not even the header row is written before
        ' saving.
        For i = 0 To dsEx.Tables("Detalle").DefaultView.Count - 1
            j = j + 1
            'llenar encabezado
            hoja1.Cells(1, 1) = "NºComprobante"
            hoja1.Cells(1, 2) = "Fecha_Mov"
            hoja1.Cells(1, 3) = "Descripcion-Cta-Banco"
            hoja1.Cells(1, 4) = "Tipo_Mov"
            hoja1.Cells(1, 5) = "Importe_C"
            hoja1.Cells(1, 6) = "Importe_D"
            hoja1.Cells(1, 7) = "Motivo"
            ' Table lookup by name ignores case when only one table matches, so "detalle" reaches
            ' the same table as "Detalle". Columns map campo1, campo7, campo2, campo5, numero1,
            ' numero2 and campo6 under the seven headers; rows are ordered by campo3, which itself
            ' is not written.
            hoja1.Cells(j, 1) = dsEx.Tables("detalle").DefaultView(i).Item("campo1")
            hoja1.Cells(j, 2) = dsEx.Tables("detalle").DefaultView(i).Item("campo7")
            hoja1.Cells(j, 3) = dsEx.Tables("detalle").DefaultView(i).Item("campo2")
            hoja1.Cells(j, 4) = dsEx.Tables("detalle").DefaultView(i).Item("campo5")
            hoja1.Cells(j, 5) = dsEx.Tables("detalle").DefaultView(i).Item("numero1")
            hoja1.Cells(j, 6) = dsEx.Tables("detalle").DefaultView(i).Item("numero2")
            hoja1.Cells(j, 7) = dsEx.Tables("detalle").DefaultView(i).Item("campo6")


        Next
        'mostrar el libro/document
        hoja1.Application.Visible = True
        hoja1.SaveAs(fileName)
    End Sub

    ''' <summary>
    ''' CondicionRpt must run first because InformeExcel reads the condicion field that it fills.
    ''' </summary>
    Private Sub cmdexportar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdexportar.Click
        CondicionRpt()
        InformeExcel()
    End Sub
    ''' <summary>
    ''' Only clears the fields; the form stays open.
    ''' </summary>
    Private Sub cmdcancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcancelar.Click
        Limpiar()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
    End Sub
End Class
