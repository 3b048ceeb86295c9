Imports System.Windows.Forms
Imports Xunit

' "Impresión de Cheques por Rango" (RangoImpreCheque) on company 86: cheques 2601 to 2602 of
' account CTA2601 go to the printer that DETPC gives this workstation for the chequebook's voucher:
' CUPS's PDF printer, whose PDF holds the cheque's amount in words and its payee.
Public Class RangoImpreChequeTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' Deletes company 86's rows with the dependents first: DETPC, CHEQUERA and DEBITOS go before
    ''' the types, the account, the bank and the currency they point to. It also runs before
    ''' seeding, so rows left by an earlier failed run do not collide with the inserts.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM DETPC WHERE CODEMPRESA = 86 DELETE FROM CHEQUERA WHERE CODEMPRESA = 86 DELETE FROM DEBITOS WHERE CODEMPRESA = 86 " &
                               "DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 86 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 86 " &
                               "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 86 DELETE FROM BANCO WHERE CODEMPRESA = 86 DELETE FROM MONEDA WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Lleva_los_cheques_del_rango_a_la_impresora_de_la_maquina()
        Limpiar()
        Principal.EmpCodigo = 86
        Principal.SucCodigo = 2601
        Principal.IpMaquina = "10.0.26.1"
        ' Created outside the Try so that the Finally can close it whatever happens.
        Dim ventana As New RangoImpreCheque
        Try
            ' Seeds one cheque that is neither debited nor voided: NUMBOLETA 2601 for 100.000 to
            ' JUAN PEREZ. Its debit type is marked IMPRIMECHEQUE, and it comes from a chequebook
            ' whose voucher 2601 is the one DETPC maps to the PDF printer.
            Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, PRIORIDAD, DECIMALES) VALUES (2601, 86, 'M26', 'GUARANIES 86', 1, 0) " &
                "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2601, 'B2601', 'BANCO 2601', 86) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2601', 'CUENTA 2601', 2601, 2601, 86) " &
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (2601, 'CH', 'CHEQUE', 1, 86) " &
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (2601, 'DIA', 'AL DIA', 86) " &
                "INSERT INTO CHEQUERA (CODBANCO, NUMCUENTA, CODTIPOCHEQUE, NOMREPORT, CODCOMPROBANTE, CODEMPRESA) VALUES (2601, 'CTA2601', 2601, 'Generico', 2601, 86) " &
                "INSERT INTO DETPC (CODEMPRESA, CODSUCURSAL, IP, CODCOMPROBANTE, IMPRESORA) VALUES (86, 2601, '10.0.26.1', 2601, 'PDF') " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) " &
                "VALUES (2601, 86, 2601, 'CTA2601', 2601, '05/03/2026', '05/03/2026', 100000, 1, 'JUAN PEREZ', 2601, 2601, 0, 0)"))
            ventana.Show()
            Escribir(ventana, "TextBox1", "B2601", "TextBox2")
            Escribir(ventana, "TextBox2", "CTA2601", "TextBox3")
            Escribir(ventana, "TextBox3", "DIA", "TextBox4")
            ' Typing the cheque type's number fills its description from TIPOCHEQUE.
            Assert.Equal("AL DIA", Control(ventana, "Label4").Text)
            ' The range 2601 to 2602 takes in the one seeded cheque, numbered 2601.
            Escribir(ventana, "TextBox4", "2601", "TextBox5")
            Escribir(ventana, "TextBox5", "2602", "cmdActualiza")
            ' The cheque of the range goes to the workstation's printer for its voucher type, PDF.
            Dim texto = Impreso(Sub() Pulsar(ventana, "cmdActualiza"))
            ' The amount of 100.000, spelled out in words.
            Assert.Contains("CIEN MIL", texto)
            Assert.Contains("JUAN PEREZ", texto)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
