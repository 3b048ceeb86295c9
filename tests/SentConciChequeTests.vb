Imports Xunit

' One cheque reconciled and unreconciled at a time (SentConciCheque), as ConciCheque and
' DesConciCheque call it, on an account of its own (bank 1331).
Public Class SentConciChequeTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly conci As New SentConciCheque.SentConciCheque

    ''' <summary>
    ''' Deletes every row this test creates under code 1331, the debits first. It runs before the
    ''' test to clear what an interrupted run left, and again in Finally.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM DEBITOS WHERE CODBANCO = 1331 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 1331 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 1331 " & _
            "DELETE FROM TIPODEBITO WHERE CODTIPODEBITO = 1331 " & _
            "DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE = 1331"))
    End Sub

    ''' <summary>
    ''' A cheque counts as pending while its code is in DsRecorrerCodigo's list. The code is
    ''' compared as text because cod comes back from ExecuteScalar as a string.
    ''' </summary>
    Private Function Pendiente(ByVal cod As String) As Boolean
        Return conci.DsRecorrerCodigo(1).Tables(0).Rows.Cast(Of DataRow)().Any(Function(r) CStr(r("CODDEBITO")) = cod)
    End Function

    <Fact>
    Public Sub Cheque_se_concilia_se_desconcilia_y_se_borra()
        Limpiar()
        Try
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1331, 'B1331', 'BANCO 1331', 1) " & _
                "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1331, 1, 1, '1331-01', 'CUENTA 1331') " & _
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, CODEMPRESA, DESTIPODEBITO, NUMTIPODEBITO, IMPRIMECHEQUE) VALUES (1331, 1, 'CHEQUE 1331', 'D1331', 1) " & _
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, CODEMPRESA, DESTIPOCHEQUE, NUMTIPOCHEQUE) VALUES (1331, 1, 'AL DIA 1331', 'C1331')"))
            ' Creates cheque 601 on the 1331 account through SentDebitos, so SentConciCheque has a
            ' real debit row to work on.
            Assert.True(New SentDebitos.SentDebitos().Insertar(1331, "1331-01", 601, 1331, "15/12/2026", "1500", "", "", "", "", "", "PROVEEDOR", _
                                                               "1", "1", 1, 1, 1331, "15/12/2026", 0, New DataTable, "1", 1, 0))
            Dim cod = f.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE CODBANCO = 1331")
            Assert.True(Pendiente(cod))
            Assert.Equal("601", conci.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)("NUMBOLETA"))

            ' ConciCheque's Grabar, then DesConciCheque's.
            Assert.True(conci.Modificar(1331, CLng(cod), "1331-01", 601, 1331, "15/12/2026", 1500, "", "", "", "", "", "PROVEEDOR", 1, 1, 1, 1, 1331, "15/12/2026", 0, "20/12/2026"))
            ' CONVERT style 103 gives dd/mm/yyyy, so the stored reconciliation date can be
            ' compared with the text passed to Modificar.
            Assert.Equal("20/12/2026", f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), FECHACONCILIACION, 103) FROM DEBITOS WHERE CODDEBITO = " & cod))
            Assert.False(Pendiente(cod))
            ' DModificar takes exactly the same arguments as Modificar, yet the expected result is
            ' the opposite: the cheque is back in the pending list.
            Assert.True(conci.DModificar(1331, CLng(cod), "1331-01", 601, 1331, "15/12/2026", 1500, "", "", "", "", "", "PROVEEDOR", 1, 1, 1, 1, 1331, "15/12/2026", 0, "20/12/2026"))
            Assert.True(Pendiente(cod))

            ' Eliminar removes the debit itself; CONTADOR then expects "0" rows for bank 1331.
            Assert.True(conci.Eliminar(cod, 1))
            Assert.Equal("0", f.CONTADOR("CODDEBITO", "DEBITOS", "CODBANCO = 1331"))
            ' None of the calls above is expected to have raised a message.
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
