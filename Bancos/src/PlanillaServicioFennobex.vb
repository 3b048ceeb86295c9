Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports Funcion
Imports BD

Public Class PlanillaServicioFennobex
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Source of the imported rows: LeerArchivo passes the workbook path, sheet name and range to
    ''' its Importar and works only on the DataTable it returns.
    ''' </summary>
    Dim objServicioFennobex As New SentOTFennobex.Orden
    ''' <summary>
    ''' Full path of the workbook in use, set by the file dialog or by typing in TextBox1, and read
    ''' by LeerOtroT to list its sheets; it keeps its last value when the dialog is cancelled.
    ''' </summary>
    Dim directorio As String = ""
    Dim Archivos As OpenFileDialog
    Public dtFennobex As New DataTable
    Public FENNOBEX As String
    ''' <summary>
    ''' Counts imported rows for which funcion.Validar_Tabla returns a positive value; LeerArchivo
    ''' shows it once per import and then resets it to 0.
    ''' </summary>
    Public CONT As Integer
    ''' <summary>
    ''' One row's cell values, shared between methods: LeerArchivo fills them from a sheet row and
    ''' MakeDataSetServicioFennobex copies them into dtFennobex, so they must be set before each
    ''' call to it. Words name sheet columns: uno is column 0, dos column 1, and so on.
    ''' </summary>
    Dim dos, cuatro, cinco, siete, doce, trece As String
    Dim cero, uno, tres, seis, ocho, nueve, diez, once, quince, dieciseis, catorce As Decimal
    Dim Color1 As String
    Dim Color2 As String

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        Limpiar()
        ' Limpiar above cleared the rows of the table created with the field; this call then
        ' replaces dtFennobex with a new table holding the columns the grid expects.
        MakeTableServicioFennobex()
        ' AsignarEventos walks only the form's direct children, so controls inside a container are
        ' neither restyled nor given the Escape handler.
        Call AsignarEventos(Me)
    End Sub

    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Only the colour names are kept here; painting reads the two colour pickers directly, and
        ' Refresh makes OnPaintBackground draw with the new colours.
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As System.Drawing.Brush
        Try
            ' Diagonal gradient from TopLeftColor in the top-left corner to BottomRightColor in
            ' the bottom-right, covering the whole client area; if the brush cannot be built, for
            ' example with a zero-size client area, the empty Catch leaves the background
            ' unpainted.
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' br stays Nothing when the constructor threw, so it is disposed only if it was
            ' created.
            If Not (br Is Nothing) Then
                br.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Gives the controls the display settings of Principal (size and colour by kind of control,
    ''' the size a quarter point over the setting) and lets Escape close the form from any of them.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        ' The saved sizes get a quarter point added, so a setting of 8 gives the designer's usual
        ' 8.25.
        Dim tamanoSub1 As Single = TAMANO1 + 0.25
        Dim tamanoSub2 As Single = TAMANO2 + 0.25
        Dim tamanoSub3 As Single = TAMANO3 + 0.25

        Dim Control As Control
        For Each Control In elControl.Controls

            ' Controls are matched by the short name of their runtime type, so a subclass with
            ' another name gets none of these settings, while any class named like one of these
            ' does.
            If Control.GetType.Name = "TextBox" Or _
               Control.GetType.Name = "RadioButton" Or _
               Control.GetType.Name = "TxtConta" Or _
               Control.GetType.Name = "ComboBox" Or _
               Control.GetType.Name = "TxtMoneda" Or _
               Control.GetType.Name = "DataGrid" Then

                Control.Font = New Font("Microsoft Sans Serif", tamanoSub1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(funcion.ColorRed(CONCOLOR1)), CByte(funcion.ColorGreen(CONCOLOR1)), CByte(funcion.ColorBlue(CONCOLOR1)))
            End If

            If Control.GetType.Name = "Label" Or Control.GetType.Name = "GroupBox" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(funcion.ColorRed(CONCOLOR2)), CByte(funcion.ColorGreen(CONCOLOR2)), CByte(funcion.ColorBlue(CONCOLOR2)))
            End If

            If Control.GetType.Name = "CheckBox" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(funcion.ColorRed(CONCOLOR4)), CByte(funcion.ColorGreen(CONCOLOR4)), CByte(funcion.ColorBlue(CONCOLOR4)))
            End If

            If Control.GetType.Name = "Button" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(funcion.ColorRed(CONCOLOR3)), CByte(funcion.ColorGreen(CONCOLOR3)), CByte(funcion.ColorBlue(CONCOLOR3)))
            End If

            ' Each visited control gets Salir on KeyPress, so Escape closes the form whichever of
            ' them has focus.
            AddHandler Control.KeyPress, AddressOf Salir

        Next
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' 27 is Escape.
        If Asc(e.KeyChar) = 27 Then Me.Close()
    End Sub

    Private Sub Limpiar()
        TextBox1.Text = ""
        FlatComboBox1.Text = ""
        ' Only the rows are removed; the columns of dtFennobex stay in place for the next import.
        dtFennobex.Rows.Clear()
		cmdUbicacion.Focus()
	End Sub
	
	''' <summary>
	''' Runs AsignarEventos again after the constructor did, then clears the inputs and reads the
	''' ElriVo.xml settings through Principal.Configuraciones.
	''' </summary>
	Private Sub PlanillaServicioFennobex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Call AsignarEventos(Me)
		Limpiar()
        Configuraciones()
    End Sub

	Private Sub cmdUbicacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUbicacion.Click
		' The dialog's Boolean result is not checked: on Cancel, directorio keeps its earlier
		' value and that earlier workbook is listed again.
		Call SeleccionarDirectorio()
        ' Cleared first so the sheet names of the new workbook do not pile up on those of the last
        ' one.
        FlatComboBox1.Items.Clear()
		TextBox1.Text = directorio
		If directorio <> "" Then
            Call LeerOtroT()
            Me.Refresh()
        End If
        FlatComboBox1.Focus()
    End Sub
    Private Sub LeerOtroT()
        Call Leerotro(directorio)
    End Sub

    Private Function SeleccionarDirectorio() As Boolean
        Archivos = New OpenFileDialog
        Archivos.Title = "Seleccione el Archivo de origen...."
		Archivos.Filter = "Todos los Archivos de Microsoft Excel(*.xls)|*.xls|(*.xlsx)|*.xlsx"
		If Archivos.ShowDialog() = DialogResult.OK Then
			' Only an OK result changes directorio.
			directorio = Archivos.FileName
			Archivos.Dispose()
			MDI.Refresh()
			Return True
		Else
			Return False
		End If
    End Function
 
    ''' <summary>
    ''' Lists the sheet names of the workbook at PathLibro into FlatComboBox1 through late-bound
    ''' Excel automation, then closes Excel and selects the first name so a sheet is already chosen.
    ''' </summary>
    Private Sub Leerotro(ByVal PathLibro As String)
        'buscamos y seleccionamos todos los campos de la hoja
        Me.Refresh()
        Dim Libro As Object
        Dim Hoja As Object
        Dim Mihoja As Object
        'Abrimos una hoja de calculo de excel
        On Error GoTo E1
        ' CreateObject starts a separate Excel process; the Quit and ReleaseComObject calls below
        ' end it.
        Libro = CreateObject("Excel.Application")
        With Libro
            ' Stops Excel from showing prompts, such as save questions on Close, while it is
            ' driven without a window.
            .DisplayAlerts = False
            .Workbooks.Open(PathLibro)
            ' Worksheets are counted from 1, as Excel collections are; each name goes into the
            ' combo in workbook order.
            For i As Integer = 1 To .Worksheets.Count
                Mihoja = .Sheets(i)
                If Not Mihoja Is Nothing Then
                    Mihoja.Select()
                    FlatComboBox1.Items.Add(Mihoja.Name)
                    ' Each sheet's COM reference is released inside the loop rather than left
                    ' until the end.
                    If IsComObject(Mihoja) Then ReleaseComObject(Mihoja)

                End If
            Next
            .Workbooks.Close()
        End With
        'cerramos excel
        Libro.Quit()
        If IsComObject(Libro) Then ReleaseComObject(Libro)
        Mihoja = Nothing
        Hoja = Nothing
        Libro = Nothing

        ' Index 0 is the first sheet listed.
        FlatComboBox1.SelectedIndex = 0
    Exit Sub
