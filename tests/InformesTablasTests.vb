Imports Xunit

' The listings of the banking tables that TalnoTec.Informes builds (types, banks, accounts,
' chequebooks, notes, debits and credits), each over rows of company 95 that the test puts in.
Public Class InformesTablasTests
    Inherits InformesPrueba

    ''' <summary>
    ''' Checks the listings of the Informes class over lookup and banking tables. Each test inserts
    ''' its own rows for company 95 and deletes them in a Finally, children before parents where
    ''' rows refer to each other. Every listing is read through the shared helpers: Cabecera checks
    ''' the company name and that the heading's count equals the detail rows, and Fila picks a row
    ''' by its Campo1 value. Several listings turn a flag column into SI or NO and show user code 1
    ''' as admin; no test inserts that user, so they rely on rows already in the database.
    ''' </summary>
    <Fact>
    Public Sub InfTipoDebito_lista_los_tipos_con_su_predeterminado()
        ' CH has PRIORIDAD 1 and TR has 0, so Campo5 reads SI on one row and NO on the other.
        Ejecutar("INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'CH', 'CHEQUE', 1, 1, 95) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'TR', 'TRANSFERENCIA', 0, 1, 95)")
        Try
            Dim ds = informes.InfTipoDebito(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("CHEQUE", Fila(ds, "CH")("Campo2"))
            Assert.Equal("admin", Fila(ds, "CH")("Campo4"))
            Assert.Equal("SI", Fila(ds, "CH")("Campo5"))
            Assert.Equal("NO", Fila(ds, "TR")("Campo5"))
        Finally
            ' This runs even when an assertion fails, so the next test does not meet these rows.
            Ejecutar("DELETE FROM TIPODEBITO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfTipoCuenta_lista_los_tipos_con_su_predeterminado()
        ' The same pattern holds here: the account type with PRIORIDAD 1 is the one marked SI.
        Ejecutar("INSERT INTO TIPOCUENTA (CODTIPOCUENTA, NUMTIPOCUENTA, DESTIPOCUENTA, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'CC', 'CUENTA CORRIENTE', 1, 1, 95) " &
                 "INSERT INTO TIPOCUENTA (CODTIPOCUENTA, NUMTIPOCUENTA, DESTIPOCUENTA, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'CA', 'CAJA DE AHORRO', 0, 1, 95)")
        Try
            Dim ds = informes.InfTipoCuenta(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("CUENTA CORRIENTE", Fila(ds, "CC")("Campo2"))
            Assert.Equal("SI", Fila(ds, "CC")("Campo5"))
            Assert.Equal("NO", Fila(ds, "CA")("Campo5"))
        Finally
            Ejecutar("DELETE FROM TIPOCUENTA WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfBanco_lista_los_bancos_con_sus_datos()
        ' Only one bank is inserted, so the count is 1. Campo2 to Campo6 return the name, address,
        ' phone, web and email as inserted, and Campo8 holds the user.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, DIRECCION, TELEFONO, WEB, EMAIL, CODUSUARIO, CODEMPRESA) " &
                 "VALUES (1500, 'B15', 'BANCO QUINCE', 'PALMA 15', '021 150', 'www.quince.com.py', 'info@quince.com.py', 1, 95)")
        Try
            Dim ds = informes.InfBanco(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Dim banco = Fila(ds, "B15")
            Assert.Equal("BANCO QUINCE", banco("Campo2"))
            Assert.Equal("PALMA 15", banco("Campo3"))
            Assert.Equal("021 150", banco("Campo4"))
            Assert.Equal("www.quince.com.py", banco("Campo5"))
            Assert.Equal("info@quince.com.py", banco("Campo6"))
            Assert.Equal("admin", banco("Campo8"))
        Finally
            Ejecutar("DELETE FROM BANCO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfCuentaBancaria_da_tipo_cuenta_contable_moneda_y_banco()
        ' The account refers to a bank, an account type and a ledger account, all inserted here,
        ' and to currency 1, which is not.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1500, 'B15', 'BANCO QUINCE', 95) " &
                 "INSERT INTO TIPOCUENTA (CODTIPOCUENTA, NUMTIPOCUENTA, DESTIPOCUENTA, CODEMPRESA) VALUES (1500, 'CC', 'CUENTA CORRIENTE', 95) " &
                 "INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, CODEMPRESA) VALUES (1500, '1010101', 'BANCO QUINCE CTA CTE', 95) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODTIPOCUENTA, CODPLANCUENTA, CODMONEDA, SALDOMINIMO, CODUSUARIO, CODEMPRESA) " &
                 "VALUES ('CTA1500', 'CUENTA QUINCE', 1500, 1500, 1500, 1, 50000, 1, 95)")
        Try
            Dim ds = informes.InfCuentaBancaria(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Dim cuenta = Fila(ds, "CTA1500")
            ' The ledger account spreads over two columns: its number in Campo13 and its
            ' description in Campo3.
            Assert.Equal("CUENTA CORRIENTE", cuenta("Campo2"))
            Assert.Equal("1010101", cuenta("Campo13"))
            Assert.Equal("BANCO QUINCE CTA CTE", cuenta("Campo3"))
            Assert.Equal("GUARANIES", cuenta("Campo4"))
            Assert.Equal("BANCO QUINCE", cuenta("Campo5"))
            Assert.Equal("CUENTA QUINCE", cuenta("Campo6"))
            ' SALDOMINIMO 50000 is read through CDec, so the check holds whether the column comes
            ' back as text or as a number.
            Assert.Equal(50000D, CDec(cuenta("Campo8")))
            Assert.Equal("admin", cuenta("Campo12"))
        Finally
            ' The account is deleted first, then the ledger account, type and bank it refers to.
            Ejecutar("DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 95 DELETE FROM PLANCUENTAS WHERE CODEMPRESA = 95 " &
                     "DELETE FROM TIPOCUENTA WHERE CODEMPRESA = 95 DELETE FROM BANCO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfEstadoCivil_lista_los_estados()
        ' These rows are inserted without PRIORIDAD, and the test checks no SI or NO column; the
        ' user sits in Campo4.
        Ejecutar("INSERT INTO ESTADOCIVIL (CODCIVIL, NUMCIVIL, DESCIVIL, CODUSUARIO, CODEMPRESA) VALUES (1500, 'S', 'SOLTERO', 1, 95) " &
                 "INSERT INTO ESTADOCIVIL (CODCIVIL, NUMCIVIL, DESCIVIL, CODUSUARIO, CODEMPRESA) VALUES (1501, 'C', 'CASADO', 1, 95)")
        Try
            Dim ds = informes.InfEstadoCivil(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("SOLTERO", Fila(ds, "S")("Campo2"))
            Assert.Equal("CASADO", Fila(ds, "C")("Campo2"))
            Assert.Equal("admin", Fila(ds, "C")("Campo4"))
        Finally
            Ejecutar("DELETE FROM ESTADOCIVIL WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfConcepto_lista_los_conceptos_con_su_predeterminado()
        ' ALQUILER with PRIORIDAD 1 reads SI, and SUELDOS with 0 reads NO.
        Ejecutar("INSERT INTO CONCEPTO (CODCONCEPTO, NUMCONCEPTO, DESCONCEPTO, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'AL', 'ALQUILER', 1, 1, 95) " &
                 "INSERT INTO CONCEPTO (CODCONCEPTO, NUMCONCEPTO, DESCONCEPTO, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'SU', 'SUELDOS', 0, 1, 95)")
        Try
            Dim ds = informes.InfConcepto(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("ALQUILER", Fila(ds, "AL")("Campo2"))
            Assert.Equal("SI", Fila(ds, "AL")("Campo5"))
            Assert.Equal("NO", Fila(ds, "SU")("Campo5"))
        Finally
            Ejecutar("DELETE FROM CONCEPTO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfVentasConfig_traduce_las_opciones_a_SI_y_NO()
        ' There is one configuration row, and the listing keys it by its invoice due days, 30, as
        ' text.
        Ejecutar("INSERT INTO VENTASCONFIG (CODCONFIG, VENCIMIENTOFACTURA, PORCIENTODESCUENTO, CONTROLLIMITE, MODIFICAPRECIO, STOCKNEGATIVO, CODUSUARIO, CODEMPRESA) " &
                 "VALUES (1500, 30, 5, 1, 2, 0, 1, 95)")
        Try
            Dim ds = informes.InfVentasConfig(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Dim config = Fila(ds, "30")
            ' PORCIENTODESCUENTO 5 comes back as text with four decimals, 5.0000.
            Assert.Equal("5.0000", config("Campo2"))
            ' CONTROLLIMITE 1 and MODIFICAPRECIO 2 both read SI, while STOCKNEGATIVO 0 reads NO,
            ' so 2 counts as SI just as 1 does.
            Assert.Equal("SI", config("Campo5"))
            Assert.Equal("SI", config("Campo6"))
            Assert.Equal("NO", config("Campo7"))
            Assert.Equal("admin", config("Campo4"))
        Finally
            Ejecutar("DELETE FROM VENTASCONFIG WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfSistemas_lista_los_sistemas_del_rango()
        Ejecutar("INSERT INTO SISTEMAS (CODSISTEMAS, NUMSISTEMAS, DESSISTEMAS, CODUSUARIO, CODEMPRESA) VALUES (1500, 'CAJA', 'CAJA Y TESORERIA', 1, 95) " &
                 "INSERT INTO SISTEMAS (CODSISTEMAS, NUMSISTEMAS, DESSISTEMAS, CODUSUARIO, CODEMPRESA) VALUES (1501, 'VENTAS', 'VENTAS', 1, 95)")
        Try
            ' The overload without a range lists both systems.
            Dim ds = informes.InfSistemas(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("CAJA Y TESORERIA", Fila(ds, "CAJA")("Campo2"))
            Assert.Equal("admin", Fila(ds, "CAJA")("Campo5"))
            ' With menu 1 only the codes from desde to hasta.
            ds = informes.InfSistemas(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "A", "CZ", 1)
            ' With menu 1 the codes compare as text: CAJA falls between A and CZ, while VENTAS
            ' sorts after CZ and is left out, giving one row.
            Cabecera(ds, 1)
            ' The row is read by position, since only one remains.
            Assert.Equal("CAJA", ds.Tables("Detalle").Rows(0)("Campo1"))
        Finally
            Ejecutar("DELETE FROM SISTEMAS WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfTipoCheque_lista_los_tipos_con_su_predeterminado()
        ' DIA, with PRIORIDAD 1, reads SI; DIF, with 0, reads NO.
        Ejecutar("INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'DIA', 'AL DIA', 1, 1, 95) " &
                 "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'DIF', 'DIFERIDO', 0, 1, 95)")
        Try
            Dim ds = informes.InfTipoCheque(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("AL DIA", Fila(ds, "DIA")("Campo2"))
            Assert.Equal("SI", Fila(ds, "DIA")("Campo5"))
            Assert.Equal("NO", Fila(ds, "DIF")("Campo5"))
        Finally
            Ejecutar("DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfTipoCredito_lista_los_tipos_con_su_predeterminado()
        ' DEP carries PRIORIDAD 1 and reads SI; NC carries 0 and reads NO.
        Ejecutar("INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'DEP', 'DEPOSITO', 1, 1, 95) " &
                 "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'NC', 'NOTA DE CREDITO', 0, 1, 95)")
        Try
            Dim ds = informes.InfTipoCredito(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("DEPOSITO", Fila(ds, "DEP")("Campo2"))
            Assert.Equal("SI", Fila(ds, "DEP")("Campo5"))
            Assert.Equal("NO", Fila(ds, "NC")("Campo5"))
        Finally
            Ejecutar("DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfTipoPago_lista_los_tipos_con_su_predeterminado()
        ' CON with PRIORIDAD 1 reads SI, and CRE with 0 reads NO.
        Ejecutar("INSERT INTO TIPOPAGO (CODTIPOPAGO, NUMTIPOPAGO, DESTIPOPAGO, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'CON', 'CONTADO', 1, 1, 95) " &
                 "INSERT INTO TIPOPAGO (CODTIPOPAGO, NUMTIPOPAGO, DESTIPOPAGO, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'CRE', 'CREDITO', 0, 1, 95)")
        Try
            Dim ds = informes.InfTipoPago(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("CONTADO", Fila(ds, "CON")("Campo2"))
            Assert.Equal("SI", Fila(ds, "CON")("Campo5"))
            Assert.Equal("NO", Fila(ds, "CRE")("Campo5"))
        Finally
            Ejecutar("DELETE FROM TIPOPAGO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfTipoFormaCobro_da_predeterminado_cobranza_y_caja()
        ' One row carries three flags, PRIORIDAD 1, COBRANZAS 1 and CAJA 0, which land in Campo5,
        ' Campo6 and Campo7 as SI, SI and NO.
        Ejecutar("INSERT INTO TIPOFORMACOBRO (CODFORCOBRO, NUMFORCOBRO, DESFORCOBRO, PRIORIDAD, COBRANZAS, CAJA, CODUSUARIO, CODEMPRESA) VALUES (1500, 'EF', 'EFECTIVO', 1, 1, 0, 1, 95)")
        Try
            Dim ds = informes.InfTipoFormaCobro(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Dim forma = Fila(ds, "EF")
            Assert.Equal("EFECTIVO", forma("Campo2"))
            Assert.Equal("SI", forma("Campo5"))
            Assert.Equal("SI", forma("Campo6"))
            Assert.Equal("NO", forma("Campo7"))
        Finally
            Ejecutar("DELETE FROM TIPOFORMACOBRO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub Billetes_lista_los_billetes_por_monto_con_su_moneda()
        Ejecutar("INSERT INTO BILLETES (CODBILLETE, NUMBILLETE, DESCRIPCION, MONTO, CODMONEDA, CODUSUARIO, CODEMPRESA) VALUES (1500, '100M', 'CIEN MIL', 100000, 1, 1, 95) " &
                 "INSERT INTO BILLETES (CODBILLETE, NUMBILLETE, DESCRIPCION, MONTO, CODMONEDA, CODUSUARIO, CODEMPRESA) VALUES (1501, '50M', 'CINCUENTA MIL', 50000, 1, 1, 95)")
        Try
            Dim ds = informes.Billetes(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            ' Rows come ordered by MONTO. The 50000 note is first although it was inserted second
            ' with the higher code, so the order is by amount, not by code or insertion.
            Dim primero = ds.Tables("Detalle").Rows(0)
            Assert.Equal("50M", primero("Campo1"))
            Assert.Equal("CINCUENTA MIL", primero("Campo2"))
            Assert.Equal(50000D, CDec(primero("Numero1")))
            ' Currency 1 reads GUARANIES even though no test inserts it.
            Assert.Equal("GUARANIES", primero("Campo5"))
            Assert.Equal("100M", ds.Tables("Detalle").Rows(1)("Campo1"))
        Finally
            Ejecutar("DELETE FROM BILLETES WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfChequera_da_cada_chequera_con_su_cuenta_banco_y_rango()
        ' The chequebook refers to the bank, account and cheque type inserted with it. It is found
        ' by its account, which the listing puts in Campo1.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1500, 'B15', 'BANCO QUINCE', 95) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA1500', 'CUENTA QUINCE', 1500, 1, 95) " &
                 "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (1500, 'DIA', 'AL DIA', 95) " &
                 "INSERT INTO CHEQUERA (CODBANCO, NUMCUENTA, CODTIPOCHEQUE, RANGO1, RANGO2, ULTIMONUMERO, CODUSUARIO, CODEMPRESA) VALUES (1500, 'CTA1500', 1500, 1001, 1050, 1012, 1, 95)")
        Try
            Dim ds = informes.InfChequera(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Dim chequera = Fila(ds, "CTA1500")
            Assert.Equal("DIA", chequera("Campo2"))
            Assert.Equal("AL DIA", chequera("Campo3"))
            Assert.Equal("CUENTA QUINCE", chequera("Campo4"))
            Assert.Equal("BANCO QUINCE", chequera("Campo5"))
            ' The range 1001 to 1050 and ULTIMONUMERO 1012 come back as text.
            Assert.Equal("1001", chequera("Campo6"))
            Assert.Equal("1050", chequera("Campo7"))
            Assert.Equal("1012", chequera("Campo8"))
            Assert.Equal("admin", chequera("Campo9"))
        Finally
            ' The chequebook is deleted before the type, account and bank it refers to.
            Ejecutar("DELETE FROM CHEQUERA WHERE CODEMPRESA = 95 DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 95 " &
                     "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 95 DELETE FROM BANCO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfDebitos_lista_los_debitos_con_su_tipo()
        ' Only the debit type is inserted. The listing still returns the debit, found under its
        ' account, with no account row present.
        Ejecutar("INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, CODEMPRESA) VALUES (1500, 'CH', 'CHEQUE', 95) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, NUMCUENTA, NUMBOLETA, IMPORTE, FECHA, NUMCEDULA, NOMBRE, APELLIDO, AUTORIZADO, CIAUTORIZADO, NOMBREBENE, COTIZACION1, COTIZACION2, CODTIPODEBITO, CODUSUARIO) " &
                 "VALUES (1500, 95, 'CTA1500', 1500, 1500000, '05/03/2026', '1234567', 'JUAN', 'PEREZ', 'MARIA GOMEZ', '7654321', 'JUAN PEREZ', 1, 1, 1500, 1)")
        Try
            Dim ds = informes.InfDebitos(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Dim debito = Fila(ds, "CTA1500")
            Assert.Equal("CHEQUE", debito("Campo2"))
            ' NUMBOLETA 1500 comes back as text in Campo3.
            Assert.Equal("1500", debito("Campo3"))
            ' RTRIM of a date and of an amount: SQL Server's text for them.
            Assert.Equal("Mar  5 2026 12:00AM", debito("Campo4"))
            ' The date text pads day 5 to a width of two, which gives the two spaces before it.
            ' The amount is compared as text, 1500000 with two decimals, not through CDec.
            Assert.Equal("1500000.00", debito("Campo5"))
            ' Campo6 to Campo11 return the identity number, first name, surname, authorised
            ' person, that person's number and the beneficiary, as inserted.
            Assert.Equal("1234567", debito("Campo6"))
            Assert.Equal("JUAN", debito("Campo7"))
            Assert.Equal("PEREZ", debito("Campo8"))
            Assert.Equal("MARIA GOMEZ", debito("Campo9"))
            Assert.Equal("7654321", debito("Campo10"))
            Assert.Equal("JUAN PEREZ", debito("Campo11"))
            Assert.Equal("admin", debito("Campo15"))
        Finally
            Ejecutar("DELETE FROM DEBITOS WHERE CODEMPRESA = 95 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfCreditos_lista_los_depositos_con_moneda_y_tipo()
        ' A deposit with IMPORTE 200000 and EFECTIVO 50000 is inserted with no bank or account
        ' row; the listing still returns it, keyed by account.
        Ejecutar("INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (1500, 'DEP', 'DEPOSITO', 95) " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, NUMCUENTA, NUMDEPOSITO, FECHA, NUMCEDULA, IMPORTE, EFECTIVO, COTIZACION1, COTIZACION2, CODTIPOCREDITO, CODMONEDA, CODUSUARIO) " &
                 "VALUES (1500, 95, 'CTA1500', 7001, '10/03/2026', 'CAJA1', 200000, 50000, 1, 1, 1500, 1, 1)")
        Try
            Dim ds = informes.InfCreditos(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Dim credito = Fila(ds, "CTA1500")
            Assert.Equal("GUARANIES", credito("Campo2"))
            Assert.Equal("DEPOSITO", credito("Campo3"))
            Assert.Equal("7001", credito("Campo4"))
            ' Day 10 needs no padding, so only one space comes before it, unlike the two spaces
            ' before the debit's day 5.
            Assert.Equal("Mar 10 2026 12:00AM", credito("Campo5"))
            Assert.Equal("CAJA1", credito("Campo6"))
            ' IMPORTE and EFECTIVO come back as text with two decimals, 200000.00 and 50000.00.
            Assert.Equal("200000.00", credito("Campo7"))
            Assert.Equal("50000.00", credito("Campo8"))
            Assert.Equal("admin", credito("Campo12"))
        Finally
            ' The credits are deleted before the type they refer to.
            Ejecutar("DELETE FROM CREDITOS WHERE CODEMPRESA = 95 DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 95")
        End Try
    End Sub
End Class
