Imports System.IO
Imports Xunit

' Imported bank statements (SentOTFennobex.Orden) as PlanillaOrdenTrabajoExcel2 calls them,
' read from a sheet that the test writes through the Excel stand-in, on an account of their own
' (bank 1361).
Public Class OrdenTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly orden As New SentOTFennobex.Orden
    ''' <summary>
    ''' One fixed path in the temp folder, shared by every test here; Limpiar deletes it before and
    ''' after each test.
    ''' </summary>
    Private ReadOnly archivo As String = Path.Combine(Path.GetTempPath(), "extracto1361.xlsx")

    Private Sub Limpiar()
        File.Delete(archivo)
        ' Detail rows are reached through the headers of bank 1361, so they must go before those
        ' headers; the account and the bank follow.
        Assert.True(f.Insertar("DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 1361) " & _
            "DELETE FROM IMPORTARDATOS WHERE CODBANCO = 1361 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 1361 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 1361"))
    End Sub

    ' A statement sheet with the columns the detail loop of Insertar reads.
    Private Sub Planilla(ByVal ParamArray lineas()() As Object)
        Dim excel As New Microsoft.Office.Interop.Excel.Application
        Dim libro = excel.Workbooks.Add()
        Dim hoja As Microsoft.Office.Interop.Excel.Worksheet = libro.Worksheets(1)
        ' Row 1 takes these names as headers; each line passed must give its five values in this
        ' order.
        Dim columnas = {"fecha_mov", "comprobante", "tipo_mov", "importeC", "importeD"}
        For c = 0 To columnas.Length - 1
            hoja.Cells(1, c + 1).Value = columnas(c)
            For l = 0 To lineas.Length - 1
                ' Excel cells are 1-based and row 1 is the header: the second line's importeD goes
                ' to row 3, column 5.
                hoja.Cells(l + 2, c + 1).Value = lineas(l)(c)
            Next
        Next
        libro.SaveAs(archivo)
        excel.Quit()
    End Sub

    <Fact>
    Public Sub Extracto_de_una_planilla_se_importa_guarda_verifica_duplicados_modifica_y_borra()
        Limpiar()
        Try
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1361, 'B1361', 'BANCO 1361', 1) " & _
                "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1361, 1, 1, '1361-01', 'CUENTA 1361')"))
            ' The second and third lines are identical (voucher 601), which the duplicate checks
            ' below count.
            Planilla({#12/16/2026#, "8201", "DEPOSITO", 800, 0}, {#12/18/2026#, "601", "CHEQUE", 0, 1500.5}, {#12/18/2026#, "601", "CHEQUE", 0, 1500.5})
            ' Importar returns the sheet as a DataTable, one row per line, with the header cells
            ' as column names.
            Dim hoja = orden.Importar(archivo, "Hoja1", "")
            Assert.Equal(3, hoja.Rows.Count)
            Assert.Equal(#12/16/2026#, hoja.Rows(0)("fecha_mov"))
            Assert.Equal(1500.5, hoja.Rows(1)("importeD"))

            ' Saves a header with operation number OP1361 and its date as text, plus one detail
            ' line per row of the table.
            Assert.True(orden.Insertar(1, 1, 1361, "1361-01", "OP1361", "20/12/2026", hoja))
            Dim cod = f.ExecuteScalar("SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 1361")
            Assert.Contains(cod, orden.DsRecorrerCodigo(1).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("CODOPERACION"))))
            Dim cabecera = orden.DsRecorrerDescripcion(CLng(cod)).Rows(0)
            Assert.Equal("OP1361", cabecera("NUMOPERACION"))
            ' FECHA comes back as the same text given to Insertar, and FECHA_MOV as text in the
            ' same day/month/year form.
            Assert.Equal("20/12/2026", cabecera("FECHA"))
            Dim lineas = orden.DsRecorrerFilas(cod)
            Assert.Equal(3, lineas.Rows.Count)
            Assert.Equal("16/12/2026", lineas.Rows(0)("FECHA_MOV"))
            Assert.Equal(800D, CDec(lineas.Rows(0)("IMPORTEC")))
            Assert.Equal(1500.5D, CDec(lineas.Rows(1)("IMPORTED")))
            ' The duplicate checks: a voucher already imported for the account and not yet
            ' reconciled, and the vouchers repeated within one import.
            Assert.Equal(2, orden.DsVerifica("1361", "1361-01", "601").Rows.Count)
            Assert.Equal(0, orden.DsVerifica("1361", "1361-01", "602").Rows.Count)
            ' The two 601 lines repeated within this one import.
            Assert.Equal(2, orden.DsRecorrerDetalleDuplicados(CLng(cod)).Rows.Count)

            ' Modified with the form's grid (text columns) without the repeated line.
            Dim detalle As New DataTable
            ' Every column is text, as in the form's grid, so amounts arrive as strings.
            For Each columna In {"Lin", "Codoperacion", "NumOperacion", "Fecha_mov", "comprobante", "tipo_mov", "importeC", "importeD"}
                detalle.Columns.Add(columna)
            Next
            detalle.Rows.Add("1", cod, "", "16/12/2026", "8201", "DEPOSITO", "800", "")
            ' Empty text for the amount not given, and "1.500,50" with a dotted thousands
            ' separator and a decimal comma, read back below as 1500.5.
            detalle.Rows.Add("2", cod, "", "18/12/2026", "601", "CHEQUE", "", "1.500,50")
            ' Modificar replaces the lines with the two in detalle, so the repeated 601 line is
            ' gone.
            Assert.True(orden.Modificar(cod, "1361-01", 1, 1, detalle))
            Assert.Equal(0, orden.DsRecorrerDetalleDuplicados(CLng(cod)).Rows.Count)
            Assert.Equal(1500.5D, CDec(orden.DsRecorrerFilas(cod).Rows(1)("IMPORTED")))

            ' A reconciled line: the form then refuses to modify or delete the import, and the
            ' voucher no longer counts as pending.
            Assert.Equal(0, orden.DsValidarparaEliminar(CLng(cod)).Rows.Count)
            Assert.True(f.Insertar("UPDATE IMPORTARDATOSDETALLE SET REALIZADO = 1 WHERE CODOPERACION = " & cod & " AND COMPROBANTENRO = '601'"))
            Assert.Equal(1, orden.DsValidarparaEliminar(CLng(cod)).Rows.Count)
            Assert.Equal(0, orden.DsVerifica("1361", "1361-01", "601").Rows.Count)

            ' Removes the header and its lines; CONTADOR returns the count as text.
            Assert.True(orden.Eliminar(cod, detalle, 1, 1))
            Assert.Equal("0", f.CONTADOR("CODOPERACION", "IMPORTARDATOS", "CODBANCO = 1361"))
            Assert.Equal("0", f.CONTADOR("CODOPERACION", "IMPORTARDATOSDETALLE", "CODOPERACION = " & cod))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Una_celda_de_importe_vacia_se_guarda_como_cero()
        Limpiar()
        Try
            ' Nothing leaves the importeC cell empty; the assertions below show it stored as 0.
            Planilla({#12/16/2026#, "8203", "DEPOSITO", Nothing, 500})
            Assert.True(orden.Insertar(1, 1, 1361, "1361-01", "OP1363", "20/12/2026", orden.Importar(archivo, "Hoja1", "")))
            Dim linea = orden.DsRecorrerFilas(f.ExecuteScalar("SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 1361")).Rows(0)
            Assert.Equal(0D, CDec(linea("IMPORTEC")))
            Assert.Equal(500D, CDec(linea("IMPORTED")))
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Extracto_con_un_importe_que_no_es_numero_no_deja_cabecera_ni_lineas()
        Limpiar()
        Try
            ' The second line's importeD is text, not a number.
            Planilla({#12/16/2026#, "8202", "DEPOSITO", 800, 0}, {#12/18/2026#, "603", "CHEQUE", 0, "mil quinientos"})
            Assert.False(orden.Insertar(1, 1, 1361, "1361-01", "OP1362", "20/12/2026", orden.Importar(archivo, "Hoja1", "")))
            Assert.Single(Mensajes)
            Assert.Equal("0", f.CONTADOR("CODOPERACION", "IMPORTARDATOS", "CODBANCO = 1361"))
            ' Not even the valid first line (voucher 8202) is left, so the failed import keeps
            ' neither header nor lines.
            Assert.Equal("0", f.CONTADOR("CODOPERACION", "IMPORTARDATOSDETALLE", "COMPROBANTENRO = '8202'"))
        Finally
            Limpiar()
        End Try
    End Sub
End Class
