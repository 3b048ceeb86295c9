Imports Xunit

' Closing a cash desk (SentCierreCaja, which nothing in the program calls yet) for a date, with
' its balances per currency as es-PY text, and the checks whether a closing exists; cash desk 1371.
Public Class CierreCajaTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly cierre As New SentCierreCaja.CierreCaja

    ''' <summary>
    ''' Deletes the balance rows before the closings because the balances are found only through the
    ''' closings of desk 1371; the other order would leave them behind. It runs both before and in
    ''' Finally, so no closing from an earlier or failed run changes which balance a later closing
    ''' carries over.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM CAJASALDO WHERE NUMCIERRE IN (SELECT NUMCIERRE FROM CAJACIERRE WHERE NUMCAJA = 1371) " & _
            "DELETE FROM CAJACIERRE WHERE NUMCAJA = 1371"))
    End Sub

    ''' <summary>
    ''' Builds the balances table that RealizarCierre receives: four columns added by name, so they
    ''' hold text, and one row for each array, in column order. Amounts are es-PY text, with a dot
    ''' for thousands and a comma for decimals: "1.500.000" is stored as 1500000 and "250,50" as
    ''' 250.5. With no arrays the table has columns but no rows.
    ''' </summary>
    Private Shared Function Saldos(ByVal ParamArray lineas()() As String) As DataTable
        Dim dt As New DataTable
        For Each columna In {"CodMoneda", "Cotizacion1", "Cotizacion2", "Importe"}
            dt.Columns.Add(columna)
        Next
        For Each l In lineas
            dt.Rows.Add(l)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Reads one CAJASALDO column for one currency of the desk's closing on the given date. The
    ''' column name and the date are put straight into the SQL, so the date must be dd/mm/yyyy text,
    ''' as the tests write it.
    ''' </summary>
    Private Function Saldo(ByVal fecha As String, ByVal moneda As Integer, ByVal columna As String) As Decimal
        Return CDec(f.ExecuteScalar("SELECT S." & columna & " FROM CAJASALDO S, CAJACIERRE C WHERE S.NUMCIERRE = C.NUMCIERRE AND C.NUMCAJA = 1371 " & _
                                    "AND C.FECCIERRE = '" & fecha & "' AND S.CODMONEDA = " & moneda))
    End Function

    <Fact>
    Public Sub Cierres_sucesivos_arrastran_el_saldo_y_se_verifican_por_fecha()
        Limpiar()
        Try
            ' With no closing yet, the date has none.
            Assert.False(cierre.VerificarCierreFecha(1371, 1, "15/12/2026", "="))
            ' The fourth argument is the company; the next test passes 2 there.
            Assert.True(cierre.RealizarCierre(1371, 1, 1, 1, "15/12/2026", Saldos({"1", "1", "1", "1.500.000"}, {"2", "7.300", "7.300", "250,50"})))
            Assert.True(cierre.VerificarCierreFecha(1371, 1, "15/12/2026", "="))
            Assert.True(cierre.VerificarCierreFecha1(1371, 1, "15/12/2026", "="))
            Assert.False(cierre.VerificarCierreFecha(1371, 1, "16/12/2026", "="))
            ' Whether a date falls after (or on) the desk's last closing.
            Assert.True(cierre.VerificarCierre(1371, 1, "16/12/2026", ">"))
            ' 16/12 is after the 15/12 closing, so ">" gives True; 14/12 is before it, so ">="
            ' gives False.
            Assert.False(cierre.VerificarCierre(1371, 1, "14/12/2026", ">="))
            ' Style 103 formats the date as dd/mm/yyyy. With no earlier closing, the first one
            ' opens on its own date.
            Assert.Equal("15/12/2026", f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), FECAPERTURA, 103) FROM CAJACIERRE WHERE NUMCAJA = 1371"))
            ' With no earlier closing, the initial balance is 0.
            Assert.Equal(0D, Saldo("15/12/2026", 1, "SALDOINICIAL"))
            ' "250,50" is read with the comma as the decimal mark, giving 250.5.
            Assert.Equal(250.5D, Saldo("15/12/2026", 2, "SALDOCIERRE"))
            ' The rate "7.300" is read with the dot as the thousands mark, giving 7300.
            Assert.Equal(7300D, CDec(f.ExecuteScalar("SELECT S.COTIZACION1 FROM CAJASALDO S, CAJACIERRE C WHERE S.NUMCIERRE = C.NUMCIERRE AND C.NUMCAJA = 1371 AND S.CODMONEDA = 2")))

            ' The next day only guaraníes are declared: it opens where the last closing ended,
            ' and the dollars undeclared are carried over with a closing balance of 0.
            Assert.True(cierre.RealizarCierre(1371, 1, 1, 1, "16/12/2026", Saldos({"1", "1", "1", "2.000.000"})))
            Assert.Equal("15/12/2026", f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), FECAPERTURA, 103) FROM CAJACIERRE WHERE NUMCAJA = 1371 AND FECCIERRE = '16/12/2026'"))
            ' Worked: the 15/12 guaraní closing of 1.500.000 becomes the 16/12 initial balance,
            ' and the declared 2.000.000 becomes its closing balance.
            Assert.Equal(1500000D, Saldo("16/12/2026", 1, "SALDOINICIAL"))
            Assert.Equal(2000000D, Saldo("16/12/2026", 1, "SALDOCIERRE"))
            Assert.Equal(250.5D, Saldo("16/12/2026", 2, "SALDOINICIAL"))
            Assert.Equal(0D, Saldo("16/12/2026", 2, "SALDOCIERRE"))
            ' Both closings succeeded without collecting a message.
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    ' Company 2's closings carry over its own undeclared balance, as company 1's do.
    <Fact>
    Public Sub Cierre_de_otra_empresa_arrastra_su_saldo_no_declarado()
        Limpiar()
        Try
            ' These are the same two closings as the first test, but on company 2 with the same
            ' desk; Limpiar cleared any company 1 closings beforehand.
            Assert.True(cierre.RealizarCierre(1371, 1, 1, 2, "15/12/2026", Saldos({"1", "1", "1", "1.500.000"}, {"2", "7.300", "7.300", "250,50"})))
            Assert.True(cierre.RealizarCierre(1371, 1, 1, 2, "16/12/2026", Saldos({"1", "1", "1", "2.000.000"})))
            Assert.Equal(250.5D, Saldo("16/12/2026", 2, "SALDOINICIAL"))
            Assert.Equal(0D, Saldo("16/12/2026", 2, "SALDOCIERRE"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Cierre_con_un_saldo_que_no_es_numero_no_queda()
        Limpiar()
        Try
            ' The valid guaraní row comes with a dollar amount "mil" that is not a number; the
            ' whole closing is refused.
            Assert.False(cierre.RealizarCierre(1371, 1, 1, 1, "15/12/2026", Saldos({"1", "1", "1", "1.500.000"}, {"2", "7.300", "7.300", "mil"})))
            ' Exactly one message reports the refusal.
            Assert.Single(Mensajes)
            ' Nothing is left for the desk, not even the valid guaraní row, and the date check
            ' below also finds no closing.
            Assert.Equal("0", f.CONTADOR("NUMCIERRE", "CAJACIERRE", "NUMCAJA = 1371"))
            Assert.False(cierre.VerificarCierreFecha(1371, 1, "15/12/2026", "="))
        Finally
            Limpiar()
        End Try
    End Sub
End Class
