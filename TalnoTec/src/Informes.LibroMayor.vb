' Fills report DataSets for a tax balance, a general ledger and a run of numbered journal pages.
' Each public function disposes the class-level ds and rebuilds it from the XML file at Direccion
' so that the Cabecera and Detalle tables exist. It then fills a header and detail rows and
' returns that same object, so each call replaces whatever an earlier call returned. The two
' ledger functions read SQL Server through connections opened by BD.ABD and kept in class-level
' cnn, cmd and dar (plus cnn2, cmd2 and dar2 in the ledger), and close them on success and on
' failure. Account groups are chosen by comparing the leading digits of an account number with the
' caller's Activo, Pasivo, Patrimonio, Ingresos, Egresos and Resultados codes.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Drawing.Color

Partial Public Class Informes


#Region "Balance Impositivo"


    ''' <summary>
    ''' Builds the tax balance: a header row per matching company and parameter record, then one
    ''' detail row per account with movements in Desde..Hasta, plus an inserted row carrying the
    ''' period result. Desde and Hasta go to SQL as parameters and into the header as text. Activo
    ''' through Resultados are compared as numbers with the first digit of each account number.
    ''' </summary>
    Public Function InfBalanceImpositivo(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                                         ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Desde As String, _
                                         ByVal Hasta As String, ByVal Activo As String, ByVal Pasivo As String, _
                                         ByVal Patrimonio As String, ByVal Ingresos As String, ByVal Egresos As String, _
                                         ByVal Resultados As String, ByVal Futuro1 As String, ByVal Futuro2 As String) As DataSet

        Dim obj As New BD.ABD

        Dim drw As DataRow
        ' desresultado later labels the inserted result row; with several header rows, the values
        ' from the last row read are kept.
        Dim desresultado As String
        Dim Resultado As String
        Dim numresultado As String


        'elimina el dataset anterior para crear uno nuevo limpio
        ds.Dispose()
        ' ReadXml loads the report layout from Direccion; the code below needs tables named
        ' Cabecera and Detalle with CampoN and NumeroN columns, and throws on the first missing
        ' name.
        ds = New DataSet
        ds.ReadXml(Direccion)
        ' The connection stays open across both queries; it is closed in the header Catch, in the
        ' detail Finally, and once more before returning.
        cnn = obj.Abrir

        Try

            ' The header query inner-joins the company, its accounting parameters and the chart
            ' entry named as result account, so a company with no parameter row, or whose result
            ' account is missing from plancuentas, yields no header row.
            sql = ""

            'TRAE AL CONTRIBUYENTE, PRESENTANTE, Y CONTADOR, Y LOS ASOCIA CON EL DESDE-HASTA PARA UN FORMULARIO DE PRESENTACION FISCAL
            sql = "SELECT RTRIM(isnull(e.nomcontribuyente,   '')) 	AS NOMCONTRIBUYENTE, " _
                & "		 RTRIM(isnull(e.ruccontribuyente,   '')) 	AS RUCCONTRIBUYENTE, " _
                & "		 RTRIM(isnull(e.nomrepresentante,   '')) 	AS NOMREPRESENTANTE, " _
                & "		 RTRIM(isnull(e.rucrepresentante,   ''))	AS RUCREPRESENTANTE, " _
                & "		 RTRIM(isnull(c.nomcontador,        '')) 	AS NOMCONTADOR, " _
                & "		 RTRIM(isnull(c.ruccontador,        '')) 	AS RUCONTADOR, " _
                & "		 RTRIM(isnull(c.formularionro,      '')) 	AS FORMULARIONRO, " _
                & "		 c.cuentaresultado 			                AS RESULTADO, " _
                & "		 p.numplancuenta				            AS NUMRESULTADO, " _
                & "		 rtrim(isnull(p.desplancuenta, '')) 	    AS DESRESULTADO, " _
                & "      RTRIM(isnull(c.nroorden2,           ''))   AS NROORDEN" _
                & "       FROM empresa e, conparametro c, plancuentas p " _
                & "        WHERE e.codempresa =  c.codempresa " _
                & "          AND p.codplancuenta = c.cuentaresultado " _
                & "          AND e.codempresa = " & EmpCodigo & " " _
                & "           "

            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                ' Every returned row becomes a header row; Campo8 and Campo9 carry the period text
                ' exactly as passed in.
                Do While dar.Read
                    drw = ds.Tables("Cabecera").NewRow()
                    drw("Campo1") = EmpDescripcion
                    drw("Campo2") = dar("NOMCONTRIBUYENTE")
                    drw("Campo3") = dar("RUCCONTRIBUYENTE")
                    drw("Campo4") = dar("NOMREPRESENTANTE")
                    drw("Campo5") = dar("RUCREPRESENTANTE")
                    drw("Campo6") = dar("NOMCONTADOR")
                    drw("Campo7") = dar("RUCONTADOR")
                    drw("Campo8") = Desde
                    drw("Campo9") = Hasta
                    drw("Campo10") = dar("formularionro")
                    drw("Campo11") = dar("nroorden")


                    Resultado = dar("RESULTADO")
                    numresultado = dar("NUMRESULTADO")
                    desresultado = dar("DESRESULTADO")

                    ds.Tables("Cabecera").Rows.Add(drw)

                Loop
            Finally
                ' The reader must be closed before the detail query, because the same connection
                ' is reused and a connection takes one open reader at a time by default.
                dar.Close()
            End Try

        Catch
            ' A header failure closes the connection and rethrows, so the detail part never runs.
            obj.Cerrar(cnn)
            Throw
        Finally
        End Try

        Dim Orden2 As Long = 0
        Dim importeD As Decimal
        sql = ""
        Dim importeH, TotInDebe, TotInHaber As Decimal
        Dim CodPlanCuenta, NumPlanCuenta, DesPlanCuenta As String
        ' Declared Object so they can hold either "" or a number; Val turns both into a Double for
        ' the tests and sums below.
        Dim Resul, ResulHaber, sumasDebe, sumasHaber, SaldosDebe, SaldosHaber, Pri1, Pri2 As Object
        Dim UltimaFila1, UltimaFila2, Rubro As Integer
        ' Sums debit and credit per account for the company's entries in Desde..Hasta that are
        ' neither closing entries (marcacierre = 0) nor deleted, one row per account in
        ' account-number order; that order decides where the result row is later inserted.
        sql = "select d.codplancuenta, rtrim(p.desplancuenta) as desplancuenta , rtrim(p.numplancuenta) as numplancuenta, " _
            & " sum(d.importeD) as SumasDebe, sum(d.importeH) as SumasHaber, sum(d.importeD) - sum(d.importeH) as SaldosDebe, " _
            & " sum(d.importeH) - sum(d.importeD) as SaldosHaber " _
            & " from detasiento d, asientos a, plancuentas p " _
            & " where d.codasiento = a.codasiento and d.codplancuenta = p.codplancuenta " _
            & " AND a.marcacierre = 0 and a.eliminado = 0 AND a.codempresa = " & EmpCodigo _
            & "   AND a.fechaasiento BETWEEN @Desde AND @Hasta  GROUP BY d.codplancuenta, " _
            & " p.desplancuenta, p.numplancuenta, p.numplancuenta  order by  p.numplancuenta"

        Try

            cmd = New SqlCommand(sql, cnn)
            ' If(x, "") sends an empty string instead of Nothing; SQL Server converts the text to
            ' a date for BETWEEN.
            cmd.Parameters.AddWithValue("@Desde", If(Desde, ""))
            cmd.Parameters.AddWithValue("@Hasta", If(Hasta, ""))
            dar = cmd.ExecuteReader
            Try
                Do While dar.Read
                    NumPlanCuenta = dar("numplancuenta")
                    DesPlanCuenta = dar("desplancuenta")
                    sumasDebe = dar("SumasDebe")
                    sumasHaber = dar("SumasHaber")
                    ' Every per-row value starts as an empty string, so Val gives 0 for any column
                    ' this account's group does not set and that column stays blank below.
                    SaldosDebe = ""
                    SaldosHaber = ""
                    Pri1 = ""
                    Pri2 = ""
                    Resul = ""
                    ResulHaber = ""

                    ' The group is the first character of the account number as an integer, e.g.
                    ' "41010" gives 4; a non-digit first character or an empty number throws and
                    ' ends the report.
                    Rubro = CType(NumPlanCuenta.Substring(0, 1), Integer)

                    drw = ds.Tables("Detalle").NewRow()
                    drw("Campo1") = DesPlanCuenta

                    ' Activo fills the debit balance and Pri1 with debit minus credit; Pasivo and
                    ' Patrimonio fill the credit balance and Pri2 with credit minus debit. If two
                    ' caller codes are equal, every matching block runs and later ones overwrite
                    ' the same variables.
                    If Rubro = Val(Activo) Then
                        SaldosDebe = Val(sumasDebe) - Val(sumasHaber)
                        Pri1 = Val(sumasDebe) - Val(sumasHaber)
                    End If

                    If Rubro = Val(Pasivo) Then
                        SaldosHaber = Val(sumasHaber) - Val(sumasDebe)
                        Pri2 = Val(sumasHaber) - Val(sumasDebe)

                    End If

                    If Rubro = Val(Patrimonio) Then
                        SaldosHaber = Val(sumasHaber) - Val(sumasDebe)
                        Pri2 = Val(sumasHaber) - Val(sumasDebe)

                    End If

                    ' Ingresos gives credit minus debit both as credit balance and as ResulHaber,
                    ' the income side of the result. Example: an income account with debit 0 and
                    ' credit 1000 leaves Numero1 blank and puts 1000 in Numero2, Numero4 and
                    ' Numero8.
                    If Rubro = Val(Ingresos) Then
                        SaldosHaber = Val(sumasHaber) - Val(sumasDebe)
                        ResulHaber = Val(sumasHaber) - Val(sumasDebe)
                    End If


                    If Rubro = Val(Egresos) Then
                        Resul = Val(sumasDebe) - Val(sumasHaber)
                    End If

                    ' Egresos and Resultados accounts both show debit minus credit as debit
                    ' balance, but only Egresos feeds Resul, so Resultados accounts stay out of
                    ' the result total.
                    If Rubro = Val(Egresos) Or Rubro = Val(Resultados) Then
                        SaldosDebe = Val(sumasDebe) - Val(sumasHaber)
                    End If

                    ' Columns get a value only when nonzero; zero amounts stay DBNull.
                    If Val(sumasDebe) <> 0 Then drw("Numero1") = Val(sumasDebe)
                    If Val(sumasHaber) <> 0 Then drw("Numero2") = Val(sumasHaber)
                    If Val(SaldosDebe) <> 0 Then drw("Numero3") = Val(SaldosDebe)
                    If Val(SaldosHaber) <> 0 Then drw("Numero4") = Val(SaldosHaber)
                    If Val(Pri1) <> 0 Then drw("Numero5") = Val(Pri1)
                    If Val(Pri2) <> 0 Then drw("Numero6") = Val(Pri2)

                    If Val(Resul) <> 0 Then
                        ' Rows.Count taken before the Add is the index this row is about to get,
                        ' so UltimaFila1 marks the first income or expense account. If that row is
                        ' index 0 the mark stays 0 and the next such row sets it again.
                        If UltimaFila1 = 0 Then
                            UltimaFila1 = (drw.Table.Rows.Count)
                        End If
                        drw("Numero7") = Val(Resul)
                        ' TotInDebe and TotInHaber accumulate the expense and income sides over
                        ' all rows for the result row built after the loop.
                        TotInDebe = TotInDebe + Val(Resul)
                    End If

                    If Val(ResulHaber) <> 0 Then
                        If UltimaFila1 = 0 Then
                            UltimaFila1 = (drw.Table.Rows.Count)
                        End If
                        drw("Numero8") = Val(ResulHaber)
                        TotInHaber = TotInHaber + Val(ResulHaber)
                    End If

                    drw("Campo2") = NumPlanCuenta
                    ds.Tables("Detalle").Rows.Add(drw)

                Loop
            Finally
                ' Runs in Finally, so the result row is built and inserted even if reading stopped
                ' partway; the exception still reaches the caller afterwards. totin is income
                ' minus expenses: income 1000 and expenses 600 give 400.
                Dim totin As Decimal
                totin = TotInHaber - TotInDebe

                drw = ds.Tables("Detalle").NewRow()

                ' The result row carries the result account's description and the same amount
                ' under Numero6, the Pri2 column of liabilities and equity, and under Numero7, the
                ' expense column.
                drw("Campo1") = desresultado
                drw("Numero6") = totin
                drw("Numero7") = totin

                ' InsertAt puts the row just before the first income or expense account; with
                ' none, UltimaFila1 is 0 and the row goes first.
                ds.Tables("Detalle").Rows.InsertAt(drw, UltimaFila1)

                dar.Close()
                obj.Cerrar(cnn)
            End Try
        Catch
            obj.Cerrar(cnn)
            Throw
        Finally
        End Try

        obj.Cerrar(cnn)
        Return ds

    End Function


