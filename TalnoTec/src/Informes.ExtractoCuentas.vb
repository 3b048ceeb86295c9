Partial Public Class Informes
    ''' <summary>
    ''' Builds the statement of one bank account for a date range. It gives an opening balance as of
    ''' RangoFecha1, then each pending debit and each credit in the range with a running balance,
    ''' all in the currency codMoneda. Here bank, account and dates are sent as SQL parameters
    ''' instead of being concatenated into the text.
    ''' </summary>
    Function InfExtractoCuentas(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal NumBanco As String, ByVal desBanco As String, ByVal Banco As String, ByVal Cuenta As String, ByVal desCuenta As String, _
    ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal codMoneda As Long, ByVal cotizacion As String, ByVal candecimales As Integer, ByVal desMoneda As String) As DataSet

        Dim dr As DataRow
        Dim ds As New DataSet()
        Dim coMoneda As String
        ds.ReadXml(Direccion)
        coMoneda = ""
        cnn = ser.Abrir

        ' The batch declares @A and @B, then returns rows told apart by DEBCRE. DEBCRE 0 is a
        ' single opening row, 1 marks debits with DEBITADO = 0 due inside the range, and 2 marks
        ' credits dated inside the range. Every row repeats @A as UIO and @B as UIO1.
        sql = ""
        ' @A is the opening balance with each amount multiplied by its COTIZACION1, and @B is the
        ' same balance in amounts as recorded. Both are credits (IMPORTE + EFECTIVO) dated before
        ' RangoFecha1 minus non-cancelled debits with DEBITADO = 0 due before it. For example,
        ' 1000 of credits and 300 of debits give @B = 700. The credit filters parse dates with
        ' style 103, while the debit filters use a plain CAST that follows the session date
        ' format. UNION also drops rows identical in every column.
        sql = " DECLARE @A AS DECIMAL(25,5), @B AS DECIMAL(25,5) " & _
            " SET @A = (SELECT ISNULL(SUM((C.IMPORTE * C.COTIZACION1) + (C.EFECTIVO*COTIZACION1)),0) AS CRED " & _
            " FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO AND C.CODBANCO =  @Banco" & _
            "    AND C.NUMCUENTA = @Cuenta " & _
            " AND CONVERT(DATETIME,C.FECHA,103) < " & _
            " CONVERT(DATETIME,@RangoFecha1,103)) - (SELECT ISNULL(SUM(D.IMPORTE*D.COTIZACION1),0) AS DEBE " & _
            " FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO " & _
            " AND D.DEBITADO = 0 AND D.CODBANCO =  @Banco " & _
            " AND D.NUMCUENTA = @Cuenta AND CAST(D.FECHAVENCIMIENTO AS DATETIME) " & _
            " <  CAST(@RangoFecha1 AS DATETIME)) " & _
            " SET @B = (SELECT ISNULL(SUM((C.IMPORTE) + (C.EFECTIVO)),0) AS CRED " & _
            " FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO AND C.CODBANCO =  @Banco" & _
            "    AND C.NUMCUENTA = @Cuenta " & _
            " AND CONVERT(DATETIME,C.FECHA,103) < " & _
            " CONVERT(DATETIME,@RangoFecha1,103)) - (SELECT ISNULL(SUM(D.IMPORTE),0) AS DEBE " & _
            " FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO " & _
            " AND D.DEBITADO = 0 AND D.CODBANCO =  @Banco " & _
            " AND D.NUMCUENTA = @Cuenta AND CAST(D.FECHAVENCIMIENTO AS DATETIME) " & _
            " <  CAST(@RangoFecha1 AS DATETIME))" & _
            " SELECT 0 AS DEBCRE,@A AS UIO, @B AS UIO1, " & _
            " '' AS FECHAVENCIMIENTO, '' AS FECHAVENCIMIENTOORDEN, '' AS NUMBOLETA, '' AS BENEFICIARIO, 0 AS IMPORTE, " & _
            " 0 AS IMPORTEINFORME, '' AS NUMCUENTA, 0 AS CODBANCO, '' AS DESCRIPCION," & _
            " ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA " & _
            " WHERE NUMCUENTA = @Cuenta),0) AS CODMONEDA, '' AS CONCEPTO, '' AS DETALLE " & _
            " UNION " & _
            " SELECT 1 AS DEBCRE, @A AS UIO, @B AS UIO1, " & _
            " CONVERT (VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, " & _
            " CAST(D.FECHAVENCIMIENTO AS DATETIME) AS FECHAVENCIMIENTOORDEN, " & _
            " RTRIM (D.NUMBOLETA) AS NUMBOLETA, " & _
            " RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE AS IMPORTE, D.IMPORTE * D.COTIZACION1 AS IMPORTEINFORME, " & _
            " RTRIM (D.NUMCUENTA) AS NUMCUENTA, " & _
            " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, " & _
            " ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA " & _
            " WHERE NUMCUENTA = @Cuenta),0) AS CODMONEDA, " & _
            " RTRIM(TD.DESTIPODEBITO) AS CONCEPTO, '  ' AS DETALLE " & _
            " FROM DEBITOS D, BANCO B, TIPODEBITO TD WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO AND D.CODTIPODEBITO=TD.CODTIPODEBITO AND D.DEBITADO = 0 AND D.CODBANCO = @Banco" & _
            "  AND D.NUMCUENTA = @Cuenta AND (D.FECHAVENCIMIENTO BETWEEN CAST(@RangoFecha1 AS DATETIME) AND CAST(@RangoFecha2 AS DATETIME)) " & _
            " UNION " & _
            " SELECT 2 AS DEBCRE,@A AS UIO, @B AS UIO1, " & _
            " CONVERT (VARCHAR(10),C.FECHA,103) AS FECHAVENCIMIENTO, " & _
            " CAST(C.FECHA AS DATETIME) AS FECHAVENCIMIENTOORDEN, " & _
            " RTRIM (C.NUMDEPOSITO) AS NUMBOLETA, '  ' AS BENEFICIARIO, " & _
            " ((C.IMPORTE) + (C.EFECTIVO)) AS IMPORTE, " & _
            " ((C.IMPORTE * COTIZACION1) + (C.EFECTIVO * COTIZACION1)) AS IMPORTEINFORME, " & _
            " RTRIM(C.NUMCUENTA) AS NUMCUENTA, " & _
            " C.CODBANCO, RTRIM(B.DESBANCO) AS DESCRIPCION, " & _
            " C.CODMONEDA AS CODMONEDA, " & _
            " RTRIM(TC.DESTIPOCREDITO) AS CONCEPTO, RTRIM(DETALLE) AS DETALLE " & _
            " FROM CREDITOS C, BANCO B, TIPOCREDITO TC " & _
            " WHERE C.CODBANCO = B.CODBANCO AND C.CODTIPOCREDITO=TC.CODTIPOCREDITO AND C.CODBANCO = @Banco" & _
            "  AND C.NUMCUENTA = @Cuenta AND (C.FECHA BETWEEN CAST(@RangoFecha1 AS DATETIME) AND CAST(@RangoFecha2 AS DATETIME)) " & _
            " ORDER BY FECHAVENCIMIENTOORDEN "

        If coMoneda.Trim.Length <> 0 Then
            sql = sql & coMoneda
        End If

        Try

            cmd = New SqlClient.SqlCommand(sql, cnn)
            ' Each SqlParameter takes its type from a String value, so all four values reach the
            ' server as text and the SQL casts them.
            cmd.Parameters.Add(New SqlClient.SqlParameter("@Banco", Banco))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@Cuenta", Cuenta))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@RangoFecha1", RangoFecha1))
            cmd.Parameters.Add(New SqlClient.SqlParameter("@RangoFecha2", RangoFecha2))
            dar = cmd.ExecuteReader
            Try
                Dim dbl As Long = 0
                Dim Debcre As Decimal = 0
                Dim saldoAcumulado As Decimal = 0
                Dim Importe As Decimal = 0
                Dim ImporteDebcre As Decimal = 0
                Dim saldo As Decimal = 0
                Dim CantidadMonedas As Integer = 0

                ' Rows arrive ordered by FECHAVENCIMIENTOORDEN. In the UNION, the opening row's ''
                ' becomes the datetime 1900-01-01, so it sorts first and seeds the balance before
                ' any movement.
                Do While (dar.Read())
                    dr = ds.Tables("Detalle").NewRow()
                    Debcre = dar.Item("DEBCRE")
                    Importe = 0
                    ImporteDebcre = 0

                    ' Numero4 on every row shows the opening balance. It is UIO1 when the account
                    ' currency is codMoneda, otherwise UIO / cotizacion rounded. This first branch
                    ' leaves UIO1 unrounded.
                    If codMoneda = dar.Item("CODMONEDA") Then
                        dr.Item("Numero4") = dar.Item("uio1")
                    Else
                        dr.Item("Numero4") = System.Math.Round(dar.Item("uio") / cotizacion, candecimales)
                    End If

                    ' CantidadMonedas works as a first-row flag. Only on the first row,
                    ' saldoAcumulado is seeded with the opening balance, converted the same way,
                    ' and Numero4 is rewritten rounded. For example, UIO1 of 700 in the same
                    ' currency sets saldoAcumulado to 700.
                    If CantidadMonedas = 0 Then
                        CantidadMonedas = 1

                        If codMoneda = dar.Item("CODMONEDA") Then
                            dr.Item("Numero4") = System.Math.Round(dar.Item("UIO1"), candecimales)
                            saldoAcumulado = System.Math.Round(dar.Item("UIO1"), candecimales)
                        Else
                            dr.Item("Numero4") = System.Math.Round(dar.Item("UIO") / cotizacion, candecimales)
                            saldoAcumulado = System.Math.Round(dar.Item("UIO") / cotizacion, candecimales)
                        End If

                    End If
                    ' A debit lowers the balance by its rounded amount. Starting at 700, a debit
                    ' of 200 leaves 500 in both Numero2 and Numero9.
                    If Debcre = 1 Then 'DEBITOS
                        dr.Item("Campo1") = dar.Item("FECHAVENCIMIENTO")
                        dr.Item("Campo2") = dar.Item("CONCEPTO")
                        dr.Item("Campo3") = dar.Item("DETALLE")
                        dr.Item("Campo4") = dar.Item("BENEFICIARIO")

                        If codMoneda = dar.Item("CODMONEDA") Then
                            dr.Item("Numero10") = System.Math.Round(dar.Item("IMPORTE"), candecimales)
                            Importe = System.Math.Round(dar.Item("IMPORTE"), candecimales)
                        Else
                            dr.Item("Numero10") = System.Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                            Importe = System.Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        End If

                        saldoAcumulado = saldoAcumulado - Importe
                        dr.Item("Numero2") = saldoAcumulado
                        dr.Item("Numero9") = saldoAcumulado
                    End If

                    ' A credit raises the balance. In the account's own currency the amount is
                    ' used as read, without rounding, while the converted amount is rounded.
                    ' Continuing the example, 500 plus a credit of 50 gives 550.
                    If Debcre = 2 Then 'CREDITOS 
                        dr.Item("Campo1") = dar.Item("FECHAVENCIMIENTO")
                        dr.Item("Campo2") = dar.Item("CONCEPTO")
                        dr.Item("Campo3") = dar.Item("DETALLE")
                        dr.Item("Campo4") = dar.Item("BENEFICIARIO")

                        If codMoneda = dar.Item("CODMONEDA") Then
                            dr.Item("Numero3") = dar.Item("IMPORTE")
                            ImporteDebcre = CType(dar.Item("IMPORTE"), Decimal)
                        Else
                            dr.Item("Numero3") = System.Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                            ImporteDebcre = System.Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        End If

                        saldoAcumulado = saldoAcumulado + ImporteDebcre
                        dr.Item("Numero2") = saldoAcumulado
                        dr.Item("Numero9") = saldoAcumulado
                    End If
                    ' The opening row (DEBCRE 0) matches neither branch, so it carries only
                    ' Numero4 and the empty DESCRIPCION and NUMBOLETA from the query.
                    dr.Item("Campo10") = dar.Item("DESCRIPCION")
                    dr.Item("Campo11") = dar.Item("NUMBOLETA")

                    ds.Tables("Detalle").Rows.Add(dr)
                    dbl = dbl + 1
                Loop

                ' The header repeats the bank, account, currency and range captions, and Numero1
                ' counts the detail rows, including the opening row.
                dr = ds.Tables("Cabecera").NewRow()
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = dbl
                dr.Item("Campo14") = RangoFecha1
                dr.Item("Campo15") = RangoFecha2
                dr.Item("Campo2") = NumBanco
                dr.Item("Campo3") = desBanco
                dr.Item("Campo4") = Cuenta
                dr.Item("Campo5") = desCuenta
                dr.Item("Campo6") = desMoneda

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            ' The exception is rethrown unchanged, after the Finally below has run.
            Throw
        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try


        Return ds
    End Function

    ''' <summary>
    ''' Lists the company's bank accounts with each one's balance as of the current date. The
    ''' balance appears in the account's own currency (Numero4) and in the report currency
    ''' MonInforme (Numero5), ordered by currency number.
    ''' </summary>
    Function InfMaestroCuentas(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
    ByVal Banco1 As String, ByVal Banco2 As String, ByVal numbanco1 As String, ByVal numbanco2 As String, ByVal labell1 As String, ByVal labell2 As String, ByVal condiciones As String, ByVal numMoneda As String, Optional ByVal FactorCambio As Integer = 0, Optional ByVal FactorCambio2 As Integer = 0, Optional ByVal MonInforme As Integer = 1, Optional ByVal desMonInforme As String = "", Optional ByVal MonPrincipal As Integer = 0, Optional ByVal MonSecundaria As Integer = 0) As DataSet
        Dim objMoneda As TxtMoneda.TxtMoneda
        Dim dr As DataRow
        Dim ds As New DataSet()

        ds.ReadXml(Direccion)
        objMoneda = New TxtMoneda.TxtMoneda
        cnn = ser.Abrir
        sql = ""

        ' The balances count credits dated before GETDATE() and non-cancelled debits with DEBITADO
        ' = 0 due before it. CRED and DEBE are raw sums, and CREDINF and DEBEINF are the same sums
        ' multiplied by COTIZACION1. The credit and debit subqueries match the account by
        ' NUMCUENTA alone, without the bank. Only accounts whose currency and bank both exist are
        ' listed.
        sql = " SELECT RTRIM (M.NUMMONEDA) AS NUMMONEDA, RTRIM (M.DESMONEDA)AS DESMONEDA, RTRIM (B.NUMBANCO) AS NUMBANCO, RTRIM (C.DESCRIPCION) AS DESCRIPCION, RTRIM (C.NUMCUENTA) AS NUMCUENTA, C.CODBANCO, RTRIM (B.DESBANCO) AS DESBANCO, ISNULL((SELECT ISNULL(SUM(CR.IMPORTE  + CR.EFECTIVO ),0) AS CRED " & _
            " FROM CREDITOS CR WHERE CR.NUMCUENTA = C.NUMCUENTA " & _
            " AND CAST(CR.FECHA AS DATETIME) < CAST(GETDATE() AS DATETIME)) ,0) AS CRED, " & _
            " ISNULL((SELECT ISNULL(SUM(D.IMPORTE ),0) AS DEBE " & _
            " FROM DEBITOS D WHERE ISNULL(D.ANULADO,0) = 0 AND D.NUMCUENTA = C.NUMCUENTA " & _
            " AND CAST(D.FECHAVENCIMIENTO AS DATETIME) < CAST(GETDATE() AS DATETIME) AND DEBITADO = 0) ,0) AS DEBE," & _
            " ISNULL((SELECT ISNULL(SUM(CR.IMPORTE * CR.COTIZACION1 + CR.EFECTIVO * CR.COTIZACION1),0) AS CRED " & _
            " FROM CREDITOS CR WHERE CR.NUMCUENTA = C.NUMCUENTA " & _
            " AND CAST(CR.FECHA AS DATETIME) < CAST(GETDATE() AS DATETIME)) ,0) AS CREDINF, " & _
            " ISNULL((SELECT ISNULL(SUM(D.IMPORTE * D.COTIZACION1),0) AS DEBE " & _
            " FROM DEBITOS D WHERE ISNULL(D.ANULADO,0) = 0 AND D.NUMCUENTA = C.NUMCUENTA " & _
            " AND CAST(D.FECHAVENCIMIENTO AS DATETIME) < CAST(GETDATE() AS DATETIME) AND DEBITADO = 0) ,0) AS DEBEINF," & _
            "C.CODMONEDA AS CODMONEDA  " & _
            " FROM CUENTABANCARIA C, BANCO B, MONEDA M WHERE " & _
            "C.CODMONEDA=M.CODMONEDA AND C.CODBANCO=B.CODBANCO AND C.CODEMPRESA =   " & EmpCodigo & "  "

        ' condiciones is appended raw, and "ORDER BY" follows with no leading space. A non-empty
        ' condiciones must therefore start with a conjunction such as " AND" and end with a space.
        ' The base text already ends with spaces, so the empty case needs nothing.
        If condiciones.Trim.Length <> 0 Then
            sql = sql & condiciones
        End If

        Try

            sql = sql & "ORDER BY M.NUMMONEDA"
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                Dim dbl As Long = 0
                Dim CantidadMonedas As Integer
                Dim SaldoDebe As Decimal = 0
                Dim SaldoHaber As Decimal = 0
                Dim ImporteCheque As Decimal = 0
                Dim importeBancario As Decimal = 0
                Dim saldoInicial As Decimal = 0
                CantidadMonedas = 0

                Do While (dar.Read())
                    dr = ds.Tables("Detalle").NewRow()
                    ImporteCheque = 0
                    importeBancario = 0

                    ' Numero4 is CRED - DEBE in the account's own currency, for example 1000 - 300
                    ' = 700.
                    dr.Item("Numero4") = dar.Item("CRED") - dar.Item("DEBE")

                    ' Accounts already in MonInforme keep that 700. Accounts in MonPrincipal
                    ' divide the converted sums by FactorCambio, for example 14000/7000 -
                    ' 7000/7000 = 1. Other currencies multiply the raw balance by FactorCambio2,
                    ' for example 700 * 2 = 1400. FactorCambio must be nonzero whenever the
                    ' MonPrincipal branch runs, and its default is 0. Both factors are Integer, so
                    ' fractional rates cannot be passed.
                    If MonInforme = dar.Item("CODMONEDA") Then
                        dr.Item("Numero5") = dar.Item("CRED") - dar.Item("DEBE")
                    Else
                        If MonPrincipal = dar.Item("CODMONEDA") Then
                            dr.Item("Numero5") = (dar.Item("CREDINF") / FactorCambio) - (dar.Item("DEBEINF") / FactorCambio)
                        Else
                            dr.Item("Numero5") = (dar.Item("CRED") - dar.Item("DEBE")) * FactorCambio2
                        End If
                    End If

                    dr.Item("Campo1") = dar.Item("NUMBANCO")
                    dr.Item("Campo2") = dar.Item("NUMCUENTA")
                    dr.Item("Campo3") = dar.Item("DESCRIPCION")
                    dr.Item("Campo4") = dar.Item("DESMONEDA")
                    dr.Item("Campo5") = dar.Item("DESBANCO")
                    dr.Item("Campo6") = dar.Item("NUMMONEDA")

                    ds.Tables("Detalle").Rows.Add(dr)
                    dbl = dbl + 1
                Loop

                dr = ds.Tables("Cabecera").NewRow()
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = dbl
                ' Campo14 is today's date in the current culture's short format, matching the
                ' GETDATE() cutoff of the balances.
                dr.Item("Campo14") = Now().ToShortDateString
                ' An empty bank bound replaces its caption with "Primero" or "Ultimo", so an open
                ' end of the bank range is shown with those words.
                If numbanco1 = "" Then
                    labell1 = "Primero"
                End If
                If numbanco2 = "" Then
                    labell2 = "Ultimo"
                End If

                dr.Item("campo4") = labell1
                dr.Item("campo5") = labell2
                dr.Item("campo6") = desMonInforme
                dr.Item("Campo2") = numMoneda
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                ' The reader is closed before the connection, and the outer Finally closes the
                ' connection again only if it is still open.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return ds
    End Function
End Class
