Imports System.Windows.Forms
Imports Xunit

' "Desconciliación de Cheques": finds one of company 84's reconciled cheques, clears its
' reconciliation date, lists the debits and prints the cheque. The cheque: 2400 of account
' CTA-2400 (bank 2400), reconciled on 10/04/2026, debit type 2400 numbered "1" (the program's
' cheque type, ElriVo.xml's TipoCh), whose chequebook has voucher type 2401.
Public Class DesConciChequeTests
    Inherits CierraMensajes

    ''' <summary>
    ''' Used by the seeding helpers and by the final checks that read DEBITOS directly; xUnit
    ''' creates a new instance for each test.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' A failed statement stops the test at once, with the whole batch as the assertion message so
    ''' the failing SQL shows in the result.
    ''' </summary>
    Private Sub Ejecutar(ByVal sql As String)
        Assert.True(f.Insertar(sql), sql)
    End Sub

    Private Sub Borrar()
        ' One batch, limited to company 84, that removes the rows pointing at others first:
        ' printer rows, chequebook and debits, then the types, the account and the bank last.
        Ejecutar("DELETE FROM DETPC WHERE CODEMPRESA = 84 DELETE FROM CHEQUERA WHERE CODEMPRESA = 84 DELETE FROM DEBITOS WHERE CODEMPRESA = 84 " &
                 "DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 84 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 84 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 84 DELETE FROM BANCO WHERE CODEMPRESA = 84")
    End Sub

    Private Sub Sembrar()
        ' Clearing first means rows left by a run that stopped before its Finally cannot collide
        ' with these fixed codes.
        Borrar()
        ' Debit type '1' matches the Tcheque set in Abrir. The chequebook ties bank, account and
        ' cheque type 2400 to voucher type 2401, and the print test's DETPC row keys on that
        ' voucher type.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2400, 'B2400', 'BANCO 2400', 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA-2400', 'CUENTA 2400', 2400, 1, 84) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (2400, '1', 'CHEQUE 84', 1, 84) " &
                 "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (2400, '2400', 'AL DIA 84', 84) " &
                 "INSERT INTO CHEQUERA (CODBANCO, NUMCUENTA, CODTIPOCHEQUE, CODCOMPROBANTE, NOMREPORT, CODEMPRESA) VALUES (2400, 'CTA-2400', 2400, 2401, 'CheGenerico', 84) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, FECHACONCILIACION, IMPORTE, COTIZACION1, COTIZACION2, NOMBREBENE, NUMCEDULA, " &
                 "CODTIPODEBITO, CODTIPOCHEQUE, CODUSUARIO, DEBITADO, ANULADO) " &
                 "VALUES (2400, 84, 2400, 'CTA-2400', 2400, '05/03/2026', '05/04/2026', '10/04/2026', 150000, 1, 1, 'JUAN PEREZ', '2400', 2400, 2400, 1, 0, 0)")
    End Sub

    Private Function Abrir() As DesConciCheque
        ' Company 84, branch 0 and this machine address are the values the print test's DETPC row
        ' carries, so its printer lookup can find that row.
        Principal.EmpCodigo = 84
        Principal.EmpDescripcion = "EMPRESA 84"
        Principal.SucCodigo = 0
        Principal.IpMaquina = "10.0.0.84"
        ' What the program's start reads from ElriVo.xml (TipoCh).
        Principal.Tcheque = "1"
        Dim ventana As New DesConciCheque
        ventana.Show()
        Return ventana
    End Function

    ' Buscar, choosing the reconciled cheque 2400 in the search's list.
    Private Shared Sub Buscar(ByVal ventana As Form)
        ' Exactly one search grid must open during the click, and it is answered by picking the
        ' row for 2400.
        Assert.Equal(1, Respondiendo(Of BuscadoresGrilla)(Elegir("2400"), Sub() Pulsar(ventana, "cmdBuscar")))
    End Sub

    <Fact>
    Public Sub Buscar_Modificar_y_Grabar_quitan_la_conciliacion_del_cheque()
        Sembrar()
        Dim ventana = Abrir()
        Try
            Buscar(ventana)
            ' The box showing 2400 proves the search loaded the cheque before anything is changed.
            Assert.Equal("2400", Caja(ventana, "TextBox3").Text)
            Pulsar(ventana, "cmdModificar")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", Aviso(ventana))
            ' Style 103 would render a kept date as dd/mm/yyyy text. ISNULL turns a cleared date
            ' into an empty string, so the check passes only if the reconciliation was removed.
            Assert.Equal("", f.ExecuteScalar("SELECT ISNULL(CONVERT(VARCHAR(10), FECHACONCILIACION, 103), '') FROM DEBITOS WHERE CODDEBITO = 2400"))
        Finally
            ' The window may already have closed itself, and Close on a disposed form throws,
            ' which would skip Borrar.
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Reporte_muestra_los_debitos_de_la_empresa()
        Sembrar()
        Dim ventana = Abrir()
        Try
            Pulsar(ventana, "cmdReporte")
            ' Single fails unless the report has exactly one row; that holds because company 84
            ' has only the seeded debit.
            Dim fila = Filas(Informe()).Single()
            Assert.Equal("2400", fila("Campo3"))
            Assert.Equal("CHEQUE 84", fila("Campo2"))
            Assert.Equal("JUAN PEREZ", fila("Campo11"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Imprimir_un_cheque_pregunta_y_busca_la_impresora_del_tipo_de_comprobante_de_la_chequera()
        Sembrar()
        ' Voucher type 2401, company 84, branch 0 and the machine address set in Abrir: the
        ' printer row that the cheque's chequebook leads to.
        Ejecutar("INSERT INTO DETPC (CODCOMPROBANTE, CODEMPRESA, CODSUCURSAL, IP, IMPRESORA) VALUES (2401, 84, 0, '10.0.0.84', 'IMPRESORA 2400')")
        Dim ventana = Abrir()
        Try
            Buscar(ventana)
            ' A cheque (the program's cheque type): the screen asks, then sends it to the printer
            ' found, which is not installed here, so it stays open.
            Dim pregunta As String = ""
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Sub(m)
                                                             ' The question is read before the dialog is
                                                             ' answered, while its label still exists.
                                                             pregunta = Control(Of Label)(m, "lblMensaje").Text
                                                             m.AcceptButton.PerformClick()
                                                         End Sub, Sub() Pulsar(ventana, "debi")))
            Assert.Equal("Desea imprimir este Comprobante", pregunta)
            ' The printer named in DETPC is not installed, so the screen reports that no printer
            ' was selected and stays open.
            Assert.Equal("No ha seleccionado una impresora", Aviso(ventana))
            Assert.False(ventana.IsDisposed)
            ' With no printer for it the screen says so and closes.
            Ejecutar("DELETE FROM DETPC WHERE CODEMPRESA = 84")
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "debi")))
            ' On this path the screen closes itself, which is why Finally checks IsDisposed.
            Assert.True(ventana.IsDisposed)
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
