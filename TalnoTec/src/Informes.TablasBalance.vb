' Builds a cash-flow style report as a DataSet. FlujoEfectivo loads the report layout from an XML
' file and fills a header row from company parameters. It then walks the adequacy lines and their
' accounts, summing balances for a current and a comparative column. Two scratch tables act as
' stacks: detalle holds one row per open "(" group, into which every later line adds, and Acumular
' holds one row per open "[" block, which receives group balances when a group closes. The MakeDs
' helpers push, pop, add to and read these stacks, and they need MakeTable and MakeTableAcumular
' to have run first.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Funcion.Funcion
Imports BD
Imports sentAdecuacion


Partial Public Class Informes


#Region " Tablas Auxiliares "

    ''' <summary>
    ''' Recreates the group stack empty. Total/Total2 receive amounts summed into every open group,
    ''' while the Balance pair receives amounts added only to the innermost group.
    ''' </summary>
    Private Sub MakeTable()
        detalle = New DataTable("detalle")
        Dim campo As DataColumn
        campo = New DataColumn("Total", GetType(System.Decimal))
        detalle.Columns.Add(campo)
        campo = New DataColumn("Total2", GetType(System.Decimal))
        detalle.Columns.Add(campo)

        campo = New DataColumn("TotalBalance", GetType(System.Decimal))
        detalle.Columns.Add(campo)
        campo = New DataColumn("Total2Balance", GetType(System.Decimal))
        detalle.Columns.Add(campo)

    End Sub


    ''' <summary>
    ''' Recreates the block stack empty, with one current/comparative pair per open "[" block.
    ''' </summary>
    Private Sub MakeTableAcumular()
        Acumular = New DataTable("Acumular")
        Dim campo As DataColumn
        campo = New DataColumn("TotalAcumular", GetType(System.Decimal))
        Acumular.Columns.Add(campo)
        campo = New DataColumn("Total2Acumular", GetType(System.Decimal))
        Acumular.Columns.Add(campo)

    End Sub

#End Region

#Region " Detalles "

    Private Sub MakeDsAbrir()
        ' Pushes a group whose cells start as DBNull; the totalizing and reading helpers below
        ' treat these as zero.
        Dim filanueva As DataRow = detalle.NewRow()
        detalle.Rows.Add(filanueva)
    End Sub

    Private Sub MakeDsCerrar()
        Try
            ' Pops the innermost group. On an empty table RemoveAt(-1) throws and the exception is
            ' swallowed, so an unmatched close does nothing.
            detalle.Rows.RemoveAt(detalle.Rows.Count - 1)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MakeDsAbrirAcumular()
        ' Pushes a block whose cells start as DBNull, read as zero by the helpers below.
        Dim filanueva As DataRow = Acumular.NewRow()
        Acumular.Rows.Add(filanueva)
    End Sub

    Private Sub MakeDsCerrarAcumular()
        Try
            ' Pops the innermost block. As with groups, a pop on an empty table is silently
            ' ignored.
            Acumular.Rows.RemoveAt(Acumular.Rows.Count - 1)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MakeDsTotalizar(ByVal temp As Decimal, ByVal temp2 As Decimal)
        Dim total As Decimal
        Dim total2 As Decimal
        Dim i As Long

        ' Adds to every row, not just the last, so nested groups each include all lines read while
        ' they are open. For example, two open groups holding 100 and 40 become 110 and 50 after
        ' adding 10.
        For i = 0 To detalle.Rows.Count - 1
            ' A group just opened has no totals yet, and starts from zero.
            total = 0
            total2 = 0
            Try
                ' Reading a DBNull cell throws under late binding and leaves both locals at zero.
                ' Total2 is skipped when Total fails, which is consistent because both columns are
                ' filled together.
                total = detalle.Rows(i).Item("Total")
                total2 = detalle.Rows(i).Item("Total2")
            Catch ex As Exception
            End Try
            detalle.Rows(i).Item("Total") = total + temp
            detalle.Rows(i).Item("Total2") = total2 + temp2

        Next

    End Sub

    Private Sub MakeDsTotalizarBalance(ByVal temp As Decimal, ByVal temp2 As Decimal)
        Dim total As Decimal
        Dim total2 As Decimal
        Dim i As Long

        ' The loop covers only the last row, so balance amounts go to the innermost open group
        ' alone.
        For i = detalle.Rows.Count - 1 To detalle.Rows.Count - 1
            Try
                ' The locals are swapped in name only: total2 carries TotalBalance and total
                ' carries Total2Balance. Each value is written back to its own column.
                total2 = detalle.Rows(i).Item("TotalBalance")
                total = detalle.Rows(i).Item("Total2Balance")
            Catch ex As Exception
            End Try
            detalle.Rows(i).Item("TotalBalance") = total2 + temp
            detalle.Rows(i).Item("Total2Balance") = total + temp2
        Next
    End Sub

    Private Sub MakeDsTotalizarAcumular(ByVal temp As Decimal, ByVal temp2 As Decimal)
        Dim total As Decimal
        Dim total2 As Decimal
        Dim i As Long


        Try
            ' Adds to the innermost block only. When the table is empty, index -1 throws on the
            ' write and the outer Try discards the whole call.
            For i = Acumular.Rows.Count - 1 To Acumular.Rows.Count - 1
                Try
                    total2 = Acumular.Rows(i).Item("TotalAcumular")
                    total = Acumular.Rows(i).Item("Total2Acumular")
                Catch ex As Exception
                End Try
                Acumular.Rows(i).Item("TotalAcumular") = total2 + temp
                Acumular.Rows(i).Item("Total2Acumular") = total + temp2
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' This function and the five readers below return a column of the last row, that is, the
    ''' innermost open group or block. An empty table or a DBNull cell falls into the Catch and
    ''' yields 0.
    ''' </summary>
    Private Function MakeDsTotal() As Decimal
        Try
            Dim temp As Decimal = detalle.Rows(detalle.Rows.Count - 1).Item("Total")
            Return temp
        Catch
            Return 0
        End Try
    End Function

    Private Function MakeDsTotal2() As Decimal
        Try
            Dim temp As Decimal = detalle.Rows(detalle.Rows.Count - 1).Item("Total2")
            Return temp
        Catch
            Return 0
        End Try
    End Function

    Private Function MakeDsTotalBalance() As Decimal
        Try
            Dim temp As Decimal = detalle.Rows(detalle.Rows.Count - 1).Item("TotalBalance")
            Return temp
        Catch
            Return 0
        End Try
    End Function

    Private Function MakeDsTotal2Balance() As Decimal
        Try
            Dim temp As Decimal = detalle.Rows(detalle.Rows.Count - 1).Item("Total2Balance")
            Return temp
        Catch
            Return 0
        End Try
    End Function

    Private Function MakeDsTotalAcumular() As Decimal

        Try
            Dim temp As Decimal = Acumular.Rows(Acumular.Rows.Count - 1).Item("TotalAcumular")
            Return temp
        Catch
            Return 0
        End Try
    End Function

    Private Function MakeDsTotal2Acumular() As Decimal
        Try
            Dim temp As Decimal = Acumular.Rows(Acumular.Rows.Count - 1).Item("Total2Acumular")
            Return temp
        Catch
            Return 0
        End Try
    End Function

