Imports Xunit

' The bank books, statements and reconciliations of TalnoTec.Informes over one account of company
' 95 that the tests fill: before March 2026 a deposit of 1.000.000 and a cheque of 300.000, both
' reconciled (opening balance 700.000); in March a cheque of 200.000 due on 10/03 (not
' reconciled), a voided cheque of 50.000 and a deposit of 400.000 in cheques plus 100.000 in cash
' on 15/03, reconciled on 20/03.
Public Class InformesBancosTests
    Inherits InformesPrueba

    ''' <summary>
    ''' Seeds one bank, one account in currency 1, a debit type that prints cheques and a deposit
    ''' credit type. Only the two February movements carry a reconciliation date. The voided cheque
    ''' has both DEBITADO and ANULADO set.
    ''' </summary>
    Private Sub Sembrar()
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1500, 'B15', 'BANCO QUINCE', 95) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA1500', 'CUENTA QUINCE', 1500, 1, 95) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (1500, 'CH', 'CHEQUE', 1, 95) " &
                 "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (1500, 'DEP', 'DEPOSITO', 95) " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, FECHACONCILIACION, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                 "VALUES (1500, 95, 1500, 'CTA1500', 7000, '20/02/2026', '25/02/2026', 1000000, 0, 1, 1500, 1, 'APERTURA') " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, FECHACONCILIACION, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                 "VALUES (1501, 95, 1500, 'CTA1500', 7001, '15/03/2026', '20/03/2026', 400000, 100000, 1, 1500, 1, 'COBRANZAS') " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, FECHACONCILIACION, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (1500, 95, 1500, 'CTA1500', 1500, '20/02/2026', '22/02/2026', '26/02/2026', 300000, 1, 'LUZ', 1500, 0, 0) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (1501, 95, 1500, 'CTA1500', 1501, '05/03/2026', '10/03/2026', 200000, 1, 'JUAN PEREZ', 1500, 0, 0) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (1502, 95, 1500, 'CTA1500', 1502, '12/03/2026', '12/03/2026', 50000, 1, 'ANULADO', 1500, 1, 1)")
    End Sub

    ''' <summary>
    ''' Removes movements before the types, the account and the bank they refer to. Each test calls
    ''' this from a Finally, so no bank rows of company 95 remain afterwards.
    ''' </summary>
    Private Sub Borrar()
        Ejecutar("DELETE FROM DEBITOS WHERE CODEMPRESA = 95 DELETE FROM CREDITOS WHERE CODEMPRESA = 95 " &
                 "DELETE FROM TIPODEBITO WHERE CODEMPRESA = 95 DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 95 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 95 DELETE FROM BANCO WHERE CODEMPRESA = 95")
    End Sub

    ''' <summary>
    ''' Checks the bank book for March alone. The February movements enter only through the balance
    ''' brought forward.
    ''' </summary>
    <Fact>
    Public Sub InfLibroBancos_da_los_movimientos_del_mes_con_el_saldo_que_arrastra()
        Sembrar()
        Try
            ' The book opens at 700.000, from 1.000.000 − 300.000 before the first of March.
            Dim ds = informes.InfLibroBancos(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "B15", "BANCO QUINCE", "CTA1500", "01/03/2026", "31/03/2026")
            Dim filas = Detalle(ds)
            ' There are only two rows, the 200.000 cheque and the 500.000 deposit. The voided
            ' 50.000 cheque of 12/03 does not appear.
            Assert.Equal(2, filas.Length)
            ' Campo11 numbers the rows from 1, with the cheque before the deposit.
            Assert.Equal("1", filas(0)("Campo11"))
            Assert.Equal("1501", filas(0)("Campo3"))
            Assert.Equal("JUAN PEREZ", filas(0)("Campo4"))
            ' Numero4 is the balance before the row, Numero1 the debit and Numero3 the balance
            ' after: 700.000 − 200.000 = 500.000.
            Assert.Equal(700000D, CDec(filas(0)("Numero4")))
            Assert.Equal(200000D, CDec(filas(0)("Numero1")))
            Assert.Equal(500000D, CDec(filas(0)("Numero3")))
            Assert.Equal("2", filas(1)("Campo11"))
            Assert.Equal("7001", filas(1)("Campo3"))
            Assert.Equal("COBRANZAS", filas(1)("Campo4"))
            ' The deposit is 400.000 in cheques plus 100.000 in cash. The credit column holds the
            ' sum, 500.000, and the balance reaches 500.000 + 500.000 = 1.000.000.
            Assert.Equal(500000D, CDec(filas(1)("Numero2")))
            Assert.Equal(1000000D, CDec(filas(1)("Numero3")))
            Assert.Equal("CTA1500", filas(1)("Campo7"))
            Assert.Equal("BANCO QUINCE", filas(1)("Campo10"))
            Dim cab = Cabecera(ds)
            Assert.Equal("B15", cab("Campo2"))
            Assert.Equal("BANCO QUINCE", cab("Campo3"))
            ' The header row count matches the two detail rows.
            Assert.Equal(2D, CDec(cab("Numero1")))
            Assert.Equal("01/03/2026", cab("Campo14"))
            Assert.Equal("31/03/2026", cab("Campo15"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfLibroBancosMoneda_abre_con_el_saldo_anterior_y_arrastra_el_saldo()
        Sembrar()
        Try
            ' Runs the same account and month through the currency variant. The caller supplies
            ' the currency code and name and the account description, and they come back in the
            ' header.
            Dim ds = informes.InfLibroBancosMoneda(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "B15", "BANCO QUINCE", "CTA1500", "01/03/2026", "31/03/2026", 0, 1, "1", "GUARANIES", "CUENTA QUINCE")
            Dim filas = Detalle(ds)
            ' Three rows: an opening row numbered 0, followed by the same two movements as the
            ' plain book.
            Assert.Equal(3, filas.Length)
            Assert.Equal("0", filas(0)("Campo11"))
            Assert.Equal(700000D, CDec(filas(0)("Numero4")))
            ' The opening row carries the 700.000 brought forward both as the balance before and
            ' as the balance after.
            Assert.Equal(700000D, CDec(filas(0)("Numero3")))
            Assert.Equal("1501", filas(1)("Campo3"))
            ' The cheque is dated by its due date, 10/03, not by the 05/03 on which it was
            ' written.
            Assert.Equal("10/03/2026", filas(1)("Campo2"))
            Assert.Equal(200000D, CDec(filas(1)("Numero1")))
            Assert.Equal(500000D, CDec(filas(1)("Numero3")))
            Assert.Equal("7001", filas(2)("Campo3"))
            Assert.Equal(500000D, CDec(filas(2)("Numero2")))
            Assert.Equal(1000000D, CDec(filas(2)("Numero3")))
            Dim cab = Cabecera(ds)
            Assert.Equal("GUARANIES", cab("Campo2"))
            Assert.Equal("CTA1500", cab("Campo7"))
            Assert.Equal("CUENTA QUINCE", cab("Campo8"))
            ' The header count takes in all three rows, including the opening row.
            Assert.Equal(3D, CDec(cab("Numero1")))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfExtractoCuentas_en_otra_moneda_divide_por_la_cotizacion()
        Sembrar()
        Try
            ' A report in dollars (currency 2) at 7.300, with two decimals, as the rate box shows it.
            Dim ds = informes.InfExtractoCuentas(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "BANCO QUINCE", "1500", "CTA1500", "CUENTA QUINCE", "01/03/2026", "31/03/2026", 2, "7.300,00", 2, "DOLARES")
            ' The rows are the opening row, the cheque and the deposit.
            Dim filas = Detalle(ds)
            Assert.Equal(3, filas.Length)
            ' Every amount is divided by the rate 7.300 and kept to two decimals: the opening
            ' balance 700.000 / 7.300 = 95,89.
            Assert.Equal(95.89D, CDec(filas(0)("Numero4")))
            Assert.Equal("10/03/2026", filas(1)("Campo1"))
            Assert.Equal("CHEQUE", filas(1)("Campo2"))
            Assert.Equal("JUAN PEREZ", filas(1)("Campo4"))
            Assert.Equal("1501", filas(1)("Campo11"))
            ' The cheque is 200.000 / 7.300 = 27,397, shown as 27,40. The balance after it is
            ' 95,89 − 27,40 = 68,49.
            Assert.Equal(27.4D, CDec(filas(1)("Numero10")))
            Assert.Equal(68.49D, CDec(filas(1)("Numero2")))
            Assert.Equal("15/03/2026", filas(2)("Campo1"))
            Assert.Equal("DEPOSITO", filas(2)("Campo2"))
            Assert.Equal("COBRANZAS", filas(2)("Campo3"))
            Assert.Equal(68.49D, CDec(filas(2)("Numero3")))
            ' The deposit is 500.000 / 7.300 = 68,49. The running balance adds the rounded
            ' figures, 68,49 + 68,49 = 136,98, whereas 1.000.000 / 7.300 would round to 136,99.
            Assert.Equal(136.98D, CDec(filas(2)("Numero2")))
            ' On the deposit row, Numero4 still holds the opening 95,89, not the 68,49 reached
            ' after the cheque.
            Assert.Equal(95.89D, CDec(filas(2)("Numero4")))
            Dim cab = Cabecera(ds)
            Assert.Equal("B15", cab("Campo2"))
            Assert.Equal("CTA1500", cab("Campo4"))
            Assert.Equal("DOLARES", cab("Campo6"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfMaestroCuentas_da_el_saldo_de_hoy_de_cada_cuenta()
        Sembrar()
        Try
            ' As RangoMaestroCuentas filters a bank range.
            Dim ds = informes.InfMaestroCuentas(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "1500", "B15", "B15", "BANCO QUINCE", "BANCO QUINCE",
                                                "AND B.NUMBANCO >= 'B15' AND B.NUMBANCO <= 'B15' ", "1")
            ' The bank range is passed as an SQL fragment over alias B, and it leaves exactly one
            ' account.
            Dim fila = Detalle(ds).Single()
            Assert.Equal("B15", fila("Campo1"))
            Assert.Equal("CTA1500", fila("Campo2"))
            Assert.Equal("CUENTA QUINCE", fila("Campo3"))
            ' Currency 1 is not among the seeded rows, so its name, GUARANIES, must already be in
            ' the database.
            Assert.Equal("GUARANIES", fila("Campo4"))
            Assert.Equal("BANCO QUINCE", fila("Campo5"))
            ' The balance is taken over all dates and matches the non-voided movements: 1.000.000
            ' + 500.000 − 300.000 − 200.000 = 1.000.000.
            Assert.Equal(1000000D, CDec(fila("Numero4")))
            Assert.Equal(1000000D, CDec(fila("Numero5")))
            Dim cab = Cabecera(ds)
            Assert.Equal(1D, CDec(cab("Numero1")))
            Assert.Equal("BANCO QUINCE", cab("Campo4"))
            ' The last argument, the text "1", comes back in header Campo2.
            Assert.Equal("1", cab("Campo2"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfConcBancaria_da_lo_conciliado_o_lo_pendiente_con_los_anulados_al_final()
        Sembrar()
        Try
            ' Reconciled: the deposit reconciled on 20/03, then the voided cheque.
            Dim ds = informes.InfConcBancaria(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "BANCO QUINCE", "1500", "CTA1500", "01/03/2026", "31/03/2026", 0, "admin")
            Dim filas = Detalle(ds)
            ' Mode 0 yields two rows. The February movements, reconciled in February, fall outside
            ' March.
            Assert.Equal(2, filas.Length)
            ' Campo5 is the movement kind: 1 cheque, 2 deposit, 3 voided cheque. The voided cheque
            ' comes last.
            Assert.Equal("2", filas(0)("Campo5"))
            ' The date column holds the reconciliation date, 20/03, not the deposit date, 15/03.
            Assert.Equal(New Date(2026, 3, 20), CDate(filas(0)("Campo1")))
            Assert.Equal("DEPOSITO", filas(0)("Campo2"))
            Assert.Equal(700000D, CDec(filas(0)("Numero4")))
            Assert.Equal(500000D, CDec(filas(0)("Numero3")))
            ' The balance after is 700.000 + 500.000 = 1.200.000. The March cheque is not
            ' reconciled, so it is not subtracted here.
            Assert.Equal(1200000D, CDec(filas(0)("Numero2")))
            Assert.Equal("Conciliado", filas(0)("Campo11"))
            Assert.Equal("3", filas(1)("Campo5"))
            Assert.Equal("CHEQUE ANULADO", filas(1)("Campo3"))
            ' The voided cheque shows its 50.000 in Numero10, but the balance is left as it was.
            Assert.Equal(50000D, CDec(filas(1)("Numero10")))
            Dim cab = Cabecera(ds)
            ' The last argument, the user name, is printed in the header.
            Assert.Equal("admin", cab("Campo4"))
            Assert.Equal(2D, CDec(cab("Numero1")))
            ' Not reconciled: the cheque due on 10/03, then the voided one.
            filas = Detalle(informes.InfConcBancaria(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "BANCO QUINCE", "1500", "CTA1500", "01/03/2026", "31/03/2026", 1, "admin"))
            ' Mode 1 lists the cheque that has no reconciliation date and then the voided cheque,
            ' so voided cheques appear under both modes.
            Assert.Equal(2, filas.Length)
            Assert.Equal("1", filas(0)("Campo5"))
            Assert.Equal("10/03/2026", filas(0)("Campo1"))
            Assert.Equal(200000D, CDec(filas(0)("Numero10")))
            ' Here the balance is 700.000 − 200.000 = 500.000, since the deposit is not counted as
            ' pending.
            Assert.Equal(500000D, CDec(filas(0)("Numero2")))
            Assert.Equal("NO Conciliado", filas(0)("Campo11"))
            Assert.Equal("3", filas(1)("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    ''' <summary>
    ''' Checks a summary variant that takes neither user nor branch, and takes the bank code as a
    ''' number.
    ''' </summary>
    <Fact>
    Public Sub InfConciBancaria_da_los_totales_conciliados_y_lo_pendiente()
        Sembrar()
        Try
            Dim ds = informes.InfConciBancaria(xsd, 95, "EMPRESA 95", "B15", "BANCO QUINCE", 1500, "CTA1500", "01/03/2026", "31/03/2026")
            Dim filas = Detalle(ds)
            ' Three rows: one total per kind (1 cheque, 2 deposit) and one row for the pending
            ' cheque (kind 4).
            Assert.Equal(3, filas.Length)
            Dim cheques = filas.Single(Function(r) CStr(r("Campo2")) = "1")
            Assert.Equal("TOTAL CHEQUE", cheques("Campo1"))
            ' No cheque was reconciled in March, so the cheque total is DBNull rather than zero.
            ' It is tested with IsDBNull because CDec would throw on DBNull.
            Assert.True(IsDBNull(cheques("Numero2")))
            Dim depositos = filas.Single(Function(r) CStr(r("Campo2")) = "2")
            Assert.Equal("TOTAL DEPOSITO", depositos("Campo1"))
            ' The only deposit reconciled in March is the 500.000 of 20/03.
            Assert.Equal(500000D, CDec(depositos("Numero2")))
            ' The cheque still to be debited, with what is pending in the period.
            Assert.Equal("4", filas(2)("Campo2"))
            Assert.Equal("10/03/2026", filas(2)("Campo3"))
            Assert.Equal("1501", filas(2)("Campo4"))
            Assert.Equal("JUAN PEREZ", filas(2)("Campo5"))
            ' The pending cheque's 200.000 appears both as its own amount and as the pending
            ' total.
            Assert.Equal(200000D, CDec(filas(2)("Numero4")))
            Assert.Equal(200000D, CDec(filas(2)("Numero7")))
            Assert.Equal(20D, CDec(filas(2)("Numero20")))
            ' Numero6 is 700.000 + 500.000 = 1.200.000, the opening balance plus the deposits
            ' reconciled in the month.
            Assert.Equal(1200000D, CDec(filas(2)("Numero6")))
            Dim cab = Cabecera(ds)
            ' In this report, header Numero1 is the opening balance, not a row count as in the
            ' other reports.
            Assert.Equal(700000D, CDec(cab("Numero1")))
            Assert.Equal("01/03/2026", cab("Campo6"))
            Assert.Equal("31/03/2026", cab("Campo4"))
            Assert.Equal("CTA1500", cab("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfConciBancaria_cuenta_una_vez_el_deposito_de_febrero_conciliado_en_marzo()
        Sembrar()
        ' Adds a deposit dated 27/02 but reconciled on 05/03, so it straddles the month boundary.
        Ejecutar("INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, FECHACONCILIACION, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                 "VALUES (1502, 95, 1500, 'CTA1500', 7002, '27/02/2026', '05/03/2026', 100000, 0, 1, 1500, 1, 'FEBRERO')")
        Try
            ' The opening balance becomes 700.000 + 100.000 = 800.000, because the deposit is
            ' dated before March.
            Dim ds = informes.InfConciBancaria(xsd, 95, "EMPRESA 95", "B15", "BANCO QUINCE", 1500, "CTA1500", "01/03/2026", "31/03/2026")
            ' In the opening balance only, not again in March's deposits.
            Assert.Equal(800000D, CDec(Cabecera(ds)("Numero1")))
            ' March deposits stay at 500.000, so the 100.000 is not counted a second time.
            Assert.Equal(500000D, CDec(Detalle(ds).Single(Function(r) CStr(r("Campo2")) = "2")("Numero2")))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfRangoIngEgreso_da_el_libro_de_una_y_otra_cuenta_cada_una_con_su_saldo()
        Sembrar()
        ' Adds a second bank and account with one deposit made wholly in cash (IMPORTE 0, EFECTIVO
        ' 300.000) and no reconciliation date.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1501, 'B16', 'BANCO DIECISEIS', 95) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA1501', 'CUENTA DIECISEIS', 1501, 1, 95) " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                 "VALUES (1502, 95, 1501, 'CTA1501', 8001, '16/03/2026', 0, 300000, 1, 1500, 1, 'VENTAS')")
        Try
            ' As RangoIngEgreso passes its boxes: the second bank as its code (Tag), its account and names.
            Dim ds = informes.InfRangoIngEgreso(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "B15", "BANCO QUINCE", "CTA1500", "01/03/2026", "31/03/2026", 0, 1, "1", "GUARANIES", "CUENTA QUINCE",
                                                1501, "CTA1501", "BANCO DIECISEIS", "CUENTA DIECISEIS")
            Dim filas = Detalle(ds)
            ' Five rows: for the first account, an opening row and two movements; for the second,
            ' an opening row and one deposit.
            Assert.Equal(5, filas.Length)
            Assert.Equal("0", filas(0)("Campo11"))
            Assert.Equal("CTA1500", filas(0)("Campo7"))
            Assert.Equal(700000D, CDec(filas(0)("Numero3")))
            ' Row 2 closes the first account at 1.000.000, the same as its own book.
            Assert.Equal(1000000D, CDec(filas(2)("Numero3")))
            Assert.Equal("0", filas(3)("Campo11"))
            Assert.Equal("CTA1501", filas(3)("Campo7"))
            Assert.Equal("1501", filas(3)("Campo8"))
            Assert.Equal("BANCO DIECISEIS", filas(3)("Campo10"))
            ' The second account restarts its numbering at 0 and its balance at 0, since it has no
            ' earlier movements.
            Assert.Equal(0D, CDec(filas(3)("Numero3")))
            Assert.Equal("8001", filas(4)("Campo3"))
            Assert.Equal("CTA1501", filas(4)("Campo7"))
            ' The cash-only deposit counts as 300.000, so a credit is the sum of its cheque and
            ' cash parts.
            Assert.Equal(300000D, CDec(filas(4)("Numero2")))
            Assert.Equal(300000D, CDec(filas(4)("Numero3")))
            Dim cab = Cabecera(ds)
            ' The header counts all five rows and carries the names and account numbers of both
            ' banks.
            Assert.Equal(5D, CDec(cab("Numero1")))
            Assert.Equal("CTA1500", cab("Campo7"))
            Assert.Equal("BANCO DIECISEIS", cab("Campo9"))
            Assert.Equal("CTA1501", cab("Campo10"))
            Assert.Equal("CUENTA DIECISEIS", cab("Campo11"))
            ' Without a second bank (its Tag never set) the book is the first account's alone.
            Assert.Equal(3, Detalle(informes.InfRangoIngEgreso(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "B15", "BANCO QUINCE", "CTA1500", "01/03/2026", "31/03/2026", 0, 1, "1", "GUARANIES", "CUENTA QUINCE",
                                                                  0, "", "", "")).Length)
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub infRangoNOCONCILIADOSEXPORTAR_da_las_lineas_del_extracto_sin_conciliar_y_por_que()
        Sembrar()
        ' Seeds an imported statement of 20/03 with four lines: an unknown commission; cheque 1501
        ' at 210.000 against the 200.000 recorded; deposit 7001 already marked REALIZADO; and
        ' deposit 7002 of 25/03.
        Ejecutar("INSERT INTO IMPORTARDATOS (CODOPERACION, CODBANCO, NUMCUENTA, FECHA, CODEMPRESA) VALUES (1500, 1500, 'CTA1500', '20/03/2026', 95) " &
                 "INSERT INTO IMPORTARDATOSDETALLE (CODOPERACION, LINEANUMERO, FECHA_MOV, COMPROBANTENRO, TIPO_MOV, IMPORTEC, IMPORTED) VALUES (1500, 1, '18/03/2026', '9999', 'COMISION', 0, 15000) " &
                 "INSERT INTO IMPORTARDATOSDETALLE (CODOPERACION, LINEANUMERO, FECHA_MOV, COMPROBANTENRO, TIPO_MOV, IMPORTEC, IMPORTED) VALUES (1500, 2, '10/03/2026', '1501', 'CHEQUE', 0, 210000) " &
                 "INSERT INTO IMPORTARDATOSDETALLE (CODOPERACION, LINEANUMERO, FECHA_MOV, COMPROBANTENRO, TIPO_MOV, IMPORTEC, IMPORTED, REALIZADO) VALUES (1500, 3, '15/03/2026', '7001', 'DEPOSITO', 500000, 0, 1) " &
                 "INSERT INTO IMPORTARDATOSDETALLE (CODOPERACION, LINEANUMERO, FECHA_MOV, COMPROBANTENRO, TIPO_MOV, IMPORTEC, IMPORTED) VALUES (1500, 4, '25/03/2026', '7002', 'DEPOSITO', 90000, 0)")
        Try
            ' As ExportarDatosPlanilla passes its filter (bank, account, reconciliation date) and its upper date.
            Dim filas = Detalle(informes.infRangoNOCONCILIADOSEXPORTAR(" AND I.CODBANCO = 1500 AND RTRIM(I.NUMCUENTA) = 'CTA1500' AND I.FECHA = '20/03/2026'  ", "20/03/2026"))
            Assert.Equal(2, filas.Length)
            Assert.Equal("1501", filas(0)("Campo1"))
            Assert.Equal("10/03/2026", filas(0)("Campo7"))
            Assert.Equal("BANCO QUINCE - CTA1500", filas(0)("Campo2"))
            Assert.Equal("20260310" & "00002", filas(0)("Campo3"))
            Assert.Equal("CHEQUE", filas(0)("Campo5"))
            Assert.Equal(0D, CDec(filas(0)("Numero1")))
            ' Credits go in Numero1 and debits in Numero2.
            Assert.Equal(210000D, CDec(filas(0)("Numero2")))
            ' Cheque 1501 exists, but its amount differs: 210.000 against 200.000.
            Assert.Equal("NO COINCIDE CON EL MOVIMIENTO REGISTRADO", filas(0)("Campo6"))
            Assert.Equal("9999", filas(1)("Campo1"))
            Assert.Equal(15000D, CDec(filas(1)("Numero2")))
            ' Voucher 9999 matches no registered movement at all.
            Assert.Equal("SIN MOVIMIENTO REGISTRADO", filas(1)("Campo6"))
        Finally
            ' Imported detail lines are removed before their statement header, and then the bank
            ' seed is removed.
            Ejecutar("DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION = 1500 DELETE FROM IMPORTARDATOS WHERE CODOPERACION = 1500")
            Borrar()
        End Try
    End Sub
End Class
