Imports Xunit

' Deposits (SentCreditos) as CreditosEgresos, Creditos, ConciliacionCreditos and
' DesconciliacionCreditos call them, on a bank, account, received cheque and banknotes of their
' own (codes 1311).
Public Class SentCreditosTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly creditos As New SentCreditos.SentCreditos

    ''' <summary>
    ''' Clears leftovers first. It then adds the bank, account and deposit type, two banknotes of
    ''' 50000 and 100000, a cheque state, and one received cheque, CH1311 of 500, that deposits can
    ''' take.
    ''' </summary>
    Private Sub Sembrar()
        Limpiar()
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1311, 'B1311', 'BANCO 1311', 1) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1311, 1, 1, '1311-01', 'CUENTA 1311') " & _
            "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, CODEMPRESA, DESTIPOCREDITO, NUMTIPOCREDITO) VALUES (1311, 1, 'DEPOSITO 1311', 'R1311') " & _
            "INSERT INTO BILLETES (CODBILLETE, CODEMPRESA, CODMONEDA, DESBILLETE, IMPORTE) VALUES (1311, 1, 1, 'CINCUENTA MIL', 50000) " & _
            "INSERT INTO BILLETES (CODBILLETE, CODEMPRESA, CODMONEDA, DESBILLETE, IMPORTE) VALUES (1312, 1, 1, 'CIEN MIL', 100000) " & _
            "INSERT INTO ESTADOCHEQUE (CODESTADO, NUMESTADO) VALUES (1311, '0') " & _
            "INSERT INTO CHEQUERECIBIDO (CODBANCO, CODEMPRESA, CODESTADO, CODMONEDA, FECHAVCTO, IMPORTE, LIBRADOR, NUMCHEQUE) " & _
            "VALUES (1311, 1, 1311, 1, '10/12/2026', 500, 'CLIENTE 1311', 'CH1311')"))
    End Sub

    ''' <summary>
    ''' The order of deletes matters: the two breakdown detail tables are found through
    ''' DESGLOSEBILLETE and CREDITOS subqueries, so they must go before those rows, or the
    ''' subqueries would match nothing and leave them behind. Audit rows are matched by '1311'
    ''' anywhere in COMPROBANTE.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE COMPROBANTE LIKE '%1311%' " & _
            "DELETE FROM DESGLOSEBILLETEDET WHERE CODDESGLOSE IN (SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE CODCREDITO IN (SELECT CODCREDITO FROM CREDITOS WHERE CODBANCO = 1311)) " & _
            "DELETE FROM DESGLOSEBILLETEDETALLE WHERE CODDESGLOSE IN (SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE CODCREDITO IN (SELECT CODCREDITO FROM CREDITOS WHERE CODBANCO = 1311)) " & _
            "DELETE FROM DESGLOSEBILLETE WHERE CODCREDITO IN (SELECT CODCREDITO FROM CREDITOS WHERE CODBANCO = 1311) " & _
            "DELETE FROM CREDITOSCHEQUE WHERE CODBANCO = 1311 " & _
            "DELETE FROM CREDITOS WHERE CODBANCO = 1311 " & _
            "DELETE FROM EGRESO WHERE CODEGRESO = 1311 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 1311 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 1311 " & _
            "DELETE FROM TIPOCREDITO WHERE CODTIPOCREDITO = 1311 " & _
            "DELETE FROM BILLETES WHERE CODBILLETE IN (1311, 1312) " & _
            "DELETE FROM ESTADOCHEQUE WHERE CODESTADO = 1311 " & _
            "DELETE FROM CHEQUERECIBIDO WHERE CODBANCO = 1311"))
    End Sub

    ' The cheque grid of the deposit form (MakeDatasetCheque).
    Private Shared Function Cheques(ByVal ParamArray numeros() As String) As DataTable
        ' Each number adds a row for the seeded 500 cheque. Calling with no numbers yields an
        ' empty grid, which is used for cash-only deposits.
        Dim dt As New DataTable("CHEQUES")
        For Each columna In {"CODCHEQUE", "CODBANCO", "DESBANCO", "NUMCHEQUE", "LIBRADOR", "VENCIMIENTO", "IMPORTE"}
            dt.Columns.Add(columna)
        Next
        For Each numero In numeros
            dt.Rows.Add("1", "1311", "BANCO 1311", numero, "CLIENTE 1311", "10/12/2026", "500")
        Next
        Return dt
    End Function

    ' The banknote breakdown as Creditos' MakeTableBilletes builds it for a new deposit: value and
    ' amount as the boxes show them, CODDESGLOSE 0.
    Private Shared Function Billetes(ByVal ParamArray lineas()() As Object) As DataTable
        Dim dt As New DataTable("dtBilletes")
        dt.Columns.Add("LIN", GetType(Long))
        dt.Columns.Add("CODDESGLOSE", GetType(Long))
        dt.Columns.Add("CODMONEDA", GetType(Long))
        dt.Columns.Add("CODBILLETE", GetType(Long))
        dt.Columns.Add("BILLETE")
        dt.Columns.Add("VALOR")
        dt.Columns.Add("CANTIDAD", GetType(Long))
        dt.Columns.Add("IMPORTE")
        ' Each line is {CODBILLETE, value text, count, amount text}; LIN numbers the rows from 1
        ' in the order given.
        For Each l In lineas
            dt.Rows.Add(dt.Rows.Count + 1, 0, 1, l(0), "", l(1), l(2), l(3))
        Next
        Return dt
    End Function

    ' CreditosEgresos' Grabar of a new deposit in guaraníes.
    Private Function Depositar(ByVal numero As Long, ByVal cheque As String, ByVal efectivo As String, ByVal detalleCheques As DataTable, ByVal billetes As DataTable) As Boolean
        ' Bank, account and deposit type are fixed at 1311, and so is the deposit date. The memo
        ' is "DEPOSITO" plus the number, and the cheque and cash amounts go in as text.
        Return creditos.Insertar("1311-01", "", 1, 1311, 1311, numero, "16/12/2026", "", cheque, efectivo, "1", "1", 1, 1, "DEPOSITO " & numero, 1, detalleCheques, billetes)
    End Function

    Private Function Codigo(ByVal numero As Long) As String
        ' Looks a deposit up by its number on bank 1311. The failure test expects an empty string
        ' when no deposit has that number.
        Return f.ExecuteScalar("SELECT CODCREDITO FROM CREDITOS WHERE CODBANCO = 1311 AND NUMDEPOSITO = " & numero)
    End Function

    <Fact>
    Public Sub Deposito_con_cheques_y_billetes_se_inserta_modifica_y_borra_con_su_auditoria()
        Sembrar()
        Try
            ' Before any deposit, the seeded cheque CH1311 is offered for bank 1311.
            Assert.Equal(1, creditos.DsRecorrerDatosCheque(1311, "CH1311").Rows.Count)
            ' Deposit 8001: cheque 500 plus cash 150000, and the cash matches the breakdown of one
            ' 50.000 note plus one 100.000 note.
            Assert.True(Depositar(8001, "500", "150000", Cheques("CH1311"), Billetes({1311L, "50.000", 1L, "50.000"}, {1312L, "100.000", 1L, "100.000"})))
            Dim cod = Codigo(8001)
            Dim fila = creditos.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)
            Assert.Equal(500D, CDec(fila("IMPORTE")))
            Assert.Equal(150000D, CDec(fila("EFECTIVO")))
            Assert.Equal("16/12/2026", fila("FECHA"))
            Assert.Equal("CH1311", CStr(Assert.Single(creditos.DsRecorrerCheque(cod).Rows.Cast(Of DataRow)())("NUMCHEQUE")))
            ' A deposited cheque is no longer offered for another deposit.
            Assert.Equal(0, creditos.DsRecorrerDatosCheque(1311, "CH1311").Rows.Count)
            ' Copy gives an independent table, so removing a row from it below leaves what
            ' DsRecorrerBilletes returned untouched.
            Dim desglose = creditos.DsRecorrerBilletes(CLng(cod)).Copy()
            Assert.Equal(2, desglose.Rows.Count)
            ' The first row read back is the 100000 note, though it was entered second, so the
            ' read-back does not keep the entry order.
            Assert.Equal(100000D, CDec(desglose.Rows(0)("VALOR")))

            ' Modified with the breakdown the form reloaded (its CODDESGLOSE set), less one note, and
            ' without the cheque.
            desglose.Rows.RemoveAt(1)
            ' An empty cheque grid takes the cheque off the deposit. Because the remaining row
            ' keeps its CODDESGLOSE, CONTADOR below expects a single DESGLOSEBILLETE for the
            ' deposit, not a second one.
            Assert.True(creditos.Modificar(CLng(cod), "", "1311-01", 1, 1311, 1311, 8001, "17/12/2026", "", "0", "100000", "1", "1", 1, 1, "MODIFICADO", 1, Cheques(), desglose))
            fila = creditos.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)
            Assert.Equal("17/12/2026", fila("FECHA"))
            Assert.Equal(100000D, CDec(fila("EFECTIVO")))
            Assert.Equal(0, creditos.DsRecorrerCheque(CLng(cod)).Rows.Count)
            Assert.Equal(100000D, CDec(Assert.Single(creditos.DsRecorrerBilletes(CLng(cod)).Rows.Cast(Of DataRow)())("IMPORTE")))
            Assert.Equal("1", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETE", "CODCREDITO = " & cod))
            Assert.Equal(100000D, CDec(f.ExecuteScalar("SELECT D.IMPORTE FROM DESGLOSEBILLETEDETALLE D, DESGLOSEBILLETE B WHERE D.CODDESGLOSE = B.CODDESGLOSE AND B.CODCREDITO = " & cod)))

            ' Eliminar receives the cash in box format, "100.000,", together with the deposit's
            ' number, account and bank code.
            Assert.True(creditos.Eliminar(cod, 1, 1311, 8001, "MODIFICADO", 1, "1", "1", "1311-01", "0", "100.000,", 1311, "17/12/2026", 1, 1))
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOS", "CODCREDITO = " & cod))
            Assert.Equal("0", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETE", "CODCREDITO = " & cod))
            ' DESGLOSEBILLETEDET is checked by the two banknote codes as well, so neither
            ' breakdown table keeps a row for these notes.
            Assert.Equal("0", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETEDET", "CODBILLETE IN (1311, 1312)"))
            ' The audit NUMERO joins the deposit number, the account and the bank description. One
            ' insert row, one modify row and one delete row are expected under it.
            Dim auditoria = "MOVIMIENTO = 'Depósitos' AND NUMERO = '8001 Cuenta = 1311-01 Banco = BANCO 1311' AND USUARIO = 'admin' AND "
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "INSERTAR = 1"))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "MODIFICAR = 1"))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "ELIMINAR = 1"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Deposito_que_falla_en_un_billete_no_deja_deposito_cheques_ni_auditoria()
        Sembrar()
        Try
            ' The value "cincuenta" is not a number. The checks below expect that neither the
            ' deposit nor its cheque link, breakdown or audit row remains after the failure.
            Assert.False(Depositar(8002, "500", "50000", Cheques("CH1311"), Billetes({1311L, "cincuenta", 1L, "50.000"})))
            ' Exactly one message is expected, for that single failure.
            Assert.Single(Mensajes)
            Assert.Equal("", Codigo(8002))
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOSCHEQUE", "CODBANCO = 1311"))
            Assert.Equal("0", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETEDET", "CODBILLETE = 1311"))
            Assert.Equal("0", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "NUMERO LIKE '8002 Cuenta = 1311-01%'"))
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Deposito_de_una_cobranza_cambia_solo_su_fila_y_los_de_egreso_se_recorren_aparte()
        Sembrar()
        Try
            ' 8003 carries the cheque and one banknote; 8004 is cash only, with empty grids.
            Assert.True(Depositar(8003, "500", "50000", Cheques("CH1311"), Billetes({1311L, "50.000", 1L, "50.000"})))
            Assert.True(Depositar(8004, "0", "70000", Cheques(), Billetes()))
            Dim cod = Codigo(8003)
            ' Links 8003 to egreso 1311 by hand and creates that egreso with amount 0; this is how
            ' the test sets up a deposit that belongs to a collection.
            Assert.True(f.Insertar("UPDATE CREDITOS SET CODEGRESO = 1311 WHERE CODCREDITO = " & cod & " INSERT INTO EGRESO (CODEGRESO, IMPORTE) VALUES (1311, 0)"))
            ' DsRecorrerCodigoGeneraEgreso is expected to list 8003, which has an egreso, and not
            ' 8004.
            Dim egresos = creditos.DsRecorrerCodigoGeneraEgreso(1).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("CODCREDITO"))).ToList()
            Assert.Contains(cod, egresos)
            Assert.DoesNotContain(Codigo(8004), egresos)

            ' ModificarDeposito receives no grids: only the deposit's own fields and its egreso
            ' 1311 are passed.
            Assert.True(creditos.ModificarDeposito(CLng(cod), "", "1311-01", 1, 1311, 1311, 8003, "18/12/2026", "", "500", "60000", "1", "1", 1, 1, "DE LA COBRANZA", 1, 1311, False))
            ' Its cash egreso takes the deposit's new date and amount.
            Assert.Equal("18/12/2026 60500.00", f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), FECHA, 103) + ' ' + CAST(IMPORTE AS VARCHAR) FROM EGRESO WHERE CODEGRESO = 1311"))
            Dim fila = creditos.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)
            Assert.Equal("18/12/2026", fila("FECHA"))
            Assert.Equal("DE LA COBRANZA", fila("DETALLE"))
            Assert.Equal(60000D, CDec(fila("EFECTIVO")))
            ' One cheque and one banknote line remain, as before the change.
            Assert.Equal(1, creditos.DsRecorrerCheque(CLng(cod)).Rows.Count)
            Assert.Equal(1, creditos.DsRecorrerBilletes(CLng(cod)).Rows.Count)
            ' A single modify row is expected in the deposit audit for 8003.
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Depósitos' AND NUMERO LIKE '8003 Cuenta = 1311-01%' AND MODIFICAR = 1"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Depositos_se_concilian_y_desconcilian_por_lista()
        Sembrar()
        Try
            ' Two cash-only deposits to reconcile, 70000 and 80000.
            Assert.True(Depositar(8005, "0", "70000", Cheques(), Billetes()))
            Assert.True(Depositar(8006, "0", "80000", Cheques(), Billetes()))
            ' ConciliacionCreditos: the account's deposits up to 31/12/2026, one of them ticked.
            Dim lista = creditos.DsConciliar(" AND C.CODBANCO = 1311 AND C.NUMCUENTA = '1311-01' AND C.FECHA <= '31/12/2026' ", 1)
            Assert.Equal(2, lista.Rows.Count)
            ' CONCILIAR marks the rows to reconcile and FECHACONCILIACION1 holds their date; the
            ' unticked 8006 has an empty date.
            Dim marcas As New DataTable("detConci")
            marcas.Columns.Add("CODCREDITO")
            marcas.Columns.Add("CONCILIAR", GetType(Boolean))
            marcas.Columns.Add("FECHACONCILIACION1")
            marcas.Rows.Add(Codigo(8005), True, "20/12/2026")
            marcas.Rows.Add(Codigo(8006), False, "")
            ' Only the ticked 8005 is reconciled, so the unreconciled list keeps just 8006.
            Assert.True(creditos.Conciliar("20/12/2026", marcas, "BANCO 1311", "1311-01", "31/12/2026", 1, 1))
            Assert.Equal(Codigo(8006), CStr(Assert.Single(creditos.DsConciliar(" AND C.CODBANCO = 1311", 1).Rows.Cast(Of DataRow)())("CODCREDITO")))

            ' DesconciliacionCreditos.
            Dim conciliado = Assert.Single(creditos.DsDesconciliar(" AND C.CODBANCO = 1311", 1).Rows.Cast(Of DataRow)())
            Assert.Equal("20/12/2026", conciliado("FECHACONCILIACION"))
            ' Passing the same grid to Desconciliar undoes it, and both deposits are in the
            ' unreconciled list again.
            Assert.True(creditos.Desconciliar(marcas, "BANCO 1311", "1311-01", "31/12/2026", 1, 1))
            Assert.Equal(2, creditos.DsConciliar(" AND C.CODBANCO = 1311", 1).Rows.Count)
            ' One reconciliation audit row is expected for the bank and account, with DETALLE '1'.
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Conciliación de Depósitos' AND COMPROBANTE = 'Banco = BANCO 1311 Cuenta = 1311-01' AND DETALLE = '1'"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
