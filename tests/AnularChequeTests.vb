Imports System.Windows.Forms
Imports Xunit

' "Anular Cheque" on company 86: cheque 2601 of account CTA2601 (bank B2601), paying order 2601,
' found by bank, account and number and annulled through the screen's button.
Public Class AnularChequeTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Limpiar()
        ' Clears company 86 in a single batch, payment-order links first and banks last; it runs
        ' before and after the test.
        Assert.True(f.Insertar("DELETE FROM ORDENPAGOCHEQUE WHERE CODEMPRESA = 86 DELETE FROM DEBITOS WHERE CODEMPRESA = 86 " &
                               "DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 86 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 86 " &
                               "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 86 DELETE FROM BANCO WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Un_cheque_de_la_cuenta_queda_anulado()
        Limpiar()
        ' The company and user are set in Principal before the form is created.
        Principal.EmpCodigo = 86
        Principal.UsuCodigo = 1
        Dim ventana As New AnularCheque
        Try
            ' One cheque of 150000 that is neither debited nor annulled, linked to payment order
            ' 2601; annulling it must remove that link.
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2601, 'B2601', 'BANCO 2601', 86) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2601', 'CUENTA 2601', 2601, 1, 86) " &
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (2601, 'CH', 'CHEQUE', 1, 86) " &
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (2601, 'DIA', 'AL DIA', 86) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, COTIZACION2, NOMBREBENE, CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) " &
                "VALUES (2601, 86, 2601, 'CTA2601', 2601, '05/03/2026', '05/03/2026', 150000, 1, 7300, 'JUAN PEREZ', 2601, 2601, 0, 0) " &
                "INSERT INTO ORDENPAGOCHEQUE (NROORDEN, CODDEBITO, CODEMPRESA) VALUES (2601, 2601, 86)"))
            ventana.Show()
            ' Typing the bank number and then moving on to TextBox2 fills Label2 with the bank's
            ' description.
            Escribir(ventana, "TextBox1", "B2601", "TextBox2")
            Assert.Equal("BANCO 2601", Control(ventana, "Label2").Text)
            Escribir(ventana, "TextBox2", "CTA2601", "TextBox3")
            ' Bank, account and cheque number together find the cheque, and its beneficiary and
            ' amount then appear.
            Escribir(ventana, "TextBox3", "2601", "cmdAnular")
            Assert.Equal("JUAN PEREZ", Control(ventana, "Label9").Text)
            ' The amount is shown with "." as the thousands separator and a trailing comma,
            ' because the currency has no decimals.
            Assert.Equal("150.000,", Control(ventana, "TxtMoneda1").Text)
            ' The confirmation question names the cheque number, and it is answered Yes.
            Assert.Equal({"Esta seguro de que desea anular el cheque Nº 2601 ?"}, ContestandoSi(Sub() CType(Control(ventana, "cmdAnular"), Button).PerformClick()))
            Assert.Equal({"Cheque Anulado"}, Mensajes)
            ' Annulling sets ANULADO, deletes the cheque's payment-order link and empties the
            ' number box for the next search.
            Assert.Equal("1", f.ExecuteScalar("SELECT ANULADO FROM DEBITOS WHERE CODDEBITO = 2601"))
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM ORDENPAGOCHEQUE WHERE CODDEBITO = 2601"))
            Assert.Equal("", Control(ventana, "TextBox3").Text)
            ' An annulled cheque is no longer found.
            Escribir(ventana, "TextBox1", "B2601", "TextBox2")
            Escribir(ventana, "TextBox2", "CTA2601", "TextBox3")
            Escribir(ventana, "TextBox3", "2601", "cmdAnular")
            Assert.Equal("", Control(ventana, "Label9").Text)
        Finally
            ventana.Close()
            ' Cleanup runs even when an assertion fails.
            Limpiar()
        End Try
    End Sub
End Class