#End Region

#Region "Libro Mayor"


    ''' <summary>
    ''' Builds the general ledger: for each postable account in the chosen range, one detail row per
    ''' movement with running balance, plus bare rows for accounts without movements or balance when
    ''' the flags allow. Desde..Hasta limit the movements shown; Inicio..Fin is a period that both
    ''' the carried-forward sums and the movements must also fall in.
    ''' </summary>
    Public Function InfLibroMayor(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                                   ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Desde As String, _
                                   ByVal Hasta As String, ByVal Activo As String, ByVal Pasivo As String, _
                                   ByVal Ingresos As String, ByVal Egresos As String, _
                                   ByVal Resultados As String, ByVal Patrimonio As String, ByVal Futuro1 As String, ByVal Futuro2 As String, _
                                   ByVal CodigoCuentaDesde As String, ByVal CodigoCuentaHasta As String, ByVal Inicio As String, ByVal Fin As String _
                                   , Optional ByVal Incluir_excluir_Cuentas As Boolean = True, Optional ByVal Incluir_excluir_Movimientos As Boolean = True) As DataSet
        'elimina el dataset anterior para crear uno nuevo limpio
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)

        ' Two connections are needed because the movement query runs on cnn2 for each account
        ' while the account reader on cnn is still open. obj is replaced before the second Abrir,
        ' so the later Cerrar calls go through the second instance.
        Dim obj As New BD.ABD
        cnn = obj.Abrir
        obj = New BD.ABD
        cnn2 = obj.Abrir

        Dim drw As DataRow

        Dim Cuenta_Auxiliar As String

        Try


            ' Pads the account bounds with zeros to 13 characters, the width the query gives
            ' padded account numbers, so the SQL string comparison orders them like numbers:
            ' "1101" runs a from 4 to 12, gains nine zeros and becomes "1101000000000". A bound of
            ' 13 or more characters is left as is.
            If Len(CodigoCuentaDesde) < 14 Then
                For a As Integer = Len(CodigoCuentaDesde) To 12
                    CodigoCuentaDesde = CodigoCuentaDesde + "0"
                Next
            End If

            If Len(CodigoCuentaHasta) < 14 Then
                For a As Integer = Len(CodigoCuentaHasta) To 12
                    CodigoCuentaHasta = CodigoCuentaHasta + "0"
                Next
            End If

            Dim AbrirDoble As String
            ' Shared batch prefix for both queries: it declares T-SQL variables and copies the @p
            ' parameters into them, so each query can use @Desde, @Hasta, @Inicio, @Fin and the
            ' bounds; the company code is written into the text from the Long EmpCodigo.
            AbrirDoble = " DECLARE @TransporteDebe decimal(13,5), @TransporteHaber decimal(13,5),  " _
                        & " @Inicio datetime, @Fin datetime, " _
                        & " @TransporteSaldoDebe decimal(13,5), @Desde datetime, @Hasta datetime, @TransporteSaldoHaber decimal(13,5), " _
                        & " @CuentaDesde varchar(25), @CuentaHasta varchar(25), @Empre  numeric(9) " _
                        & " set @Empre 		= " & EmpCodigo & " " _
                        & " set @Inicio		= @pInicio " _
                        & " set @Fin		= @pFin " _
                        & " set @Desde		= @pDesde " _
                        & " set @Hasta		= @pHasta " _
                        & " set @CuentaDesde	= @pCuentaDesde " _
                        & " set @CuentaHasta	= @pCuentaHasta "

            ' Adds the six @p parameters the prefix expects; every command whose text starts with
            ' AbrirDoble must go through it, or execution fails on an undeclared variable.
            Dim AgregarParametros As Action(Of SqlCommand) = Sub(comando As SqlCommand)
                                                                 comando.Parameters.AddWithValue("@pInicio", If(Inicio, ""))
                                                                 comando.Parameters.AddWithValue("@pFin", If(Fin, ""))
                                                                 comando.Parameters.AddWithValue("@pDesde", If(Desde, ""))
                                                                 comando.Parameters.AddWithValue("@pHasta", If(Hasta, ""))
                                                                 comando.Parameters.AddWithValue("@pCuentaDesde", If(CodigoCuentaDesde, ""))
                                                                 comando.Parameters.AddWithValue("@pCuentaHasta", If(CodigoCuentaHasta, ""))
                                                             End Sub


            'HAGO UN PRIMER CURSOR PARA SACAR LAS CUENTAS DESDE- HASTA (SELECCIONADAS POR EL USUARIO
            'Y SELECCIONADOR DE ENTRE LAS ASENTABLES)
            sql = AbrirDoble & " /*Todas las cuentas asentables de mi Plan de Cuentas*/ " _
                & " select c.codplancuenta, c.numplancuenta, rtrim(c.desplancuenta) as Desplancuenta, " _
                & " (select case len(ppp.numplancuenta) when 1 then cast(ppp.numplancuenta as varchar(18)) + '000000000000' " _
                & " when 3 then cast(ppp.numplancuenta as varchar(18)) + '0000000000' " _
                & " when 5 then cast(ppp.numplancuenta as varchar(18)) + '00000000' " _
                & " when 7 then cast(ppp.numplancuenta as varchar(18)) + '000000' " _
                & " when 10 then cast(ppp.numplancuenta as varchar(18)) + '000' " _
                & " end as Cuenta from plancuentas ppp " _
                & " where ppp.codempresa = @Empre and ppp.codplancuenta = c.codplancuenta) as  Cuenta, " _
                & " isnull((select sum(d.ImporteD) from detasiento d, asientos a " _
                & " where a.codempresa = @empre and a.codasiento = d.codasiento " _
                & " AND d.codplancuenta = c.codplancuenta AND (a.fechaasiento <  @Desde) " _
                & " AND (a.fechaasiento between @Inicio and @Fin)), 0) as TransporteSumasDebe, " _
                & "  isnull((select sum(d.ImporteH) from detasiento d, asientos a " _
                & " where a.codempresa = @empre and a.codasiento = d.codasiento " _
                & " AND d.codplancuenta = c.codplancuenta AND (a.fechaasiento <  @Desde) " _
                & " AND (a.fechaasiento between @Inicio and @Fin)), 0) as TransporteSumasHaber " _
                & " from plancuentas c " _
                & " where c.codempresa = @Empre  " _
                & "  and (select case len(p.numplancuenta) when 1 then cast(p.numplancuenta as varchar(18)) + '000000000000'" _
                & " when 3 then cast(p.numplancuenta as varchar(18)) + '0000000000'" _
                & " when 5 then cast(p.numplancuenta as varchar(18)) + '00000000'" _
                & " when 7 then cast(p.numplancuenta as varchar(18)) + '000000'" _
                & " when 10 then cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta from plancuentas p" _
                & " where p.codempresa = @Empre and p.codplancuenta = c.codplancuenta ) >= @CuentaDesde  " _
                & "  and (select case len(p.numplancuenta) when 1 then cast(p.numplancuenta as varchar(18)) + '000000000000'" _
                & " when 3 then cast(p.numplancuenta as varchar(18)) + '0000000000'" _
                & " when 5 then cast(p.numplancuenta as varchar(18)) + '00000000'" _
                & " when 7 then cast(p.numplancuenta as varchar(18)) + '000000'" _
                & " when 10 then cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta from plancuentas p" _
                & " where p.codempresa = @Empre and p.codplancuenta = c.codplancuenta ) <= @CuentaHasta  " _
                & " and asentable = 1  " _
                & " group by c.codplancuenta, c.NUMPLANCUENTA, c.DESPLANCUENTA " _
                & " Order by Cuenta "

            ' Returns postable accounts whose padded number falls within
            ' @CuentaDesde..@CuentaHasta, ordered by that padded number. Numbers whose length is
            ' not 1, 3, 5, 7 or 10 pad to NULL, fail both comparisons and are left out. The
            ' carried-forward sums include entries dated before @Desde that also fall
            ' within @Inicio..@Fin.
            cmd = New SqlCommand(sql, cnn)
            AgregarParametros(cmd)
            ' The CASE padding yields 13 characters for every accepted length (1+12, 3+10, 5+8,
            ' 7+6, 10+3), matching the bounds padded above.
            dar = cmd.ExecuteReader
            Try

                ' Carried-forward debit and credit of the current account; the first movement row
                ' uses them and they are then zeroed, so later rows of the account add no
                ' carry-forward again.
                Dim TransporteSumasDebe As Decimal

                Dim TransporteSumasHaber As Decimal
                Dim CuentaAnterior As Long = 0
                Dim NumPlanCuenta As String
                Dim DesPlanCuenta As String
                Dim obs As String


                ' Amounts are held as String and converted with CDec or by implicit comparison
                ' with 0; they start as "0" so the no-movement check below sees zero for an
                ' account with no rows.
                Dim importeD As String = 0
                Dim importeH As String = 0
                Dim SaldoDebe, SaldoDebeAcum As Decimal
                Dim SaldoHaber, SaldoHaberAcum As Decimal
                Dim Pri1 As Decimal
                Dim Pri2 As Decimal
                ' These record the carry-forward shown on an account's first row and are reset for
                ' each account.
                Dim TransporteDebeUE As Decimal
                Dim TransporteHaberUE As Decimal

                'Cargo la cabecera
                drw = ds.Tables("Cabecera").NewRow()
                ' The single header row is written before any account is read, with the period
                ' text as given.
                drw("Campo1") = EmpDescripcion
                drw("Campo2") = Desde
                drw("Campo3") = Hasta
                ds.Tables("Cabecera").Rows.Add(drw)

                Do While dar.Read

                    'HAGO UN SEGUNDO CURSOR DEPENDIENTE DEL PRIMERO, PARA CONSULTAR LOS DETALLES DE LOS ASIENTOS
                    'DE CADA CUENTA
                    Dim sql2 As String

                    ' Movements of one account that fall in both Desde..Hasta and Inicio..Fin,
                    ' ordered by entry number, date and comment; the account id comes from the
                    ' outer reader as @CodPlanCuenta.
                    sql2 = AbrirDoble & " select d.coddetasiento, a.numasiento, a.fechaasiento, " _
                        & " rtrim(d.comentario) as Comentario, d.ImporteD, d.ImporteH " _
                        & " from detasiento d, asientos a " _
                        & " where a.codempresa = @empre and a.codasiento = d.codasiento " _
                        & " AND d.codplancuenta = @CodPlanCuenta " _
                        & " AND (a.fechaasiento between @Desde and @hasta) " _
                        & " AND (a.fechaasiento between @Inicio and @Fin) " _
                        & "      order by a.numasiento, a.fechaasiento, d.comentario "

                    cmd2 = New SqlCommand(sql2, cnn2)
                    AgregarParametros(cmd2)
                    cmd2.Parameters.AddWithValue("@CodPlanCuenta", dar("codPlanCuenta"))
                    dar2 = cmd2.ExecuteReader

                    ' Read from the outer row before the movement loop; the balance formulas use
                    ' these locals, and they are zeroed after the first row.
                    TransporteSumasDebe = dar("TransporteSumasDebe")
                    TransporteSumasHaber = dar("TransporteSumasHaber")
                    Try
                        importeD = CType(0, String)
                        importeH = CType(0, String)
                        ' Per-account reset: balances restart from zero, and the amounts go back
                        ' to "0" so the Finally block can tell that the account produced no
                        ' movement.
                        SaldoDebe = 0
                        SaldoHaber = 0
                        SaldoDebeAcum = 0
                        SaldoHaberAcum = 0
                        TransporteDebeUE = 0
                        TransporteHaberUE = 0


                        'Cargo el detalle
                        Do While dar2.Read

                            drw = ds.Tables("Detalle").NewRow()
                            ' Every movement row repeats the account number, description and the
                            ' account's carried-forward sums from the outer reader.
                            drw("Campo1") = dar("NumPlanCuenta")
                            drw("Campo2") = dar("DesPlanCuenta")
                            drw("Numero7") = dar("TransporteSumasDebe")
                            drw("Numero8") = dar("TransporteSumasHaber")
                            drw("Numero1") = dar2("NumAsiento")
                            drw("Numero2") = dar2("codDetAsiento")
                            drw("Numero1") = dar2("NumAsiento")
                            drw("Numero2") = dar2("codDetAsiento")
                            drw("Campo3") = dar2("FechaAsiento")
                            drw("Campo4") = dar2("Comentario")
                            'si resulta que no hay transporte entonces no lo pongo, pues ya lo habia puesto antes.


                            importeD = dar2("ImporteD")
                            importeH = dar2("ImporteH")
                            Try
                                'no siempre da error, asi que lo pongo dentro del try/catch
                                Cuenta_Auxiliar = dar("NUMPLANCUENTA")
                                ' The rubro is the first Len(Activo) characters of the account
                                ' number. If the number is shorter, this throws and the report
                                ' stops with that error.
                                Orden = Val(Cuenta_Auxiliar.Substring(0, Len(Activo)))

                                ' Groups are tried in order Activo, Pasivo, Patrimonio, Ingresos,
                                ' Egresos, Resultados, each on as many leading characters as its
                                ' own code has, and the first match jumps to FinCuenta. An account
                                ' matching none keeps its running balances unchanged for this row
                                ' and shows no carry-forward.
                                If Orden = Val(Activo) Then
                                    ' Debit-natured groups: balance = carry-forward (debit minus
                                    ' credit) + previous balance + this debit − this credit.
                                    ' Example: carry debit 500 and credit 200, then movements
                                    ' debit 100 and credit 50, give 300 + 0 + 100 = 400 on the
                                    ' first row and 0 + 400 − 50 = 350 on the second.
                                    Pri1 = TransporteSumasDebe - TransporteSumasHaber
                                    SaldoDebe = Pri1 + SaldoDebe + (CDec(importeD) - CDec(importeH))
                                    ' Numero11 is set only for debit-natured groups and Numero12
                                    ' only for credit-natured ones, while Numero5 and Numero6 take
                                    ' whichever running balance is nonzero.
                                    drw("Numero11") = SaldoDebe - SaldoDebeAcum
                                    GoTo FinCuenta
                                End If

                                Orden = Val(Cuenta_Auxiliar.Substring(0, Len(Pasivo)))

                                If Orden = Val(Pasivo) Then
                                    ' Pasivo, Patrimonio, Ingresos and Resultados mirror the debit
                                    ' rule: carry-forward credit minus debit, plus previous credit
                                    ' balance, plus this credit minus debit.
                                    Pri2 = TransporteSumasHaber - TransporteSumasDebe
                                    SaldoHaber = Pri2 + SaldoHaber + (CDec(importeH) - CDec(importeD))
                                    drw("Numero12") = SaldoHaber - SaldoHaberAcum
                                    GoTo FinCuenta
                                End If

                                Orden = Val(Cuenta_Auxiliar.Substring(0, Len(Patrimonio)))

                                If Orden = Val(Patrimonio) Then
                                    Pri2 = TransporteSumasHaber - TransporteSumasDebe
                                    SaldoHaber = Pri2 + SaldoHaber + (CDec(importeH) - CDec(importeD))
                                    drw("Numero12") = SaldoHaber - SaldoHaberAcum
                                    GoTo FinCuenta
                                End If

                                Orden = Val(Cuenta_Auxiliar.Substring(0, Len(Ingresos)))
                                If Orden = Val(Ingresos) Then
                                    Pri2 = TransporteSumasHaber - TransporteSumasDebe
                                    SaldoHaber = Pri2 + SaldoHaber + (CDec(importeH) - CDec(importeD))
                                    drw("Numero12") = SaldoHaber - SaldoHaberAcum
                                    GoTo FinCuenta
                                End If

                                Orden = Val(Cuenta_Auxiliar.Substring(0, Len(Egresos)))
                                If Orden = Val(Egresos) Then
                                    Pri1 = TransporteSumasDebe - TransporteSumasHaber
                                    SaldoDebe = Pri1 + SaldoDebe + (CDec(importeD) - CDec(importeH))
                                    drw("Numero11") = SaldoDebe - SaldoDebeAcum
                                    GoTo FinCuenta
                                End If
                                Orden = Val(Cuenta_Auxiliar.Substring(0, Len(Resultados)))
                                If Orden = Val(Resultados) Then
                                    Pri2 = TransporteSumasHaber - TransporteSumasDebe
                                    SaldoHaber = Pri2 + SaldoHaber + (CDec(importeH) - CDec(importeD))
                                    drw("Numero12") = SaldoHaber - SaldoHaberAcum
                                    GoTo FinCuenta
                                End If
