' Builds two bank-account reports: a movement listing with a running book balance, and a list of
' imported statement lines that were left unmatched. Each function first loads a DataSet layout.
' It then opens a connection through ser into the non-local cnn and runs one parameterized query
' through the non-local cmd and dar. Each reader row is copied into a new Detalle row, and one
' Cabecera row with the row count is added at the end. Both functions close the reader and pass
' the connection to ser.Cerrar before returning.
Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class Informes

    ''' <summary>
    ''' Fills Detalle and Cabecera in the DataSet whose layout comes from the XML file at Direccion.
    ''' Actual chooses the listing: 0 gives reconciled movements by reconciliation date, 1 gives
    ''' unreconciled ones by due date, and 2 gives every movement by due date. Banco, Cuenta and the
    ''' two range strings are passed as query parameters, and the range start is read as dd/mm/yyyy
    ''' (style 103) when the opening balance is computed.
    ''' </summary>
    Public Function InfConcBancaria(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
    ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal numBanco As String, ByVal desBanco As String, _
     ByVal Banco As String, ByVal Cuenta As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, _
     ByVal Actual As Integer, ByVal UsuarioDes As String) As DataSet

        Dim DS As New DataSet
        Dim dr As DataRow
        ' The layout must provide tables named Detalle and Cabecera with the Campo and Numero
        ' columns written below; a missing name throws inside the Try blocks and is shown in a
        ' message box.
        DS.ReadXml(Direccion)

        Dim sql2 As String = ""

        ' The connection stored in cnn is released through ser.Cerrar on every path below,
        ' including the branch that runs no query.
        cnn = ser.Abrir

        ' Resetting sql means a value of Actual above 2 reaches the command with empty text, not
        ' with an earlier query.
        sql = ""
        Dim Cont As Long
        ' Deb is a flag that stays 0 until the first row has seeded the balance.
        Dim Deb As Integer
        ' Debe holds the row's DEBCRE code (1, 2 or 3), not an amount.
        Dim Debe As Decimal
        Dim DebeAux As Decimal
        Dim HaberAux As Decimal
        Dim SaldoLibro As Decimal
        Dim Diferencia As Decimal

        ' Opening balance @A is all credits (IMPORTE plus EFECTIVO) minus all non-annulled debits
        ' whose reconciliation date precedes @Fecha1. A row with no reconciliation date drops out
        ' of both sums, because comparing NULL is never true. ISNULL turns an empty side into 0,
        ' so an account with no earlier movements starts at 0.
        If Actual = 0 Then
            ' Every branch repeats @A in column UIO so the loop can seed the balance. ORDEN 1 with
            ' DEBCRE 1 marks a debit and DEBCRE 2 a credit, and the two are sorted together by
            ' PEPINO1. ORDEN 3 marks annulled cheques: unreconciled, dated by D.FECHA, and listed
            ' after everything else. UNION ALL keeps rows that are identical in every column.
            sql = " DECLARE @A AS DECIMAL(25,5) " & _
             " SET @A = (SELECT ISNULL(SUM((C.IMPORTE) +(C.EFECTIVO)),0) AS CRED " & _
             " FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO AND C.CODBANCO = @Banco" & _
             " AND C.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,C.FECHACONCILIACION,103) < " & _
             " CONVERT(DATETIME,@Fecha1,103)) " & _
             " - (SELECT ISNULL(SUM(D.IMPORTE),0) AS DEBE " & _
             " FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO " & _
              " AND D.CODBANCO = @Banco" & _
              " AND D.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,D.FECHACONCILIACION,103) < " & _
              " CONVERT(DATETIME,@Fecha1,103)) " & _
               "   SELECT 1 AS ORDEN, 1 AS DEBCRE, @A AS UIO, CONVERT (DATETIME, D.FECHAVENCIMIENTO,112) AS PEPINO, D.FECHAVENCIMIENTO, " & _
               " CONVERT (DATETIME, D.FECHACONCILIACION,112) AS PEPINO1, D.FECHACONCILIACION, " & _
               " RTRIM  (D.NUMBOLETA) AS NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE, RTRIM (D.NUMCUENTA) AS NUMCUENTA, " & _
               " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, RTRIM(TD.DESTIPODEBITO) AS CONCEPTO, '  ' AS DETALLE " & _
               " FROM DEBITOS D, BANCO B, TIPODEBITO TD" & _
               " WHERE ISNULL(D.ANULADO,0) = 0 AND D.FECHACONCILIACION IS NOT NULL" & _
               " AND D.CODBANCO = B.CODBANCO AND D.CODTIPODEBITO=TD.CODTIPODEBITO AND D.CODBANCO = @Banco" & _
               "  AND D.NUMCUENTA = @Cuenta AND (D.FECHACONCILIACION BETWEEN @Fecha1 AND @Fecha2) " & _
               " UNION ALL SELECT 3 AS ORDEN, 3 AS DEBCRE, @A AS UIO, CONVERT (DATETIME, D.FECHAVENCIMIENTO,112) AS PEPINO, D.FECHAVENCIMIENTO, " & _
               " CONVERT (DATETIME, D.FECHACONCILIACION,112) AS PEPINO1, D.FECHACONCILIACION, " & _
               " RTRIM  (D.NUMBOLETA) AS NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE, RTRIM (D.NUMCUENTA) AS NUMCUENTA, " & _
               " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, RTRIM(TD.DESTIPODEBITO) AS CONCEPTO, 'CHEQUE ANULADO' AS DETALLE " & _
               " FROM DEBITOS D, BANCO B, TIPODEBITO TD" & _
               " WHERE ISNULL(D.ANULADO,0) = 1 AND D.FECHACONCILIACION IS NULL" & _
               " AND D.CODBANCO = B.CODBANCO AND D.CODTIPODEBITO=TD.CODTIPODEBITO AND D.CODBANCO = @Banco" & _
               "  AND D.NUMCUENTA = @Cuenta AND (D.FECHA BETWEEN @Fecha1 AND @Fecha2) " & _
   " UNION ALL SELECT 1 AS ORDEN, 2 AS DEBCRE,@A AS UIO, CONVERT (DATETIME, C.FECHA,112) AS PEPINO, C.FECHA , " & _
               " CONVERT (DATETIME, C.FECHACONCILIACION,112) AS PEPINO1, C.FECHACONCILIACION, " & _
               " RTRIM (C.NUMDEPOSITO) AS NUMBOLETA, '  ' AS BENEFICIARIO, (C.IMPORTE+C.EFECTIVO) AS IMPORTE , C.NUMCUENTA, C.CODBANCO, " & _
               " RTRIM(B.DESBANCO) AS DESCRIPCION, RTRIM(TC.DESTIPOCREDITO) AS CONCEPTO, RTRIM(DETALLE) AS DETALLE " & _
               " FROM CREDITOS C, BANCO B, TIPOCREDITO TC " & _
               " WHERE C.FECHACONCILIACION IS NOT NULL" & _
               " AND C.CODBANCO = B.CODBANCO AND C.CODTIPOCREDITO=TC.CODTIPOCREDITO AND C.CODBANCO = @Banco" & _
               "  AND C.NUMCUENTA = @Cuenta AND (C.FECHACONCILIACION BETWEEN @Fecha1 AND @Fecha2) " & _
               " ORDER BY  ORDEN, PEPINO1 "
        End If

        ' Unreconciled listing: @A uses the credit date and the debit due date instead of the
        ' reconciliation date, and each branch keeps only rows without a reconciliation date.
        ' UNION drops rows equal in every column. Column names come from the first SELECT, so the
        ' credit date arrives under FECHAVENCIMIENTO. Sorting uses PEPINO, the datetime, so the
        ' order is chronological rather than by the dd/mm/yyyy text.
        If Actual = 1 Then

            sql = " declare @a as decimal(25,5) " & _
              " SET @A = (SELECT ISNULL(SUM((C.IMPORTE) +(C.EFECTIVO)),0) AS CRED " & _
             " FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO AND C.CODBANCO = @Banco" & _
             " AND C.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,C.FECHA,103) < " & _
             " CONVERT(DATETIME,@Fecha1,103)) " & _
             " - (SELECT ISNULL(SUM(D.IMPORTE),0) AS DEBE " & _
             " FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO " & _
              " AND D.CODBANCO = @Banco" & _
              " AND D.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,D.FECHAVENCIMIENTO,103) < " & _
              " CONVERT(DATETIME,@Fecha1,103)) " & _
              "   SELECT 1 AS ORDEN, 1 AS DEBCRE, @A AS UIO, CONVERT (DATETIME, D.FECHAVENCIMIENTO,112) AS PEPINO, CONVERT (VARCHAR(10),D.FECHAVENCIMIENTO,103)AS FECHAVENCIMIENTO," & _
              "RTRIM  (D.NUMBOLETA) AS NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE, RTRIM (D.NUMCUENTA) AS NUMCUENTA, " & _
              " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, RTRIM(TD.DESTIPODEBITO) AS CONCEPTO, '  ' AS DETALLE " & _
              " FROM DEBITOS D, BANCO B, TIPODEBITO TD" & _
              " WHERE ISNULL(D.ANULADO,0) = 0 AND D.FECHACONCILIACION IS NULL" & _
              " AND D.CODBANCO = B.CODBANCO AND D.CODTIPODEBITO=TD.CODTIPODEBITO AND D.CODBANCO = @Banco" & _
               "  AND D.NUMCUENTA = @Cuenta AND (D.FECHAVENCIMIENTO BETWEEN @Fecha1 AND @Fecha2) " & _
               " UNION " & _
               " SELECT 3 AS ORDEN, 3 AS DEBCRE, @A AS UIO, CONVERT (DATETIME, D.FECHAVENCIMIENTO,112) AS PEPINO, CONVERT (VARCHAR(10),D.FECHAVENCIMIENTO,103)AS FECHAVENCIMIENTO," & _
               "RTRIM  (D.NUMBOLETA) AS NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE, RTRIM (D.NUMCUENTA) AS NUMCUENTA, " & _
               " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, RTRIM(TD.DESTIPODEBITO) AS CONCEPTO, 'CHEQUE ANULADO' AS DETALLE " & _
               " FROM DEBITOS D, BANCO B, TIPODEBITO TD" & _
               " WHERE ISNULL(D.ANULADO,0) = 1 AND D.FECHACONCILIACION IS NULL" & _
               " AND D.CODBANCO = B.CODBANCO AND D.CODTIPODEBITO=TD.CODTIPODEBITO AND D.CODBANCO = @Banco" & _
               "  AND D.NUMCUENTA = @Cuenta AND (D.FECHAVENCIMIENTO BETWEEN @Fecha1 AND @Fecha2) " & _
               " UNION " & _
               " SELECT 1 AS ORDEN, 2 AS DEBCRE,@A AS UIO, CONVERT (DATETIME, C.FECHA,112) AS PEPINO, CONVERT (VARCHAR(10),C.FECHA,103) AS FECHA , " & _
                "RTRIM (C.NUMDEPOSITO) AS NUMBOLETA, '  ' AS BENEFICIARIO, (C.IMPORTE+C.EFECTIVO) AS IMPORTE , RTRIM (C.NUMCUENTA) AS NUMCUENTA, C.CODBANCO, " & _
                " RTRIM(B.DESBANCO) AS DESCRIPCION, RTRIM(TC.DESTIPOCREDITO) AS CONCEPTO, RTRIM(DETALLE) AS DETALLE " & _
                " FROM CREDITOS C, BANCO B, TIPOCREDITO TC " & _
                " WHERE C.FECHACONCILIACION IS NULL" & _
                " AND C.CODBANCO = B.CODBANCO AND C.CODTIPOCREDITO=TC.CODTIPOCREDITO AND C.CODBANCO = @Banco" & _
                "  AND C.NUMCUENTA = @Cuenta AND (C.FECHA BETWEEN @Fecha1 AND @Fecha2) " & _
                " ORDER BY ORDEN,PEPINO "
        End If

        ' Listing of all movements: the opening balance and dates are the same as for value 1, but
        ' there is no reconciliation-date filter, so reconciled and unreconciled rows appear
        ' together and annulled cheques still come last.
        If Actual = 2 Then

            sql = " DECLARE @A AS DECIMAL(25,5) " & _
                    " SET @A = (SELECT ISNULL(SUM((C.IMPORTE) +(C.EFECTIVO)),0) AS CRED " & _
                    " FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO AND C.CODBANCO = @Banco" & _
                    " AND C.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,C.FECHA,103) < " & _
                    " CONVERT(DATETIME,@Fecha1,103)) " & _
                    " - (SELECT ISNULL(SUM(D.IMPORTE),0) AS DEBE " & _
                    " FROM DEBITOS D, BANCO B WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODBANCO = B.CODBANCO " & _
                     " AND D.CODBANCO = @Banco" & _
                     " AND D.NUMCUENTA = @Cuenta AND CONVERT(DATETIME,D.FECHAVENCIMIENTO,103) < " & _
                     " CONVERT(DATETIME,@Fecha1,103)) " & _
                     "   SELECT 1 AS ORDEN, 1 AS DEBCRE, @A AS UIO, CONVERT (DATETIME, D.FECHAVENCIMIENTO,112) AS PEPINO, CONVERT (VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, RTRIM (D.NUMBOLETA) AS NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE, RTRIM (D.NUMCUENTA) AS NUMCUENTA, " & _
                      " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, RTRIM(TD.DESTIPODEBITO) AS CONCEPTO, '  ' AS DETALLE " & _
                      " FROM DEBITOS D, BANCO B, TIPODEBITO TD" & _
                      " WHERE ISNULL(D.ANULADO,0) = 0" & _
                      " AND D.CODBANCO = B.CODBANCO AND D.CODTIPODEBITO=TD.CODTIPODEBITO AND D.CODBANCO = @Banco" & _
                      "  AND D.NUMCUENTA = @Cuenta AND (D.FECHAVENCIMIENTO BETWEEN @Fecha1 AND @Fecha2) " & _
                      " UNION " & _
                      " SELECT 3 AS ORDEN, 3 AS DEBCRE, @A AS UIO, CONVERT (DATETIME, D.FECHAVENCIMIENTO,112) AS PEPINO, CONVERT (VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, RTRIM (D.NUMBOLETA) AS NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE, RTRIM (D.NUMCUENTA) AS NUMCUENTA, " & _
                      " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, RTRIM(TD.DESTIPODEBITO) AS CONCEPTO, 'CHEQUE ANULADO' AS DETALLE " & _
                      " FROM DEBITOS D, BANCO B, TIPODEBITO TD" & _
                      " WHERE ISNULL(D.ANULADO,0) = 1" & _
                      " AND D.CODBANCO = B.CODBANCO AND D.CODTIPODEBITO=TD.CODTIPODEBITO AND D.CODBANCO = @Banco" & _
                      "  AND D.NUMCUENTA = @Cuenta AND (D.FECHAVENCIMIENTO BETWEEN @Fecha1 AND @Fecha2) " & _
                      " UNION " & _
                      " SELECT 1 AS ORDEN, 2 AS DEBCRE,@A AS UIO, CONVERT (DATETIME, C.FECHA,112) AS PEPINO, CONVERT (VARCHAR(10),C.FECHA,103)AS FECHA , RTRIM (C.NUMDEPOSITO) AS NUMBOLETA, '  ' AS BENEFICIARIO, (C.IMPORTE+C.EFECTIVO) AS IMPORTE , RTRIM (C.NUMCUENTA) AS NUMCUENTA, C.CODBANCO, " & _
                       " RTRIM(B.DESBANCO) AS DESCRIPCION, RTRIM(TC.DESTIPOCREDITO) AS CONCEPTO, RTRIM(DETALLE) AS DETALLE " & _
                       " FROM CREDITOS C, BANCO B, TIPOCREDITO TC " & _
                       " WHERE" & _
                       " C.CODBANCO = B.CODBANCO AND C.CODTIPOCREDITO=TC.CODTIPOCREDITO AND C.CODBANCO = @Banco" & _
                       "  AND C.NUMCUENTA = @Cuenta AND (C.FECHA BETWEEN @Fecha1 AND @Fecha2) " & _
                       " ORDER BY  ORDEN, PEPINO "
        End If

        ' A negative Actual skips the query and only releases the connection, so the DataSet holds
        ' just what ReadXml loaded.
        If Actual >= 0 Then

            If Not sql2.Trim.Length = 0 Then
                sql += sql2
            End If

            Try

                cmd = New SqlCommand(sql, cnn)
                ' If() swaps a Nothing argument for an empty string, so every parameter is given a
                ' string value.
                cmd.Parameters.AddWithValue("@Banco", If(Banco, ""))
                cmd.Parameters.AddWithValue("@Cuenta", If(Cuenta, ""))
                cmd.Parameters.AddWithValue("@Fecha1", If(RangoFecha1, ""))
                cmd.Parameters.AddWithValue("@Fecha2", If(RangoFecha2, ""))
                dar = cmd.ExecuteReader
                ' Errors while reading or filling rows are shown in a message box, and Finally
                ' closes the reader and the connection either way. The DataSet is still returned
                ' with whatever rows were already added.
                Try
                    Cont = 0
                    Debe = 0
                    SaldoLibro = 0
                    DebeAux = 0
                    HaberAux = 0
                    Diferencia = 0
                    Deb = 0
                    While dar.Read
                        dr = DS.Tables("Detalle").NewRow
                        dr("Campo5") = dar("DEBCRE")
                        ' The DEBCRE code selects one of the three branches below; Option Strict
                        ' Off lets the Object from the reader convert implicitly.
                        Debe = dar("DEBCRE")
                        DebeAux = 0
                        HaberAux = 0

                        ' Numero4 carries the opening balance on every detail row.
                        dr("Numero4") = dar("uio")
                        If Actual = 0 Then
                            dr("Campo11") = "Conciliado"
                        End If

                        If Actual = 1 Then
                            dr("Campo11") = "NO Conciliado"
                        End If
                        If Actual = 2 Then
                            dr("Campo11") = "Todos"
                        End If

                        ' Seeds the balance once, from the first row's UIO; every row carries the
                        ' same @A. With no rows the balance stays 0 and no Detalle row is written.
                        If Deb = 0 Then
                            Deb = 1
                            SaldoLibro = dr("Numero4")
                        End If

                        ' A debit lowers the balance, puts its amount in Numero10 and writes the
                        ' new balance to both Numero2 and Numero9.
                        If Debe = 1 Then
                            If Actual = 0 Then
                                ' Listing 0 shows PEPINO1, the reconciliation date as datetime;
                                ' the others show the dd/mm/yyyy text, which for credits is the
                                ' credit date.
                                dr("Campo1") = dar("PEPINO1")
                            Else : dr("Campo1") = dar("FECHAVENCIMIENTO")
                            End If

                            dr("Campo2") = dar("CONCEPTO")
                            dr("Campo3") = dar("DETALLE")
                            dr("Campo4") = dar("BENEFICIARIO")
                            dr("Numero10") = dar("IMPORTE")

                            DebeAux = dar("IMPORTE")
                            SaldoLibro = SaldoLibro - DebeAux
                            dr("Numero2") = SaldoLibro
                            dr("Numero9") = SaldoLibro

                        End If
                        ' A credit raises the balance, and its amount goes to Numero3 instead of
                        ' Numero10.
                        If Debe = 2 Then
                            If Actual = 0 Then
                                dr("Campo1") = dar("PEPINO1")
                            Else : dr("Campo1") = dar("FECHAVENCIMIENTO")
                            End If

                            dr("Campo2") = dar("CONCEPTO")
                            dr("Campo3") = dar("DETALLE")
                            dr("Campo4") = dar("BENEFICIARIO")
                            dr("Numero3") = dar("IMPORTE")
                            HaberAux = dar("IMPORTE")
                            SaldoLibro = SaldoLibro + HaberAux
                            dr("Numero2") = SaldoLibro
                            dr("Numero9") = SaldoLibro
                        End If

                        ' An annulled cheque shows its amount in Numero10 like a debit but leaves
                        ' the balance unchanged and writes no balance on its row. For example,
                        ' with @A 1000, a debit of 200 gives 800, a following credit of 50 gives
                        ' 850, and then an annulled cheque of 30 shows 30 while the balance stays
                        ' 850.
                        If Debe = 3 Then
                            If Actual = 0 Then
                                dr("Campo1") = dar("PEPINO1")
                            Else : dr("Campo1") = dar("FECHAVENCIMIENTO")
                            End If
                            dr("Campo2") = dar("CONCEPTO")
                            dr("Campo3") = dar("DETALLE")
                            dr("Campo4") = dar("BENEFICIARIO")
                            dr("Numero10") = dar("IMPORTE")
                            HaberAux = dar("IMPORTE")
                        End If

                        ' Campo9 names which date Campo1 holds, matching the choice made above.
                        If Actual = 0 Then
                            dr("Campo9") = "Conciliación"
                        Else : dr("Campo9") = "Vencimiento"
                        End If
                        dr("Campo7") = dar("NUMCUENTA")
                        dr("Campo8") = dar("CODBANCO")
                        dr("Campo10") = dar("DESCRIPCION")
                        dr("Campo12") = dar("NUMBOLETA")
                        ' Every detail row repeats the range start.
                        dr("Campo13") = RangoFecha1
                        DS.Tables("Detalle").Rows.Add(dr)

                        Cont = Cont + 1
                    End While
                    ' A single summary row; Numero1 is the number of detail rows added in the
                    ' loop.
                    dr = DS.Tables("Cabecera").NewRow
                    dr("Campo1") = EmpDescripcion
                    dr("Campo2") = numBanco
                    dr("Campo3") = desBanco
                    dr("Campo4") = UsuarioDes
                    dr("Numero1") = Cont
                    dr("Campo14") = RangoFecha1
                    dr("Campo15") = RangoFecha2
                    DS.Tables("Cabecera").Rows.Add(dr)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                Finally
                    dar.Close()
                    cnn.Close()
                    ser.Cerrar(cnn)
                End Try
            Catch ex As Exception
                ' Reached when the command cannot be built or ExecuteReader fails; the reader is
                ' not closed here because it may never have been opened.
                MsgBox(ex.ToString)
                cnn.Close()
                ser.Cerrar(cnn)
            Finally
            End Try

        Else
            cnn.Close()
            ser.Cerrar(cnn)
        End If

        Return DS
    End Function


    ''' <summary>
    ''' The lines of the imported bank statements that the automatic reconciliation left unmatched
    ''' (IMPORTARDATOSDETALLE.REALIZADO null), moved up to FechaHasta (dd/mm/yyyy), for
    ''' ExportarDatosPlanilla's sheet. condicion is the form's filter on the statement (alias I).
    ''' Detalle: Campo1 voucher number, Campo2 bank and account, Campo3 the sort key (date and
    ''' line), Campo5 movement type, Campo6 why it is unmatched, Campo7 date, Numero1 credit, Numero2
    ''' debit. The schema is the program's DsBalance.xsd, as no path is given.
    ''' </summary>
    Public Function infRangoNOCONCILIADOSEXPORTAR(ByVal condicion As String, ByVal FechaHasta As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(New Funcion.Sistema().AppPath() & "\DsBalance.xsd")
        ' A line with a debit is matched by a cheque with its number, one with a credit by a
        ' deposit: when such a movement exists, the amounts or its state differ.
        sql = " SELECT RTRIM(ID.COMPROBANTENRO) AS COMPROBANTENRO, ID.FECHA_MOV, ID.LINEANUMERO, " & _
              " RTRIM(B.DESBANCO) + ' - ' + RTRIM(I.NUMCUENTA) AS CUENTA, RTRIM(ID.TIPO_MOV) AS TIPO_MOV, " & _
              " ISNULL(ID.IMPORTEC, 0) AS IMPORTEC, ISNULL(ID.IMPORTED, 0) AS IMPORTED, " & _
              " CASE WHEN EXISTS (SELECT D.CODDEBITO FROM DEBITOS D WHERE ISNULL(ID.IMPORTED, 0) > 0 AND D.CODBANCO = I.CODBANCO " & _
              "                   AND D.NUMCUENTA = I.NUMCUENTA AND CAST(D.NUMBOLETA AS VARCHAR(18)) = RTRIM(ID.COMPROBANTENRO)) " & _
              "        OR EXISTS (SELECT C.CODCREDITO FROM CREDITOS C WHERE ISNULL(ID.IMPORTEC, 0) > 0 AND C.CODBANCO = I.CODBANCO " & _
              "                   AND C.NUMCUENTA = I.NUMCUENTA AND CAST(C.NUMDEPOSITO AS VARCHAR(18)) = RTRIM(ID.COMPROBANTENRO)) " & _
              "      THEN 'NO COINCIDE CON EL MOVIMIENTO REGISTRADO' ELSE 'SIN MOVIMIENTO REGISTRADO' END AS MOTIVO " & _
              " FROM IMPORTARDATOS I, IMPORTARDATOSDETALLE ID, BANCO B " & _
              " WHERE ID.CODOPERACION = I.CODOPERACION AND B.CODBANCO = I.CODBANCO AND ID.REALIZADO IS NULL " & _
              " AND ID.FECHA_MOV < DATEADD(DAY, 1, CONVERT(DATETIME, @FechaHasta, 103)) " & condicion & _
              " ORDER BY ID.FECHA_MOV, ID.LINEANUMERO "
        ' condicion is pasted after the date test and before ORDER BY, so it must be empty or
        ' start with AND, and it may use aliases I, ID and B. The date test adds one day to
        ' FechaHasta and keeps lines strictly before that midnight, so a line at 18:00 on the
        ' FechaHasta day is included.
        cnn = ser.Abrir()
        ' There is no Catch: errors reach the caller after Finally has closed the reader and
        ' released the connection.
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@FechaHasta", If(FechaHasta, ""))
            dar = cmd.ExecuteReader
            Dim dr As DataRow
            While dar.Read
                dr = ds.Tables("Detalle").NewRow
                dr("Campo1") = dar("COMPROBANTENRO")
                dr("Campo2") = dar("CUENTA")
                dr("Campo3") = CDate(dar("FECHA_MOV")).ToString("yyyyMMdd") & CLng(dar("LINEANUMERO")).ToString("00000")
                dr("Campo5") = dar("TIPO_MOV")
                dr("Campo6") = dar("MOTIVO")
                ' The displayed date drops the time part, so all lines of one day show the same
                ' text.
                dr("Campo7") = CDate(dar("FECHA_MOV")).ToString("dd/MM/yyyy")
                ' The query's ISNULL makes a missing amount 0, so each line has a number on both
                ' sides and usually only one is nonzero.
                dr("Numero1") = dar("IMPORTEC")
                dr("Numero2") = dar("IMPORTED")
                ds.Tables("Detalle").Rows.Add(dr)
            End While
            dr = ds.Tables("Cabecera").NewRow
            ' The count is taken from Detalle after the loop.
            dr("Numero1") = ds.Tables("Detalle").Rows.Count
            dr("Campo15") = FechaHasta
            ds.Tables("Cabecera").Rows.Add(dr)
        Finally
            ' dar may be Nothing when no reader was ever assigned to it.
            If dar IsNot Nothing Then dar.Close()
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
End Class