E1: MsgBox(Err.Description)
        ' Inside an error handler a new On Error takes no effect until the current error is
        ' cleared; GoTo -1 clears it, so that Resume Next can let the cleanup below run past calls
        ' that fail, such as closing a workbook that never opened.
        On Error GoTo -1
        On Error Resume Next
        Mihoja = Nothing
        Libro.Workbooks.Close()
        Libro.Quit()
        If IsComObject(Libro) Then ReleaseComObject(Libro)
        Hoja = Nothing
        Libro = Nothing
    End Sub
    Private Sub LeerotroOriginal(ByVal PathLibro As String)

        'buscamos y seleccionamos todos los campos de la hoja

        If Len(Dir(PathLibro)) = 0 Then
            ' Dir finds no match for PathLibro, so the user is warned and Excel is never started.
            MsgBox("El archivo xls que especificó no existe. Verifique la ruta", MsgBoxStyle.Critical)
            Exit Sub
        End If

        Me.Refresh()
        Dim Libro As Object
        Dim Hoja As Object
        Dim Mihoja As Object
        'Abrimos una hoja de calculo de excel
        Libro = CreateObject("Excel.Application")
		With Libro
			.DisplayAlerts = False
			Me.Refresh()
			.Workbooks.Open(PathLibro)
			For i As Integer = 1 To .Worksheets.Count
				Mihoja = .Sheets(i)
				If Not Mihoja Is Nothing Then
					Mihoja.Select()
					FlatComboBox1.Items.Add(Mihoja.Name)

				End If
			Next
		End With
		'cerramos excel
        Libro.Quit()
        Hoja = Nothing
        Libro = Nothing

        FlatComboBox1.SelectedIndex = 0
    Exit Sub
