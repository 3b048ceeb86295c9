Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' "Importar Extracto de Cuenta": a bank statement read from a sheet (through the dialog
' PlanillaOrdenTrabajo) into IMPORTARDATOS and IMPORTARDATOSDETALLE, on an account of company 82
' (bank 2211).
Public Class PlanillaOrdenTrabajoExcel2Tests
    Inherits ContestaMensajes

    ''' <summary>
    ''' Runs the SQL batches that seed and clean the tables, and the scalar queries the tests check
    ''' against; each Insertar result is asserted True, so a failed batch stops the test at once.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion
    ''' <summary>
    ''' One fixed file in the temp folder: each Planilla call writes the workbook here,
    ''' Cargar_planilla points the dialog at it, and Limpiar deletes it.
    ''' </summary>
    Private ReadOnly archivo As String = Path.Combine(Path.GetTempPath(), "extracto2211.xlsx")
    ''' <summary>
    ''' The screen under test, shared by C, Pulsar, Nuevo and Lineas; each test must assign it
    ''' before calling them, and Limpiar closes it if it is still open.
    ''' </summary>
    Private pantalla As PlanillaOrdenTrabajoExcel2

    ''' <summary>
    ''' Cleans before seeding, so rows left by an interrupted run do not collide with the bank 2211
    ''' and account 2211-01 inserted here; the session company is set to 82 to match those rows.
    ''' </summary>
    Private Sub Sembrar()
        Limpiar()
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2211, 'B2211', 'BANCO 2211', 82) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (2211, 82, 1, '2211-01', 'CUENTA 2211')"))
        Principal.EmpCodigo = 82
        Principal.UsuCodigo = 1
    End Sub

    Private Sub Limpiar()
        ' On the first call of a test, pantalla may be Nothing, or already disposed if a previous
        ' test closed it.
        If pantalla IsNot Nothing AndAlso Not pantalla.IsDisposed Then pantalla.Close()
        File.Delete(archivo)
        ' Detail rows are deleted before IMPORTARDATOS because they are found through its
        ' CODOPERACION; with the header gone first, the subquery would match nothing and the
        ' detail rows would stay behind.
        Assert.True(f.Insertar("DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 2211) " & _
            "DELETE FROM IMPORTARDATOS WHERE CODBANCO = 2211 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 2211 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 2211"))
    End Sub

    ''' <summary>
    ''' Searches nested containers too; indexing (0) throws if no control has that name. The result
    ''' is Object, so callers can use members such as PerformClick, WinPopupMensaje or DataSource
    ''' through late binding.
    ''' </summary>
    Private Function C(ByVal nombre As String) As Object
        Return pantalla.Controls.Find(nombre, True)(0)
    End Function

    ' A click: the button takes the focus, then acts.
    Private Sub Pulsar(ByVal boton As String)
        ' Moving the focus first lets the field being edited lose it, as a real click would,
        ' before the click handler runs.
        C(boton).Focus()
        C(boton).PerformClick()
    End Sub

    ' The bank's statement sheet, with the columns the screen copies.
    Private Sub Planilla(ByVal ParamArray lineas()() As Object)
        ' Each call starts its own Excel instance through COM interop and ends it with Quit, so
        ' Excel must be installed where the tests run.
        Dim excel As New Microsoft.Office.Interop.Excel.Application
        Dim libro = excel.Workbooks.Add()
        Dim hoja As Microsoft.Office.Interop.Excel.Worksheet = libro.Worksheets(1)
        ' Row 1 holds these headers and the data starts at row 2, so each line passed must give
        ' its six values in this same column order; for example the second line goes to row 3.
        Dim columnas = {"Codoperacion", "comprobante", "Fecha_mov", "tipo_mov", "importeC", "importeD"}
        For col = 0 To columnas.Length - 1
            hoja.Cells(1, col + 1).Value = columnas(col)
            For l = 0 To lineas.Length - 1
                hoja.Cells(l + 2, col + 1).Value = lineas(l)(col)
            Next
        Next
        libro.SaveAs(archivo)
        excel.Quit()
    End Sub

    ' The link "load the statement" opens PlanillaOrdenTrabajo; there the sheet is chosen as its
    ' "..." button leaves it (the file and the workbook's sheets), and Aceptar pressed.
    Private Sub Cargar_planilla()
        ' The link is kept in a variable so the click lambda below can pass it both as the target
        ' and inside the event arguments.
        Dim enlace As LinkLabel = C("LinkLabel1")
        ' The first lambda fills and accepts the PlanillaOrdenTrabajo dialog that the second
        ' lambda's click opens.
        Respondiendo(Of PlanillaOrdenTrabajo)(Sub(abierta)
                                                  abierta.Controls.Find("TextBox1", True)(0).Text = archivo
                                                  Dim hojas = CType(abierta.Controls.Find("ComboBox1", True)(0), ComboBox)
                                                  ' The sheet list is filled by hand, so the name
                                                  ' given must be the name of the sheet in the
                                                  ' workbook that Planilla saved.
                                                  hojas.Items.Add("Hoja1")
                                                  hojas.SelectedIndex = 0
                                                  CType(abierta.Controls.Find("cmdAceptar", True)(0), Button).PerformClick()
                                              End Sub,
                                              Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(enlace, {New LinkLabelLinkClickedEventArgs(enlace.Links(0))}))
    End Sub

    ' A new import: the account and the day of the statement, typed as the searches leave them.
    Private Sub Nuevo(ByVal fecha As String)
        ' cmdNuevo is pressed before the fields are set, so the typed values are not cleared by
        ' starting a new record.
        Pulsar("cmdNuevo")
        ' Tag carries the bank's code, 2211 as seeded in BANCO, and Text carries its number
        ' 'B2211'.
        C("TextBox1").Tag = 2211 : C("TextBox1").Text = "B2211"
        C("TextBox2").Text = "2211-01"
        C("Fecha1").Text = fecha
    End Sub

    ''' <summary>
    ''' The grid's DataSource, converted to DataTable through late binding; this fails if the grid
    ''' is bound to anything else.
    ''' </summary>
    Private Function Lineas() As DataTable
        Return C("dgdetalle").DataSource
    End Function

    <Fact>
    Public Sub Extracto_se_importa_de_una_planilla_se_graba_y_muestra_sus_comprobantes_repetidos()
        Sembrar()
        Try
            pantalla = New PlanillaOrdenTrabajoExcel2
            pantalla.Show()
            Nuevo("20/12/2026")
            ' The import number the screen proposes, read now to compare it later with the
            ' NUMOPERACION that was saved.
            Dim numero As String = C("TextBox3").Text
            ' Three lines, of which two share voucher 601; that pair is what cmdverificar lists
            ' later.
            Planilla({"1", "8201", #12/16/2026#, "DEPOSITO", 800, 0}, {"2", "601", #12/18/2026#, "CHEQUE", 0, 1500.5}, {"3", "601", #12/18/2026#, "CHEQUE", 0, 1500.5})
            Cargar_planilla()
            ' All three lines are loaded: a voucher repeated inside the same sheet is not dropped
            ' when loading.
            Assert.Equal(3, Lineas().Rows.Count)
            Pulsar("cmdGrabar")
            Assert.Equal("Registro guardado correctamente", C("WinPopup1").WinPopupMensaje)
            Dim cod = f.ExecuteScalar("SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 2211 AND NUMCUENTA = '2211-01'")
            Assert.Equal(numero, f.ExecuteScalar("SELECT NUMOPERACION FROM IMPORTARDATOS WHERE CODOPERACION = " & cod))
            Assert.Equal("3", f.CONTADOR("CODOPERACION", "IMPORTARDATOSDETALLE", "CODOPERACION = " & cod))
            Assert.Equal("150050", f.ExecuteScalar("SELECT CAST(IMPORTED * 100 AS INT) FROM IMPORTARDATOSDETALLE WHERE CODOPERACION = " & cod & " AND LINEANUMERO = 2"))

            ' Browsed again, with the repeated voucher listed apart.
            Pulsar("cmdUltimo")
            Assert.Equal("2211-01", C("TextBox2").Text)
            Assert.Equal("CUENTA 2211", C("Label2").Text)
            Assert.Equal("CANTIDAD DE REGISTROS IMPORTADOS 3", C("Label5").Text)
            Assert.Equal(3, Lineas().Rows.Count)
            ' The verification lists each line whose voucher appears more than once, so both 601
            ' lines come back and 8201 does not.
            Pulsar("cmdverificar")
            Dim repetidos As DataTable = C("DgDetalle2").DataSource
            Assert.Equal({"601", "601"}, repetidos.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("comprobante"))).ToArray())

            Pulsar("cmdEliminar")
            Assert.Equal("Registro Eliminado", C("WinPopup1").WinPopupMensaje)
            Assert.Equal("0", f.CONTADOR("CODOPERACION", "IMPORTARDATOS", "CODBANCO = 2211"))
            Assert.Equal("0", f.CONTADOR("CODOPERACION", "IMPORTARDATOSDETALLE", "CODOPERACION = " & cod))
            ' The deletion asked for confirmation once; it was answered and recorded in Mensajes.
            Assert.Equal({"Esta seguro de eliminar los datos?"}, Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    ' While the import is changed, a click on a repeated voucher marks its first line in the detail.
    <Fact>
    Public Sub Un_comprobante_repetido_marca_su_linea_del_detalle()
        Sembrar()
        Try
            pantalla = New PlanillaOrdenTrabajoExcel2
            pantalla.Show()
            Nuevo("20/12/2026")
            Planilla({"1", "8201", #12/16/2026#, "DEPOSITO", 800, 0}, {"2", "601", #12/18/2026#, "CHEQUE", 0, 1500.5}, {"3", "601", #12/18/2026#, "CHEQUE", 0, 1500.5})
            Cargar_planilla()
            Pulsar("cmdGrabar")
            Pulsar("cmdUltimo")
            Pulsar("cmdModificar")
            Pulsar("cmdverificar")
            Dim repetidos As DataGrid = C("DgDetalle2")
            ' The bounds of row 0, column 0 of the repeated list; the point 2 pixels inside that
            ' cell is where the click lands.
            Dim celda = repetidos.GetCellBounds(0, 0)
            ' OnMouseUp is protected, so it is reached through reflection; this raises the grid's
            ' MouseUp as a left click on that cell.
            GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(repetidos, {New MouseEventArgs(MouseButtons.Left, 1, celda.X + 2, celda.Y + 2, 0)})
            Dim detalle As DataGrid = C("dgdetalle")
            ' Detail row 0 is voucher 8201, so row 1 is the first 601 line; row 2, the second 601,
            ' stays unselected.
            Assert.True(detalle.IsSelected(1))
            Assert.False(detalle.IsSelected(2))
            ' cmdModificar asked its confirmation once; cmdverificar asked none.
            Assert.Equal({"Esta seguro de modificar los datos?"}, Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Comprobante_ya_importado_y_sin_conciliar_no_se_carga_otra_vez()
        Sembrar()
        Try
            ' These columns take no type, so they hold strings, and the values below are given as
            ' text.
            Dim anterior As New DataTable
            For Each columna In {"fecha_mov", "comprobante", "tipo_mov", "importeC", "importeD"}
                anterior.Columns.Add(columna)
            Next
            anterior.Rows.Add("16/12/2026", "8201", "DEPOSITO", "800", "0")
            ' Saves an earlier import of voucher 8201 directly, without the screen, on company 82,
            ' bank 2211 and account 2211-01, under number OP2211.
            Assert.True(New SentOTFennobex.Orden().Insertar(82, 1, 2211, "2211-01", "OP2211", "19/12/2026", anterior))

            pantalla = New PlanillaOrdenTrabajoExcel2
            pantalla.Show()
            ' Buscar, the import chosen by its number: it is shown with its lines.
            Assert.Equal(1, Respondiendo(Of BuscadoresGrilla)(Elegir("OP2211"), Sub() Pulsar("cmdBuscar")))
            Assert.Equal("2211-01", C("TextBox2").Text)
            Assert.Equal("CANTIDAD DE REGISTROS IMPORTADOS 1", C("Label5").Text)
            Nuevo("20/12/2026")
            ' 8201 is already imported on this account and not reconciled, so only 8202 should
            ' reach the grid.
            Planilla({"1", "8201", #12/16/2026#, "DEPOSITO", 800, 0}, {"2", "8202", #12/17/2026#, "DEPOSITO", 900, 0})
            Cargar_planilla()
            Assert.Equal({"8202"}, Lineas().Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("comprobante"))).ToArray())

            ' Now the sheet holds only the voucher already imported, so there is nothing new to
            ' load.
            Planilla({"1", "8201", #12/16/2026#, "DEPOSITO", 800, 0})
            Cargar_planilla()
            Assert.Equal("Los datos que desea importar ya han sido registrado !!!", C("WinPopup1").WinPopupMensaje)
            ' The grid keeps the single row from the previous load instead of being emptied.
            Assert.Equal(1, Lineas().Rows.Count)
            ' This rejection is reported only through WinPopup1; no message box is shown.
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
