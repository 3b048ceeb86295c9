Partial Public Class Informes

    ''' <summary>
    ''' Builds the cancelled-debits report. It reads the report layout from the XML file at
    ''' Direccion, which must define "Detalle" and "Cabecera" tables with the Campo and Numero
    ''' columns written below. It then queries DEBITOS rows with ANULADO = 1 for EmpCodigo and adds
    ''' one Detalle row per debit and one Cabecera row. The condiciones text is concatenated right
    ''' after the company filter, so it must be empty or start with a clause such as AND.
    ''' </summary>
    Public Function InfRangoChequesAnulados(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal DesdeBanco As String, ByVal HastaBanco As String, ByVal Cuenta As String, ByVal Cuenta1 As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal condiciones As String, ByVal codMoneda As Long, ByVal DesMoneda As String, ByVal numMoneda As String, ByVal cotizacion As String, ByVal candecimales As Integer, ByVal desCuenta As String, ByVal desCuenta1 As String) As DataSet
        Dim ds As DataSet
        Dim dr As DataRow

        ds = New DataSet
        ' ReadXml and ser.Abrir sit outside both Try blocks, so a missing layout file or a failed
        ' connection reaches the caller instead of a message box.
        ds.ReadXml(Direccion)
        cnn = ser.Abrir

        sql = ""

        ' ORDENBANCO and ORDENCUENTA left-pad the trimmed codes with zeros so text order matches
        ' numeric order: bank '7' becomes '00007' and sorts before '00012'. A value longer than
        ' the pad width gives REPLICATE a negative count, which yields NULL. CODMONEDA falls back
        ' to 0 through ISNULL. IMPORTEINFORME is the amount multiplied by the debit's stored
        ' COTIZACION1.
        sql = " SELECT  CONVERT(VARCHAR(10), D.FECHA,103) AS FECHA, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, " & _
                " D.NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE AS IMPORTE, (D.IMPORTE * COTIZACION1) AS IMPORTEINFORME, RTRIM(D.NUMCUENTA) AS NUMCUENTA, " & _
                " D.CODBANCO, TD.IMPRIMECHEQUE, RTRIM(B.NUMBANCO) AS NUMBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, D.DEBITADO, RTRIM(CB.DESCRIPCION) AS DESCUENTA, " & _
                " ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA WHERE NUMCUENTA = D.NUMCUENTA AND CODBANCO = D.CODBANCO),0) AS CODMONEDA, " & _
                " REPLICATE('0',5-LEN(RTRIM(B.NUMBANCO)))+LTRIM(RTRIM(B.NUMBANCO)) AS ORDENBANCO, " & _
                " REPLICATE('0',30-LEN(RTRIM(CB.NUMCUENTA)))+LTRIM(RTRIM(CB.NUMCUENTA)) AS ORDENCUENTA " & _
                " FROM DEBITOS D, BANCO B, TIPODEBITO TD, CUENTABANCARIA CB " & _
                " WHERE D.ANULADO = 1 " & _
                " AND D.CODTIPODEBITO = TD.CODTIPODEBITO AND D.NUMCUENTA = CB.NUMCUENTA AND D.CODBANCO = CB.CODBANCO " & _
                " AND CB.CODBANCO = B.CODBANCO " & _
                " AND D.CODEMPRESA = " & EmpCodigo & " " & condiciones & _
                "  ORDER BY ORDENBANCO, ORDENCUENTA, CONVERT(DATETIME,FECHAVENCIMIENTO) "
        ' The outer Try covers building and running the command, and the inner Try covers reading.
        ' If ExecuteReader fails there is no reader to close, so the outer Catch closes only the
        ' connection.
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Dim cantReg As Long
                Dim sumaImporte As Decimal
                Dim sumaMonImporte As Decimal
                Dim nuevoImporte As Decimal
                Dim sumaNuevoImporte As Decimal
                Dim sumaImpInformeDeb As Decimal

                cantReg = 0
                sumaImporte = 0
                sumaMonImporte = 0
                nuevoImporte = 0
                sumaNuevoImporte = 0
                sumaImpInformeDeb = 0
                ' cantReg counts the Detalle rows so the header can show the total.
                Do While dar.Read
                    dr = ds.Tables("Detalle").NewRow
                    dr.Item("Campo1") = dar.Item("NUMBOLETA")
                    dr.Item("Campo2") = dar.Item("BENEFICIARIO")
                    dr.Item("Campo3") = dar.Item("FECHA")
                    dr.Item("Campo4") = dar.Item("FECHAVENCIMIENTO")

                    ' When the account currency equals codMoneda, the native amount is rounded as
                    ' is. Otherwise IMPORTEINFORME is divided by cotizacion, a String converted at
                    ' run time. For example, IMPORTE 100 with COTIZACION1 40 and cotizacion "20"
                    ' at 2 decimals gives 4000 / 20 = 200.00.
                    If codMoneda = dar.Item("CODMONEDA") Then
                        dr.Item("Numero1") = Math.Round(dar.Item("IMPORTE"), candecimales)
                        ' Despite its name, sumaImpInformeDeb holds only the current row's rounded
                        ' amount. sumaMonImporte accumulates across all rows and is never reset
                        ' per bank or account, so Numero2 is a running total in query order: rows
                        ' of 200 and 150 give 200, then 350.
                        sumaImpInformeDeb = Math.Round(dar.Item("IMPORTE"), candecimales)
                        sumaMonImporte = sumaMonImporte + sumaImpInformeDeb
                        dr.Item("Numero2") = sumaMonImporte
                    Else
                        dr.Item("Numero1") = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        sumaImpInformeDeb = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        sumaMonImporte = sumaMonImporte + sumaImpInformeDeb
                        dr.Item("Numero2") = sumaMonImporte
                    End If

                    ' The account range bounds are repeated on every detail row, as well as in the
                    ' header.
                    dr.Item("Campo5") = Cuenta
                    dr.Item("Campo6") = Cuenta1

                    dr.Item("Campo7") = dar.Item("NUMCUENTA")
                    dr.Item("Campo8") = dar.Item("NUMBANCO")
                    dr.Item("Campo11") = dar.Item("DESCRIPCION")
                    dr.Item("Campo10") = dar.Item("DESCUENTA")

                    ds.Tables("Detalle").Rows.Add(dr)
                    cantReg = cantReg + 1
                Loop
                ' The header row is still added when the query returns nothing, with Numero1 = 0.
                dr = ds.Tables("Cabecera").NewRow
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = cantReg
                dr.Item("Campo14") = RangoFecha1
                dr.Item("Campo15") = RangoFecha2
                dr.Item("Campo9") = DesdeBanco
                dr.Item("Campo2") = HastaBanco

                dr.Item("Campo5") = Cuenta
                dr.Item("Campo6") = Cuenta1
                dr.Item("Campo7") = desCuenta
                dr.Item("Campo8") = desCuenta1

                dr.Item("Campo11") = DesMoneda

                ds.Tables("Cabecera").Rows.Add(dr)

            Catch ex As Exception
                ' The exception text is shown, and any Detalle rows added before the failure stay
                ' in ds. The returned report may therefore be partial and may lack its Cabecera
                ' row.
                MsgBox(ex.ToString)
            Finally
                ' The reader is closed before the connection, and this runs whether or not the
                ' loop completed.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            ' This path runs when creating or executing the command fails.
            MsgBox(ex.ToString)
            cnn.Close()
            ser.Cerrar(cnn)
        Finally

        End Try
        ' The DataSet is returned in every case that reaches this line, so callers cannot tell an
        ' error apart from an empty result by the return value.
        Return ds
    End Function

    ''' <summary>
    ''' Builds the deposits report from CREDITOS, using the same XML layout loading, the same
    ''' Detalle/Cabecera filling and the same connection handling as InfRangoChequesAnulados. Its
    ''' header uses different Campo slots, and each detail row carries the deposit amounts together
    ''' with the linked check data.
    ''' </summary>
    Public Function InfRangoChequesDepositados(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
                                                                                                       ByVal Banco As String, ByVal Cuenta As String, ByVal Cuenta1 As String, _
                                       ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal cotizacion As String, _
                                       ByVal codMoneda As Long, ByVal nummoneda As String, ByVal desmoneda As String, ByVal candecimales As Integer, ByVal condiciones As String, _
                                       ByVal descuenta1 As String, ByVal descuenta2 As String, ByVal desdeTipoCredito As String, ByVal hastaTipoCredito As String) As DataSet
        Dim ds As DataSet
        Dim dr As DataRow
        ds = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir

        sql = ""

        ' The UNION ALL has three parts. The first emits each credit once, with empty check
        ' columns and ORDEN 0. The second and third emit one row per check linked through
        ' CREDITOSCHEQUE, matched in CHEQUERECIBIDO and in CAJACHEQUESRECIBIDOS respectively, with
        ' ORDEN 1. A deposit with two checks therefore yields three rows, each repeating the
        ' deposit's IMPORTE and EFECTIVO. condiciones is appended to all three parts, so it must
        ' be valid in each. ORDENFECHA gives chronological sorting that the dd/mm/yyyy text would
        ' not. The ORDER BY does not include ORDEN, so within equal keys the ORDEN 0 row is not
        ' guaranteed to come first.
        sql = " SELECT CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, " & _
                " CAST(C.FECHA AS DATETIME) AS ORDENFECHA, " & _
                " B.NUMBANCO, RTRIM(B.DESBANCO) AS DESCRIPCION, " & _
                " C.NUMDEPOSITO AS NUMDEPOSITO, " & _
                " C.IMPORTE AS IMPORTE, (C.IMPORTE * C.COTIZACION1) AS IMPORTEINFORME, " & _
                " C.EFECTIVO AS EFECTIVO, (C.EFECTIVO * C.COTIZACION1) AS EFECTIVOINFORME, " & _
                " RTRIM(C.NUMCUENTA) AS NUMCUENTA, RTRIM(CU.DESCRIPCION) AS DESCUENTA, C.CODTIPOCREDITO, RTRIM(TC.DESTIPOCREDITO)AS DESTIPOCREDITO, " & _
                " RTRIM(M.CODMONEDA) AS CODMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " & _
                " RTRIM(C.DETALLE) AS DET, " & _
                " '' AS NUMCHEQUE, '' AS NUMBANCOCHEQUE, '' AS DESBANCOCHEQUE, " & _
                " '' AS FECHAVCTO, 0 AS IMPORTECHEQUE, " & _
                " '' AS LIBRADOR, 0 AS ORDEN " & _
                " FROM CREDITOS C " & _
                " INNER JOIN BANCO B ON C.CODBANCO = B.CODBANCO " & _
                " INNER JOIN TIPOCREDITO TC ON C.CODTIPOCREDITO = TC.CODTIPOCREDITO " & _
                " INNER JOIN CUENTABANCARIA CU ON C.CODBANCO = CU.CODBANCO AND C.NUMCUENTA = CU.NUMCUENTA " & _
                " INNER JOIN MONEDA M ON C.CODMONEDA = M.CODMONEDA " & _
                " WHERE C.CODEMPRESA =  " & EmpCodigo & " " & condiciones & _
                "  UNION ALL " & _
                " SELECT CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, " & _
                " CAST(C.FECHA AS DATETIME) AS ORDENFECHA, " & _
                " B.NUMBANCO, RTRIM(B.DESBANCO) AS DESCRIPCION, " & _
                " C.NUMDEPOSITO AS NUMDEPOSITO, " & _
                " C.IMPORTE AS IMPORTE, (C.IMPORTE * C.COTIZACION1) AS IMPORTEINFORME, " & _
                " C.EFECTIVO AS EFECTIVO, (C.EFECTIVO * C.COTIZACION1) AS EFECTIVOINFORME, " & _
                " RTRIM(C.NUMCUENTA) AS NUMCUENTA, RTRIM(CU.DESCRIPCION) AS DESCUENTA, " & _
                " C.CODTIPOCREDITO, RTRIM(TC.DESTIPOCREDITO)AS DESTIPOCREDITO, " & _
                " RTRIM(M.CODMONEDA) AS CODMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " & _
                " RTRIM(C.DETALLE) AS DET, " & _
                " RTRIM(CHR.NUMCHEQUE) AS NUMCHEQUE, RTRIM(BB.NUMBANCO) AS NUMBANCOCHEQUE, RTRIM(BB.DESBANCO) AS DESBANCOCHEQUE, " & _
                " CONVERT(VARCHAR(10),CHR.FECHAVCTO,103) AS FECHAVCTO, CHR.IMPORTE AS IMPORTECHEQUE, " & _
                " RTRIM(CHR.LIBRADOR) AS LIBRADOR, 1 AS ORDEN" & _
                " FROM CREDITOS C " & _
                " INNER JOIN BANCO B ON C.CODBANCO = B.CODBANCO " & _
                " INNER JOIN TIPOCREDITO TC ON C.CODTIPOCREDITO = TC.CODTIPOCREDITO " & _
                " INNER JOIN CUENTABANCARIA CU ON C.CODBANCO = CU.CODBANCO AND C.NUMCUENTA = CU.NUMCUENTA " & _
                " INNER JOIN MONEDA M ON C.CODMONEDA = M.CODMONEDA " & _
                " INNER JOIN CREDITOSCHEQUE CRE ON C.CODCREDITO = CRE.CODCREDITO " & _
                " INNER JOIN CHEQUERECIBIDO CHR ON CHR.NUMCHEQUE = CRE.NUMCHEQUE AND CHR.CODBANCO = CRE.CODBANCO  " & _
                " INNER JOIN BANCO BB ON CHR.CODBANCO = BB.CODBANCO " & _
                " WHERE C.CODEMPRESA =  " & EmpCodigo & " " & condiciones & _
                "  UNION ALL " & _
                " SELECT CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, " & _
                " CAST(C.FECHA AS DATETIME) AS ORDENFECHA, " & _
                " B.NUMBANCO, RTRIM(B.DESBANCO) AS DESCRIPCION, " & _
                " C.NUMDEPOSITO AS NUMDEPOSITO, " & _
                " C.IMPORTE AS IMPORTE, (C.IMPORTE * C.COTIZACION1) AS IMPORTEINFORME, " & _
                " C.EFECTIVO AS EFECTIVO, (C.EFECTIVO * C.COTIZACION1) AS EFECTIVOINFORME, " & _
                " RTRIM(C.NUMCUENTA) AS NUMCUENTA, RTRIM(CU.DESCRIPCION) AS DESCUENTA,  " & _
                " C.CODTIPOCREDITO, RTRIM(TC.DESTIPOCREDITO)AS DESTIPOCREDITO, " & _
                " RTRIM(M.CODMONEDA) AS CODMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " & _
                " RTRIM(C.DETALLE) AS DET, " & _
                " RTRIM(CHR.NUMCHEQUE) AS NUMCHEQUE, RTRIM(BB.NUMBANCO) AS NUMBANCOCHEQUE, RTRIM(BB.DESBANCO) AS DESBANCOCHEQUE, " & _
                " CONVERT(VARCHAR(10),CHR.FECHAVCTO,103) AS FECHAVCTO, CHR.IMPORTE AS IMPORTECHEQUE, " & _
                " RTRIM(CHR.LIBRADOR) AS LIBRADOR, 1 AS ORDEN " & _
                " FROM CREDITOS C " & _
                " INNER JOIN BANCO B ON C.CODBANCO = B.CODBANCO " & _
                " INNER JOIN TIPOCREDITO TC ON C.CODTIPOCREDITO = TC.CODTIPOCREDITO " & _
                " INNER JOIN CUENTABANCARIA CU ON C.CODBANCO = CU.CODBANCO AND C.NUMCUENTA = CU.NUMCUENTA " & _
                " INNER JOIN MONEDA M ON C.CODMONEDA = M.CODMONEDA " & _
                " INNER JOIN CREDITOSCHEQUE CRE ON C.CODCREDITO = CRE.CODCREDITO " & _
                " INNER JOIN CAJACHEQUESRECIBIDOS CHR ON CHR.NUMCHEQUE = CRE.NUMCHEQUE AND CHR.CODBANCO = CRE.CODBANCO " & _
                " INNER JOIN BANCO BB ON CHR.CODBANCO = BB.CODBANCO " & _
                " WHERE C.CODEMPRESA =  " & EmpCodigo & " " & condiciones & _
                "  ORDER BY ORDENFECHA, NUMCUENTA, DESTIPOCREDITO, NUMDEPOSITO "

        ' The error handling has the same structure as the first report: the outer block covers
        ' query execution, and the inner block covers reading and always closes the reader and
        ' connection.
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Dim cantReg As Long
                cantReg = 0
                ' Every union row, whether a deposit summary or a check line, becomes its own
                ' Detalle row and is counted in cantReg.
                Do While dar.Read
                    dr = ds.Tables("Detalle").NewRow
                    dr.Item("Campo1") = dar.Item("FECHA")
                    dr.Item("Campo2") = dar.Item("NUMDEPOSITO")
                    dr.Item("Numero2") = dar.Item("EFECTIVO")
                    dr.Item("Numero3") = dar.Item("IMPORTE")
                    ' Numero4 is cash plus other amount in the deposit's own currency, rounded
                    ' once: 50 + 120.456 at 2 decimals gives 170.46.
                    dr.Item("Numero4") = Math.Round(dar.Item("EFECTIVO") + dar.Item("IMPORTE"), candecimales)

                    ' CODMONEDA is a trimmed string here, so the comparison with the Long
                    ' codMoneda relies on run-time conversion. In the converted branch each part
                    ' is divided separately and the sum is rounded once: EFECTIVOINFORME 1000 and
                    ' IMPORTEINFORME 3000 with cotizacion "40" give 25 + 75 = 100.
                    If codMoneda = dar.Item("CODMONEDA") Then
                        dr.Item("Numero5") = Math.Round(dar.Item("EFECTIVO") + dar.Item("IMPORTE"), candecimales)

                    Else
                        dr.Item("Numero5") = Math.Round((dar.Item("EFECTIVOINFORME") / cotizacion) + (dar.Item("IMPORTEINFORME") / cotizacion), candecimales)
                    End If

                    ' Numero6 lets the report layout tell deposit rows (0) apart from check rows
                    ' (1).
                    dr.Item("Numero6") = CInt(dar.Item("ORDEN"))

                    dr.Item("Campo3") = dar.Item("CODTIPOCREDITO")
                    dr.Item("Campo4") = dar.Item("DESTIPOCREDITO")
                    dr.Item("Campo5") = dar.Item("NUMCUENTA")

                    dr.Item("Campo12") = dar.Item("DESCUENTA")

                    dr.Item("Campo6") = dar.Item("DESMONEDA")

                    ' For ORDEN 0 rows these fields receive the empty strings and the 0 produced
                    ' by the first SELECT.
                    dr.Item("Campo7") = dar.Item("NUMCHEQUE")
                    dr.Item("Campo8") = dar.Item("DESBANCOCHEQUE")
                    dr.Item("Campo9") = dar.Item("FECHAVCTO")
                    dr.Item("Campo10") = dar.Item("LIBRADOR")
                    dr.Item("Numero1") = dar.Item("IMPORTECHEQUE")
                    dr.Item("Campo11") = dar.Item("DET")
                    ds.Tables("Detalle").Rows.Add(dr)
                    cantReg = cantReg + 1
                Loop
                ' The header layout differs from the cancelled-debits report. Campo6 to Campo9
                ' hold the account bounds interleaved with their descriptions, Campo5 holds the
                ' currency description and Campo11 the currency number.
                dr = ds.Tables("Cabecera").NewRow
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = cantReg
                dr.Item("Campo14") = RangoFecha1
                dr.Item("Campo15") = RangoFecha2

                dr.Item("Campo6") = cuenta
                dr.Item("Campo7") = descuenta1
                dr.Item("Campo8") = cuenta1
                dr.Item("Campo9") = descuenta2

                dr.Item("Campo5") = desmoneda
                dr.Item("Campo11") = nummoneda
                dr.Item("Campo13") = Banco
                dr.Item("Campo3") = desdeTipoCredito
                dr.Item("Campo4") = hastaTipoCredito


                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                ' As in the first report, the rows added before the failure remain, and the
                ' Cabecera row may be missing.
                MsgBox(ex.ToString)
            Finally
                ' The reader is closed before the connection in both the success path and the
                ' error path.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            ' This runs only when creating or executing the command throws.
            MsgBox(ex.ToString)
            cnn.Close()
            ser.Cerrar(cnn)

        Finally

        End Try
        ' The possibly partial DataSet is returned even after an error message.
        Return ds
    End Function

End Class
