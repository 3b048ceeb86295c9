Imports System.Windows.Forms
Imports Xunit

' "Conciliación Automatica": matches the debits and deposits of a bank account with the lines of
' the statement imported for it, and undoes it. Company 84's account CTA-2400 (bank 2400, numbered
' B2400): cheque 2400 for 150.000 due on 10/03/2026 and deposit 2400 of 400.000 in cheques and
' 100.000 cash on 14/03; its statement of 31/03/2026 has their two lines and a debit 9999 of
' 77.000 that the books do not have.
Public Class ConciliacionAutomaticaTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Ejecutar(ByVal sql As String)
        Assert.True(f.Insertar(sql), sql)
    End Sub

    ''' <summary>
    ''' Deletes statement lines first, by the operation 2400 that Sembrar gives them, then the
    ''' statement header, the movements, the types, accounts and bank, and company 84's audit rows.
    ''' </summary>
    Private Sub Borrar()
        Ejecutar("DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION = 2400 DELETE FROM IMPORTARDATOS WHERE CODEMPRESA = 84 " &
                 "DELETE FROM DEBITOS WHERE CODEMPRESA = 84 DELETE FROM CREDITOS WHERE CODEMPRESA = 84 " &
                 "DELETE FROM TIPODEBITO WHERE CODEMPRESA = 84 DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 84 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 84 DELETE FROM BANCO WHERE CODEMPRESA = 84 " &
                 "DELETE FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 84")
    End Sub

    ' The book movements, reconciled on conciliacion (SQL: a date or NULL), and the statement.
    Private Sub Sembrar(ByVal conciliacion As String, ByVal conExtracto As Boolean)
        Borrar()
        ' conciliacion goes into the SQL as written, so callers pass "NULL" or a quoted date. The
        ' first two statement lines follow it: REALIZADO is NULL when the movements are
        ' unreconciled and 1 when they are reconciled, while the third line stays NULL either way.
        Dim realizado = If(conciliacion = "NULL", "NULL", "1")
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2400, 'B2400', 'BANCO 2400', 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA-2400', 'CUENTA 2400', 2400, 1, 84) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (2400, '1', 'CHEQUE 84', 1, 84) " &
                 "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (2400, 'DEP', 'DEPOSITO 84', 84) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, FECHACONCILIACION, IMPORTE, NOMBREBENE, CODTIPODEBITO, ANULADO) " &
                 "VALUES (2400, 84, 2400, 'CTA-2400', 2400, '05/03/2026', '10/03/2026', " & conciliacion & ", 150000, 'JUAN PEREZ', 2400, 0) " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, CODMONEDA, CODTIPOCREDITO, NUMDEPOSITO, FECHA, FECHACONCILIACION, IMPORTE, EFECTIVO, DETALLE) " &
                 "VALUES (2400, 84, 2400, 'CTA-2400', 1, 2400, 2400, '14/03/2026', " & conciliacion & ", 400000, 100000, 'COBRANZAS')")
        If conExtracto Then
            Ejecutar("INSERT INTO IMPORTARDATOS (CODOPERACION, CODBANCO, NUMCUENTA, FECHA, NUMOPERACION, CODEMPRESA) VALUES (2400, 2400, 'CTA-2400', '31/03/2026', 'OP-2400', 84) " &
                     "INSERT INTO IMPORTARDATOSDETALLE (CODOPERACION, LINEANUMERO, COMPROBANTENRO, FECHA_MOV, TIPO_MOV, IMPORTED, IMPORTEC, REALIZADO) VALUES (2400, 1, '2400', '10/03/2026', 'CHEQUE', 150000, 0, " & realizado & ") " &
                     "INSERT INTO IMPORTARDATOSDETALLE (CODOPERACION, LINEANUMERO, COMPROBANTENRO, FECHA_MOV, TIPO_MOV, IMPORTED, IMPORTEC, REALIZADO) VALUES (2400, 2, '2400', '14/03/2026', 'DEPOSITO', 0, 500000, " & realizado & ") " &
                     "INSERT INTO IMPORTARDATOSDETALLE (CODOPERACION, LINEANUMERO, COMPROBANTENRO, FECHA_MOV, TIPO_MOV, IMPORTED, IMPORTEC, REALIZADO) VALUES (2400, 3, '9999', '20/03/2026', 'DEBITO', 77000, 0, NULL)")
        End If
    End Sub

    ' The screen with the account, the range 01/03 to 31/03/2026 and the reconciliation date
    ' 31/03/2026 typed in.
    Private Function Abrir() As ConciliacionAutomatica
        ' The user is set here, and the reports carry it.
        Principal.EmpCodigo = 84
        Principal.EmpDescripcion = "EMPRESA 84"
        Principal.UsuCodigo = 1
        Principal.UsuDescripcion = "admin"
        Dim ventana As New ConciliacionAutomatica
        ventana.Show()
        ' The bank is typed by its number, B2400, not by its code 2400.
        Escribir(ventana, "TextBox1", "B2400")
        Escribir(ventana, "TextBox2", "CTA-2400")
        Escribir(ventana, "TextBox3", "01/03/2026")
        Escribir(ventana, "TextBox4", "31/03/2026")
        ' TextBox5 holds the date the tests expect the reconciled movements to receive.
        Escribir(ventana, "TextBox5", "31/03/2026")
        Return ventana
    End Function

    ''' <summary>
    ''' Returns the reconciliation date of row 2400 as dd/mm/yyyy, or "" when it is NULL, so both
    ''' set and unset compare as strings.
    ''' </summary>
    Private Function Conciliacion(ByVal tabla As String, ByVal clave As String) As String
        Return f.ExecuteScalar("SELECT ISNULL(CONVERT(VARCHAR(10), FECHACONCILIACION, 103), '') FROM " & tabla & " WHERE " & clave & " = 2400")
    End Function

    <Fact>
    Public Sub Conciliar_concilia_lo_que_esta_en_el_extracto_y_muestra_lo_que_falta()
        Sembrar("NULL", True)
        Dim ventana = Abrir()
        Try
            ' One confirm is answered Yes; both movements then take 31/03/2026 from TextBox5.
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdAceptar")))
            Assert.Equal("31/03/2026", Conciliacion("DEBITOS", "CODDEBITO"))
            Assert.Equal("31/03/2026", Conciliacion("CREDITOS", "CODCREDITO"))
            Assert.Equal({"Proceso realizado correctamente", "Proceso realizado correctamente"}, Mensajes)
            ' What the statement has and the books do not.
            Dim fila = Filas(Informe()).Single()
            Assert.Equal("9999", fila("Campo1"))
            Assert.Equal(77000D, CDec(fila("Numero2")))
            Assert.Equal("SIN MOVIMIENTO REGISTRADO", fila("Campo6"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_extracto_importado_no_pregunta_ni_concilia()
        Sembrar("NULL", False)
        Dim ventana = Abrir()
        Try
            ' With no statement imported, no confirm is shown and zero are answered.
            Assert.Equal(0, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdAceptar")))
            Assert.Equal({"Noy hay  procesos para conciliar"}, Mensajes)
            ' The debit keeps a NULL date, and no report is produced.
            Assert.Equal("", Conciliacion("DEBITOS", "CODDEBITO"))
            Assert.Empty(Informes())
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Desconciliar_libera_lo_conciliado_con_el_extracto()
        Sembrar("'31/03/2026'", True)
        Dim ventana = Abrir()
        Try
            ' Button1 undoes the reconciliation, after one confirm answered Yes.
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "Button1")))
            Assert.Equal("", Conciliacion("DEBITOS", "CODDEBITO"))
            Assert.Equal("", Conciliacion("CREDITOS", "CODCREDITO"))
            ' The statement's lines left unmatched, the released and the one never matched.
            Assert.Equal("CANTIDAD LIBERADA  3 !!!! ", Mensajes.Last())
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Ver_los_conciliados_muestra_lo_conciliado_en_la_fecha_de_conciliacion()
        Sembrar("'31/03/2026'", True)
        Dim ventana = Abrir()
        Try
            ' The link is followed, not pressed; its report lists what is reconciled for the
            ' account on 31/03/2026.
            Seguir(ventana, "LinkLabel2")
            Dim ds = Informe()
            ' Ventanas.Filas is written in full because the local filas, since VB names ignore
            ' case, hides the Filas helper inside this method.
            Dim filas = Ventanas.Filas(ds)
            Assert.Equal(2, filas.Length)
            Assert.Equal(150000D, CDec(filas.Single(Function(r) CStr(r("Campo5")) = "1")("Numero10")))
            Assert.Equal(500000D, CDec(filas.Single(Function(r) CStr(r("Campo5")) = "2")("Numero3")))
            Assert.All(filas, Sub(r) Assert.Equal("Conciliado", r("Campo11")))
            Dim cabecera = Ventanas.Filas(ds, "Cabecera").Single()
            ' The header carries the bank's number and description.
            Assert.Equal("B2400", cabecera("Campo2"))
            Assert.Equal("BANCO 2400", cabecera("Campo3"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