' Every group branch lands here; the empty Finally handles nothing, so an exception from a
' Substring call leaves the movement loop.
FinCuenta:
                            Finally
                            End Try

                            ' Zero amounts and balances leave their columns DBNull; importeD is a
                            ' String, so the comparison with 0 converts it to a number.
                            If importeD <> 0 Then drw("Numero3") = importeD
                            If importeH <> 0 Then drw("Numero4") = importeH

                            If SaldoDebe <> 0 Then drw("Numero5") = SaldoDebe
                            If SaldoHaber <> 0 Then drw("Numero6") = SaldoHaber

                            ' In a single-line If every statement after the colon belongs to Then,
                            ' so TransporteDebeUE changes only when a carry-forward is shown;
                            ' Numero9 and Numero10 are filled at most once per account, on its
                            ' first movement row.
                            If Pri1 <> 0 Then drw("Numero9") = Pri1 : TransporteDebeUE = Pri1
                            If Pri2 <> 0 Then drw("Numero10") = Pri2 : TransporteHaberUE = Pri2

                            ' Zeroing here is what limits the carry-forward to the account's first
                            ' movement.
                            TransporteSumasDebe = 0
                            TransporteSumasHaber = 0
                            Pri1 = 0
                            Pri2 = 0

                            ds.Tables("Detalle").Rows.Add(drw)

                        Loop

                    Catch
                        ' A movement that cannot be read stops the report with its error.
                        Throw
                    Finally

                        ' Runs after every account. importeD and importeH still hold the last
                        ' movement's amounts, or "0" when there was none, so with this flag set an
                        ' account without movements in range, or whose last movement is zero on
                        ' both sides, gets a row with only its number and description; the jump to
                        ' otro skips the zero-balance check.
                        If Incluir_excluir_Movimientos = True Then
                            If CType(importeD, Double) = 0 And CType(importeH, Double) = 0 Then
                                drw = ds.Tables("Detalle").NewRow()
                                drw("Campo1") = dar("NumPlanCuenta")
                                drw("Campo2") = dar("DesPlanCuenta")
                                drw("Campo3") = ""
                                drw("Campo4") = ""
                                importeD = CType(0, String)
                                importeH = CType(0, String)
                                ds.Tables("Detalle").Rows.Add(drw)
                                GoTo otro
                            End If
                        End If

                        ' With both flags set, an account whose running balances end at zero also
                        ' gets a bare row after its movement rows. With
                        ' Incluir_excluir_Movimientos False, neither block adds rows.
                        If Incluir_excluir_Cuentas = True And Incluir_excluir_Movimientos = True Then
                            If SaldoDebe = 0 And SaldoHaber = 0 Then
                                drw = ds.Tables("Detalle").NewRow()
                                drw("Campo1") = dar("NumPlanCuenta")
                                drw("Campo2") = dar("DesPlanCuenta")
                                drw("Campo3") = ""
                                drw("Campo4") = ""
                                SaldoDebe = 0
                                SaldoHaber = 0
                                ds.Tables("Detalle").Rows.Add(drw)
                            End If
                        End If
