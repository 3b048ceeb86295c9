Imports Xunit

' Cheques (SentDebitos) as the cheque form (debitos) and ConciliacionAutomatica call them, on
' a bank, account, cheque book and payment order of their own (codes 1301).
Public Class SentDebitosTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly debitos As New SentDebitos.SentDebitos

    ''' <summary>
    ''' Fixture for every test: bank, account, cheque and deposit types, and a cheque book whose
    ''' last number is 500. It also adds a supplier and purchase 1301, with payment order 1301 of
    ''' 2000, an instalment of 2000, and retentions of 100 IVA and 50 renta.
    ''' </summary>
    Private Sub Sembrar()
        Limpiar()
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1301, 'B1301', 'BANCO 1301', 1) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1301, 1, 1, '1301-01', 'CUENTA 1301') " & _
            "INSERT INTO TIPODEBITO (CODTIPODEBITO, CODEMPRESA, DESTIPODEBITO, NUMTIPODEBITO, IMPRIMECHEQUE) VALUES (1301, 1, 'CHEQUE 1301', 'D1301', 1) " & _
            "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, CODEMPRESA, DESTIPOCHEQUE, NUMTIPOCHEQUE) VALUES (1301, 1, 'DIFERIDO 1301', 'C1301') " & _
            "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, CODEMPRESA, DESTIPOCREDITO, NUMTIPOCREDITO) VALUES (1301, 1, 'DEPOSITO 1301', 'R1301') " & _
            "INSERT INTO CHEQUERA (CODBANCO, CODEMPRESA, NUMCUENTA, CODTIPOCHEQUE, ULTIMONUMERO) VALUES (1301, 1, '1301-01', 1301, 500) " & _
            "INSERT INTO PROVEEDOR (CODPROVEEDOR, CODEMPRESA, NUMPROVEEDOR, NOMBRE, APELLIDO) VALUES (1301, 1, 'P1301', 'PROVEEDOR', 'UNO') " & _
            "INSERT INTO COMPRAS (CODCOMPRA, CODEMPRESA, MODALIDADPAGO) VALUES (1301, 1, 0) " & _
            "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CODMONEDA, CODCOMPRA, IMPORTE, FECORDEN) VALUES (1301, 1, 1301, 1, 1301, 2000, '01/12/2026') " & _
            "INSERT INTO FACTURAPAGAR (CODCOMPRA, CODEMPRESA, FECHAVCTO, SALDOCUOTA) VALUES (1301, 1, '10/12/2026', 2000) " & _
            "INSERT INTO PAGORETENFACTURA (CODCOMPRA, CODRETEN, IMPORTEIVA, IMPORTERENTA) VALUES (1301, 1301, 100, 50)"))
    End Sub

    ''' <summary>
    ''' Clears everything under code 1301. IMPORTARDATOSDETALLE is found through IMPORTARDATOS, so
    ''' its rows are deleted before that table's.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE COMPROBANTE LIKE '%1301%' " & _
            "DELETE FROM ORDENPAGOCHEQUE WHERE NROORDEN = 1301 " & _
            "DELETE FROM DEBITOS WHERE CODBANCO = 1301 " & _
            "DELETE FROM CREDITOS WHERE CODBANCO = 1301 " & _
            "DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 1301) " & _
            "DELETE FROM IMPORTARDATOS WHERE CODBANCO = 1301 " & _
            "DELETE FROM CHEQUEEMITIDO WHERE CODBANCO = 1301 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 1301 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 1301 " & _
            "DELETE FROM TIPODEBITO WHERE CODTIPODEBITO = 1301 " & _
            "DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE = 1301 " & _
            "DELETE FROM TIPOCREDITO WHERE CODTIPOCREDITO = 1301 " & _
            "DELETE FROM CHEQUERA WHERE CODBANCO = 1301 " & _
            "DELETE FROM PROVEEDOR WHERE CODPROVEEDOR = 1301 " & _
            "DELETE FROM COMPRAS WHERE CODCOMPRA = 1301 " & _
            "DELETE FROM ORDENPAGO WHERE NROORDEN = 1301 " & _
            "DELETE FROM FACTURAPAGAR WHERE CODCOMPRA = 1301 " & _
            "DELETE FROM PAGORETENFACTURA WHERE CODCOMPRA = 1301"))
    End Sub

    ' The payment-order lines as debitos.Registro.vb's MakeDataset fills them: the amounts as the boxes
    ' show them.
    Private Shared Function Ordenes(ByVal ParamArray importes() As String) As DataTable
        ' Each amount gives one line for order 1301 of supplier 1301, with the same text in
        ' IMPORTEPAGO and IMPORTE. No amounts yields an empty detail.
        Dim dt As New DataTable("detOrdenPago")
        For Each columna In {"NumProveedor", "DESPROVEEDOR", "NRORDEN", "NUMMONEDA", "IMPORTEPAGO", "IMPORTE", "CODPROVEEDOR"}
            dt.Columns.Add(columna)
        Next
        For Each importe In importes
            dt.Rows.Add("P1301", "UNO, PROVEEDOR", "1301", "1", importe, importe, "1301")
        Next
        Return dt
    End Function

    ' debitos.Registro.vb's Grabar: a cheque of the account 1301-01 in guaraníes, printed (IMPRIMECHEQUE 1).
    Private Function Cheque(ByVal numero As String, ByVal importe As String, ByVal vence As String, ByVal detalle As DataTable) As Boolean
        ' Bank, account, type and issue date are fixed. The number, amount and expiry vary, and
        ' the detail carries the order lines the cheque pays.
        Return debitos.Insertar(1301, "1301-01", numero, 1301, "15/12/2026", importe, "1234567", "JUAN", "PEREZ", "", "", "PROVEEDOR UNO", _
                                "1", "1", 1, 1, 1301, vence, 1, detalle, "1", 1, 1)
    End Function

    Private Function Codigo(ByVal numero As String) As String
        ' Finds a cheque by its number in account 1301-01. The failure test expects an empty
        ' string when no debit has that number.
        Return f.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE NUMCUENTA = '1301-01' AND NUMBOLETA = " & numero)
    End Function

    <Fact>
    Public Sub Cheque_se_inserta_con_sus_ordenes_se_modifica_y_se_borra_con_su_auditoria()
        Sembrar()
        Try
            ' Cheque 501 pays 1500 of order 1301, entered as "1.500" as the box shows it.
            Assert.True(Cheque("501", "1500", "15/01/2027", Ordenes("1.500")))
            Dim cod = Codigo("501")
            Dim fila = debitos.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)
            Assert.Equal("PROVEEDOR UNO", fila("NOMBREBENE"))
            Assert.Equal("15/01/2027", fila("FECHAVENCIMIENTO"))
            Assert.Equal(1500D, CDec(fila("IMPORTE")))
            ' DEBITADO is expected to read "1" right after the insert.
            Assert.Equal("1", f.ExecuteScalar("SELECT DEBITADO FROM DEBITOS WHERE CODDEBITO = " & cod))
            ' The printed cheque takes the next number of its cheque book.
            Assert.Equal("501", f.ExecuteScalar("SELECT ULTIMONUMERO FROM CHEQUERA WHERE CODBANCO = 1301"))
            ' The order line's "1.500" reads back from DsDetalle as 1500.
            Assert.Equal(1500D, CDec(debitos.DsDetalle(cod).Rows(0)("IMPORTEPAGO")))

            ' Modificar changes the beneficiary and expiry, and passes a single new order line of
            ' "1.200".
            Assert.True(debitos.Modificar(1301, cod, "1301-01", "501", 1301, "15/12/2026", "1500", "1234567", "JUAN", "PEREZ", "", "", "OTRO BENEFICIARIO", _
                                          "1", "1", 1, 1, 1301, "20/01/2027", 1, 1, 1, Ordenes("1.200")))
            fila = debitos.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)
            Assert.Equal("OTRO BENEFICIARIO", fila("NOMBREBENE"))
            Assert.Equal("20/01/2027", fila("FECHAVENCIMIENTO"))
            Dim lineas = debitos.DsDetalle(cod)
            ' Only one line remains, 1200, so the old 1500 line was replaced rather than kept
            ' beside the new one.
            Assert.Equal(1, lineas.Rows.Count)
            Assert.Equal(1200D, CDec(lineas.Rows(0)("IMPORTEPAGO")))

            ' Eliminar gets the amount in box format, "1.500,", together with the cheque's order
            ' lines.
            Assert.True(debitos.Eliminar(cod, 1301, "1", "1", "1.500,", 1, "501", 1301, "OTRO BENEFICIARIO", 1, "15/12/2026", "20/01/2027", _
                                         Ordenes("1.200"), "1301-01", 1301, 1, 1))
            Assert.Equal("0", f.CONTADOR("CODDEBITO", "DEBITOS", "CODDEBITO = " & cod))
            Assert.Equal("0", f.CONTADOR("CODDEBITO", "ORDENPAGOCHEQUE", "CODDEBITO = " & cod))
            ' The audit NUMERO starts with the cheque number and account; LIKE leaves the rest of
            ' it open.
            Dim auditoria = "MOVIMIENTO = 'Carga de Cheques' AND NUMERO LIKE '501 Cuenta = 1301-01 %' AND USUARIO = 'admin' AND "
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "INSERTAR = 1"))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "MODIFICAR = 1"))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "ELIMINAR = 1"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Cheque_que_falla_en_una_orden_no_deja_cheque_numero_ni_auditoria()
        Sembrar()
        Try
            ' The second line, "mil", is not a number, though the first line of "1.000" is. The
            ' checks below expect no cheque, no order lines and no audit row afterwards.
            Assert.False(Cheque("502", "1500", "15/01/2027", Ordenes("1.000", "mil")))
            Assert.Single(Mensajes)
            Assert.Equal("", Codigo("502"))
            ' The cheque book's last number is still 500.
            Assert.Equal("500", f.ExecuteScalar("SELECT ULTIMONUMERO FROM CHEQUERA WHERE CODBANCO = 1301"))
            Assert.Equal("0", f.CONTADOR("CODAFECTADA", "ORDENPAGOCHEQUE", "NROORDEN = 1301"))
            Assert.Equal("0", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "NUMERO LIKE '502 Cuenta = 1301-01 %'"))
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Saldos_de_una_orden_de_pago_por_cheques_y_retenciones()
        Sembrar()
        Try
            ' Two cheques on the same order: 1500 and 300.
            Assert.True(Cheque("503", "1500", "15/01/2027", Ordenes("1.500")))
            Assert.True(Cheque("504", "300", "15/01/2027", Ordenes("300")))
            ' The supplier's orders with what is still to pay of their instalments due by the date.
            Dim orden = Assert.Single(debitos.DsOrdenes(1301, 1, 1, "15/12/2026").Rows.Cast(Of DataRow)())
            ' 2000 ordered, minus 1500 and 300 paid, leaves 200.
            Assert.Equal(200D, CDec(orden("IMPORTE")))
            ' With a cut-off date before the instalment's due date, the order is not offered.
            Assert.Equal(0, debitos.DsOrdenes(1301, 1, 1, "09/12/2026").Rows.Count)
            ' What the other cheques (not yet handed to the supplier) paid of the order.
            Assert.Equal(1500D, CDec(debitos.SaldoOrdenPagoCheque(1301, CLng(Codigo("504")), 1)))
            ' Once 503 is in CHEQUEEMITIDO, the result drops to "0".
            Assert.True(f.Insertar("INSERT INTO CHEQUEEMITIDO (CODBANCO, CODEMPRESA, NUMEROCHEQUE) VALUES (1301, 1, 503)"))
            Assert.Equal("0", debitos.SaldoOrdenPagoCheque(1301, CLng(Codigo("504")), 1))
            ' The order's amount, and the retentions paid on its purchase.
            Assert.Equal(2000D, CDec(debitos.SaldoFacturaNUEVO(1301, 1)))
            Assert.Equal("0", debitos.SaldoFacturaNUEVO(1399, 1))
            ' 100 matches the seeded IVA retention alone. The NUEVO variant expects 150, IVA 100
            ' plus renta 50, and "0" for a purchase that was not seeded.
            Assert.Equal(100D, CDec(debitos.SaldoPagoRetenFactura(1301, 1)))
            Assert.Equal(150D, CDec(debitos.SaldoPagoRetenFacturaNUEVO(1301, 1)))
            Assert.Equal("0", debitos.SaldoPagoRetenFacturaNUEVO(1399, 1))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Cheque_anulado_no_se_concilia_y_uno_conciliado_se_desconcilia()
        Sembrar()
        Try
            ' Cheque 505 pays the order's 700; cheque 506 pays no order.
            Assert.True(Cheque("505", "700", "18/12/2026", Ordenes("700")))
            Assert.True(Cheque("506", "900", "19/12/2026", Ordenes()))
            ' Passing 0 as the cheque to leave out, 505's 700 is counted.
            Assert.Equal(700D, CDec(debitos.SaldoOrdenPagoCheque(1301, 0, 1)))
            ' Anular gets the cheque's code and number plus descriptive texts. The audit below
            ' records it under NUMERO '505' as a modification.
            Assert.True(debitos.Anular(CLng(Codigo("505")), "505", "BANCO 1301", "1301-01", "PROVEEDOR UNO", "700", "18/12/2026", "GUARANIES", "1", "1", 1, 1))
            Assert.Equal("1", f.ExecuteScalar("SELECT ANULADO FROM DEBITOS WHERE CODDEBITO = " & Codigo("505")))
            ' The order it paid is free again.
            Assert.Equal("0", debitos.SaldoOrdenPagoCheque(1301, 0, 1))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Anular Cheque' AND NUMERO = '505' AND MODIFICAR = 1"))

            ' The annulled 505 is not offered for reconciliation, so only 506 is listed.
            Dim lista = debitos.DsConciliar(" AND D.CODBANCO = 1301 AND D.NUMCUENTA = '1301-01'", 1)
            Assert.Equal(Codigo("506"), CStr(Assert.Single(lista.Rows.Cast(Of DataRow)())("CODDEBITO")))
            ' The reconciliation grid: the ticked rows and their dates.
            Dim marcas As New DataTable
            marcas.Columns.Add("CODDEBITO")
            marcas.Columns.Add("CONCILIAR", GetType(Boolean))
            marcas.Columns.Add("FECHACONCILIACION1")
            ' Only 506 is ticked, with its reconciliation date in FECHACONCILIACION1.
            marcas.Rows.Add(Codigo("506"), True, "20/12/2026")
            Assert.True(debitos.Conciliar("20/12/2026", marcas, "BANCO 1301", "1301-01", "31/12/2026", 1, 1))
            ' After Conciliar the unreconciled list is empty, and DsDesconciliar lists 506 once,
            ' with that date.
            Assert.Equal(0, debitos.DsConciliar(" AND D.CODBANCO = 1301", 1).Rows.Count)
            Dim conciliado = Assert.Single(debitos.DsDesconciliar(" AND D.CODBANCO = 1301", 1).Rows.Cast(Of DataRow)())
            Assert.Equal("20/12/2026", conciliado("FECHACONCILIACION"))

            ' The same grid undoes it: FECHACONCILIACION reads back empty, and one
            ' unreconciliation audit row is expected.
            Assert.True(debitos.Desconciliar(marcas, "BANCO 1301", "1301-01", "31/12/2026", 1, 1))
            Assert.Equal("", f.ExecuteScalar("SELECT FECHACONCILIACION FROM DEBITOS WHERE CODDEBITO = " & Codigo("506")))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Desconciliación de Débitos' AND COMPROBANTE = 'Banco = BANCO 1301 Cuenta = 1301-01'"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Conciliacion_automatica_contra_un_extracto_importado_y_su_liberacion()
        Sembrar()
        Try
            ' sinDetalle and billetes are empty tables, for deposits with no cheque grid and no
            ' banknote breakdown.
            Dim creditos As New SentCreditos.SentCreditos
            Dim sinDetalle As New DataTable
            Dim billetes As New DataTable
            ' Cheque 507 of 1500, with no order lines.
            Assert.True(Cheque("507", "1500", "18/12/2026", Ordenes()))
            ' Two deposits share the number 7002: that number is left for manual reconciliation.
            Assert.True(creditos.Insertar("1301-01", "", 1, 1301, 1301, 7001, "16/12/2026", "", "500", "300", "1", "1", 1, 1, "", 1, sinDetalle, billetes))
            Assert.True(creditos.Insertar("1301-01", "", 1, 1301, 1301, 7002, "16/12/2026", "", "0", "400", "1", "1", 1, 1, "", 1, sinDetalle, billetes))
            Assert.True(creditos.Insertar("1301-01", "", 1, 1301, 1301, 7002, "17/12/2026", "", "0", "600", "1", "1", 1, 1, "", 1, sinDetalle, billetes))
            ' The statement puts deposits in importeC and cheques in importeD, with amounts in box
            ' format such as "1.500".
            Dim extracto As New DataTable
            For Each columna In {"fecha_mov", "comprobante", "tipo_mov", "importeC", "importeD"}
                extracto.Columns.Add(columna)
            Next
            extracto.Rows.Add("18/12/2026", "507", "CHEQUE", "", "1.500")
            extracto.Rows.Add("16/12/2026", "7001", "DEPOSITO", "800", "")
            extracto.Rows.Add("16/12/2026", "7002", "DEPOSITO", "400", "")
            ' Imports the statement as order OP1301 for the account. Its lines are the
            ' IMPORTARDATOSDETALLE rows counted at the end, which Limpiar clears.
            Assert.True(New SentOTFennobex.Orden().Insertar(1, 1, 1301, "1301-01", "OP1301", "20/12/2026", extracto))
            ' DsValidar is expected to return one row for the account.
            Assert.Equal(1, debitos.DsValidar(1301, "1301-01 ").Rows.Count)

            ' ConciliacionAutomatica's ArmarCondicion, for 01/12/2026 to 31/12/2026 and the
            ' statement of 20/12/2026.
            Dim cuenta = " AND D.CODBANCO = 1301 AND D.NUMCUENTA = '1301-01' AND D.FECHAVENCIMIENTO BETWEEN '01/12/2026' AND  '31/12/2026' "
            Dim depositos = " AND C.CODBANCO = 1301 AND C.NUMCUENTA = '1301-01' AND C.FECHA BETWEEN '01/12/2026' AND  '31/12/2026' AND C.FECHACONCILIACION IS NULL "
            Dim duplicados = " C1.CODBANCO = 1301 AND C1.NUMCUENTA = '1301-01' AND C1.FECHA BETWEEN '01/12/2026' AND  '31/12/2026'"
            Dim extractoId = "CODBANCO = 1301 AND NUMCUENTA = '1301-01' AND FECHA = '20/12/2026' "
            ' The debit side is expected to give 507 the statement date, as checked just below.
            Assert.True(debitos.ConciliarDebitos_Automatico("20/12/2026", 1301, "1301-01", "31/12/2026", 1, 1, cuenta, "OP1301"))
            ' On the credit side CONTADOR expects exactly one reconciled deposit, 7001.
            Assert.True(debitos.ConciliarCreditos_Automatico("20/12/2026", 1301, "1301-01", "31/12/2026", 1, 1, depositos, extractoId, duplicados, "OP1301"))
            Assert.Equal("20/12/2026", f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), FECHACONCILIACION, 103) FROM DEBITOS WHERE CODDEBITO = " & Codigo("507")))
            Assert.Equal("1", f.CONTADOR("CODCREDITO", "CREDITOS", "CODBANCO = 1301 AND FECHACONCILIACION IS NOT NULL"))
            Assert.Equal("20/12/2026", f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), FECHACONCILIACION, 103) FROM CREDITOS WHERE NUMDEPOSITO = 7001 AND CODBANCO = 1301"))
            ' Two automatic-reconciliation audit rows are expected under the statement's order,
            ' one for each side.
            Assert.Equal("2", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO LIKE 'Conciliación Automática de %' AND COMPROBANTE = 'Banco = BANCO 1301 Cuenta = 1301-01' AND NUMERO = 'OP1301'"))
            ' Only the line of 7002 is left, and nothing more matches.
            Assert.Equal(1, debitos.DsValidar(1301, "1301-01").Rows.Count)
            ' A second run on the debit side finds nothing left to match and returns False.
            Assert.False(debitos.ConciliarDebitos_Automatico("20/12/2026", 1301, "1301-01", "31/12/2026", 1, 1, cuenta, "OP1301"))

            ' ArmarCondicion1, for Liberar.
            depositos = " AND C.CODBANCO = 1301 AND C.NUMCUENTA = '1301-01' AND C.FECHA BETWEEN '01/12/2026' AND  '31/12/2026' AND REALIZADO IS NOT  NULL "
            ' Unlike the reconciliation filter, the deposit filter for releasing asks for
            ' REALIZADO not null instead of an empty reconciliation date.
            Assert.True(debitos.DesConciliarDebitos_Automatico("20/12/2026", 1301, "1301-01", "31/12/2026", 1, 1, cuenta, extractoId))
            Assert.True(debitos.DesConciliarCreditos_Automatico("20/12/2026", 1301, "1301-01", "31/12/2026", 1, 1, depositos, extractoId))
            ' After releasing, no debit or deposit on bank 1301 keeps a reconciliation date, and
            ' all three statement lines have REALIZADO null again.
            Assert.Equal("0", f.CONTADOR("CODDEBITO", "DEBITOS", "CODBANCO = 1301 AND FECHACONCILIACION IS NOT NULL"))
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOS", "CODBANCO = 1301 AND FECHACONCILIACION IS NOT NULL"))
            Assert.Equal("3", f.CONTADOR("CODOPERACION", "IMPORTARDATOSDETALLE", "REALIZADO IS NULL AND CODOPERACION = (SELECT CODOPERACION FROM IMPORTARDATOS WHERE " & extractoId & " )"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
