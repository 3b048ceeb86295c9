Imports Xunit

' The cheque listings of TalnoTec.Informes over cheques of company 95 from one account: 1500 for
' 100.000 on 05/03/2026, at sight, paying order ALQUILER; 1501 for 200.000 on 06/03, due on
' 20/04, debited and reconciled on 10/04, paying orders LUZ and AGUA, both of supplier P15; 1502
' voided; and a transfer 1503 (a debit type that prints no cheque).
Public Class InformesDebitosTests
    Inherits InformesPrueba

    ' ChequesEmitidos's filter for the account and March.
    Private Const Marzo As String = " AND D.CODBANCO =  1500  AND D.NUMCUENTA = 'CTA1500' AND D.FECHA >= CAST('01/03/2026 00:00:00 ' AS DATETIME) AND D.FECHA <= CAST('31/03/2026 23:59:59 ' AS DATETIME) "

    ''' <summary>
    ''' Sembrar seeds everything under company 95 in one batch: a bank, an account, two debit types,
    ''' two cheque types, a supplier, four debits, three payment orders and three order-to-debit
    ''' links. Each test calls it before its Try and calls Borrar in Finally, so a failed assertion
    ''' still removes the rows.
    ''' </summary>
    Private Sub Sembrar()
        ' Parents go first and children after: the bank, account, types and supplier before
        ' DEBITOS, and ORDENPAGO before ORDENPAGOCHEQUE. Dates are day/month/year strings, the
        ' same form the CAST filters use. Debit 1501 is the only one with DEBITADO = 1 and a
        ' FECHACONCILIACION. Debit 1502 is the only one with ANULADO = 1. Debit 1503 leaves
        ' CODTIPOCHEQUE out, so it has no cheque type. Orders 1501 and 1502 both link to debit
        ' 1501, which gives that cheque two concepts.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1500, 'B15', 'BANCO QUINCE', 95) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA1500', 'CUENTA QUINCE', 1500, 1, 95) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (1500, 'CH', 'CHEQUE', 1, 95) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (1501, 'TR', 'TRANSFERENCIA', 0, 95) " &
                 "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (1500, 'DIA', 'AL DIA', 95) " &
                 "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (1501, 'DIF', 'DIFERIDO', 95) " &
                 "INSERT INTO PROVEEDOR (CODPROVEEDOR, NUMPROVEEDOR, NOMBRE, APELLIDO, CODEMPRESA) VALUES (1500, 'P15', 'PROVEEDORA', 'S.A.', 95) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) " &
                 "VALUES (1500, 95, 1500, 'CTA1500', 1500, '05/03/2026', '05/03/2026', 100000, 1, 'JUAN PEREZ', 1500, 1500, 0, 0) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, FECHACONCILIACION, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) " &
                 "VALUES (1501, 95, 1500, 'CTA1500', 1501, '06/03/2026', '20/04/2026', '10/04/2026', 200000, 1, 'PROVEEDORA S.A.', 1500, 1501, 1, 0) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) " &
                 "VALUES (1502, 95, 1500, 'CTA1500', 1502, '07/03/2026', '07/03/2026', 50000, 1, 'ANULADO', 1500, 1500, 0, 1) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (1503, 95, 1500, 'CTA1500', 1503, '08/03/2026', '08/03/2026', 300000, 1, 'TRANSFERENCIA', 1501, 0, 0) " &
                 "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CONCEPTO) VALUES (1500, 95, 1500, 'ALQUILER') " &
                 "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CONCEPTO) VALUES (1501, 95, 1500, 'LUZ') " &
                 "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CONCEPTO) VALUES (1502, 95, 1500, 'AGUA') " &
                 "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (1500, 1500, 95) " &
                 "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (1501, 1501, 95) " &
                 "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (1502, 1501, 95)")
    End Sub

    ''' <summary>
    ''' Borrar deletes in the reverse order of Sembrar, links and orders first and the bank last, so
    ''' no child row outlives its parent. It keys every delete on CODEMPRESA = 95 only, so it clears
    ''' any company 95 row in these tables, seeded here or not.
    ''' </summary>
    Private Sub Borrar()
        Ejecutar("DELETE FROM ORDENPAGOCHEQUE WHERE CODEMPRESA = 95 DELETE FROM ORDENPAGO WHERE CODEMPRESA = 95 " &
                 "DELETE FROM DEBITOS WHERE CODEMPRESA = 95 DELETE FROM PROVEEDOR WHERE CODEMPRESA = 95 " &
                 "DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 95 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 95 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 95 DELETE FROM BANCO WHERE CODEMPRESA = 95")
    End Sub

    ''' <summary>
    ''' March holds four debits for the account. The test expects only cheque 1500, still to be
    ''' debited, and cheque 1501, debited, so neither the voided 1502 nor the transfer 1503 may
    ''' appear.
    ''' </summary>
    <Fact>
    Public Sub InfChequesEmitidos_separa_los_cheques_por_debitar_de_los_debitados()
        Sembrar()
        Try
            ' The report reads from the database through the informes and xsd members of the base
            ' class and returns a DataSet; Detalle gives its line rows and Cabecera its header
            ' row.
            Dim ds = informes.InfChequesEmitidos(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "CTA1500", "01/03/2026", "31/03/2026", 1, "1", Marzo, 0, "GUARANIES", "CUENTA QUINCE")
            Dim filas = Detalle(ds)
            ' The count of two confirms that both the voided cheque and the non-cheque transfer
            ' are filtered out.
            Assert.Equal(2, filas.Length)
            ' The first line fills the pending-cheque columns (Campo1, Campo9, Campo2, Numero10)
            ' with cheque 1500's number, date, payee and amount.
            Assert.Equal("1500", filas(0)("Campo1"))
            Assert.Equal("CHEQUE", filas(0)("Campo12"))
            Assert.Equal("05/03/2026", filas(0)("Campo9"))
            Assert.Equal("JUAN PEREZ", filas(0)("Campo2"))
            Assert.Equal("1500", filas(0)("Campo11"))
            Assert.Equal(100000D, CDec(filas(0)("Numero10")))
            Assert.Equal(100000D, CDec(filas(0)("Numero2")))
            Assert.True(IsDBNull(filas(0)("Campo13")))
            ' The second line fills a different set of columns (Campo4 to Campo8, Numero3,
            ' Numero5) for the debited cheque, including its due date 20/04.
            Assert.Equal("06/03/2026", filas(1)("Campo4"))
            Assert.Equal("PROVEEDORA S.A.", filas(1)("Campo5"))
            Assert.Equal("20/04/2026", filas(1)("Campo6"))
            Assert.Equal("1501", filas(1)("Campo13"))
            Assert.Equal(200000D, CDec(filas(1)("Numero3")))
            Assert.Equal(200000D, CDec(filas(1)("Numero5")))
            Assert.Equal("CTA1500", filas(1)("Campo7"))
            Assert.Equal("B15", filas(1)("Campo8"))
            Assert.Equal("BANCO QUINCE", filas(1)("Campo10"))
            Dim cab = Cabecera(ds)
            ' Header Numero1 equals the number of detail lines in every test here: 2 here, 1 in
            ' the single-line tests, 0 for the empty May run.
            Assert.Equal(2D, CDec(cab("Numero1")))
            Assert.Equal("CUENTA QUINCE", cab("Campo4"))
            Assert.Equal("GUARANIES", cab("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    ''' <summary>
    ''' Cheque 1501 is linked to two payment orders, LUZ and AGUA. The test expects one line for it
    ''' with both concepts joined in Campo13, not one line per order.
    ''' </summary>
    <Fact>
    Public Sub InfChequesEmitidosC_junta_los_conceptos_de_las_ordenes_de_cada_cheque()
        Sembrar()
        Try
            Dim ds = informes.InfChequesEmitidosC(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "CTA1500", "01/03/2026", "31/03/2026", 1, "1", Marzo, 0, "GUARANIES", "CUENTA QUINCE")
            Dim filas = Detalle(ds)
            Assert.Equal(2, filas.Length)
            Assert.Equal("1500", filas(0)("Campo11"))
            ' Trim is applied because the joined concept text may carry surrounding spaces.
            Assert.Equal("ALQUILER", Trim(filas(0)("Campo13")))
            Assert.Equal(100000D, CDec(filas(0)("Numero10")))
            Assert.Equal("1501", filas(1)("Campo11"))
            Assert.Equal("20/04/2026", filas(1)("Campo3"))
            ' The order of the joined concepts is not fixed, so the text is split on spaces and
            ' sorted before it is compared.
            Dim conceptos = Split(Trim(filas(1)("Campo13")), " ")
            Assert.Equal({"AGUA", "LUZ"}, conceptos.OrderBy(Function(c) c).ToArray())
            ' Numero2 on the second line is 300000, which is 100000 from cheque 1500 plus 200000
            ' from cheque 1501, so this report accumulates Numero2 across lines.
            Assert.Equal(300000D, CDec(filas(1)("Numero2")))
            Assert.Equal(2D, CDec(Cabecera(ds)("Numero1")))
            ' A filter that matches no cheque gives no lines.
            ds = informes.InfChequesEmitidosC(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "CTA1500", "01/05/2026", "31/05/2026", 1, "1", Marzo.Replace("/03/", "/05/"), 0, "GUARANIES", "CUENTA QUINCE")
            Assert.Empty(Detalle(ds))
            Assert.Equal(0D, CDec(Cabecera(ds)("Numero1")))
        Finally
            Borrar()
        End Try
    End Sub

    ''' <summary>
    ''' Cheque 1501 is issued on 06/03 and reconciled on 10/04, in the next month. Cheque 1500 has
    ''' no reconciliation date, so it alone must be left out.
    ''' </summary>
    <Fact>
    Public Sub InfChequesPagadoSgteMes_da_los_cheques_conciliados_en_un_mes_posterior()
        Sembrar()
        Try
            Dim ds = informes.InfChequesPagadoSgteMes(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "CTA1500", "01/03/2026", "31/03/2026", 1, "1", Marzo, 0, "GUARANIES", "CUENTA QUINCE")
            ' Single throws if the report returns no line or more than one, so this also checks
            ' the count.
            Dim fila = Detalle(ds).Single()
            Assert.Equal("06/03/2026", fila("Campo1"))
            Assert.Equal("1501", fila("Campo2"))
            Assert.Equal("PROVEEDORA S.A.", fila("Campo3"))
            Assert.Equal(200000D, CDec(fila("Numero1")))
            Assert.Equal("10/04/2026", fila("Campo4"))
            Assert.Equal(200000D, CDec(fila("Numero2")))
            Assert.Equal(1D, CDec(Cabecera(ds)("Numero1")))
        Finally
            Borrar()
        End Try
    End Sub

    ''' <summary>
    ''' The TC.NUMTIPOCHEQUE range from 'DIF' to 'DIF' picks cheque type 1501. Only debit 1501 uses
    ''' it: 1500 and 1502 are 'DIA', and 1503 has no cheque type.
    ''' </summary>
    <Fact>
    Public Sub InfDistriCheques_da_los_cheques_del_tipo_pedido()
        Sembrar()
        Try
            Dim ds = informes.InfDistriCheques(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "CTA1500", "CTA1500", "01/03/2026", "31/03/2026",
                                               " AND TC.NUMTIPOCHEQUE >= 'DIF' AND TC.NUMTIPOCHEQUE <= 'DIF' ", 1, "GUARANIES", "1", "1", 0, "CUENTA QUINCE", "CUENTA QUINCE",
                                               "DIF", "DIFERIDO", "DIF", "DIFERIDO")
            Dim fila = Detalle(ds).Single()
            Assert.Equal("1501", fila("Campo1"))
            Assert.Equal("PROVEEDORA S.A.", fila("Campo2"))
            Assert.Equal("06/03/2026", fila("Campo3"))
            Assert.Equal("20/04/2026", fila("Campo4"))
            Assert.Equal(200000D, CDec(fila("Numero1")))
            Assert.Equal(200000D, CDec(fila("Numero2")))
            Assert.Equal("CTA1500", fila("Campo7"))
            Assert.Equal("CUENTA QUINCE", fila("Campo10"))
            Dim cab = Cabecera(ds)
            Assert.Equal(1D, CDec(cab("Numero1")))
            ' The header's Campo13 carries the cheque type description passed as an argument.
            Assert.Equal("DIFERIDO", cab("Campo13"))
        Finally
            Borrar()
        End Try
    End Sub

    ''' <summary>
    ''' The April window on FECHAVENCIMIENTO keeps only cheque 1501, due 20/04. Every other debit
    ''' falls due in March.
    ''' </summary>
    <Fact>
    Public Sub InfObliPendientes_da_los_cheques_diferidos_que_vencen_en_el_rango()
        Sembrar()
        Try
            ' As RangoObliPendientes filters bank, account and due dates of April.
            Dim ds = informes.InfObliPendientes(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "CTA1500", "CUENTA QUINCE", "01/04/2026", "30/04/2026",
                                                " AND D.CODBANCO =  1500  AND D.NUMCUENTA >= 'CTA1500' AND D.FECHAVENCIMIENTO >= CAST('01/04/2026 00:00:00 ' AS DATETIME) AND D.FECHAVENCIMIENTO <= CAST('30/04/2026 23:59:59 ' AS DATETIME) ",
                                                1, "1", "GUARANIES", "1", 0)
            Dim fila = Detalle(ds).Single()
            Assert.Equal("1501", fila("Campo1"))
            Assert.Equal("06/03/2026", fila("Campo3"))
            Assert.Equal("20/04/2026", fila("Campo4"))
            Assert.Equal(200000D, CDec(fila("Numero1")))
            ' Numero1, Numero3 and Numero4 all equal 200000 because the single line is both the
            ' cheque amount and every total.
            Assert.Equal(200000D, CDec(fila("Numero3")))
            Assert.Equal(200000D, CDec(fila("Numero4")))
            Assert.Equal("BANCO QUINCE", fila("Campo10"))
            Dim cab = Cabecera(ds)
            Assert.Equal(1D, CDec(cab("Numero1")))
            Assert.Equal("CTA1500", cab("Campo3"))
        Finally
            Borrar()
        End Try
    End Sub

    ''' <summary>
    ''' Cheques reach supplier P15 only through ORDENPAGOCHEQUE, and only debits 1500 and 1501 have
    ''' links. Cheque 1501 links twice, through LUZ and AGUA, but the test expects one line per
    ''' cheque, giving two lines.
    ''' </summary>
    <Fact>
    Public Sub InfChequesXProveedor_da_un_renglon_por_cheque_del_proveedor()
        Sembrar()
        Try
            Dim ds = informes.InfChequesXProveedor(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "P15", "P15", "01/03/2026", "31/03/2026",
                                                   " AND PRO.NUMPROVEEDOR >= 'P15' AND PRO.NUMPROVEEDOR <= 'P15' ", "P15", "", "PROVEEDORA S.A.", "", "1", "GUARANIES", "1", "1", 0)
            Dim filas = Detalle(ds)
            Assert.Equal(2, filas.Length)
            Assert.Equal("05/03/2026", filas(0)("Campo1"))
            Assert.Equal("1500", filas(0)("Campo2"))
            Assert.Equal("BANCO QUINCE", filas(0)("Campo3"))
            Assert.Equal("CTA1500", filas(0)("Campo4"))
            Assert.Equal("GUARANIES", filas(0)("Campo6"))
            Assert.Equal("PROVEEDORA S.A.", filas(0)("Campo7"))
            ' The two lines use different amount columns, Numero5 for cheque 1500 and Numero4 for
            ' cheque 1501, which the assertions here pin down.
            Assert.Equal(100000D, CDec(filas(0)("Numero5")))
            Assert.Equal("1501", filas(1)("Campo2"))
            Assert.Equal(200000D, CDec(filas(1)("Numero4")))
            Dim cab = Cabecera(ds)
            Assert.Equal(2D, CDec(cab("Numero1")))
            Assert.Equal("P15", cab("Campo2"))
            ' No argument carries the text "Ultimo"; the report writes it into header Campo3
            ' itself.
            Assert.Equal("Ultimo", cab("Campo3"))
        Finally
            Borrar()
        End Try
    End Sub

    ''' <summary>
    ''' Only debit 1502 has ANULADO = 1, and its due date 07/03 falls inside the March due-date
    ''' filter, so it is the one expected line.
    ''' </summary>
    <Fact>
    Public Sub InfRangoChequesAnulados_da_solo_los_anulados()
        Sembrar()
        Try
            ' As RangoChequesAnulados filters a bank range and due dates.
            Dim ds = informes.InfRangoChequesAnulados(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B15", "B15", "CTA1500", "CTA1500", "01/03/2026", "31/03/2026",
                                                      " AND B.NUMBANCO >= 'B15' AND B.NUMBANCO <= 'B15'  AND D.FECHAVENCIMIENTO >= CAST('01/03/2026 00:00:00 ' AS DATETIME) AND D.FECHAVENCIMIENTO <= CAST('31/03/2026 23:59:59 ' AS DATETIME) ",
                                                      1, "GUARANIES", "1", "1", 0, "CUENTA QUINCE", "CUENTA QUINCE")
            Dim fila = Detalle(ds).Single()
            Assert.Equal("1502", fila("Campo1"))
            Assert.Equal("07/03/2026", fila("Campo3"))
            Assert.Equal(50000D, CDec(fila("Numero1")))
            ' Bank code, bank name and account description land in Campo8, Campo11 and Campo10 of
            ' the detail line.
            Assert.Equal("B15", fila("Campo8"))
            Assert.Equal("BANCO QUINCE", fila("Campo11"))
            Assert.Equal("CUENTA QUINCE", fila("Campo10"))
            Assert.Equal(1D, CDec(Cabecera(ds)("Numero1")))
        Finally
            Borrar()
        End Try
    End Sub
End Class
