Imports Xunit

' One deposit reconciled and unreconciled at a time (SentConciCreditos), as ConciCreditos and
' DesConciCreditos call it, with the amounts as their boxes show them, on an account of its own
' (bank 1341).
Public Class SentConciCreditosTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly conci As New SentConciCreditos.SentConciCreditos

    ''' <summary>
    ''' Deletes the deposit before the bank, account and type it was created under. It runs before
    ''' the test and again in Finally, so a failed run leaves nothing on code 1341.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM CREDITOS WHERE CODBANCO = 1341 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 1341 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 1341 " & _
            "DELETE FROM TIPOCREDITO WHERE CODTIPOCREDITO = 1341"))
    End Sub

    ''' <summary>
    ''' A deposit is pending while its code is in DsRecorrerCodigo's list. The code is compared as
    ''' text, since cod is the string ExecuteScalar returns.
    ''' </summary>
    Private Function Pendiente(ByVal cod As String) As Boolean
        Return conci.DsRecorrerCodigo(1).Tables(0).Rows.Cast(Of DataRow)().Any(Function(r) CStr(r("CODCREDITO")) = cod)
    End Function

    <Fact>
    Public Sub Deposito_se_concilia_y_se_desconcilia_y_una_fecha_invalida_no_lo_cambia()
        Limpiar()
        Try
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1341, 'B1341', 'BANCO 1341', 1) " & _
                "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1341, 1, 1, '1341-01', 'CUENTA 1341') " & _
                "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, CODEMPRESA, DESTIPOCREDITO, NUMTIPOCREDITO) VALUES (1341, 1, 'DEPOSITO 1341', 'R1341')"))
            ' Seeds deposit 8101: cheque amount "0" and cash "70000", with empty tables for the
            ' cheque grid and the banknote breakdown.
            Assert.True(New SentCreditos.SentCreditos().Insertar("1341-01", "", 1, 1341, 1341, 8101, "16/12/2026", "", "0", "70000", "1", "1", 1, 1, "", 1, New DataTable, New DataTable))
            Dim cod = f.ExecuteScalar("SELECT CODCREDITO FROM CREDITOS WHERE CODBANCO = 1341")
            Assert.True(Pendiente(cod))
            Assert.Equal("8101", conci.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)("NUMDEPOSITO"))

            ' ConciCreditos' Grabar, then DesConciCreditos'.
            Assert.True(conci.Modificar(cod, "1341-01", "1", "1341", "1341", "8101", "16/12/2026", "", "0,", "70.000,", "1,", "1,", 1, 1, "", "20/12/2026"))
            Assert.Equal("20/12/2026", f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), FECHACONCILIACION, 103) FROM CREDITOS WHERE CODCREDITO = " & cod))
            Assert.False(Pendiente(cod))
            Assert.True(conci.DModificar(cod, "1341-01", "1", "1341", "1341", "8101", "16/12/2026", "", "0,", "70.000,", "1,", "1,", 1, 1, "", "20/12/2026"))
            Assert.True(Pendiente(cod))

            ' A reconciliation date that is not a real calendar day makes Modificar return False.
            ' The deposit stays pending, so nothing was written.
            Assert.False(conci.Modificar(cod, "1341-01", "1", "1341", "1341", "8101", "16/12/2026", "", "0,", "70.000,", "1,", "1,", 1, 1, "", "31/02/2026"))
            Assert.True(Pendiente(cod))
            ' None of the calls, including the refused one, is expected to have raised a message.
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
