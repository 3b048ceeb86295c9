Imports System.IO
Imports System.Windows.Forms
Imports Xunit

' "Selección de planilla de excel de fennobex": the services of a Fennobex sheet read (through
' SentOTFennobex.Orden.Importar) into dtFennobex, for company 82 (services 2221-2223).
Public Class PlanillaServicioFennobexTests
    Inherits ContestaMensajes

    ''' <summary>
    ''' Runs the SQL that clears company 82's services and the one that seeds an existing service,
    ''' and gives the highest code the first test relies on.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly archivo As String = Path.Combine(Path.GetTempPath(), "fennobex2221.xlsx")
    ''' <summary>
    ''' Replaced by each Leer call, which creates a new screen; Limpiar closes it if it is still
    ''' open.
    ''' </summary>
    Private pantalla As PlanillaServicioFennobex

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the company is set to 82 before every test;
    ''' Limpiar deletes rows by that same company.
    ''' </summary>
    Public Sub New()
        Principal.EmpCodigo = 82
    End Sub

    Private Sub Limpiar()
        If pantalla IsNot Nothing AndAlso Not pantalla.IsDisposed Then pantalla.Close()
        File.Delete(archivo)
        ' Deletes every service of company 82, not only codes 2221 to 2224.
        Assert.True(f.Insertar("DELETE FROM SERVICIOFENNOBEX WHERE CODEMPRESA = 82"))
    End Sub

    Private Function C(ByVal nombre As String) As Object
        Return pantalla.Controls.Find(nombre, True)(0)
    End Function

    ' Fennobex's sheet: a line a service, the columns in the order the screen reads them, and a
    ' last line of totals.
    Private Sub Planilla(ByVal ParamArray servicios()() As Object)
        Dim excel As New Microsoft.Office.Interop.Excel.Application
        Dim libro = excel.Workbooks.Add()
        Dim hoja As Microsoft.Office.Interop.Excel.Worksheet = libro.Worksheets(1)
        Dim columnas = {"Codigo", "Conformidad", "Servicio", "FechaGestion", "TipoSolicitud", "Cuenta", "Estado", "CostoFijo", _
                        "MaterialBasico", "Viaticos", "MaterialAdicional", "Pagable", "Responsable", "VariableTiempo", "VariableCalidad", "CostoEspecial"}
        ' A totals line is appended with TOTAL under TipoSolicitud and 230000 under CostoFijo, the
        ' sum of the first test's 150000 and 80000; the expected row counts show it is never
        ' loaded as a service.
        Dim lineas = servicios.Concat({New Object() {Nothing, Nothing, Nothing, Nothing, "TOTAL", Nothing, Nothing, 230000}}).ToArray()
        For col = 0 To columnas.Length - 1
            hoja.Cells(1, col + 1).Value = columnas(col)
            For l = 0 To lineas.Length - 1
                ' The totals line has only 8 values, so its remaining cells are left empty instead
                ' of indexing past its end.
                If col < lineas(l).Length Then hoja.Cells(l + 2, col + 1).Value = lineas(l)(col)
            Next
        Next
        libro.SaveAs(archivo)
        excel.Quit()
    End Sub

    ' The file typed in its box; leaving the box (Enter goes to the sheet list) lists the
    ' workbook's sheets. Then Aceptar, and Yes to "Verifico el orden de la planilla?".
    Private Function Leer(ByVal libro As String) As Object
        pantalla = New PlanillaServicioFennobex
        pantalla.Show()
        ' Taken before the click, because a successful load closes and disposes the screen.
        Dim aviso = C("WinPopup1")
        C("TextBox1").Focus()
        C("TextBox1").Text = libro
        C("FlatComboBox1").Focus()
        C("cmdAceptar").Focus()
        C("cmdAceptar").PerformClick()
        Return aviso
    End Function

    <Fact>
    Public Sub Servicios_de_la_planilla_se_cargan_en_dtFennobex()
        Limpiar()
        Try
            Planilla({2221, "SI", 2221, #12/16/2026#, "INSTALACION", 5501, "CERRADO", 150000, 20000, 10000, 0, "SI", "JUAN PEREZ", 1, 2, 3}, _
                     {Nothing, "SI", 2222, #12/17/2026#, "REPARACION", 5502, "CERRADO", 80000, 0, 10000, 5000, "NO", "ANA GOMEZ", 0, 0, 0})
            ' Read before the load, since the second service has no code in the sheet and is given
            ' this next free value.
            Dim siguiente = f.Maximo("CODSERVICIO", "SERVICIOFENNOBEX") + 1
            Dim aviso = Leer(archivo)
            Dim servicios = pantalla.dtFennobex
            ' After a successful load the screen is disposed, but its dtFennobex table can still
            ' be read.
            Assert.True(pantalla.IsDisposed)
            Assert.Equal(2, servicios.Rows.Count)
            Dim primero = servicios.Rows(0)
            ' Skip(1) leaves out the table's first column. The sheet's VariableTiempo 1,
            ' VariableCalidad 2 and CostoEspecial 3 come back as "3", "1", "2", so the table's
            ' last three columns are in a different order from the sheet's.
            Assert.Equal({"2221", "SI", "2221", "16/12/2026", "INSTALACION", "5501", "CERRADO", "150000", "20000", "10000", "0", "SI", "JUAN PEREZ", "3", "1", "2"}, _
                         primero.ItemArray.Skip(1).Select(Function(v) CStr(v)).ToArray())
            ' With no code of its own, a service takes the next one free.
            Assert.Equal(CStr(siguiente), servicios.Rows(1)("CodServicioFennobex"))
            Assert.Equal("2222", servicios.Rows(1)("NUMSERVICIO"))
            ' With no service skipped, the count goes to the popup, including its trailing space.
            Assert.Equal("Fueron cargados 2 registros... ", aviso.WinPopupMensaje)
            Assert.Equal({"Verifico el orden de la planilla?"}, Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Servicio_ya_registrado_no_se_vuelve_a_cargar()
        Limpiar()
        Try
            ' Service 2223 is already registered for company 82, with NUMSERVICIO '2223'.
            Assert.True(f.Insertar("INSERT INTO SERVICIOFENNOBEX (CODSERVICIO, CODSERVICIOFENNOBEX, NUMSERVICIO, CODEMPRESA) VALUES (2223, 2223, '2223', 82)"))
            Planilla({2223, "SI", 2223, #12/16/2026#, "INSTALACION", 5501, "CERRADO", 150000, 0, 0, 0, "SI", "JUAN PEREZ", 0, 0, 0}, _
                     {2224, "SI", 2224, #12/17/2026#, "REPARACION", 5502, "CERRADO", 80000, 0, 0, 0, "SI", "ANA GOMEZ", 0, 0, 0})
            Leer(archivo)
            Assert.Equal({"2224"}, pantalla.dtFennobex.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NUMSERVICIO"))).ToArray())
            ' When a service is skipped, the count is shown in a message box with a request to
            ' check the data, instead of in the popup.
            Assert.Equal({"Verifico el orden de la planilla?", "Fueron cargados 1 registros, verifique datos cargados"}, Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_planilla_pide_su_ubicacion_y_no_lee()
        Limpiar()
        Try
            ' An empty path: the confirmation is still asked first, then the location is
            ' requested.
            Leer("")
            ' The screen stays open and nothing is read into dtFennobex.
            Assert.False(pantalla.IsDisposed)
            Assert.Equal(0, pantalla.dtFennobex.Rows.Count)
            Assert.Equal({"Verifico el orden de la planilla?", "Ingrese la Ubicación del Archivo"}, Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
