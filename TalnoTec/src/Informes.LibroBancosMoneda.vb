' Builds report DataSets for bank-account and banknote-breakdown prints. Each public report reads
' a DataSet from the XML file at Direccion, runs one SQL query through the shared cnn, cmd, dar
' and sql members, and fills the "Detalle" and "Cabecera" tables. InfLibroBancosMoneda turns one
' account's debits and credits into a running-balance ledger in the report currency.
' InfRangoIngEgreso runs it once per account and merges the results, using MarcarApertura to label
' each opening row. InfDesglose lists the denominations of one breakdown with their line totals.
Imports System.Data.SqlClient
Imports BD

Partial Public Class Informes


    ''' <summary>
    ''' Returns the ledger of one account between RangoFecha1 and RangoFecha2. It holds one
    ''' opening-balance row (DEBCRE 0), then the debits (1) and credits (2) of company EmpCodigo,
    ''' each with its amount and, in Numero3, the balance after it. The DataSet read from Direccion
    ''' must already hold "Detalle" and "Cabecera" tables with the Campo and Numero columns written
    ''' here. SucCodigo and SucDescripcion are not used.
    ''' </summary>
    Public Function InfLibroBancosMoneda(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Banco As String, ByVal NumBanco As String, ByVal DesBanco As String, ByVal Cuenta As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal candecimales As Integer, ByVal CodMoneda As Long, ByVal cotizacion As String, ByVal desMoneda As String, ByVal desCuenta As String) As DataSet

        Dim Ins As New System.Data.DataSet
        Ins.ReadXml(Direccion)
        Dim dr As DataRow
        Dim MostrarTodo As String

        MostrarTodo = ""
        cnn = ser.Abrir
        sql = ""
        ' @A is the opening balance converted with each movement's COTIZACION1, and @B is the same
        ' balance in the movements' own amounts. Each is credits (IMPORTE plus EFECTIVO) dated
        ' before @Fecha1, minus debits that are neither cancelled nor yet debited and whose due
        ' date is before @Fecha1. Dates are read as day/month/year (style 103). The first SELECT
        ' turns these into the single opening row with zero amounts.
        sql = " DECLARE @A AS DECIMAL(25,5), @B AS DECIMAL(25,5) " & _
" SET @A = (SELECT ISNULL(SUM((C.IMPORTE * C.COTIZACION1) +(C.EFECTIVO * C.COTIZACION1)),0) AS CRED " & _
" FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO AND C.CODBANCO =  @Banco" & _
" AND C.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,C.FECHA,103) <  CONVERT(DATETIME,@Fecha1,103)) " & _
" - (SELECT ISNULL(SUM(D.IMPORTE * D.COTIZACION1),0) AS DEBE " & _
" FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO " & _
" AND D.DEBITADO = 0 AND D.CODBANCO =  @Banco  AND D.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,D.FECHAVENCIMIENTO,103) <  CONVERT(DATETIME,@Fecha1,103)) " & _
" SET @B = (SELECT ISNULL(SUM((C.IMPORTE) +(C.EFECTIVO)),0) AS CRED " & _
" FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO AND C.CODBANCO =  @Banco AND C.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,C.FECHA,103) <  CONVERT(DATETIME,@Fecha1,103)) " & _
" - (SELECT ISNULL(SUM(D.IMPORTE),0) AS DEBE " & _
" FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO " & _
" AND D.DEBITADO = 0 AND D.CODBANCO =  @Banco  AND D.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,D.FECHAVENCIMIENTO,103) <  CONVERT(DATETIME,@Fecha1,103)) " & _
" SELECT 0 AS DEBCRE, @A AS UIO, @B AS UIO1, '' AS FECHA, '' AS FECHAVENCIMIENTO, " & _
" '' AS FECHAORDEN, 0 AS NUMBOLETA, '' AS BENEFICIARIO, 0 AS IMPORTE, " & _
" 0 AS IMPORTEINFORME, '' AS NUMCUENTA, " & _
" ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA " & _
" WHERE NUMCUENTA = @Cuenta),0) AS CODMONEDA, "
        sql += " 1 AS CODBANCO, '' AS DESCRIPCION "
        sql += " UNION "
        ' Debit rows are dated by their due date, and take their currency from the account record
        ' rather than from the debit itself.
        sql += " SELECT 1 AS DEBCRE, @A AS UIO, @B AS UIO1, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHA, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, "
        sql += " D.FECHAVENCIMIENTO AS FECHAORDEN, D.NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, "
        sql += " ((D.IMPORTE)) AS IMPORTE, "
        sql += " (D.IMPORTE * D.COTIZACION1) AS IMPORTEINFORME, D.NUMCUENTA, "
        sql += " ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA "
        sql += " WHERE NUMCUENTA = @Cuenta),0) AS CODMONEDA, "
        sql += " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION "
        sql += " FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO AND D.DEBITADO = 0"
        sql += " AND D.CODBANCO =  @Banco"
        sql += "  AND D.NUMCUENTA = @Cuenta"
        ' The period filter compares stored dates against the raw parameter strings, not through
        ' style 103, so RangoFecha1 and RangoFecha2 must be in a form the server reads as dates
        ' under its own settings.
        sql += " AND (D.FECHAVENCIMIENTO BETWEEN @Fecha1 AND @Fecha2 "
        ' EmpCodigo is a Long, so it is concatenated as a plain number; the company filter applies
        ' to the period rows only, not to the opening balance.
        sql += " AND D.CODEMPRESA = " & EmpCodigo & ") "
        sql += " UNION "
        sql += " SELECT 2 AS DEBCRE,@A AS UIO, @B AS UIO1, CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, "
        sql += " C.FECHA AS FECHAORDEN, C.NUMDEPOSITO, RTRIM (C.DETALLE) AS BENEFICIARIO, "
        sql += " ((C.IMPORTE) + (C.EFECTIVO)) AS IMPORTE, "
        sql += " ((C.IMPORTE * C.COTIZACION1) + (C.EFECTIVO * C.COTIZACION1)) AS IMPORTEINFORME, C.NUMCUENTA, "
        sql += " C.CODMONEDA AS CODMONEDA, "
        sql += " C.CODBANCO, RTRIM(B.DESBANCO) AS DESCRIPCION "
        sql += " FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO AND C.CODBANCO = @Banco"
        sql += "  AND C.NUMCUENTA = @Cuenta"
        sql += " AND (C.FECHA BETWEEN @Fecha1 AND @Fecha2 "
        sql += " AND C.CODEMPRESA = " & EmpCodigo & ") "


        If MostrarTodo.Trim.Length <> 0 Then
            sql += MostrarTodo
        End If
        ' The running balance below is accumulated in this order, so FECHAORDEN decides which
        ' movements each row's balance includes.
        sql += " ORDER BY FECHAORDEN ASC"

        Try
            cmd = New SqlCommand(sql, cnn)
            ' Null arguments are sent as empty strings; all four values go to the server as text.
            cmd.Parameters.AddWithValue("@Banco", If(Banco, ""))
            cmd.Parameters.AddWithValue("@Cuenta", If(Cuenta, ""))
            cmd.Parameters.AddWithValue("@Fecha1", If(RangoFecha1, ""))
            cmd.Parameters.AddWithValue("@Fecha2", If(RangoFecha2, ""))
            dar = cmd.ExecuteReader()

            Try
                Dim cont As Long = 0
                Dim imp As Decimal = 0
                Dim impo As Decimal = 0
                Dim acum As Decimal = 0
                Dim i As Integer = 0
                While dar.Read
                    dr = Ins.Tables("Detalle").NewRow
                    dr("Campo11") = dar("DEBCRE")
                    dr("Campo2") = dar("FECHA")
                    dr("Campo3") = dar("NUMBOLETA")
                    dr("Campo4") = dar("BENEFICIARIO")
                    impo = Decimal.Zero
                    ' A row whose currency matches CodMoneda shows amounts as stored; any other
                    ' row shows its converted amount divided by cotizacion. Example:
                    ' IMPORTEINFORME 700 with cotizacion 7 and candecimales 2 gives 100.00.
                    If CodMoneda = dar("CODMONEDA") Then
                        dr("Numero4") = Math.Round(dar("uio1"), candecimales)
                    Else
                        dr("Numero4") = Math.Round(dar("uio") / cotizacion, candecimales)
                    End If
                    ' Only the first row read seeds the running balance with its opening figure;
                    ' later rows carry the same @A and @B but do not reset acum.
                    If i = 0 Then
                        i = 1
                        acum = dr("Numero4")
                    End If
                    ' The opening row (DEBCRE 0) falls to the credit branch and adds its zero
                    ' IMPORTE, so its Numero3 equals the opening balance. Example: an opening
                    ' balance of 1000, then a debit of 200 gives 800, then a credit of 50 gives
                    ' 850.
                    If dar("DEBCRE") = 1 Then ' Si son Debitos
                        If CodMoneda = dar("CODMONEDA") Then
                            dr("Campo5") = Math.Round(dar("IMPORTE"), candecimales)
                            dr("Numero1") = Math.Round(dar("IMPORTE"), candecimales)
                            impo = Math.Round(dar("IMPORTE"), candecimales)
                            acum = acum - impo
                            dr("Numero3") = acum
                        Else
                            dr("Campo5") = Math.Round(dar("IMPORTEINFORME") / cotizacion, candecimales)
                            dr("Numero1") = Math.Round(dar("IMPORTEINFORME") / cotizacion, candecimales)
                            impo = Math.Round(dar("IMPORTEINFORME") / cotizacion, candecimales)
                            acum = acum - impo
                            dr("Numero3") = acum
                        End If
                    Else ' Si son Creditos
                        If CodMoneda = dar("CODMONEDA") Then
                            dr("Campo6") = Math.Round(dar("IMPORTE"), candecimales)
                            dr("Numero2") = Math.Round(dar("IMPORTE"), candecimales)
                            impo = Math.Round(dar("IMPORTE"), candecimales)
                            acum = acum + impo
                            dr("Numero3") = acum
                        Else
                            dr("Campo6") = Math.Round(dar("IMPORTEINFORME") / cotizacion, candecimales)
                            dr("Numero2") = Math.Round(dar("IMPORTEINFORME") / cotizacion, candecimales)
                            impo = Math.Round(dar("IMPORTEINFORME") / cotizacion, candecimales)
                            acum = acum + impo
                            dr("Numero3") = acum
                        End If
                    End If
                    dr("Campo7") = dar("NUMCUENTA")
                    dr("Campo8") = dar("CODBANCO")
                    dr("Campo10") = dar("DESCRIPCION")
                    Ins.Tables("Detalle").Rows.Add(dr)
                    cont += 1
                End While
                dr = Ins.Tables("Cabecera").NewRow
                dr("Campo1") = EmpDescripcion
                dr("Campo2") = NumBanco
                dr("Campo3") = DesBanco
                ' cont counts every detail row, the opening row included, so a period with no
                ' movements gives 1.
                dr("Numero1") = cont
                dr("Campo14") = RangoFecha1
                dr("Campo15") = RangoFecha2
                dr("Campo2") = desMoneda
                dr("Campo7") = Cuenta
                dr("Campo8") = desCuenta

                Ins.Tables("Cabecera").Rows.Add(dr)

            Catch ex As Exception
                Throw
            Finally
                ' The reader and connection are closed here whether the loop finishes or throws;
                ' the Catch only rethrows.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try

        Return Ins
    End Function
    ''' <summary>
    ''' The bank book of RangoIngEgreso: InfLibroBancosMoneda over the account Cuenta of bank Banco
    ''' and, when the form gives a second bank (Banco2, its CODBANCO) and account, over that one too.
    ''' The second account's rows follow the first's, each account with its own opening row (Campo11
    ''' "0", which here carries its account and bank) and its own running balance. The header adds
    ''' the second bank, account and account name in Campo9 to Campo11.
    ''' </summary>
    Public Function InfRangoIngEgreso(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Banco As String, ByVal NumBanco As String, ByVal DesBanco As String, ByVal Cuenta As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal candecimales As Integer, ByVal CodMoneda As Long, ByVal cotizacion As String, ByVal desMoneda As String, ByVal desCuenta As String, _
                                      ByVal Banco2 As Long, ByVal Cuenta2 As String, ByVal DesBanco2 As String, ByVal desCuenta2 As String) As DataSet
        ' Each call computes its own opening balance and running total, so the two accounts'
        ' balances stay independent after merging.
        Dim Ins As DataSet = InfLibroBancosMoneda(Direccion, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, Banco, NumBanco, DesBanco, Cuenta, RangoFecha1, RangoFecha2, candecimales, CodMoneda, cotizacion, desMoneda, desCuenta)
        ' The label is set before the merge, while the table holds only this account's opening
        ' row; after the merge the filter would match both.
        MarcarApertura(Ins.Tables("Detalle"), Banco, Cuenta, DesBanco)
        ' With no second bank code or a blank second account, the book covers only the first
        ' account.
        If Banco2 = 0 OrElse Trim(Cuenta2) = "" Then
            Return Ins
        End If
        ' Banco2 travels as text into the @Banco parameter; NumBanco is left empty because only
        ' the first call's header is kept.
        Dim Ins2 As DataSet = InfLibroBancosMoneda(Direccion, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, CStr(Banco2), "", DesBanco2, Cuenta2, RangoFecha1, RangoFecha2, candecimales, CodMoneda, cotizacion, desMoneda, desCuenta2)
        MarcarApertura(Ins2.Tables("Detalle"), CStr(Banco2), Cuenta2, DesBanco2)
        ' ImportRow copies each row into the first DataSet's table after the first account's rows;
        ' Ins2's header is discarded.
        For Each fila As DataRow In Ins2.Tables("Detalle").Rows
            Ins.Tables("Detalle").ImportRow(fila)
        Next
        ' Numero1 is recounted over both accounts, so 5 rows plus 3 rows gives 8.
        For Each cab As DataRow In Ins.Tables("Cabecera").Rows
            cab("Numero1") = Ins.Tables("Detalle").Rows.Count
            cab("Campo9") = DesBanco2
            cab("Campo10") = Cuenta2
            cab("Campo11") = desCuenta2
        Next
        Return Ins
    End Function

    ' InfLibroBancosMoneda's opening row has no account of its own; with two accounts in one book
    ' it gets the one it opens.
    Private Sub MarcarApertura(ByVal detalle As DataTable, ByVal Banco As String, ByVal Cuenta As String, ByVal DesBanco As String)
        ' Opening rows are the ones whose Campo11, copied from DEBCRE, is 0; the filter compares
        ' it as text.
        For Each fila As DataRow In detalle.Select("Campo11 = '0'")
            fila("Campo7") = Cuenta
            fila("Campo8") = Banco
            fila("Campo10") = DesBanco
        Next
    End Sub
    ''' <summary>
    ''' Returns the denominations of breakdown CodDesglose: one header row with its bank, account
    ''' and currency, and one detail row per banknote with quantity, face value and their product.
    ''' </summary>
    Public Function InfDesglose(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal CodDesglose As String) As DataSet
        Dim Ins As New System.Data.DataSet
        Ins.ReadXml(Direccion)
        Dim dr As DataRow
        Dim MontoFila As Decimal
        Dim Monto As Decimal
        cnn = ser.Abrir
        sql = ""
        ' The WHERE clause tests a column of DESGLOSEBILLETE, so only banknotes with a detail line
        ' in this breakdown come back despite the outer joins; a missing quantity reads as 0.
        sql = "SELECT ISNULL(DT.CANTIDAD,0) AS CANTIDAD, RTRIM(D.NUMDESGLOSE) AS NUMDESGLOSE, " & _
              "RTRIM(B.NUMBANCO) AS NUMBANCO, RTRIM(D.NUMCUENTA) AS NUMCUENTA,  " & _
              "RTRIM(D.CODMONEDA) AS CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, " & _
              "RTRIM(B.DESBANCO) AS DESBANCO, RTRIM(M.DESMONEDA) AS DESMONEDA, " & _
              "RTRIM(BI.CODBILLETE) AS CODBILLETE, RTRIM(BI.DESCRIPCION) AS DESBILLETE, " & _
              "BI.MONTO AS MONTO, RTRIM(BI.NUMBILLETE) AS NUMBILLETE " & _
              "FROM BILLETES BI LEFT OUTER JOIN DESGLOSEBILLETEDET DT ON BI.CODBILLETE=DT.CODBILLETE " & _
              "LEFT OUTER JOIN DESGLOSEBILLETE D  ON D.CODDESGLOSE = DT.CODDESGLOSE " & _
              "LEFT OUTER JOIN BANCO B ON D.CODBANCO = B.CODBANCO " & _
              "LEFT OUTER JOIN  MONEDA M ON D.CODMONEDA=M.CODMONEDA " & _
              "WHERE D.CODDESGLOSE = @CodDesglose "

        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@CodDesglose", If(CodDesglose, ""))
            dar = cmd.ExecuteReader()

            Try
                Dim Acum As Decimal = 0
                Dim Ok As Decimal = 0
                Dim montotot As Decimal = 0

                While dar.Read
                    ' The header is written once, from the first row, since every row of one
                    ' breakdown carries the same bank, account and currency; with no rows the
                    ' Cabecera table gets no row.
                    If Ok = 0 Then
                        Ok = 1
                        dr = Ins.Tables("Cabecera").NewRow
                        dr("Campo1") = EmpDescripcion
                        dr("Campo2") = dar("NUMDESGLOSE")
                        dr("Campo3") = dar("NUMBANCO")
                        dr("Campo4") = dar("NUMCUENTA")
                        dr("Campo5") = dar("DESBANCO")
                        dr("Campo6") = dar("DESMONEDA")
                        Ins.Tables("Cabecera").Rows.Add(dr)
                    End If

                    dr = Ins.Tables("Detalle").NewRow
                    dr("Campo1") = dar("DESBILLETE")
                    dr("Numero1") = dar("CANTIDAD")
                    montotot = dar("MONTO")
                    dr("Numero2") = dar("MONTO")
                    MontoFila = dar("CANTIDAD")
                    Monto = dar("MONTO")
                    ' The line total is quantity times face value, so 5 notes of 20 give 100.
                    MontoFila = MontoFila * Monto
                    dr("Numero3") = MontoFila
                    Ins.Tables("Detalle").Rows.Add(dr)

                    Acum = Acum + 1
                End While
            Catch ex As Exception
                Throw
            Finally
                ' As in the bank book, the reader and connection are closed even when reading
                ' fails.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try

        Return Ins
    End Function
End Class
