Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' "Exportar Datos No Conciliados de la Planilla Excel": the lines of an imported bank statement that
' the automatic reconciliation left unmatched, saved to the workbook the user names. Company 84's
' account CTA-2400 (bank 2400, numbered B2400), its statement of 31/03/2026 with three such lines.
Public Class ExportarDatosPlanillaTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    ''' <summary>
    ''' The workbook goes to the temp folder under a fixed name and is deleted before and after each
    ''' test. File.Exists therefore only sees what this run exported.
    ''' </summary>
    Private ReadOnly archivo As String = Path.Combine(Path.GetTempPath(), "ExportarDatosPlanilla84.xls")

    Private Sub Ejecutar(ByVal sql As String)
        ' The SQL itself is the assertion message, so a failing batch is shown in the test output.
        Assert.True(f.Insertar(sql), sql)
    End Sub

    Private Sub Borrar()
        ' Deletes, in order, the detail lines of operation 2400, then company 84's statement
        ' headers, accounts and banks.
        Ejecutar("DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION = 2400 DELETE FROM IMPORTARDATOS WHERE CODEMPRESA = 84 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 84 DELETE FROM BANCO WHERE CODEMPRESA = 84")
        ' File.Delete does not throw when the file is absent, so Borrar also works before the
        ' first export.
        File.Delete(archivo)
    End Sub

    Private Function Abrir() As ExportarDatosPlanilla
        Borrar()
        ' Placeholders are line number, voucher, movement date, type, IMPORTED and IMPORTEC. The
        ' trailing space keeps the formatted statements apart once they are joined into one batch.
        Dim linea = "INSERT INTO IMPORTARDATOSDETALLE (CODOPERACION, LINEANUMERO, COMPROBANTENRO, FECHA_MOV, TIPO_MOV, IMPORTED, IMPORTEC) VALUES (2400, {0}, '{1}', '{2}', '{3}', {4}, {5}) "
        ' One batch seeds the bank, its account, the statement header of operation 2400 and three
        ' detail lines. Voucher 9997 is a cheque of 10000 in IMPORTED, 9998 a deposit of 20000 in
        ' IMPORTEC, and 9999 a debit of 77000 in IMPORTED.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2400, 'B2400', 'BANCO 2400', 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA-2400', 'CUENTA 2400', 2400, 1, 84) " &
                 "INSERT INTO IMPORTARDATOS (CODOPERACION, CODBANCO, NUMCUENTA, FECHA, NUMOPERACION, CODEMPRESA) VALUES (2400, 2400, 'CTA-2400', '31/03/2026', 'OP-2400', 84) " &
                 String.Format(linea, 1, "9997", "10/03/2026", "CHEQUE", 10000, 0) &
                 String.Format(linea, 2, "9998", "12/03/2026", "DEPOSITO", 0, 20000) &
                 String.Format(linea, 3, "9999", "20/03/2026", "DEBITO", 77000, 0))
        Principal.EmpCodigo = 84
        Dim ventana As New ExportarDatosPlanilla
        ventana.Show()
        ' The filters are the bank number, the account number and the same day as both start and
        ' end, so the range covers only the seeded statement.
        Escribir(ventana, "TextBox1", "B2400")
        Escribir(ventana, "TextBox2", "CTA-2400")
        Escribir(ventana, "TextBox4", "31/03/2026")
        Escribir(ventana, "TextBox5", "31/03/2026")
        Return ventana
    End Function

    ' Answers the screen's save dialog: the file typed and Save, or Cancel.
    Private Shared Function Guardar(ByVal ventana As Form, ByVal nombre As String) As Action(Of Form)
        ' Runs while the save dialog is up. It reads the form's non-public dlExportar property and
        ' the dialog's private controls by reflection to type the name and click.
        Return Sub(dialogo)
                   Dim archivoDialogo = CType(ventana.GetType().GetProperty("dlExportar", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ventana), FileDialog)
                   Dim campo = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(archivoDialogo)
                   ' Nothing means the user cancels. Any other value is typed as the file name and
                   ' then saved.
                   If nombre Is Nothing Then
                       CType(campo("cancelButton"), Button).PerformClick()
                   Else
                       CType(campo("fileNameComboBox"), ComboBox).Text = nombre
                       CType(campo("openSaveButton"), Button).PerformClick()
                   End If
               End Sub
    End Function

    Private Shared Function EsDialogoDeArchivo(ByVal dialogo As Form) As Boolean
        ' Picks out the save dialog by its runtime type name rather than by title or owner.
        Return dialogo.GetType().Name = "DialogForm"
    End Function

    <Fact>
    Public Sub Exportar_guarda_bajo_el_encabezado_cada_linea_sin_conciliar()
        Dim ventana = Abrir()
        Try
            ' Expects 1 from Respondiendo: the save dialog came up once and got the temp path.
            Assert.Equal(1, Respondiendo(Of Form)(Guardar(ventana, archivo), Sub() Pulsar(ventana, "cmdexportar"), AddressOf EsDialogoDeArchivo))
            Dim hoja As Microsoft.Office.Interop.Excel.Worksheet = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(archivo).Worksheets(1)
            ' fila(n) reads columns 1 to 7 of row n as text. An empty cell gives "" because
            ' Convert.ToString of Nothing returns an empty string.
            Dim fila = Function(n As Integer) Enumerable.Range(1, 7).Select(Function(c) Convert.ToString(hoja.Cells(n, c).Value)).ToArray()
            Assert.Equal({"NºComprobante", "Fecha_Mov", "Descripcion-Cta-Banco", "Tipo_Mov", "Importe_C", "Importe_D", "Motivo"}, fila(1))
            ' The cheque's 10000, stored in IMPORTED, lands under Importe_D, with 0 under
            ' Importe_C. The description joins the bank name and the account number.
            Assert.Equal({"9997", "10/03/2026", "BANCO 2400 - CTA-2400", "CHEQUE", "0", "10000", "SIN MOVIMIENTO REGISTRADO"}, fila(2))
            Assert.Equal("9998", fila(3)(0))
            Assert.Equal("9999", fila(4)(0))
            ' An empty sixth... row five shows exactly three lines were exported, in voucher
            ' order, under the header.
            Assert.Equal("", fila(5)(0))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_archivo_elegido_no_exporta_y_lo_dice()
        Dim ventana = Abrir()
        Try
            ' With Cancel the dialog still comes up exactly once.
            Assert.Equal(1, Respondiendo(Of Form)(Guardar(ventana, Nothing), Sub() Pulsar(ventana, "cmdexportar"), AddressOf EsDialogoDeArchivo))
            ' The no-directory notice must be the only message, and no file may be written.
            Assert.Equal({"No ha Seleccionado directorio para exportar"}, Mensajes)
            Assert.False(File.Exists(archivo))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