E1: MsgBox(Err.Description)
        On Error Resume Next
        Mihoja = Nothing
        Libro.Quit()
        Hoja = Nothing
        Libro = Nothing
	End Sub
    ''' <summary>
    ''' After a Yes to the order question, checks that a path and a sheet are given, imports the
    ''' sheet into dtFennobex and closes with DialogResult OK. dtFennobex is public and stays filled
    ''' after the form closes; No only clears the two inputs and leaves the form open.
    ''' </summary>
    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Dim resp As Object

        'controlamos si el usuario seleccionó un archivo
        resp = MsgBox("Verifico el orden de la planilla?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Planilla Fennobex")
        If resp = MsgBoxResult.Yes Then
            If Me.TextBox1.Text = "" Then
                ' With no pop-up given, Principal.Mensaje shows a message box instead.
                Mensaje("Ingrese la Ubicación del Archivo", Nothing)
                Me.TextBox1.Focus()
                Exit Sub
            ElseIf Me.FlatComboBox1.Text = "" Then
                Mensaje("Ingrese el nombre de la Hoja de la Planilla", Nothing)
                Me.FlatComboBox1.Focus()
                Exit Sub
            End If
            ' Wait cursor for the whole import; the Default line below is reached only after
            ' LeerArchivoT returns.
            Me.Cursor = Cursors.WaitCursor
            Call LeerArchivoT()
            Me.Cursor = Cursors.Default
            Me.TextBox1.Text = ""
            Me.FlatComboBox1.Items.Clear()
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            TextBox1.Text = ""
            FlatComboBox1.Text = ""
            Exit Sub

        End If
	End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub LeerArchivoT()
        ' The empty third argument is the rango passed on to Importar.
        LeerArchivo(TextBox1.Text, FlatComboBox1.Text, "")
    End Sub

    ''' <summary>
    ''' Turns each sheet row into the shared fields, replaces empty cells with "" or 0, and adds the
    ''' row to dtFennobex unless its code is already in the grid or funcion.Validar_Tabla reports
    ''' its NUMSERVICIO. It then reports the grid's total row count and how many rows were skipped
    ''' as repeated.
    ''' </summary>
    Private Sub LeerArchivo(ByVal libro As String, ByVal hoja As String, ByVal rango As String)
        Dim x As Integer = Nothing
        Dim j As Integer = Nothing
        Dim dt As New DataTable
        ' Base for codes the sheet leaves blank: if Maximo returns 40, the first blank code gets
        ' 41 and the next 42. Only blank cells advance it.
        Dim numero As Long = funcion.Maximo("CODSERVICIO", "SERVICIOFENNOBEX")
        numero = numero + 1
        dt.Clear()

        dt = objServicioFennobex.Importar(libro, hoja, rango)

        Try
            If dt.Rows.Count > 0 Then
                ' The loop ends at Count - 2, so the last row of the returned table is never read:
                ' with 10 rows, i runs from 0 to 8.
                For i As Integer = 0 To dt.Rows.Count - 2

                    If IsDBNull(dt.Rows(i).Item(0)) Then
                        uno = numero
                        numero += 1
                    Else
                        ' Single quotes are removed from the text before it is converted to the
                        ' Decimal field uno.
                        uno = CStr(dt.Rows(i).Item(0)).Replace("'", "")
                    End If

                    If IsDBNull(dt.Rows(i).Item(1)) Then
                        dos = ""
                    Else
                        dos = CStr(dt.Rows(i).Item(1)).Replace("'", "")
                    End If

                    If IsDBNull(dt.Rows(i).Item(2)) Then
                        tres = 0
                    Else
                        tres = CDec(dt.Rows(i).Item(2))
                        ' TextBox2 ends up showing the last non-empty value of column 2 read by
                        ' the loop.
                        TextBox2.Text = CStr(tres)
                    End If

                    If IsDBNull(dt.Rows(i).Item(3)) Then
                        cuatro = ""
                    Else
                        ' Only values IsDate accepts are kept; any other text in this column is
                        ' stored as "".
                        If IsDate(dt.Rows(i).Item(3)) Then
                            cuatro = CStr(dt.Rows(i).Item(3))
                        Else
                            cuatro = ""
                        End If
                    End If

                    If IsDBNull(dt.Rows(i).Item(4)) Then
                        cinco = ""
                    Else
                        cinco = CStr(dt.Rows(i).Item(4))
                    End If

                    If IsDBNull(dt.Rows(i).Item(5)) Then
                        seis = 0
                    Else
                        seis = CDec(dt.Rows(i).Item(5))
                    End If

                    If IsDBNull(dt.Rows(i).Item(6)) Then
                        siete = ""
                    Else
                        siete = CStr(dt.Rows(i).Item(6))
                    End If

                    If IsDBNull(dt.Rows(i).Item(7)) Then
                        ocho = 0
                    Else
                        ocho = CDec(dt.Rows(i).Item(7))
                    End If

                    If IsDBNull(dt.Rows(i).Item(8)) Then
                        nueve = 0
                    Else
                        nueve = CDec(dt.Rows(i).Item(8))
                    End If

                    If IsDBNull(dt.Rows(i).Item(9)) Then
                        diez = 0
                    Else
                        diez = CDec(dt.Rows(i).Item(9))
                    End If

                    If IsDBNull(dt.Rows(i).Item(10)) Then
                        once = 0
                    Else
                        once = CDec(dt.Rows(i).Item(10))
                    End If

                    If IsDBNull(dt.Rows(i).Item(11)) Then
                        doce = ""
                    Else
                        doce = CStr(dt.Rows(i).Item(11))
                    End If

                    If IsDBNull(dt.Rows(i).Item(12)) Then
                        trece = ""
                    Else
                        trece = CStr(dt.Rows(i).Item(12))
                    End If

                    If IsDBNull(dt.Rows(i).Item(13)) Then
                        quince = 0
                    Else
                        quince = CDec(dt.Rows(i).Item(13))
                    End If

                    If IsDBNull(dt.Rows(i).Item(14)) Then
                        dieciseis = 0
                    Else
                        dieciseis = CDec(dt.Rows(i).Item(14))
                    End If

                    If IsDBNull(dt.Rows(i).Item(15)) Then
                        catorce = 0
                    Else
                        catorce = CDec(dt.Rows(i).Item(15))
                    End If
                    'Validamos que no se reitere el registro
                    x = 0
                    For h As Integer = 1 To dtFennobex.Rows.Count
                        ' A row whose code is already in dtFennobex, whether from this sheet or
                        ' from an earlier import that was not cleared, counts in j and is not
                        ' added again.
                        If dtFennobex.Rows(h - 1).Item("CodServicioFennobex") = uno Then
                            x = 1
                            Exit For
                        End If
                    Next
                    If x = 1 Then
                        j += 1
                    ElseIf funcion.Validar_Tabla("CODSERVICIOFENNOBEX", "SERVICIOFENNOBEX", "NUMSERVICIO", tres, EmpCodigo) > 0 Then
                        CONT += 1
                    Else
                        'Se procede a agregar campos a dataset del grid
                        MakeDataSetServicioFennobex()
                    End If
                Next
                If CONT > 0 Then
                    MessageBox.Show("Fueron cargados " & CONT & " registros, verifique datos cargados")
                    CONT = 0
                End If

                If j > 0 Then
                    ' The count shown is every row in dtFennobex, not only the rows added by this
                    ' import.
                    Mensajes("Fueron cargados " & dtFennobex.Rows.Count & " registros.. y  " & j & " No fueron ingresados ")
                Else
                    Mensajes("Fueron cargados " & dtFennobex.Rows.Count & " registros... ")
                End If
            Else
                Mensajes("No hay registros.. que procesar.. verifique..")
            End If

        Catch e As Exception
            ' An exception on any row, such as a non-numeric cell in a numeric column, ends the
            ' whole loop; rows already added stay in dtFennobex.
            MsgBox(e.ToString)
        End Try
    End Sub
    Private Sub Mensajes(ByVal mensaje_desplegar As String)
        ' "0" shows nothing, as in Principal.Mensaje; this version always uses the form's
        ' WinPopup1.
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True

        End If
    End Sub
    Public Sub MakeTableServicioFennobex()
        '======================================================
        '       Creamos la Estructura de la Tabla
        '       que se corresponde con nuestra base de 
        '       datos que maneja nuestra aplicacion
        '======================================================

        dtFennobex = New DataTable("dtFennobex")

        'Creamos las columnas con sus respectivos tipos de datos 
        'acordes con el de los campos de la tabla..

        Dim Lin As DataColumn = New DataColumn("Lin", GetType(Long))
        ' Every column but Lin holds text, so the Decimal fields are stored as their string form.
        Dim CodServicioFennobex As DataColumn = New DataColumn("CodServicioFennobex", GetType(String))
        Dim Conformidad As DataColumn = New DataColumn("Conformidad", GetType(String))
        Dim NumServicio As DataColumn = New DataColumn("NUMSERVICIO", GetType(String))
        Dim FechaGestion As DataColumn = New DataColumn("FechaGestion", GetType(String))
        Dim TipoSolicitud As DataColumn = New DataColumn("TipoSolicitud", GetType(String))
        Dim NroCuenta As DataColumn = New DataColumn("NroCuenta", GetType(String))
        Dim Estado As DataColumn = New DataColumn("Estado", GetType(String))
        Dim CostoFijo As DataColumn = New DataColumn("CostoFijo", GetType(String))
        Dim Materialbasico As DataColumn = New DataColumn("Materialbasico", GetType(String))
        Dim Viaticos As DataColumn = New DataColumn("Viaticos", GetType(String))
        Dim MaterialAdicional As DataColumn = New DataColumn("MaterialAdicional", GetType(String))
        Dim Pagable As DataColumn = New DataColumn("Pagable", GetType(String))
        Dim Responsable As DataColumn = New DataColumn("Responsable", GetType(String))
        Dim CostoEspecial As DataColumn = New DataColumn("CostoEspecial", GetType(String))
        Dim VariableTiempo As DataColumn = New DataColumn("VariableTiempo", GetType(String))
        Dim VariableCalidad As DataColumn = New DataColumn("VariableCalidad", GetType(String))

        'Agregamos las columnas a la tabla
        dtFennobex.Columns.Add(Lin)
        dtFennobex.Columns.Add(CodServicioFennobex)
        dtFennobex.Columns.Add(Conformidad)
        dtFennobex.Columns.Add(NumServicio)
        dtFennobex.Columns.Add(FechaGestion)
        dtFennobex.Columns.Add(TipoSolicitud)
        dtFennobex.Columns.Add(NroCuenta)
        dtFennobex.Columns.Add(Estado)
        dtFennobex.Columns.Add(CostoFijo)
        dtFennobex.Columns.Add(Materialbasico)
        dtFennobex.Columns.Add(Viaticos)
        dtFennobex.Columns.Add(MaterialAdicional)
        dtFennobex.Columns.Add(Pagable)
        dtFennobex.Columns.Add(Responsable)
        dtFennobex.Columns.Add(CostoEspecial)
        dtFennobex.Columns.Add(VariableTiempo)
        dtFennobex.Columns.Add(VariableCalidad)

    End Sub

    Public Sub MakeDataSetServicioFennobex()
        ' Lin is 1-based and also locates the new row: the row added at the end sits at index lin
        ' - 1. This relies on rows only ever being appended, never removed singly.
        Dim lin As Integer = dtFennobex.Rows.Count + 1
        Dim dtRowServicioFennobex As DataRow = dtFennobex.NewRow
        dtRowServicioFennobex("Lin") = lin
        dtFennobex.Rows.Add(dtRowServicioFennobex)
        dtFennobex.Rows(lin - 1)("CodServicioFennobex") = uno
        dtFennobex.Rows(lin - 1)("Conformidad") = dos
        dtFennobex.Rows(lin - 1)("NUMSERVICIO") = tres
        dtFennobex.Rows(lin - 1)("FechaGestion") = cuatro
        dtFennobex.Rows(lin - 1)("TipoSolicitud") = cinco
        dtFennobex.Rows(lin - 1)("NroCuenta") = seis
        dtFennobex.Rows(lin - 1)("Estado") = siete
        dtFennobex.Rows(lin - 1)("CostoFijo") = ocho
        dtFennobex.Rows(lin - 1)("Materialbasico") = nueve
        dtFennobex.Rows(lin - 1)("Viaticos") = diez
        dtFennobex.Rows(lin - 1)("MaterialAdicional") = once
        dtFennobex.Rows(lin - 1)("Pagable") = doce
        dtFennobex.Rows(lin - 1)("Responsable") = trece
        ' The last three sheet columns are not taken in order: column 15 (catorce) fills
        ' CostoEspecial, column 13 (quince) VariableTiempo and column 14 (dieciseis)
        ' VariableCalidad.
        dtFennobex.Rows(lin - 1)("CostoEspecial") = catorce
        dtFennobex.Rows(lin - 1)("VariableTiempo") = quince
        dtFennobex.Rows(lin - 1)("VariableCalidad") = dieciseis
    End Sub

	Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter moves on from the path to the sheet combo, as Enter in the combo moves on to
		' cmdAceptar.
		If KeyAscii = 13 Then
			FlatComboBox1.Focus()
		End If
		' A character code of 0 is marked handled, so it never reaches the text.
		If KeyAscii = 0 Then
			e.Handled = True
		End If
	End Sub

	Private Sub FlatComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FlatComboBox1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then
			cmdAceptar.Focus()
		End If
		If KeyAscii = 0 Then
			e.Handled = True
		End If
	End Sub

	''' <summary>
	''' A typed path is listed when focus leaves the box, just as a browsed one is; an empty box
	''' leaves the sheet list as it was.
	''' </summary>
	Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        directorio = TextBox1.Text
        If directorio <> "" Then
            FlatComboBox1.Items.Clear()
            Call LeerOtroT()
            Me.Refresh()
        End If
        FlatComboBox1.Focus()
    End Sub
	
End Class
