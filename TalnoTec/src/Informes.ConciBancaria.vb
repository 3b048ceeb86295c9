' Builds a bank reconciliation report for one company, bank and account. It loads a report layout
' from XML, runs one SQL batch, and copies each result row into the "Detalle" table, then adds one
' "Cabecera" header row. The batch computes an opening balance and returns cheque and deposit
' totals, deposits the bank has not taken, and unreconciled debits. The read loop turns the two
' totals into a running balance.
Imports sentAdecuacion.Recursos
Partial Public Class Informes

#Region "CTAS CORRIENTES"

#Region "CONCILIACION BANCARIA CONGEN"
    ''' <summary>
    ''' Direccion must hold the "Detalle" and "Cabecera" tables with the Campo and Numero columns
    ''' filled below. On error a message box is shown and the DataSet is still returned, possibly
    ''' partly filled.
    ''' </summary>
    Public Function InfConciBancaria(ByVal Direccion As String, ByVal EmpCodigo As Int64, ByVal EmpDescripcion As String, ByVal numBanco As String, ByVal desBanco As String, ByVal codbanco As Int64, ByVal Cuenta As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String) As DataSet
        Dim d As New DataSet
        Dim fr As DataRow

        Dim pas As String
        d.ReadXml(Direccion)
        pas = ""

        cnn = ser.Abrir

        sql = ""

        ' @A is the opening balance: reconciled credits (IMPORTE plus EFECTIVO) dated before the
        ' start date, minus reconciled, non-annulled, not-debited debits due before it. Each total
        ' part uses SUM without GROUP BY, so it yields one row even when nothing matches, with
        ' IMPORTE NULL. ORDEN places the totals (1) first, then unreconciled deposits (2), then
        ' unreconciled debits (3). In the debit part, SALDO sums all unreconciled debits on the
        ' row's side of the start date: before it, or inside the period. BANDERA marks that side
        ' as 10 or 20.
        sql = " DECLARE @A AS DECIMAL(25,5) " & vbNewLine _
        & " DECLARE @FECHAINICIO AS DATETIME,@FECHAFIN AS DATETIME " & vbNewLine _
        & " DECLARE @CUENTA AS VARCHAR(30), @CODBANCO AS INTEGER, @CODEMPRESA AS INTEGER " & vbNewLine _
        & " SET @FECHAINICIO = CAST(@RANGOFECHA1 AS DATETIME) " & vbNewLine _
        & " SET @FECHAFIN = CAST(@RANGOFECHA2 AS DATETIME) " & vbNewLine _
        & " SET @CUENTA=@NUMEROCUENTA " & vbNewLine _
        & " SET @CODBANCO =" & codbanco & " " & vbNewLine _
        & " SET @CODEMPRESA =" & EmpCodigo & " " & vbNewLine _
        & " SET @A = (SELECT ISNULL(SUM(C.IMPORTE + C.EFECTIVO),0) AS CRED " _
        & " FROM CREDITOS C, BANCO B WHERE C.CODEMPRESA=@CODEMPRESA AND " _
        & " C.CODBANCO = B.CODBANCO AND C.FECHACONCILIACION IS NOT NULL " _
        & " AND C.CODBANCO =  @CODBANCO " _
        & " AND C.NUMCUENTA = @CUENTA " _
        & " AND CONVERT(DATETIME,C.FECHA,103) < @FECHAINICIO) - " _
        & " (SELECT ISNULL(SUM(D.IMPORTE),0) AS DEBE " _
        & " FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 " _
        & " AND D.CODEMPRESA=@CODEMPRESA AND D.CODBANCO = B.CODBANCO " _
        & " AND D.FECHACONCILIACION IS NOT NULL AND D.DEBITADO = 0 " _
        & " AND D.CODBANCO = @CODBANCO " _
        & " AND D.NUMCUENTA = @CUENTA " _
        & " AND CONVERT(DATETIME,D.FECHAVENCIMIENTO,103) < @FECHAINICIO) " _
        & " SELECT @A AS SALDOANTERIOR, SUM(IMPORTE) AS IMPORTE,'TOTAL CHEQUE' AS TITULO,'01/01/1900' AS FECHA, " _
        & " CAST('01/01/1900' AS DATETIME) AS FECHAORDEN, " _
        & " 1 AS ORDEN, 1 AS CONDICION, " _
        & " 0 AS NUMERO,'PROBANDO' AS NOMBRE, 0 AS IMPORTES, 0 AS SALDO,0 AS BANDERA " _
        & " FROM DEBITOS " _
        & " WHERE ISNULL(ANULADO,0) = 0 AND CODEMPRESA=@CODEMPRESA AND NUMCUENTA=@CUENTA AND FECHACONCILIACION  IS NOT NULL AND FECHACONCILIACION BETWEEN @FECHAINICIO AND @FECHAFIN " _
        & " AND ISNULL(CASE WHEN DEBITADO = 0 THEN CONVERT(DATETIME,FECHAVENCIMIENTO,103) END,@FECHAINICIO) >= @FECHAINICIO " _
        & " AND CODBANCO=@CODBANCO " _
        & " UNION ALL " _
        & " SELECT @A AS SALDOANTERIOR,SUM(IMPORTE+EFECTIVO) AS IMPORTE,'TOTAL DEPOSITO' AS TITULO,'01/01/1900' AS FECHA, " _
        & " CAST('01/01/1900' AS DATETIME) AS FECHAORDEN, " _
        & " 1 AS ORDEN, 2 AS CONDICION, " _
        & " 0 AS NUMERO,'PROBANDO' AS NOMBRE,0 AS IMPORTES,0 AS SALDO,0 AS BANDERA " _
        & " FROM CREDITOS WHERE CODEMPRESA=@CODEMPRESA AND NUMCUENTA=@CUENTA " _
        & " AND FECHACONCILIACION IS NOT NULL AND FECHACONCILIACION BETWEEN @FECHAINICIO AND @FECHAFIN " _
        & " AND ISNULL(CONVERT(DATETIME,FECHA,103),@FECHAINICIO) >= @FECHAINICIO " _
        & " AND CODBANCO=@CODBANCO " _
        & " UNION ALL " _
        & " SELECT @A AS SALDOANTERIOR,0 AS IMPORTE,'DEPOSITO NO TOMADOS POR EL BANCO' AS TITULO, CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, " _
        & " CAST('01/01/1900' AS DATETIME) AS FECHAORDEN, " _
        & " 2 AS ORDEN, 3 AS CONDICION, " _
        & " C.NUMDEPOSITO AS NUMERO, " _
        & " RTRIM(TC.DESTIPOCREDITO) AS NOMBRE,SUM(C.IMPORTE+C.EFECTIVO) AS IMPORTES, 0 AS SALDO,0 AS BANDERA " _
        & " FROM CREDITOS C, TIPOCREDITO TC " _
        & " WHERE C.CODEMPRESA=@CODEMPRESA AND C.CODTIPOCREDITO=TC.CODTIPOCREDITO AND " _
        & " C.NUMCUENTA=@CUENTA " _
        & " AND C.FECHACONCILIACION IS NULL AND C.FECHA BETWEEN @FECHAINICIO AND @FECHAFIN " _
        & " AND C.CODBANCO=@CODBANCO " _
        & " GROUP BY C.FECHA,C.NUMDEPOSITO,TC.DESTIPOCREDITO " _
        & " UNION ALL " _
        & " SELECT @A AS SALDOANTERIOR, 0 AS IMPORTE, 'AAAA' AS TITULO, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHA, " _
        & " CAST(D.FECHAVENCIMIENTO AS DATETIME) AS FECHAORDEN, " _
        & " 3 AS ORDEN,4 AS CONDICION, " _
        & " D.NUMBOLETA AS NUMERO, " _
        & " RTRIM(D.NOMBREBENE) AS NOMBRE, ISNULL(D.IMPORTE,0) AS IMPORTES, " _
        & " CASE " _
        & "  WHEN D.FECHAVENCIMIENTO < @FECHAINICIO THEN " _
        & "  ISNULL((SELECT SUM(DD.IMPORTE) FROM DEBITOS DD WHERE ISNULL(DD.ANULADO,0) = 0 AND DD.CODEMPRESA=@CODEMPRESA AND " _
        & "  DD.FECHAVENCIMIENTO < @FECHAINICIO " _
        & "  AND DD.NUMCUENTA=@CUENTA AND DD.CODBANCO=@CODBANCO AND " _
        & "  DD.FECHACONCILIACION IS NULL),0)  " _
        & " WHEN D.FECHAVENCIMIENTO>=@FECHAINICIO THEN " _
        & "  ISNULL((SELECT SUM(DD.IMPORTE) FROM DEBITOS DD WHERE ISNULL(DD.ANULADO,0) = 0 AND DD.CODEMPRESA=@CODEMPRESA AND " _
        & "  DD.FECHAVENCIMIENTO >= @FECHAINICIO AND DD.FECHAVENCIMIENTO <=@FECHAFIN " _
        & "  AND DD.NUMCUENTA=@CUENTA AND DD.CODBANCO=@CODBANCO AND " _
        & "  DD.FECHACONCILIACION IS NULL),0) " _
        & " END AS SALDO, " _
        & " CASE " _
        & " WHEN D.FECHAVENCIMIENTO  < @FECHAINICIO THEN " _
        & " 10 " _
        & " WHEN D.FECHAVENCIMIENTO >= @FECHAINICIO THEN 20 " _
        & " END AS BANDERA " _
        & " FROM DEBITOS D " _
        & " WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODEMPRESA=@CODEMPRESA AND D.FECHACONCILIACION IS NULL AND D.FECHAVENCIMIENTO <=@FECHAFIN " _
        & " AND D.NUMCUENTA=@CUENTA AND D.CODBANCO=@CODBANCO ORDER BY ORDEN,FECHAORDEN,NUMERO,BANDERA "

        Try

            cmd = New SqlClient.SqlCommand(sql, cnn)
            ' The dates are sent as text and cast to DATETIME inside the batch, so their format
            ' must suit the server's date settings. Nothing is sent as an empty string.
            cmd.Parameters.AddWithValue("@RANGOFECHA1", If(RangoFecha1, ""))
            cmd.Parameters.AddWithValue("@RANGOFECHA2", If(RangoFecha2, ""))
            ' The account is trimmed for the query but stored untrimmed in the header.
            cmd.Parameters.AddWithValue("@NUMEROCUENTA", Cuenta.Trim)
            dar = cmd.ExecuteReader
            Try
                Dim i As Int64 = 0
                Dim SaldoAnterior As Decimal = 0
                Dim Acumulado As Decimal = 0
                Dim IMPORTE As Decimal
                Dim Fila As Integer = 0


                While dar.Read
                    fr = d.Tables("Detalle").NewRow
                    ' Every row carries the same SALDOANTERIOR, so the value left after the loop
                    ' is the opening balance.
                    SaldoAnterior = CType(dar("SALDOANTERIOR"), Decimal)
                    fr.Item("Numero1") = dar("ORDEN")
                    fr.Item("Campo2") = dar("CONDICION")
                    ' A total with no matching movements arrives as NULL and counts as zero here.
                    If IsDBNull(dar("IMPORTE")) Then
                        IMPORTE = 0
                    Else
                        IMPORTE = CType(dar("IMPORTE"), Decimal)
                    End If
                    ' Only the total rows move the balance: CONDICION 1 (cheques) subtracts and
                    ' CONDICION 2 (deposits) adds. CONDICION 3 and 4 rows keep the last value.
                    If dar("CONDICION") = 1 Then
                        Acumulado -= IMPORTE
                    ElseIf dar("CONDICION") = 2 Then
                        Acumulado += IMPORTE
                    End If
                    ' Numero6 is the running balance. Example: opening 1000, cheques 300, deposits
                    ' 500. If the cheque row comes first it shows 700, then the deposit row shows
                    ' 1200, and so does every later row.
                    fr.Item("Numero6") = Acumulado + SaldoAnterior
                    fr.Item("Campo1") = dar("TITULO")
                    ' Numero2 gets the raw value, so it can hold DBNull even though the balance
                    ' treated it as zero.
                    fr.Item("Numero2") = dar("IMPORTE")
                    fr.Item("Campo3") = dar("FECHA")
                    fr.Item("Campo4") = dar("NUMERO")
                    fr.Item("Campo5") = dar("NOMBRE")
                    fr.Item("Numero7") = dar("SALDO")
                    fr.Item("Numero20") = dar("BANDERA")
                    fr.Item("Numero4") = dar("IMPORTES")
                    d.Tables("Detalle").Rows.Add(fr)
                    i += 1
                End While

                fr = d.Tables("Cabecera").NewRow
                fr.Item("Campo1") = EmpDescripcion
                fr.Item("Campo2") = numBanco
                fr.Item("Campo3") = desBanco
                ' The end date goes to Campo4 and the start date to Campo6.
                fr.Item("Campo4") = RangoFecha2
                fr.Item("Campo6") = RangoFecha1
                fr.Item("Campo5") = Cuenta
                ' This holds @A from the last row read. It stays 0 only if no row was read.
                fr.Item("Numero1") = SaldoAnterior
                d.Tables("Cabecera").Rows.Add(fr)
            Catch ex As Exception
                ' Read failures show the full exception text, and the partly filled DataSet is
                ' still returned.
                MsgBox(ex.ToString)
            Finally
                ' The reader is closed before its connection. The outer Finally closes the
                ' connection again only if it is still open.
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            ' This is reached when the command fails to build or execute, before the inner block
            ' runs.
            MsgBox(ex.ToString)
        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                ser.Cerrar(cnn)
            End If
        End Try
        ' d is returned on every path, including after an error.
        Return d
    End Function
#End Region

#End Region
End Class
