Imports Xunit

' The post-dated cheques due in a range (026_SentActualizaCheDif), as ActualizaCheDif's Procesar
' asks for them, on an account of its own (bank 1351).
Public Class ActualizaCheDifTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM DEBITOS WHERE CODBANCO = 1351 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 1351 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 1351 " & _
            "DELETE FROM TIPODEBITO WHERE CODTIPODEBITO = 1351 " & _
            "DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE = 1351"))
    End Sub

    <Fact>
    Public Sub Diferidos_debitados_y_no_anulados_que_vencen_en_el_rango()
        Limpiar()
        Try
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1351, 'B1351', 'BANCO 1351', 1) " & _
                "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1351, 1, 1, '1351-01', 'CUENTA 1351') " & _
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, CODEMPRESA, DESTIPODEBITO, NUMTIPODEBITO, IMPRIMECHEQUE) VALUES (1351, 1, 'CHEQUE 1351', 'D1351', 1) " & _
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, CODEMPRESA, DESTIPOCHEQUE, NUMTIPOCHEQUE) VALUES (1351, 1, 'DIFERIDO 1351', 'C1351')"))
            Dim debitos As New SentDebitos.SentDebitos
            ' Cheques 701 and 702 fall in January; 703 in March; 704 is annulled; 705 was not
            ' post-dated (DEBITADO 0).
            For Each c In {"701 10/01/2027 1", "702 31/01/2027 1", "703 10/03/2027 1", "704 15/01/2027 1", "705 15/01/2027 0"}.Select(Function(s) s.Split(" "c))
                Assert.True(debitos.Insertar(1351, "1351-01", c(0), 1351, "15/12/2026", "1000", "", "", "", "", "", "PROVEEDOR", "1", "1", 1, 1, 1351, c(1), CInt(c(2)), New DataTable, "1", 1, 0))
            Next
            Assert.True(f.Insertar("UPDATE DEBITOS SET ANULADO = 1 WHERE CODBANCO = 1351 AND NUMBOLETA = 704"))
            Dim codigo = Function(numero As String) f.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE CODBANCO = 1351 AND NUMBOLETA = " & numero)

            Dim actualiza As New SentActualizaCheDif.ActualizaCheDif
            Dim enero = actualiza.Actualiza(1351, "1351-01", "01/01/2027", "31/01/2027", 1, 1).Tables("Table").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("CODDEBITO"))).ToList()
            Assert.Equal({codigo("701"), codigo("702")}, enero.OrderBy(Function(c) CLng(c)))
            Assert.Equal("1351", actualiza.Actualiza(1351, "1351-01", "01/01/2027", "31/01/2027", 1, 1).Tables("Table").Rows(0)("CODBANCO"))
            ' Bank 999: every bank and account of the company.
            Dim todos = actualiza.Actualiza("999", "", "01/01/2027", "31/01/2027", 1, 1).Tables("Table").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("CODDEBITO"))).ToList()
            Assert.Contains(codigo("701"), todos)
            Assert.DoesNotContain(codigo("703"), todos)
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
