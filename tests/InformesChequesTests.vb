Imports Xunit

' The cheque print data of TalnoTec.Informes: what ConciCheque, DesConciCheque and debitos hand to
' the cheque layout (ImpCheque, ImpChequeDife) and the range prints, read from DsBalance.xsd
' beside the program as the program reads it.
Public Class InformesChequesTests
    Inherits InformesPrueba

    ' Cheques of company 95 on account CTA1500: 1500 for 1.500.000, issued on 05/03/2026 and due on
    ' 15/12/2026, paid through an order with a concept; 1501 voided; 1502 for 2.799.916, whose
    ' amount in words takes two lines.
    Private Sub Sembrar()
        ' One batch goes through f.Insertar and is checked with Assert.True, so a failed insert
        ' stops the test before any report is built. Cheque 1501 has ANULADO 1 and 1502 has
        ' ANULADO NULL, which lets the range tests see which flag drops a cheque from the print.
        ' Only 1500 is tied to a payment order.
        Assert.True(f.Insertar(
            "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (1500, 'CH', 'CHEQUE', 1, 95) " &
            "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, IMPORTE, NOMBREBENE, AUTORIZADO, FECHA, FECHAVENCIMIENTO, CODTIPODEBITO, CODTIPOCHEQUE, ANULADO) " &
            "VALUES (1500, 95, 1500, 'CTA1500', 1500, 1500000, 'JUAN PEREZ', 'MARIA GOMEZ', '05/03/2026', '15/12/2026', 1500, 1, 0) " &
            "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, IMPORTE, NOMBREBENE, AUTORIZADO, FECHA, FECHAVENCIMIENTO, CODTIPODEBITO, CODTIPOCHEQUE, ANULADO) " &
            "VALUES (1501, 95, 1500, 'CTA1500', 1501, 250000, 'ANULADO', '', '06/03/2026', '06/03/2026', 1500, 1, 1) " &
            "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, IMPORTE, NOMBREBENE, AUTORIZADO, FECHA, FECHAVENCIMIENTO, CODTIPODEBITO, CODTIPOCHEQUE, ANULADO) " &
            "VALUES (1502, 95, 1500, 'CTA1500', 1502, 2799916, 'PROVEEDORA S.A.', '', '07/03/2026', '07/03/2026', 1500, 1, NULL) " &
            "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CONCEPTO) VALUES (1500, 95, 'PAGO DE ALQUILER') " &
            "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (1500, 1500, 95)"))
    End Sub

    Private Sub Borrar()
        ' Deletes by company 95, so each test leaves these tables as it found them. The tests call
        ' it from Finally, after the report rows have been read.
        Assert.True(f.Insertar("DELETE FROM DEBITOS WHERE CODEMPRESA = 95 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 95 " &
                               "DELETE FROM ORDENPAGO WHERE CODEMPRESA = 95 DELETE FROM ORDENPAGOCHEQUE WHERE CODEMPRESA = 95"))
    End Sub

    <Fact>
    Public Sub ImpCheque_da_fechas_beneficiario_importe_en_letras_y_la_cifra_con_estrellas()
        ' Seeding stays outside Try, so Borrar runs only once the rows are in.
        Sembrar()
        Try
            ' As ConciCheque passes its boxes: cheque number, bank number, account, decimals.
            Dim fila = informes.ImpCheque(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "1500", "CTA1500", 0).Tables("Detalle").Rows.Cast(Of DataRow).Single()
            ' Campo10 carries the AUTORIZADO name, not the beneficiary, and Campo20 carries the
            ' cheque number.
            Assert.Equal("MARIA GOMEZ", fila("Campo10"))
            Assert.Equal("1500", fila("Campo20"))
            ' The issue date is split into parts. The day has no leading zero, and the month name
            ' is padded to nine characters, the length of "Diciembre", so "Marzo" gains four
            ' spaces. The year keeps four digits, and both Campo14 and Campo1 hold the issue
            ' month.
            Assert.Equal("5", fila("Campo13"))
            Assert.Equal("Marzo    ", fila("Campo14"))
            Assert.Equal("Marzo    ", fila("Campo1"))
            Assert.Equal("2026", fila("Campo15"))
            ' Campo7, Campo8, Campo17 and Campo9 take the due date in the same way, and Campo18
            ' holds the whole due date as text.
            Assert.Equal("15", fila("Campo7"))
            Assert.Equal("Diciembre", fila("Campo8"))
            Assert.Equal("Diciembre", fila("Campo17"))
            Assert.Equal("2026", fila("Campo9"))
            Assert.Equal("15/12/2026", fila("Campo18"))
            Assert.Equal(New Date(2026, 3, 5), fila("Fecha1"))
            Assert.Equal(New Date(2026, 12, 15), fila("Fecha2"))
            ' The beneficiary is padded with dashes to 62 characters: 10 letters plus 52 dashes.
            Assert.Equal("JUAN PEREZ" & New String("-"c, 52), fila("Campo2"))
            ' The amount in words is padded with dashes to 66 characters: 24 letters plus 42
            ' dashes. With words this short, the second line, Campo4, stays empty.
            Assert.Equal("UN MILLON QUINIENTOS MIL" & New String("-"c, 42), fila("Campo3"))
            Assert.Equal("", fila("Campo4"))
            ' With 0 decimals, the figure uses dots for thousands and stars around it: 2 + 9 + 3
            ' makes 14 characters.
            Assert.Equal("**1.500.000***", fila("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub ImpChequeDife_escribe_dia_y_mes_con_dos_cifras_y_el_anio_con_dos()
        Sembrar()
        Try
            ' As debitos passes its boxes for the post-dated layouts (CheGenericoDif ...).
            Dim fila = informes.ImpChequeDife(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "1500", "CTA1500", 0).Tables("Detalle").Rows.Cast(Of DataRow).Single()
            ' This layout writes the day and month with two digits and the year with its last two
            ' digits. Campo8 joins the due month and year with a run of spaces.
            Assert.Equal("05", fila("Campo13"))
            Assert.Equal("03", fila("Campo14"))
            Assert.Equal("26", fila("Campo15"))
            Assert.Equal("15", fila("Campo7"))
            Assert.Equal("12            26", fila("Campo8"))
            Assert.Equal("26", fila("Campo9"))
            Assert.Equal("Marzo    ", fila("Campo1"))
            Assert.Equal("Diciembre", fila("Campo17"))
            Assert.Equal("15/12/2026", fila("Campo18"))
            Assert.Equal("JUAN PEREZ" & New String("-"c, 52), fila("Campo2"))
            Assert.Equal("UN MILLON QUINIENTOS MIL" & New String("-"c, 42), fila("Campo3"))
            ' This layout puts five stars ahead of the figure instead of two, for 17 characters in
            ' all.
            Assert.Equal("*****1.500.000***", fila("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub ImpChequePorRangoCheque_da_los_cheques_no_anulados_del_rango_en_orden()
        Sembrar()
        Try
            Dim filas = informes.ImpChequePorRangoCheque(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "1502", "1500", "CTA1500", 0, "1").Tables("Detalle").Rows
            ' Of cheques 1500 to 1502, the voided 1501 is left out, while 1502, whose ANULADO is
            ' NULL, is printed. Rows come in cheque-number order.
            Assert.Equal(2, filas.Count)
            Dim fila = filas(0)
            Assert.Equal("MARIA GOMEZ", fila("Campo10"))
            Assert.Equal("1500", fila("Campo20"))
            Assert.Equal("1500", fila("Campo6"))
            ' The day has no leading zero, but the month and year have two digits, unlike both
            ' single-cheque layouts.
            Assert.Equal("5", fila("Campo13"))
            Assert.Equal("03", fila("Campo14"))
            Assert.Equal("26", fila("Campo15"))
            Assert.Equal("15", fila("Campo7"))
            Assert.Equal("12              26", fila("Campo8"))
            ' Campo1 holds the due month and Campo17 the issue month, the other way round from
            ' ImpCheque, and Fecha2 repeats the issue date.
            Assert.Equal("Diciembre", fila("Campo1"))
            Assert.Equal("Marzo    ", fila("Campo17"))
            Assert.Equal("15/12/2026", fila("Campo18"))
            Assert.Equal(New Date(2026, 3, 5), fila("Fecha1"))
            Assert.Equal(New Date(2026, 3, 5), fila("Fecha2"))
            Assert.Equal("UN MILLON QUINIENTOS MIL" & New String("-"c, 42), fila("Campo3"))
            ' This layout has no leading stars: 9 figure characters and 5 stars, still 14.
            Assert.Equal("1.500.000*****", fila("Campo5"))
            ' An amount whose words pass 65 characters goes on into Campo4.
            fila = filas(1)
            ' The words for 1502 fill Campo3 with exactly 65 characters. The remaining "S" starts
            ' Campo4, which is padded with 65 dashes to 66.
            Assert.Equal("1502", fila("Campo20"))
            Assert.Equal("DOS MILLONES SETECIENTOS NOVENTA Y NUEVE MIL NOVECIENTOS DIECISEI", fila("Campo3"))
            Assert.Equal("S" & New String("-"c, 65), fila("Campo4"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub ImpPorRangoChequeDife_da_el_vencimiento_y_la_cifra_con_sus_decimales()
        Sembrar()
        Try
            ' The range 1500 to 1501 with 2 decimals yields only cheque 1500, since 1501 is
            ' voided.
            Dim filas = informes.ImpPorRangoChequeDife(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1500", "1501", "1500", "CTA1500", 2, "1").Tables("Detalle").Rows
            Dim fila = filas.Cast(Of DataRow).Single()
            Assert.Equal("1500", fila("Campo20"))
            ' The month has no leading zero here, and Fecha2 carries the due date rather than the
            ' issue date.
            Assert.Equal("3", fila("Campo14"))
            Assert.Equal("12            26", fila("Campo8"))
            Assert.Equal(New Date(2026, 12, 15), fila("Fecha2"))
            Assert.Equal("JUAN PEREZ" & New String("-"c, 52), fila("Campo2"))
            ' Two decimals follow a comma: 12 figure characters and 2 stars, again 14 in all.
            Assert.Equal("1.500.000,00**", fila("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub
End Class