otro:
                    End Try
                    ' Closed after each account so cnn2 is free for the next account's
                    ' ExecuteReader.
                    dar2.Close()

                Loop


            Finally
                ' Both connections are closed here on every path out of the account loop; the
                ' outer Catch closes them again before rethrowing.
                dar.Close()
                obj.Cerrar(cnn)
                obj.Cerrar(cnn2)
            End Try

        Catch
            obj.Cerrar(cnn)
            obj.Cerrar(cnn2)
            Throw
        Finally
        End Try


        Return ds


    End Function

#End Region

#Region "Libro Diario Rubricado"

    ''' <summary>
    ''' Produces one header row with the company name and Paginas detail rows numbered from
    ''' NumeroInicio, without touching the database: NumeroInicio 101 and Paginas 3 give 101, 102
    ''' and 103. A Paginas of 0 or less gives no detail rows.
    ''' </summary>
    Public Function InfLibroDiarioRubricado(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                                         ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal NumeroInicio As Long, ByVal Paginas As Long) As DataSet
        'elimina el dataset anterior para crear uno nuevo limpio
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)

        Dim drw As DataRow

        Try

            'Cargo la cabecera
            drw = ds.Tables("Cabecera").NewRow()
            drw("Campo1") = EmpDescripcion
            ds.Tables("Cabecera").Rows.Add(drw)

            'Recorro las filas del detalle del libro para poder enumerarlas
            For i As Long = 1 To Paginas
                'Cargo los datos al detalle
                drw = ds.Tables("Detalle").NewRow()
                drw("Campo1") = NumeroInicio
                ds.Tables("Detalle").Rows.Add(drw)
                ' NumeroInicio is ByVal, so the increment changes only the local copy.
                NumeroInicio = NumeroInicio + 1
            Next
        Catch
        End Try
        ' Any error while filling the tables is swallowed by the empty Catch, so the caller gets
        ' whatever rows were added before it.
        Return ds
    End Function

#End Region

End Class
