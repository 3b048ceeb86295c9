Imports System.Windows.Forms
Imports Xunit

' "Listado de Cheques Emitidos por Concepto" (ChequesEmitidosC) on company 86: the cheques of
' account CTA2601 issued in March 2026, each with the concepts of the payment orders it pays.
Public Class ChequesEmitidosCTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' The order-to-cheque links go first, then orders and cheques, then the catalogues, accounts,
    ''' bank, configuration and currency they refer to. The result is asserted, so a failed cleanup
    ''' fails the test.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM ORDENPAGOCHEQUE WHERE CODEMPRESA = 86 DELETE FROM ORDENPAGO WHERE CODEMPRESA = 86 DELETE FROM DEBITOS WHERE CODEMPRESA = 86 " &
                               "DELETE FROM TIPODEBITO WHERE CODEMPRESA = 86 DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 86 DELETE FROM BANCO WHERE CODEMPRESA = 86 " &
                               "DELETE FROM CONFIGURACION WHERE CODEMPRESA = 86 DELETE FROM MONEDA WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Muestra_los_cheques_de_la_cuenta_y_las_fechas_con_sus_conceptos()
        ' Cleared before seeding so that leftovers of an interrupted run do not clash with the
        ' fixed codes.
        Limpiar()
        Principal.EmpCodigo = 86
        ' The description set here is the value checked in the report header below.
        Principal.EmpDescripcion = "EMPRESA 86"
        Dim ventana As New ChequesEmitidosC
        Try
            ' MONEDA1 in CONFIGURACION points to M26. Cheque 2601 is not debited and 2602 is, with
            ' a later due date. 2603 falls in the next month, outside the range typed below. 2601
            ' and 2602 are each linked to one order, ALQUILER and LUZ.
            Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, PRIORIDAD, DECIMALES) VALUES (2601, 86, 'M26', 'GUARANIES 86', 1, 0) " &
                "INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (86, 2601, 2601) " &
                "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2601, 'B2601', 'BANCO 2601', 86) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2601', 'CUENTA 2601', 2601, 2601, 86) " &
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (2601, 'CH', 'CHEQUE', 1, 86) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                "VALUES (2601, 86, 2601, 'CTA2601', 2601, '05/03/2026', '05/03/2026', 100000, 1, 'JUAN PEREZ', 2601, 0, 0) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                "VALUES (2602, 86, 2601, 'CTA2601', 2602, '06/03/2026', '20/04/2026', 200000, 1, 'PROVEEDORA S.A.', 2601, 1, 0) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                "VALUES (2603, 86, 2601, 'CTA2601', 2603, '06/04/2026', '06/04/2026', 300000, 1, 'ABRIL', 2601, 0, 0) " &
                "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CONCEPTO) VALUES (2601, 86, 'ALQUILER') " &
                "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CONCEPTO) VALUES (2602, 86, 'LUZ') " &
                "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (2601, 2601, 86) " &
                "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (2602, 2602, 86)"))
            ventana.Show()
            ' It opens with the company's default currency.
            Assert.Equal("M26", Control(ventana, "TextBox19").Text)
            Escribir(ventana, "TextBox1", "B2601", "TextBox2")
            Escribir(ventana, "TextBox2", "CTA2601", "Fecha1")
            Escribir(ventana, "Fecha1", "01/03/2026", "Fecha2")
            Escribir(ventana, "Fecha2", "31/03/2026", "cmdActualiza")
            ' Pressing cmdActualiza builds the report, whose Detalle and Cabecera tables are read
            ' next.
            Pulsar(ventana, "cmdActualiza")
            ' Each detail row is flattened to number, beneficiary, trimmed concept and amount.
            ' Because an ordered array is compared, 2601 must come before 2602.
            Dim filas = Informe("Detalle").Rows.Cast(Of DataRow)().Select(Function(r) r("Campo11") & " " & r("Campo2") & " " & Trim(r("Campo13")) & " " & CDec(r("Numero10"))).ToArray()
            ' Debited and not-yet-debited cheques both appear, each with its order's concept. 2603
            ' is absent because its date is outside the range.
            Assert.Equal({"2601 JUAN PEREZ ALQUILER 100000", "2602 PROVEEDORA S.A. LUZ 200000"}, filas)
            ' The header carries the company description set at the start.
            Assert.Equal("EMPRESA 86", Informe("Cabecera").Rows(0)("Campo1"))
        Finally
            ' In Finally the report windows are closed before the form and the rows, so that a
            ' failed assertion does not leave them open for later tests.
            CerrarInformes()
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
