Imports Xunit

' The deposit listings of TalnoTec.Informes over two deposits of company 95 into one account: on
' 15/03/2026 number 7001, 400.000 in a received cheque plus 100.000 in cash, sold on 14/03, by the
' collector R1, whose cash was closed that day; on 16/03 number 7002, 250.000 in cash, sold on
' 15/03, by the collector R2.
Public Class InformesDepositosTests
    Inherits InformesPrueba

    ' The date filters as the deposit forms build them.
    Private Const Marzo As String = " AND CR.FECHA >= CAST('01/03/2026 00:00:00 ' AS DATETIME) AND CR.FECHA <= CAST('31/03/2026 23:59:59 ' AS DATETIME) "

    ''' <summary>
    ''' Checks the deposit reports of the Informes class against two deposits seeded for company 95,
    ''' reading the results back from the Detalle and Cabecera tables of the returned DataSet. Each
    ''' test calls Sembrar before its Try and Borrar in the Finally, so the seeded rows exist only
    ''' during one test and are removed even when an assertion throws. The filter strings passed in
    ''' copy what the deposit forms build, including the table aliases each report's query expects.
    ''' A test therefore fails if a query renames an alias, not only if the data changes.
    ''' </summary>
    Private Sub Sembrar()
        ' Deposit 7001 has IMPORTE 400000 and EFECTIVO 100000 and links through CREDITOSCHEQUE to
        ' cheque CH-1 of 400000, drawn on the second bank. Deposit 7002 has IMPORTE 0 and EFECTIVO
        ' 250000 and no cheque. The only cash closing belongs to collector R1, on the day of
        ' deposit 7001. All statements run as one batch under the single assertion in Ejecutar.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1500, 'B15', 'BANCO QUINCE', 95) " &
                 "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1501, 'B16', 'BANCO DIECISEIS', 95) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA1500', 'CUENTA QUINCE', 1500, 1, 95) " &
                 "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (1500, 'DEP', 'DEPOSITO', 95) " &
                 "INSERT INTO USUARIOCAUDALES (CODUSUARIOCAUDALES, NUMUSUARIOCAUDALES, DESUSUARIOCAUDALES, CODEMPRESA) VALUES (1500, 'R1', 'JOSE COBRADOR', 95) " &
                 "INSERT INTO USUARIOCAUDALES (CODUSUARIOCAUDALES, NUMUSUARIOCAUDALES, DESUSUARIOCAUDALES, CODEMPRESA) VALUES (1501, 'R2', 'ANA COBRADORA', 95) " &
                 "INSERT INTO CAJACIERRE (NUMCIERRE, CODUSUARIO, FECCIERRE, CODEMPRESA) VALUES (1500, 1500, '15/03/2026', 95) " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, FECHAVENTA, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE, CODUSUARIO) " &
                 "VALUES (1500, 95, 1500, 'CTA1500', 7001, '15/03/2026', '14/03/2026', 400000, 100000, 1, 1500, 1, 'COBRANZAS', 1500) " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, FECHAVENTA, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE, CODUSUARIO) " &
                 "VALUES (1501, 95, 1500, 'CTA1500', 7002, '16/03/2026', '15/03/2026', 0, 250000, 1, 1500, 1, 'VENTAS', 1501) " &
                 "INSERT INTO CREDITOSCHEQUE (CODCREDITO, NUMCHEQUE, CODBANCO) VALUES (1500, 'CH-1', 1501) " &
                 "INSERT INTO CHEQUERECIBIDO (NUMCHEQUE, CODBANCO, LIBRADOR, FECHAVCTO, IMPORTE, CODEMPRESA) VALUES ('CH-1', 1501, 'CLIENTE SA', '14/03/2026', 400000, 95)")
    End Sub

    ''' <summary>
    ''' Deletes in the reverse order of Sembrar, cheques and links first and banks last, so no
    ''' seeded row is removed while another still refers to it. CREDITOSCHEQUE has no company
    ''' column, so it is matched by the two deposit codes instead.
    ''' </summary>
    Private Sub Borrar()
        Ejecutar("DELETE FROM CHEQUERECIBIDO WHERE CODEMPRESA = 95 DELETE FROM CREDITOSCHEQUE WHERE CODCREDITO IN (1500, 1501) " &
                 "DELETE FROM CREDITOS WHERE CODEMPRESA = 95 DELETE FROM CAJACIERRE WHERE CODEMPRESA = 95 " &
                 "DELETE FROM USUARIOCAUDALES WHERE CODEMPRESA = 95 DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 95 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 95 DELETE FROM BANCO WHERE CODEMPRESA = 95")
    End Sub

    <Fact>
    Public Sub InfDepositosRealizados_da_cada_deposito_con_cheques_efectivo_y_total()
        Sembrar()
        Try
            ' This report's query aliases the credits table as C, so both CR. prefixes of the
            ' shared March filter are rewritten to C.; nothing else in the string contains CR.
            Dim ds = informes.InfDepositosRealizados(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "CTA1500", "CTA1500", "01/03/2026", "31/03/2026", "1", 1, "1", "GUARANIES", 0,
                                                     Marzo.Replace("CR.", "C."), "CUENTA QUINCE", "CUENTA QUINCE")
            Dim filas = Detalle(ds)
            Assert.Equal(2, filas.Length)
            Assert.Equal("15/03/2026", filas(0)("Campo1"))
            Assert.Equal("7001", filas(0)("Campo2"))
            ' Numero1 is the cheque amount, Numero2 the cash and Numero3 their sum: 400000 +
            ' 100000 = 500000.
            Assert.Equal(400000D, CDec(filas(0)("Numero1")))
            Assert.Equal(100000D, CDec(filas(0)("Numero2")))
            Assert.Equal(500000D, CDec(filas(0)("Numero3")))
            Assert.Equal("DEPOSITO", filas(0)("Campo4"))
            Assert.Equal("CTA1500", filas(0)("Campo5"))
            Assert.Equal("GUARANIES", filas(0)("Campo6"))
            Assert.Equal("BANCO QUINCE", filas(0)("Campo10"))
            Assert.Equal("COBRANZAS", filas(0)("Campo11"))
            ' Rows are read by position, so 7001 must come before 7002. The total of 7002 is 0 +
            ' 250000 = 250000.
            Assert.Equal("7002", filas(1)("Campo2"))
            Assert.Equal(250000D, CDec(filas(1)("Numero3")))
            Dim cab = Cabecera(ds)
            ' Numero1 of the heading counts the detail rows, 2 here.
            Assert.Equal(2D, CDec(cab("Numero1")))
            Assert.Equal("B15", cab("Campo13"))
            Assert.Equal("CUENTA QUINCE", cab("Campo7"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfResumenDepositosRealizados_suma_por_cuenta_dia_y_tipo()
        Sembrar()
        Try
            ' Unlike the detail report, this summary takes the filter unchanged with its CR alias.
            ' The type range is DEP to DEP.
            Dim ds = informes.InfResumenDepositosRealizados(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "DEP", "DEP", "01/03/2026", "31/03/2026", "1", 1, "1", "GUARANIES", 0, Marzo, "DEPOSITO", "DEPOSITO")
            Dim filas = Detalle(ds)
            ' Rows are summed by bank, account, currency, day and type. The two deposits fall on
            ' different days, so they stay two rows.
            Assert.Equal(2, filas.Length)
            Assert.Equal("BANCO QUINCE", filas(0)("Campo1"))
            Assert.Equal("CTA1500", filas(0)("Campo2"))
            Assert.Equal("1", filas(0)("Campo3"))
            Assert.Equal("15/03/2026", filas(0)("Campo4"))
            Assert.Equal("DEP", filas(0)("Campo5"))
            Assert.Equal("DEPOSITO", filas(0)("Campo6"))
            Assert.Equal(400000D, CDec(filas(0)("Numero1")))
            Assert.Equal(100000D, CDec(filas(0)("Numero2")))
            ' Numero3 on the first day is 400000 + 100000 = 500000, and Numero4 shows the same
            ' 500000.
            Assert.Equal(500000D, CDec(filas(0)("Numero3")))
            Assert.Equal(500000D, CDec(filas(0)("Numero4")))
            Assert.Equal("16/03/2026", filas(1)("Campo4"))
            Assert.Equal(250000D, CDec(filas(1)("Numero3")))
            Dim cab = Cabecera(ds)
            Assert.Equal(2D, CDec(cab("Numero1")))
            Assert.Equal("DEP", cab("Campo6"))
            Assert.Equal("GUARANIES", cab("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    ' In dollars with the rate box empty (no rate for the day): the error is shown, not a report
    ' without its heading.
    <Fact>
    Public Sub InfResumenDepositosRealizados_sin_cotizacion_muestra_el_error()
        Sembrar()
        Try
            ' This call uses currency 2 with an empty rate argument. The returned DataSet is
            ' ignored, and the test passes only if exactly one message reaches Mensajes, inherited
            ' from CierraMensajes; none or two messages fail it.
            informes.InfResumenDepositosRealizados(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "DEP", "DEP", "01/03/2026", "31/03/2026", "", 2, "2", "DOLARES", 2, Marzo, "DEPOSITO", "DEPOSITO")
            Assert.Single(Mensajes)
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfDepositosFechaVenta_filtra_y_muestra_la_fecha_de_venta()
        Sembrar()
        Try
            ' As DepositoFechaVenta filters one day of sales.
            Dim ds = informes.InfDepositosFechaVenta(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "DEP", "14/03/2026", "14/03/2026", "1", 1, "1", "GUARANIES", 0,
                                                     " AND CR.FECHAVENTA >= CAST('14/03/2026 00:00:00 ' AS DATETIME) AND CR.FECHAVENTA <= CAST('14/03/2026 23:59:59 ' AS DATETIME)  AND CR.FECHAVENTA IS NOT NULL", "DEPOSITO")
            ' The filter keeps sales from the day before deposit 7001 and drops null sale dates.
            ' Deposit 7002 was sold on the deposit day of 7001, so Single finds exactly one row.
            Dim fila = Detalle(ds).Single()
            ' Here Campo1 holds the sale date, one day before the deposit date that the other
            ' listings put in that column.
            Assert.Equal("14/03/2026", fila("Campo1"))
            Assert.Equal("7001", fila("Campo2"))
            Assert.Equal(400000D, CDec(fila("Numero1")))
            Assert.Equal(100000D, CDec(fila("Numero2")))
            Assert.Equal(500000D, CDec(fila("Numero3")))
            Assert.Equal("B15", fila("Campo7"))
            Assert.Equal("BANCO QUINCE", fila("Campo10"))
            Assert.Equal("COBRANZAS", fila("Campo11"))
            Assert.Equal("DEPOSITO", Cabecera(ds)("Campo13"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfRangoChequesDepositados_da_el_deposito_y_debajo_sus_cheques()
        Sembrar()
        Try
            ' The filter is set to the deposit day of 7001 with the C alias, so 7002, deposited
            ' the next day, drops out.
            Dim ds = informes.InfRangoChequesDepositados(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "CTA1500", "CTA1500", "15/03/2026", "15/03/2026", "1", 1, "1", "GUARANIES", 0,
                                                         " AND C.FECHA >= CAST('15/03/2026 00:00:00 ' AS DATETIME) AND C.FECHA <= CAST('15/03/2026 23:59:59 ' AS DATETIME) ",
                                                         "CUENTA QUINCE", "CUENTA QUINCE", "DEP", "DEP")
            Dim filas = Detalle(ds)
            ' One deposit gives two rows: the deposit line and, under it, one line per cheque.
            ' Numero6 tells them apart, 0 for the deposit and 1 for a cheque, and the test picks
            ' rows by that value rather than by position.
            Assert.Equal(2, filas.Length)
            Dim deposito = filas.Single(Function(r) CDec(r("Numero6")) = 0)
            Assert.Equal("7001", deposito("Campo2"))
            ' The deposit line carries the 500000 total in Numero5 and an empty cheque number.
            Assert.Equal(500000D, CDec(deposito("Numero5")))
            Assert.Equal("", deposito("Campo7"))
            Dim cheque = filas.Single(Function(r) CDec(r("Numero6")) = 1)
            Assert.Equal("7001", cheque("Campo2"))
            ' Cheque lines take the number, drawee bank, due date, drawer and amount from
            ' CHEQUERECIBIDO through the CREDITOSCHEQUE link. The drawee is bank 1501, not the
            ' deposit's bank 1500.
            Assert.Equal("CH-1", cheque("Campo7"))
            Assert.Equal("BANCO DIECISEIS", cheque("Campo8"))
            Assert.Equal("14/03/2026", cheque("Campo9"))
            Assert.Equal("CLIENTE SA", cheque("Campo10"))
            Assert.Equal(400000D, CDec(cheque("Numero1")))
            Assert.Equal("CUENTA QUINCE", cheque("Campo12"))
            ' The count of 2 includes the cheque line as well as the deposit line.
            Assert.Equal(2D, CDec(Cabecera(ds)("Numero1")))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfDesglose_da_cada_billete_por_su_cantidad()
        Sembrar()
        ' The breakdown refers to bank 1500 and the account, so it goes in after Sembrar. It holds
        ' two notes of 100000 and one of 50000.
        Ejecutar("INSERT INTO BILLETES (CODBILLETE, NUMBILLETE, DESCRIPCION, MONTO, CODMONEDA, CODEMPRESA) VALUES (1500, '100M', 'CIEN MIL', 100000, 1, 95) " &
                 "INSERT INTO BILLETES (CODBILLETE, NUMBILLETE, DESCRIPCION, MONTO, CODMONEDA, CODEMPRESA) VALUES (1501, '50M', 'CINCUENTA MIL', 50000, 1, 95) " &
                 "INSERT INTO DESGLOSEBILLETE (CODDESGLOSE, NUMDESGLOSE, CODBANCO, NUMCUENTA, CODMONEDA, CODEMPRESA) VALUES (1500, 'D1', 1500, 'CTA1500', 1, 95) " &
                 "INSERT INTO DESGLOSEBILLETEDET (CODDESGLOSE, CODBILLETE, CANTIDAD) VALUES (1500, 1500, 2) " &
                 "INSERT INTO DESGLOSEBILLETEDET (CODDESGLOSE, CODBILLETE, CANTIDAD) VALUES (1500, 1501, 1)")
        Try
            Dim ds = informes.InfDesglose(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500")
            ' Numero3 is the count times the note value: 2 × 100000 = 200000, and for the other
            ' note 1 × 50000 = 50000. Rows are found by description, so their order is not
            ' checked.
            Dim cien = ds.Tables("Detalle").Select("Campo1 = 'CIEN MIL'").Single()
            Assert.Equal(2D, CDec(cien("Numero1")))
            Assert.Equal(100000D, CDec(cien("Numero2")))
            Assert.Equal(200000D, CDec(cien("Numero3")))
            Dim cincuenta = ds.Tables("Detalle").Select("Campo1 = 'CINCUENTA MIL'").Single()
            Assert.Equal(50000D, CDec(cincuenta("Numero3")))
            Assert.Equal(2, ds.Tables("Detalle").Rows.Count)
            Dim cab = Cabecera(ds)
            ' Currency 1 reads GUARANIES although no test inserts a currency row, so the check
            ' depends on one already being in the database.
            Assert.Equal("D1", cab("Campo2"))
            Assert.Equal("B15", cab("Campo3"))
            Assert.Equal("CTA1500", cab("Campo4"))
            Assert.Equal("BANCO QUINCE", cab("Campo5"))
            Assert.Equal("GUARANIES", cab("Campo6"))
        Finally
            ' The breakdown rows are deleted before Borrar, which deletes the bank and account
            ' they refer to.
            Ejecutar("DELETE FROM DESGLOSEBILLETEDET WHERE CODDESGLOSE = 1500 DELETE FROM DESGLOSEBILLETE WHERE CODEMPRESA = 95 DELETE FROM BILLETES WHERE CODEMPRESA = 95")
            Borrar()
        End Try
    End Sub

    ' The filter of ResumenDepositosRealizadosRecaudador's ArmarCondicion: bank, collectors R1 to
    ' R2, March.
    Private Const PorRecaudador As String = " AND C.CODBANCO =  1500  AND TC.NUMUSUARIOCAUDALES >= 'R1' AND TC.NUMUSUARIOCAUDALES <= 'R2' " & Marzo

    <Fact>
    Public Sub InfResumenDepositosRealizadosRecaudador_suma_por_cuenta_dia_y_recaudador_con_su_cierre()
        Sembrar()
        Try
            ' PorRecaudador mixes the C, TC and CR aliases, so this query must define all three.
            ' The text range R1 to R2 takes in both collectors.
            Dim ds = informes.InfResumenDepositosRealizadosRecaudador(xsd, 95, 1, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "R1", "R2", "01/03/2026", "31/03/2026",
                                                                      "1", 1, "1", "GUARANIES", 0, PorRecaudador, "JOSE COBRADOR", "ANA COBRADORA")
            Dim filas = Detalle(ds)
            Assert.Equal(2, filas.Length)
            Assert.Equal("BANCO QUINCE", filas(0)("Campo1"))
            Assert.Equal("CTA1500", filas(0)("Campo2"))
            Assert.Equal("1", filas(0)("Campo3"))
            Assert.Equal("15/03/2026", filas(0)("Campo4"))
            Assert.Equal("R1", filas(0)("Campo5"))
            Assert.Equal("JOSE COBRADOR", filas(0)("Campo6"))
            Assert.Equal(400000D, CDec(filas(0)("Numero1")))
            Assert.Equal(100000D, CDec(filas(0)("Numero2")))
            Assert.Equal(500000D, CDec(filas(0)("Numero3")))
            ' Numero5 carries 1500 from R1's closing on the deposit day. R2 has no closing, so its
            ' row holds DBNull there.
            Assert.Equal(1500D, CDec(filas(0)("Numero5")))
            Assert.Equal("R2", filas(1)("Campo5"))
            Assert.Equal(250000D, CDec(filas(1)("Numero3")))
            Assert.True(IsDBNull(filas(1)("Numero5")))
            Dim cab = Cabecera(ds)
            Assert.Equal(2D, CDec(cab("Numero1")))
            ' Campo6 to Campo9 give the collector range as a code and a name at each end, and
            ' Campo13 gives the bank code.
            Assert.Equal("R1", cab("Campo6"))
            Assert.Equal("JOSE COBRADOR", cab("Campo7"))
            Assert.Equal("R2", cab("Campo8"))
            Assert.Equal("ANA COBRADORA", cab("Campo9"))
            Assert.Equal("B15", cab("Campo13"))
            ' "Con Cierre" keeps the deposits whose collector closed the cash that day.
            filas = Detalle(informes.InfResumenDepositosRealizadosRecaudador(xsd, 95, 1, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "R1", "R2", "01/03/2026", "31/03/2026",
                                                                             "1", 1, "1", "GUARANIES", 0, PorRecaudador & " AND ISNULL(CC.NUMCIERRE, 0) > 0 ", "JOSE COBRADOR", "ANA COBRADORA"))
            ' ISNULL turns a missing closing into 0, so the added condition drops R2's row and
            ' leaves only R1's for Single.
            Assert.Equal("R1", filas.Single()("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfResumenDepositosRealizadosRecaudadorPlanilla_da_cada_deposito_por_recaudador()
        Sembrar()
        Try
            Dim ds = informes.InfResumenDepositosRealizadosRecaudadorPlanilla(xsd, 95, 1, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "R1", "R2", "01/03/2026", "31/03/2026",
                                                                              "1", 1, "1", "GUARANIES", 0, PorRecaudador, "JOSE COBRADOR", "ANA COBRADORA")
            Dim filas = Detalle(ds)
            Assert.Equal(2, filas.Length)
            ' The planilla puts the collector first, code then name, followed by bank, account,
            ' date, deposit number and detail, with one row per deposit.
            Assert.Equal("R1", filas(0)("Campo1"))
            Assert.Equal("JOSE COBRADOR", filas(0)("Campo2"))
            Assert.Equal("BANCO QUINCE", filas(0)("Campo3"))
            Assert.Equal("CTA1500", filas(0)("Campo4"))
            Assert.Equal("15/03/2026", filas(0)("Campo5"))
            Assert.Equal("7001", filas(0)("Campo6"))
            Assert.Equal("COBRANZAS", filas(0)("Campo7"))
            ' Deposit 7002 has no cheque, so its cash in Numero2, 250000, is also its whole
            ' deposit. The 500000 total of 7001 sits in Numero3.
            Assert.Equal(500000D, CDec(filas(0)("Numero3")))
            Assert.Equal("R2", filas(1)("Campo1"))
            Assert.Equal("7002", filas(1)("Campo6"))
            Assert.Equal(250000D, CDec(filas(1)("Numero2")))
            Assert.Equal(2D, CDec(Cabecera(ds)("Numero1")))
        Finally
            Borrar()
        End Try
    End Sub
End Class