#End Region

#Region " PROCESOS "

    ''' <summary>
    ''' Direccion names the XML file supplying the DataSet layout. The Desde/Hasta pairs 1, 2 and 3
    ''' are the current, prior and second-prior periods. Activo through Patrimonio are passed
    ''' unchanged to every Saldo call. Returns the ds field with Cabecera and Detalle filled.
    ''' </summary>
    Public Function FlujoEfectivo(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String,
                    ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal UsuCodigo As Long,
                    ByVal Desde1 As String, ByVal Hasta1 As String, ByVal Desde2 As String, ByVal Hasta2 As String,
                    ByVal Desde3 As String, ByVal Hasta3 As String,
                    ByVal Codigo_De_Adecuacion As Long,
                    ByVal Activo As String, ByVal Pasivo As String, ByVal Ingresos As String, ByVal Egresos As String, ByVal Resultados As String, ByVal Patrimonio As String) As DataSet

        Dim comparacuenta As String

        Dim Cuenta As String
        Dim Cuentant As String
        Dim SubLinea As Long = 1
        Dim Linea As String
        Dim CodAdecuacion As String
        Dim ColAdecuacion As String
        Dim FilaS As DataRow
        Dim saldoSTR As String
        Dim Descripcion As String
        Dim Simbolo As String
        Dim Omitir As Boolean = False
        ' cerrar and acumulara are raised by ")" and "]" lines, which write no row. They stay set
        ' until the next written row consumes and resets them, so a closing total is reported on
        ' that following line.
        Dim cerrar As Boolean = False
        Dim acumulara As Boolean = False
        Dim linea2 As String

        ' Rebuilds ds from the XML file on each call and clears its Detalle rows, so the detail
        ' comes only from this run.
        ds.Dispose()
        ds = New DataSet()
        ds.ReadXml(Direccion)
        ds.Tables("Detalle").Clear()
        cnn = ser.Abrir()
        cnn2 = ser.Abrir()
        ' Each bound becomes a quoted literal covering the whole day. For example, a value d
        ' becomes 'd 00:00:00.000' for Desde and 'd 23:59:59.999' for Hasta. Saldo receives these
        ' quoted strings, and the header later trims the quotes to parse the year.
        Desde1 = "'" & Desde1 & " 00:00:00.000" & "'"
        Hasta1 = "'" & Hasta1 & " 23:59:59.999" & "'"
        Desde2 = "'" & Desde2 & " 00:00:00.000" & "'"
        Hasta2 = "'" & Hasta2 & " 23:59:59.999" & "'"
        Desde3 = "'" & Desde3 & " 00:00:00.000" & "'"
        Hasta3 = "'" & Hasta3 & " 23:59:59.999" & "'"

        ' Fetches company names and tax ids, accountant data and the fiscal year start and end,
        ' joined to the plan entry of the result account. The company code is bound as a
        ' parameter.
        Dim sql As String = " SELECT " &
                    "                                 RTRIM(isnull(e.nomfantasia,        ''))       AS NOMFANTASIA,	" &
                    "         RTRIM(isnull(e.nomcontribuyente,   '')) 		AS NOMCONTRIBUYENTE,	" &
                    "         RTRIM(isnull(e.ruccontribuyente,   '')) 		AS RUCCONTRIBUYENTE, 	" &
                    "         RTRIM(isnull(e.nomrepresentante,   '')) 		AS NOMREPRESENTANTE, 	" &
                    "         RTRIM(isnull(e.rucrepresentante,   ''))		AS RUCREPRESENTANTE, 	" &
                    "         RTRIM(isnull(c.nomcontador,        '')) 		AS NOMCONTADOR,    	    " &
                    "         RTRIM(isnull(c.ruccontador,        '')) 		AS RUCONTADOR,     	    " &
                    "         RTRIM(isnull(c.formularionro,      '')) 		AS FORMULARIONRO,   	" &
                    "         c.cuentaresultado 			        	    AS RESULTADO,   			" &
                    "		  p.numplancuenta				                AS NUMRESULTADO,  	    " &
                    "         rtrim(isnull(p.desplancuenta,      ''))    	AS DESRESULTADO,  	    " &
                    "         RTRIM(isnull(c.nroorden2,          ''))    	AS NROORDEN,			    " &
                    "         RTRIM(isnull(c.inicio,		     ''))	    AS INICIO,			        " &
                    "         RTRIM(isnull(c.fin,		         ''))       AS FIN   			        " &
                    "         FROM empresa e, conparametro c, plancuentas p        			        " &
                    "         WHERE e.codempresa =  c.codempresa               				        " &
                    "         AND p.codplancuenta = c.cuentaresultado        				        " &
                    "         AND e.codempresa = @codempresa" & "						            "

        Try

            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@codempresa", EmpCodigo)

            ' Any failure while reading or filling the header is swallowed, leaving Cabecera
            ' without that row; the detail section still runs.
            dar = cmd.ExecuteReader()
            Try
                While dar.Read()
                    FilaS = ds.Tables("Cabecera").NewRow

                    FilaS("Campo1") = dar("NOMFANTASIA")
                    FilaS("Campo2") = dar("NOMCONTRIBUYENTE")
                    FilaS("Campo3") = dar("RUCCONTRIBUYENTE")
                    FilaS("Campo4") = dar("NOMREPRESENTANTE")
                    FilaS("Campo5") = dar("NOMCONTADOR")
                    FilaS("Campo6") = dar("RUCONTADOR")
                    FilaS("Campo7") = dar("FORMULARIONRO")
                    FilaS("Campo8") = dar("NROORDEN")
                    Dim fecha As Date

                    ' INICIO and FIN are split into day, month and year. An empty string from the
                    ' isnull fallback cannot convert to Date and ends the header through the
                    ' Catch.
                    fecha = dar("INICIO")
                    FilaS("Numero1") = fecha.Day
                    FilaS("Numero2") = fecha.Month
                    FilaS("Numero3") = fecha.Year

                    fecha = dar("FIN")
                    FilaS("Numero4") = fecha.Day
                    FilaS("Numero5") = fecha.Month
                    FilaS("Numero6") = fecha.Year

                    ' Numero7 and Numero8 hold the years of the current and prior period ends.
                    fecha = Date.Parse(Hasta1.Trim("'"c))
                    FilaS("Numero7") = fecha.Year
                    fecha = Date.Parse(Hasta2.Trim("'"c))
                    FilaS("Numero8") = fecha.Year

                    ds.Tables("Cabecera").Rows.Add(FilaS)
                End While

                dar.Close()
            Catch
            End Try
        Catch
        End Try



        ' Resets both stacks so groups left open by an earlier call do not carry into this report.
        MakeTable()
        MakeTableAcumular()

        ' The outer reader yields one row per layout line of the chosen adequacy. Each line's
        ' accounts come from the inner reader.
        dar = sentAdecuacion.DetAdecuacion(Codigo_De_Adecuacion, 0)

        Dim temp As String
        Dim temp2 As String
        Dim tempDebe As String
        Dim tempHaber As String

        While dar.Read()
            linea2 = dar("Linea")

            CodAdecuacion = dar("CodAdecuacion")
            ColAdecuacion = dar("ColAdecuacion")
            Descripcion = dar("Descripcion")
            Simbolo = dar("Simbolo")

            Dim Debe As Decimal = 0
            Dim Haber As Decimal = 0
            Dim SaldoNum As Decimal = 0
            Dim SaldoDec As Decimal = 0

            SaldoDec = 0
            SaldoNum = 0


            ' Display values default to zero on each line; only the symbol cases below set them.
            Dim Total As Decimal = 0
            Dim Total2 As Decimal = 0
            Dim TotalBalance As Decimal = 0
            Dim Total2Balance As Decimal = 0

            comparacuenta = ""

            ' Sums every account of the line into SaldoNum (current column) and SaldoDec
            ' (comparative column). Descripcion, Simbolo and linea2 are overwritten on each
            ' account row. Everything after the loop therefore uses the last account's values, or
            ' the line's own values when no account rows come back.
            dar2 = sentAdecuacion.DetAdecuacion2(CodAdecuacion, linea2, ColAdecuacion)
            While dar2.Read

                Linea = ""

                Cuentant = dar2("SubLinea")
                linea2 = dar2("Linea")
                CodAdecuacion = dar2("CodAdecuacion")
                ColAdecuacion = dar2("ColAdecuacion")

                Cuenta = dar2("Cuenta") : comparacuenta = Cuenta
                If comparacuenta = "" Then comparacuenta = Cuenta

                saldoSTR = dar2("Saldo")
                Descripcion = dar2("Descripcion")
                Simbolo = dar2("Simbolo")
                ' Uses element 1 of Saldo for each period, with the comparative column always one
                ' period earlier than the current one. Anterior uses periods 2 and 3, Actual uses
                ' 1 and 2, and Variacion uses the change between them. "+" adds and any other
                ' symbol subtracts. For example, Variacion "+" with balances 500, 300 and 200 for
                ' periods 1 to 3 adds 200 to SaldoNum and 100 to SaldoDec.
                Select Case saldoSTR
                    Case "Anterior"
                        Select Case Simbolo.Trim
                            Case "+"
                                SaldoNum = SaldoNum + Saldo(Cuenta, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                                SaldoDec = SaldoDec + Saldo(Cuenta, EmpCodigo, SucCodigo, Desde3, Hasta3, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                            Case Else
                                SaldoNum = SaldoNum - Saldo(Cuenta, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                                SaldoDec = SaldoDec - Saldo(Cuenta, EmpCodigo, SucCodigo, Desde3, Hasta3, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                        End Select
                    Case "Actual"
                        Select Case Simbolo.Trim
                            Case "+"
                                SaldoNum = SaldoNum + Saldo(Cuenta, EmpCodigo, SucCodigo, Desde1, Hasta1, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                                SaldoDec = SaldoDec + Saldo(Cuenta, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                            Case Else
                                SaldoNum = SaldoNum - Saldo(Cuenta, EmpCodigo, SucCodigo, Desde1, Hasta1, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                                SaldoDec = SaldoDec - Saldo(Cuenta, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                        End Select
                    Case "Variacion"
                        Select Case Simbolo.Trim
                            Case "+"
                                SaldoNum = SaldoNum + (Saldo(Cuenta, EmpCodigo, SucCodigo, Desde1, Hasta1, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1) -
                                                    Saldo(Cuenta, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1))

                                SaldoDec = SaldoDec + (Saldo(Cuenta, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1) -
                                            Saldo(Cuenta, EmpCodigo, SucCodigo, Desde3, Hasta3, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1))
                            Case Else
                                SaldoNum = SaldoNum - (Saldo(Cuenta, EmpCodigo, SucCodigo, Desde1, Hasta1, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1) -
                                                    Saldo(Cuenta, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1))

                                SaldoDec = SaldoDec - (Saldo(Cuenta, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1) -
                                            Saldo(Cuenta, EmpCodigo, SucCodigo, Desde3, Hasta3, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1))
                        End Select
                End Select
            End While

            dar2.Close()

            ' Each line's amounts go into all open groups before its symbol is handled. A "("
            ' line's own amounts therefore count toward the groups already open, not the group it
            ' opens.
            MakeDsTotalizar(SaldoNum, SaldoDec)
            Select Case Simbolo.Trim
                ' Bracket and parenthesis symbols only push a stack row or raise a flag; the test
                ' further down keeps them out of Detalle.
                Case "[" 'Acumular
                    MakeDsAbrirAcumular()

                Case "]"
                    acumulara = True

                Case "("
                    MakeDsAbrir()

                Case ")"
                    cerrar = True

                Case "T" 'Total
                    Descripcion = Descripcion
                    ' When a group closes, its totals become this line's values and its balance
                    ' pair is added to the innermost block. The group is then popped, so the next
                    ' outer group becomes the last row.
                    If cerrar = True Then
                        Total = MakeDsTotal()
                        Total2 = MakeDsTotal2()
                        TotalBalance = MakeDsTotalBalance()
                        Total2Balance = MakeDsTotal2Balance()
                        MakeDsTotalizarAcumular(TotalBalance, Total2Balance)
                        MakeDsCerrar()
                    Else
                        ' A "T" line with no pending group close shows zeros, unless a block close
                        ' below replaces them.
                        Total = 0
                        Total2 = 0
                        TotalBalance = 0
                        Total2Balance = 0
                    End If
                    If acumulara = True Then
                        ' When a block closes, both the shown pair and the balance pair take the
                        ' block's totals. The block is popped, and its totals are then added to
                        ' the enclosing block, if there is one.
                        Total = MakeDsTotalAcumular()
                        Total2 = MakeDsTotal2Acumular()
                        TotalBalance = MakeDsTotalAcumular()
                        Total2Balance = MakeDsTotal2Acumular()
                        MakeDsCerrarAcumular()
                        MakeDsTotalizarAcumular(TotalBalance, Total2Balance)
                    End If

                    SubLinea = 1

                Case "E" 'Linea en Balanco y P&G
                    ' Writes a blank separator row with "." as text, no account code and SubLinea
                    ' 0.
                    Descripcion = "."
                    Total = 0
                    Total2 = 0
                    TotalBalance = 0
                    Total2Balance = 0
                    comparacuenta = ""
                    SubLinea = 0

                Case "F"
                    ' Besides being shown, the line's amounts are added to the innermost group's
                    ' balance pair, which that group reports when it closes.
                    MakeDsTotalizarBalance(SaldoNum, SaldoDec)
                    Descripcion = Descripcion
                    Total = SaldoNum
                    Total2 = SaldoDec
                    SubLinea = 0

                Case "+"
                    Descripcion = Descripcion
                    Total = SaldoNum
                    Total2 = SaldoDec
                    comparacuenta = ""
                    SubLinea = 0


                Case "-"
                    comparacuenta = ""
                    Descripcion = Descripcion
                    ' Negates the line's amounts; for example, SaldoNum 250 is shown as -250.
                    Total = SaldoNum * -1
                    Total2 = SaldoDec * -1
                    SubLinea = 0

            End Select

            If Not (Simbolo.Trim = "(") And Not (Simbolo.Trim = ")") And Not (Simbolo.Trim = "[") And Not (Simbolo.Trim = "]") Then
                FilaS = ds.Tables("Detalle").NewRow

                ' The first column set stays empty while a block is being closed, so block totals
                ' appear only in the second set.
                If Not (Omitir) And Not (acumulara) Then
                    FilaS("Campo1") = Descripcion
                    FilaS("Campo3") = comparacuenta

                    FilaS("Numero1") = Total
                    FilaS("Numero2") = Total2
                End If


                ' A group close also fills the second column set, including the balance pair, and
                ' then clears its flag.
                If cerrar Then
                    FilaS("Campo2") = Descripcion
                    FilaS("Campo4") = comparacuenta

                    FilaS("Numero3") = Total
                    FilaS("Numero4") = Total2
                    FilaS("Numero5") = TotalBalance
                    FilaS("Numero6") = Total2Balance
                    cerrar = False
                End If

                If acumulara Then
                    FilaS("Campo2") = Descripcion
                    FilaS("Campo4") = comparacuenta
                    FilaS("Numero3") = Total
                    FilaS("Numero4") = Total2
                    FilaS("Numero5") = TotalBalance
                    FilaS("Numero6") = Total2Balance
                    acumulara = False
                End If

                ' Numero11 marks rows whose line number, as last read, is 1 or 2.
                If linea2 = "1" Or linea2 = "2" Then
                    FilaS("Numero11") = 1
                End If

                ' Numero10 is 1 after a "T" total and 0 for E, F, + and -. Other symbols keep the
                ' previous value, which starts at 1.
                FilaS("Numero10") = SubLinea

                ds.Tables("Detalle").Rows.Add(FilaS)
            End If

        End While

        ' Closes both connections opened at the start before returning the filled DataSet.
        ser.Cerrar(cnn)
        ser.Cerrar(cnn2)

        Return ds

    End Function


#End Region


End Class
