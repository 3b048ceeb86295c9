Imports System.Data
Imports System.Data.SqlClient
Partial Public Class Informes

#Region "Tesoreria - Debitos"

    ''' <summary>
    ''' Builds the deposit summary as a DataSet whose layout comes from the XML file at Direccion.
    ''' It fills one Detalle row per bank, currency, account, day and credit type, and adds one
    ''' Cabecera row that echoes the filters for the report header. Only EmpCodigo, condiciones and
    ''' the currency arguments shape the data; the range and description arguments are only copied
    ''' to the header.
    ''' </summary>
    Public Function InfResumenDepositosRealizados(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
                                                  ByVal DesdeTipo As String, ByVal HastaTipo As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal cotizacion As String, ByVal codMoneda As Long, ByVal nummoneda As String, ByVal desmoneda As String, ByVal candecimales As Integer, ByVal condiciones As String, ByVal descuenta1 As String, ByVal descuenta2 As String) As DataSet

        Dim ds As New DataSet
        Dim row As DataRow

        ' ReadXml supplies the Detalle and Cabecera tables and their Campo and Numero columns. If
        ' the file lacks either table, ds.Tables(...) gives Nothing and the first NewRow fails.
        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""
        ' The query groups by bank, currency, account, stored date and credit type, so every other
        ' column is wrapped in MAX (one value within the group) or SUM. ISNULL inside SUM turns a
        ' missing amount, or a missing COTIZACION1 product, into 0. EmpCodigo is a Long, so only
        ' digits enter the text. condiciones follows an AND-joined test, so it must be empty or
        ' begin with AND. Sorting casts CR.FECHA to DATETIME so days order by date, not by the
        ' dd/mm/yyyy text of style 103.
        sql = " SELECT MAX(RTRIM (B.NUMBANCO)) AS NUMBANCO, MAX(C.CODBANCO) AS CODBANCO, " & _
              " MAX(RTRIM (B.DESBANCO)) AS DESBANCO, " & _
              " MAX(RTRIM (M.DESMONEDA)) AS DESMONEDA, MAX(RTRIM (M.NUMMONEDA)) AS NUMMONEDA, " & _
              " MAX(RTRIM(C.CODMONEDA)) AS CODMONEDA, " & _
              " MAX(RTRIM (C.NUMCUENTA)) AS NUMCUENTA, MAX(RTRIM (C.DESCRIPCION)) AS DESCRIPCION, " & _
              " MAX(CONVERT(VARCHAR(10),CR.FECHA,103)) AS FECHA, " & _
              " RTRIM(TC.NUMTIPOCREDITO) AS NUMTIPOCREDITO, RTRIM(MAX(TC.DESTIPOCREDITO)) AS DESTIPOCREDITO, " & _
              " SUM(ISNULL(CR.IMPORTE,0)) AS IMPORTE, " & _
              " SUM(ISNULL(CR.EFECTIVO,0))  AS EFECTIVO, " & _
              " SUM(ISNULL(CR.IMPORTE*CR.COTIZACION1,0)) AS IMPORTEINFORME, " & _
              " SUM(ISNULL(CR.EFECTIVO * CR.COTIZACION1,0))  AS EFECTIVOINFORME " & _
              " FROM CUENTABANCARIA C, BANCO B, CREDITOS CR, MONEDA M, TIPOCREDITO TC " & _
              " WHERE C.CODMONEDA=M.CODMONEDA AND C.CODBANCO=B.CODBANCO AND CR.NUMCUENTA=C.NUMCUENTA " & _
              " AND TC.CODTIPOCREDITO = CR.CODTIPOCREDITO AND " & _
              " C.CODEMPRESA = " & EmpCodigo & " " & _
              " " & condiciones & " " & _
              " GROUP BY C.CODBANCO, M.CODMONEDA, C.NUMCUENTA, CR.FECHA, TC.NUMTIPOCREDITO " & _
              " ORDER BY C.CODBANCO, M.CODMONEDA, C.NUMCUENTA, " & _
              " CAST(CR.FECHA AS DATETIME), TC.NUMTIPOCREDITO "


        Dim i As Long

        ' sql, cnn, cmd and dar are not locals of this method, and every report here reuses them,
        ' so one report's reader and connection are overwritten if another starts before it ends.
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                i = 0
                While dar.Read
                    row = ds.Tables("Detalle").NewRow

                    row.Item("Campo4") = dar.Item("FECHA")
                    row.Item("Campo5") = dar.Item("NUMTIPOCREDITO")
                    row.Item("Campo6") = dar.Item("DESTIPOCREDITO")

                    row.Item("Numero1") = dar.Item("IMPORTE")
                    row.Item("Numero2") = dar.Item("EFECTIVO")

                    ' Numero4 adds cash and cheques in the account's own currency, unrounded;
                    ' Numero3 below is the same total in the report currency.
                    row.Item("Numero4") = dar.Item("EFECTIVO") + dar.Item("IMPORTE")
                    ' CODMONEDA is the account's currency. A match keeps the native sum, rounded
                    ' to candecimales. Otherwise each amount was already multiplied by its
                    ' deposit's COTIZACION1 in SQL and is divided here by cotizacion, a String
                    ' converted to a number at run time. Example: cash 100 and cheques 50 at
                    ' COTIZACION1 4 give 400 and 200; with cotizacion "8", 50 + 25 gives Numero3
                    ' 75.
                    If codMoneda = dar.Item("CODMONEDA") Then
                        row.Item("Numero3") = Math.Round(dar.Item("EFECTIVO") + dar.Item("IMPORTE"), candecimales)
                    Else
                        row.Item("Numero3") = Math.Round((dar.Item("EFECTIVOINFORME") / cotizacion) + (dar.Item("IMPORTEINFORME") / cotizacion), candecimales)
                    End If

                    row.Item("Campo1") = dar.Item("DESBANCO")
                    row.Item("Campo2") = dar.Item("NUMCUENTA")
                    row.Item("Campo3") = dar.Item("NUMMONEDA")
                    ds.Tables("Detalle").Rows.Add(row)
                    ' i counts only the Detalle rows added by this call, for the header's Numero1.
                    i = i + 1
                End While

                ' The header row is added even when the query returned nothing, and then carries
                ' Numero1 = 0.
                row = ds.Tables("Cabecera").NewRow

                row.Item("Campo1") = EmpDescripcion
                row.Item("Numero1") = i
                row.Item("Campo14") = RangoFecha1
                row.Item("Campo15") = RangoFecha2

                ' The ends of the credit-type filter and their descriptions go to Campo6 through
                ' Campo9 as text only; the query itself filters through condiciones alone.
                row.Item("Campo6") = DesdeTipo
                row.Item("Campo7") = descuenta1
                row.Item("Campo8") = HastaTipo
                row.Item("Campo9") = descuenta2

                row.Item("Campo5") = desmoneda
                row.Item("Campo11") = nummoneda

                ds.Tables("Cabecera").Rows.Add(row)

            Catch ex As Exception
                ' Rethrowing lets the Finally below close reader and connection before the outer
                ' Catch handles the error.
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            ' The failure is shown in a message box and swallowed. The method still returns ds,
            ' holding whatever Detalle rows were added before the failure and possibly no Cabecera
            ' row.
            MsgBox(ex.ToString)
        Finally

        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Deposits by collector (ResumenDepositosRealizadosRecaudador): like
    ''' InfResumenDepositosRealizados, one row per bank, currency, account, date and collector, where
    ''' the collector (TC, USUARIOCAUDALES) is the user who recorded the deposit and CC is the cash
    ''' closing that user made on the deposit's day, if any. condiciones is the form's filter on
    ''' these aliases (C.CODBANCO, C.NUMCUENTA, TC.NUMUSUARIOCAUDALES, CR.FECHA, CC.NUMCIERRE).
    ''' Detalle: Campo1 bank, Campo2 account, Campo3 currency, Campo4 date, Campo5 and Campo6 the
    ''' collector, Numero1 cheques, Numero2 cash, Numero3 their sum in the report's currency (codMoneda;
    ''' another currency is divided by cotizacion), Numero4 their sum, Numero5 the closing number.
    ''' </summary>
    Public Function InfResumenDepositosRealizadosRecaudador(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal UsuCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
                                                            ByVal Banco As String, ByVal DesdeRecaudador As String, ByVal HastaRecaudador As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal cotizacion As String, ByVal codMoneda As Long, ByVal nummoneda As String, ByVal desmoneda As String, ByVal candecimales As Integer, ByVal condiciones As String, ByVal desRecaudador1 As String, ByVal desRecaudador2 As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(Direccion)
        ' Uses the same grouping as the type summary, but by collector (TC.NUMUSUARIOCAUDALES)
        ' instead of credit type. NUMCUENTA and FECHA need no MAX because they are group keys.
        ' MAX(CC.NUMCIERRE) yields NULL when no closing joined. Sorting by CR.FECHA uses the
        ' stored date, not the formatted text.
        sql = " SELECT MAX(RTRIM(B.DESBANCO)) AS DESBANCO, MAX(C.CODMONEDA) AS CODMONEDA, MAX(RTRIM(M.NUMMONEDA)) AS NUMMONEDA, " & _
              " RTRIM(C.NUMCUENTA) AS NUMCUENTA, CONVERT(VARCHAR(10), CR.FECHA, 103) AS FECHA, " & _
              " RTRIM(TC.NUMUSUARIOCAUDALES) AS NUMUSUARIOCAUDALES, MAX(RTRIM(TC.DESUSUARIOCAUDALES)) AS DESUSUARIOCAUDALES, " & _
              " SUM(ISNULL(CR.IMPORTE, 0)) AS IMPORTE, SUM(ISNULL(CR.EFECTIVO, 0)) AS EFECTIVO, " & _
              " SUM(ISNULL(CR.IMPORTE * CR.COTIZACION1, 0)) AS IMPORTEINFORME, SUM(ISNULL(CR.EFECTIVO * CR.COTIZACION1, 0)) AS EFECTIVOINFORME, " & _
              " MAX(CC.NUMCIERRE) AS NUMCIERRE " & _
              DepositosPorRecaudador(condiciones) & _
              " GROUP BY C.CODBANCO, C.CODMONEDA, C.NUMCUENTA, CR.FECHA, TC.NUMUSUARIOCAUDALES " & _
              " ORDER BY C.CODBANCO, C.CODMONEDA, C.NUMCUENTA, CR.FECHA, TC.NUMUSUARIOCAUDALES "
        ' The connection opens only after the SQL text is built, and the Try starts right after,
        ' so the Finally below runs for any failure once it is open.
        cnn = ser.Abrir()
        Try
            cmd = New SqlCommand(sql, cnn)
            ' The FROM fragment from DepositosPorRecaudador refers to @EmpCodigo, so every command
            ' built on it must add this parameter before executing.
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            dar = cmd.ExecuteReader
            Dim row As DataRow
            While dar.Read
                row = ds.Tables("Detalle").NewRow
                row.Item("Campo1") = dar.Item("DESBANCO")
                row.Item("Campo2") = dar.Item("NUMCUENTA")
                row.Item("Campo3") = dar.Item("NUMMONEDA")
                row.Item("Campo4") = dar.Item("FECHA")
                row.Item("Campo5") = dar.Item("NUMUSUARIOCAUDALES")
                row.Item("Campo6") = dar.Item("DESUSUARIOCAUDALES")
                ' Called while dar is positioned on the current record; the helper reads that
                ' record's amounts and closing.
                LlenarImportesDeposito(row, codMoneda, cotizacion, candecimales)
                ds.Tables("Detalle").Rows.Add(row)
            End While
            row = ds.Tables("Cabecera").NewRow
            ' Rows.Count counts every Detalle row, including any the file at Direccion already
            ' held, whereas the type summary counts only the rows it added.
            CabeceraDepositosRecaudador(row, EmpDescripcion, ds.Tables("Detalle").Rows.Count, Banco, DesdeRecaudador, HastaRecaudador, RangoFecha1, RangoFecha2, nummoneda, desmoneda, desRecaudador1, desRecaudador2)
            ds.Tables("Cabecera").Rows.Add(row)
        Finally
            ' There is no Catch here: errors reach the caller after the reader is closed and the
            ' connection released. The Nothing check avoids a second error when dar was never set.
            If dar IsNot Nothing Then dar.Close()
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' The sheet of the same deposits ("Mostrar Planilla"): one row per deposit, by collector, bank,
    ''' account, date and number. Detalle: Campo1 and Campo2 the collector, Campo3 bank, Campo4
    ''' account, Campo5 date, Campo6 deposit number, Campo7 its detail, Campo8 currency, and the
    ''' amounts as in InfResumenDepositosRealizadosRecaudador.
    ''' </summary>
    Public Function InfResumenDepositosRealizadosRecaudadorPlanilla(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal UsuCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
                                                                    ByVal Banco As String, ByVal DesdeRecaudador As String, ByVal HastaRecaudador As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal cotizacion As String, ByVal codMoneda As Long, ByVal nummoneda As String, ByVal desmoneda As String, ByVal candecimales As Integer, ByVal condiciones As String, ByVal desRecaudador1 As String, ByVal desRecaudador2 As String) As DataSet
        Dim ds As New DataSet
        ds.ReadXml(Direccion)
        ' There is no GROUP BY, so each CREDITOS record gives one row. The CC subquery keeps one
        ' row per company, user and day, so the LEFT JOIN adds at most one closing per deposit and
        ' never repeats a deposit. Rows sort by collector first, so each collector's deposits stay
        ' together, then by bank, account, stored date and deposit number.
        sql = " SELECT RTRIM(TC.NUMUSUARIOCAUDALES) AS NUMUSUARIOCAUDALES, RTRIM(TC.DESUSUARIOCAUDALES) AS DESUSUARIOCAUDALES, " & _
              " RTRIM(B.DESBANCO) AS DESBANCO, RTRIM(C.NUMCUENTA) AS NUMCUENTA, CONVERT(VARCHAR(10), CR.FECHA, 103) AS FECHA, " & _
              " CR.NUMDEPOSITO, RTRIM(CR.DETALLE) AS DETALLE, C.CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, " & _
              " ISNULL(CR.IMPORTE, 0) AS IMPORTE, ISNULL(CR.EFECTIVO, 0) AS EFECTIVO, " & _
              " ISNULL(CR.IMPORTE * CR.COTIZACION1, 0) AS IMPORTEINFORME, ISNULL(CR.EFECTIVO * CR.COTIZACION1, 0) AS EFECTIVOINFORME, " & _
              " CC.NUMCIERRE " & _
              DepositosPorRecaudador(condiciones) & _
              " ORDER BY TC.NUMUSUARIOCAUDALES, C.CODBANCO, C.NUMCUENTA, CR.FECHA, CR.NUMDEPOSITO "
        cnn = ser.Abrir()
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            dar = cmd.ExecuteReader
            Dim row As DataRow
            While dar.Read
                row = ds.Tables("Detalle").NewRow
                row.Item("Campo1") = dar.Item("NUMUSUARIOCAUDALES")
                row.Item("Campo2") = dar.Item("DESUSUARIOCAUDALES")
                row.Item("Campo3") = dar.Item("DESBANCO")
                row.Item("Campo4") = dar.Item("NUMCUENTA")
                row.Item("Campo5") = dar.Item("FECHA")
                row.Item("Campo6") = dar.Item("NUMDEPOSITO")
                row.Item("Campo7") = dar.Item("DETALLE")
                row.Item("Campo8") = dar.Item("NUMMONEDA")
                ' CODMONEDA, NUMCIERRE and the four amount columns are selected so the helper
                ' finds them. Here Numero1 to Numero4 hold one deposit's amounts rather than sums.
                LlenarImportesDeposito(row, codMoneda, cotizacion, candecimales)
                ds.Tables("Detalle").Rows.Add(row)
            End While
            row = ds.Tables("Cabecera").NewRow
            CabeceraDepositosRecaudador(row, EmpDescripcion, ds.Tables("Detalle").Rows.Count, Banco, DesdeRecaudador, HastaRecaudador, RangoFecha1, RangoFecha2, nummoneda, desmoneda, desRecaudador1, desRecaudador2)
            ds.Tables("Cabecera").Rows.Add(row)
        Finally
            If dar IsNot Nothing Then dar.Close()
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function

    ' The deposits of the company (@EmpCodigo) into its accounts, with their collector and the
    ' collector's closing of that day (one per user and day, the last), filtered by condiciones.
    Private Function DepositosPorRecaudador(ByVal condiciones As String) As String
        ' CREDITOS CR must stay last in the comma list. The LEFT JOIN binds only to the table just
        ' before it, so its ON clause can name CR but not C, B, M or TC. FECCIERRE is matched to
        ' CR.FECHA by equality, so a closing joins only when both store the same value.
        ' condiciones follows the last AND-joined test, so it must be empty or start with AND; it
        ' may use the five aliases or CC.
        Return " FROM CUENTABANCARIA C, BANCO B, MONEDA M, USUARIOCAUDALES TC, CREDITOS CR " & _
               " LEFT JOIN (SELECT CODEMPRESA, CODUSUARIO, FECCIERRE, MAX(NUMCIERRE) AS NUMCIERRE FROM CAJACIERRE " & _
               "            GROUP BY CODEMPRESA, CODUSUARIO, FECCIERRE) CC " & _
               "   ON CC.CODEMPRESA = CR.CODEMPRESA AND CC.CODUSUARIO = CR.CODUSUARIO AND CC.FECCIERRE = CR.FECHA " & _
               " WHERE CR.CODEMPRESA = @EmpCodigo AND C.CODEMPRESA = CR.CODEMPRESA AND C.NUMCUENTA = CR.NUMCUENTA " & _
               " AND C.CODBANCO = CR.CODBANCO AND B.CODBANCO = C.CODBANCO AND M.CODMONEDA = C.CODMONEDA " & _
               " AND TC.CODEMPRESA = CR.CODEMPRESA AND TC.CODUSUARIOCAUDALES = CR.CODUSUARIO " & condiciones & " "
    End Function

    ' Numero1 cheques, Numero2 cash, Numero3 both in the report's currency, Numero4 both, Numero5
    ' the closing, from the current row of dar.
    Private Sub LlenarImportesDeposito(ByVal row As DataRow, ByVal codMoneda As Long, ByVal cotizacion As String, ByVal candecimales As Integer)
        ' Every SELECT feeding this Sub must return IMPORTE, EFECTIVO, IMPORTEINFORME,
        ' EFECTIVOINFORME, CODMONEDA and NUMCIERRE, or dar.Item throws.
        row.Item("Numero1") = dar.Item("IMPORTE")
        row.Item("Numero2") = dar.Item("EFECTIVO")
        row.Item("Numero4") = dar.Item("EFECTIVO") + dar.Item("IMPORTE")
        ' The same currency rule applies as in the type summary. Example: cash 10 and cheques 30
        ' at COTIZACION1 2, with cotizacion "4", give 20/4 + 60/4 = 20 when the account's currency
        ' differs from codMoneda.
        If codMoneda = dar.Item("CODMONEDA") Then
            row.Item("Numero3") = Math.Round(dar.Item("EFECTIVO") + dar.Item("IMPORTE"), candecimales)
        Else
            row.Item("Numero3") = Math.Round((dar.Item("EFECTIVOINFORME") / cotizacion) + (dar.Item("IMPORTEINFORME") / cotizacion), candecimales)
        End If
        ' A deposit with no closing on its day gets NULL here, stored as DBNull, so the report
        ' shows no closing number.
        row.Item("Numero5") = dar.Item("NUMCIERRE")
    End Sub

    ' As InfResumenDepositosRealizados's header, with the collector range in place of the types.
    Private Sub CabeceraDepositosRecaudador(ByVal row As DataRow, ByVal EmpDescripcion As String, ByVal filas As Integer, ByVal Banco As String, ByVal DesdeRecaudador As String, ByVal HastaRecaudador As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal nummoneda As String, ByVal desmoneda As String, ByVal desRecaudador1 As String, ByVal desRecaudador2 As String)
        row.Item("Campo1") = EmpDescripcion
        row.Item("Numero1") = filas
        row.Item("Campo14") = RangoFecha1
        row.Item("Campo15") = RangoFecha2
        row.Item("Campo6") = DesdeRecaudador
        row.Item("Campo7") = desRecaudador1
        row.Item("Campo8") = HastaRecaudador
        row.Item("Campo9") = desRecaudador2
        row.Item("Campo5") = desmoneda
        row.Item("Campo11") = nummoneda
        ' Campo13 carries the bank filter text, which the type summary's header never sets.
        row.Item("Campo13") = Banco
    End Sub
    ''' <summary>
    ''' Lists credits one row each, dated by FECHAVENTA rather than FECHA. It uses the same XML
    ''' template and header pattern as the summary above. Here, though, the credit's own CODMONEDA
    ''' decides conversion, and all three amounts are converted to the report currency.
    ''' </summary>
    Public Function InfDepositosFechaVenta(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
                                            ByVal DesdeTipo As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal cotizacion As String, ByVal codMoneda As Long, ByVal nummoneda As String, ByVal desmoneda As String, ByVal candecimales As Integer, ByVal condiciones As String, ByVal descuenta1 As String) As DataSet
        Dim numBanco As String
        Dim desTipoCredito As String
        Dim ds As New DataSet
        Dim row As DataRow

        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""
        ' Credits are inner-joined to bank, credit type and currency, so a credit missing any of
        ' them is left out. COTIZACION1 is unqualified, so it must exist in only one of the joined
        ' tables. condiciones follows the company test and must be empty or start with AND.
        sql = " SELECT CONVERT(VARCHAR(10),CR.FECHAVENTA,103) AS FECHA, CR.CODBANCO, B.NUMBANCO," & _
              " RTRIM(B.DESBANCO) AS DESCRIPCION, CR.NUMDEPOSITO, CR.IMPORTE AS IMPORTE," & _
              " (CR.IMPORTE * COTIZACION1) AS IMPORTEINFORME, CR.EFECTIVO AS EFECTIVO, (CR.EFECTIVO * COTIZACION1) AS EFECTIVOINFORME, " & _
              " CR.NUMCUENTA, " & _
              " CR.CODTIPOCREDITO, RTRIM(E.DESTIPOCREDITO)AS DESCRIP, CR.CODMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA," & _
              " RTRIM(CR.DETALLE) AS DET " & _
              " FROM CREDITOS CR," & _
              " BANCO B , TIPOCREDITO E, MONEDA M WHERE CR.CODMONEDA = M.CODMONEDA AND CR.CODBANCO = B.CODBANCO AND CR.CODTIPOCREDITO = E.CODTIPOCREDITO " & _
              " AND CR.CODEMPRESA = " & EmpCodigo & " " & condiciones & " " & _
              " ORDER BY CR.CODBANCO, CR.NUMCUENTA, CONVERT(DATETIME,FECHA,103) "

        Dim i As Long

        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                i = 0
                While dar.Read
                    ' desTipoCredito keeps the type of the last row read. After the loop it
                    ' becomes the header's Campo13, so a report spanning several types shows only
                    ' the final one, and an empty result leaves it Nothing.
                    desTipoCredito = dar.Item("DESCRIP")
                    numBanco = dar.Item("NUMBANCO")


                    row = ds.Tables("Detalle").NewRow
                    row.Item("Campo1") = dar.Item("FECHA")
                    row.Item("Campo2") = dar.Item("NUMDEPOSITO")

                    row.Item("Numero1") = dar.Item("IMPORTE")
                    row.Item("Numero2") = dar.Item("EFECTIVO")

                    ' In both branches Numero1 and Numero2 are also rounded, and converted when
                    ' the currencies differ. Numero3 rounds the sum, not the rounded parts: with 2
                    ' decimals, converted amounts 0.004 and 0.004 give Numero1 and Numero2 of 0.00
                    ' but Numero3 of 0.01.
                    If codMoneda = dar.Item("CODMONEDA") Then
                        row.Item("Numero3") = Math.Round(dar.Item("EFECTIVO") + dar.Item("IMPORTE"), candecimales)
                        row.Item("Numero1") = Math.Round(dar.Item("IMPORTE"), candecimales)
                        row.Item("Numero2") = Math.Round(dar.Item("EFECTIVO"), candecimales)
                    Else
                        row.Item("Numero3") = Math.Round((dar.Item("EFECTIVOINFORME") / cotizacion) + (dar.Item("IMPORTEINFORME") / cotizacion), candecimales)

                        row.Item("Numero1") = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        row.Item("Numero2") = Math.Round(dar.Item("EFECTIVOINFORME") / cotizacion, candecimales)
                    End If

                    row.Item("Campo3") = dar.Item("CODTIPOCREDITO")
                    row.Item("Campo4") = dar.Item("DESCRIP")

                    row.Item("Campo5") = dar.Item("NUMCUENTA")
                    row.Item("Campo6") = dar.Item("DESMONEDA")
                    row.Item("Campo7") = dar.Item("NUMBANCO")
                    row.Item("Campo8") = dar.Item("CODBANCO")
                    row.Item("Campo10") = dar.Item("DESCRIPCION")
                    row.Item("Campo11") = dar.Item("DET")

                    ds.Tables("Detalle").Rows.Add(row)
                    i = i + 1
                End While

                ' One header row is added even when there are no rows; i is the number of credits
                ' listed.
                row = ds.Tables("Cabecera").NewRow

                row.Item("Campo1") = EmpDescripcion
                row.Item("Numero1") = i
                row.Item("Campo14") = RangoFecha1
                row.Item("Campo15") = RangoFecha2

                row.Item("Campo7") = descuenta1
                row.Item("Campo5") = desmoneda
                row.Item("Campo11") = nummoneda
                row.Item("Campo13") = desTipoCredito
                ds.Tables("Cabecera").Rows.Add(row)

            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            ' As in the summary, the error is shown and swallowed, and ds is returned as far as it
            ' was filled.
            MsgBox(ex.ToString)
        Finally

        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Lists issued cheques: debits whose type prints a cheque and that are not voided. Debit rows
    ''' sharing a cheque number are merged into one Detalle row, with their payment-order concepts
    ''' concatenated. Each row also carries a running total of the converted amounts.
    ''' </summary>
    Public Function InfChequesEmitidosC(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
                                        ByVal Banco As String, ByVal Cuenta As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal codMoneda As Long, ByVal cotizacion As String, ByVal condiciones As String, _
                                        ByVal candecimales As Integer, ByVal desMoneda As String, ByVal desCuenta As String) As DataSet
        Dim ds As New DataSet
        Dim row As DataRow

        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""
        ' Each debit appears once per payment order linked through ORDENPAGOCHEQUE, so a cheque
        ' paying several orders yields consecutive rows that the loop merges. TD.IMPRIMECHEQUE = 1
        ' in WHERE drops debits without a type despite the outer join. NULL ANULADO counts as not
        ' voided, and DEBITADO passes only as NULL, 0 or 1. CODMONEDA comes from the cheque's
        ' account and is 0 when none matches; the subquery fails if account and bank match several
        ' accounts.
        sql = " SELECT 1 AS DEBCRE," & _
              "CONVERT (VARCHAR(10),D.FECHA,103) AS FECHA, " & _
              " CONVERT (VARCHAR (10),D.FECHAVENCIMIENTO,103)AS FECHAVENCIMIENTO, " & _
              " RTRIM (D.NUMBOLETA)AS NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO," & _
              " D.IMPORTE AS IMPORTE, (D.IMPORTE * D.COTIZACION1) AS IMPORTEINFORME, " & _
              " RTRIM (D.NUMCUENTA) AS NUMCUENTA,ISNULL(RTRIM(OP.CONCEPTO),'') AS CONCEPTO, " & _
              " TD.IMPRIMECHEQUE, RTRIM(TD.DESTIPODEBITO)AS DES, D.CODBANCO, B.NUMBANCO, " & _
              " RTRIM(B.DESBANCO)AS DESCRIPCION, D.DEBITADO, D.CODTIPODEBITO, " & _
              " ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA " & _
              " WHERE NUMCUENTA = D.NUMCUENTA AND CODBANCO = D.CODBANCO),0) AS CODMONEDA " & _
              " FROM DEBITOS D " & _
              " LEFT OUTER JOIN BANCO B " & _
              " ON D.CODBANCO=B.CODBANCO " & _
              " LEFT OUTER JOIN TIPODEBITO TD ON D.CODTIPODEBITO=TD.CODTIPODEBITO " & _
              " LEFT OUTER JOIN ORDENPAGOCHEQUE OPC ON D.CODDEBITO=OPC.CODDEBITO " & _
              " LEFT OUTER JOIN ORDENPAGO OP ON OPC.NROORDEN=OP.NROORDEN " & _
              " WHERE ISNULL(D.ANULADO,0) = 0 AND TD.IMPRIMECHEQUE = 1 AND (ISNULL(DEBITADO,5)=5 OR DEBITADO = 1 OR DEBITADO = 0) " & _
              " AND D.CODEMPRESA = " & EmpCodigo & " " & _
              condiciones & "  " & _
              " ORDER BY D.CODTIPODEBITO, CONVERT(datetime,fecha,103), D.NUMBOLETA "

        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try

                Dim i As Long
                Dim fechaChequere As String
                Dim beneChequere As String
                Dim venceChequere As String
                Dim boletaChequere As String
                Dim monedaChequere As Decimal
                Dim importeChequere As Decimal
                Dim importeEfectivoChequere As Decimal
                Dim codTipoChequeria As String
                Dim desTipoChequeria As String
                Dim numBanco As String
                Dim desBanco As String
                Dim concepto As String
                Dim numCuenta As String


                i = 0
                ' SaltoPie becomes 1 on the first row and tells the code after the loop that a
                ' held cheque is pending. Salto is 0 whenever the held cheque must be replaced by
                ' the current row. TotalCheque is the running total written to every row's
                ' Numero2.
                Dim SaltoPie As Decimal = 0
                Dim Salto As Decimal = 0
                Dim TotalCheque As Decimal = 0
                Dim ImporteChequePie As Decimal = 0

                While dar.Read

                    ImporteChequePie = 0

                    ' The first row becomes the held cheque, so the comparison below sees a
                    ' matching NUMBOLETA and only gathers its concept.
                    If SaltoPie = 0 Then
                        SaltoPie = 1
                        fechaChequere = dar.Item("FECHA")
                        beneChequere = dar.Item("BENEFICIARIO")
                        venceChequere = dar.Item("FECHAVENCIMIENTO")
                        boletaChequere = dar.Item("NUMBOLETA")
                        monedaChequere = dar.Item("CODMONEDA")
                        importeChequere = dar.Item("IMPORTE")
                        importeEfectivoChequere = dar.Item("IMPORTEINFORME")
                        numCuenta = dar.Item("NUMCUENTA")
                        numBanco = dar.Item("NUMBANCO")
                        desBanco = dar.Item("DESCRIPCION")
                        codTipoChequeria = dar.Item("CODTIPODEBITO")
                        desTipoChequeria = dar.Item("DES")
                    End If

                    ''Modificas para que concatene todos los conceptos
                    If boletaChequere = dar.Item("NUMBOLETA") Then

                        ' This is a control break on NUMBOLETA: a row carrying the held number
                        ' only adds its concept, so consecutive rows of one cheque merge. Two
                        ' adjacent debits sharing a number would also merge, keeping the first
                        ' one's amount. concepto starts as Nothing, which & treats as empty, so
                        ' concepts "A" and "B" give "A B ".
                        concepto = concepto & Trim(dar.Item("CONCEPTO")) & " "

                    Else

                        ' A new number arrived, so the held cheque is written out now. Setting
                        ' Salto = 0 makes the block after this If take the current row as the new
                        ' held cheque.
                        row = ds.Tables("Detalle").NewRow

                        Salto = 0

                        row.Item("Campo1") = codTipoChequeria
                        row.Item("Campo12") = desTipoChequeria
                        row.Item("Campo9") = fechaChequere
                        row.Item("Campo2") = beneChequere
                        row.Item("Campo3") = venceChequere
                        row.Item("Campo11") = boletaChequere
                        row.Item("Campo7") = numCuenta
                        row.Item("Campo8") = numBanco
                        row.Item("Campo10") = desBanco

                        row.Item("Campo13") = concepto


                        ' The same currency rule applies per cheque. Example: cheques of 100 and
                        ' 250 in the report currency give Numero10 of 100 and 250, and Numero2 of
                        ' 100 and 350.
                        If codMoneda = monedaChequere Then
                            row.Item("Numero10") = Math.Round(importeChequere, candecimales)
                            ImporteChequePie = Math.Round(importeChequere, candecimales)
                            TotalCheque = TotalCheque + ImporteChequePie

                            row.Item("Numero2") = TotalCheque
                        Else

                            row.Item("Numero10") = Math.Round(importeEfectivoChequere / cotizacion, candecimales)
                            ImporteChequePie = Math.Round(importeEfectivoChequere / cotizacion, candecimales)
                            TotalCheque = TotalCheque + ImporteChequePie

                            row.Item("Numero2") = TotalCheque
                        End If

                        ds.Tables("Detalle").Rows.Add(row)
                        i = i + 1

                        ' Every later cheque's concept text starts with a space, so a single
                        ' concept "C" becomes " C ".
                        concepto = " "

                        concepto = concepto & Trim(dar.Item("CONCEPTO")) & " "

                    End If


                    ' Salto stays 1 through the repeats of one number, so only the first row of
                    ' each cheque supplies its fields. On the very first row this repeats the
                    ' capture made above.
                    If Salto = 0 Then
                        fechaChequere = dar.Item("FECHA")
                        beneChequere = dar.Item("BENEFICIARIO")
                        venceChequere = dar.Item("FECHAVENCIMIENTO")
                        boletaChequere = dar.Item("NUMBOLETA")
                        monedaChequere = dar.Item("CODMONEDA")
                        importeChequere = dar.Item("IMPORTE")
                        importeEfectivoChequere = dar.Item("IMPORTEINFORME")
                        numCuenta = dar.Item("NUMCUENTA")
                        numBanco = dar.Item("NUMBANCO")
                        desBanco = dar.Item("DESCRIPCION")
                        codTipoChequeria = dar.Item("CODTIPODEBITO")
                        desTipoChequeria = dar.Item("DES")
                        Salto = 1
                    End If
                End While

                ' The last held cheque has no following row to trigger its output, so it is
                ' written here. SaltoPie = 1 means at least one row was read; an empty result adds
                ' no Detalle row.
                If SaltoPie = 1 Then
                row = ds.Tables("Detalle").NewRow
                Salto = 0

                row.Item("Campo1") = codTipoChequeria
                row.Item("Campo12") = desTipoChequeria
                row.Item("Campo9") = fechaChequere
                row.Item("Campo2") = beneChequere
                row.Item("Campo3") = venceChequere
                row.Item("Campo11") = boletaChequere
                row.Item("Campo7") = numCuenta
                row.Item("Campo8") = numBanco
                row.Item("Campo10") = desBanco
                row.Item("Campo13") = concepto

                If codMoneda = monedaChequere Then
                    row.Item("Numero10") = Math.Round(importeChequere, candecimales)
                    ImporteChequePie = Math.Round(importeChequere, candecimales)
                    TotalCheque = TotalCheque + ImporteChequePie

                    row.Item("Numero2") = TotalCheque
                Else

                    row.Item("Numero10") = Math.Round(importeEfectivoChequere / cotizacion, candecimales)
                    ImporteChequePie = Math.Round(importeEfectivoChequere / cotizacion, candecimales)
                    TotalCheque = TotalCheque + ImporteChequePie

                    row.Item("Numero2") = TotalCheque
                End If

                ds.Tables("Detalle").Rows.Add(row)
                i = i + 1
                End If

                ' The header holds the company, the count of cheque rows, and the bank, account,
                ' date-range and currency texts as passed.
                row = ds.Tables("Cabecera").NewRow

                row.Item("Campo1") = EmpDescripcion
                row.Item("Numero1") = i


                row.Item("Campo2") = Banco
                row.Item("Campo3") = Cuenta
                row.Item("Campo4") = desCuenta


                row.Item("Campo14") = RangoFecha1
                row.Item("Campo15") = RangoFecha2


                row.Item("Campo5") = desMoneda

                ds.Tables("Cabecera").Rows.Add(row)

            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Catch ex As Exception
            ' Unlike the deposit summaries, errors are rethrown to the caller after the inner
            ' Finally has closed reader and connection.
            Throw
        Finally

        End Try

        Return ds

    End Function

#End Region

End Class
