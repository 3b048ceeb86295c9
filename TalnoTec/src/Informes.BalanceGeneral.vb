' Builds two accounting reports as DataSets, a balance sheet and an income statement, and provides
' string helpers that reformat numeric text. Each report loads a DataSet layout from an XML file,
' then walks prefix-defined groups of the chart of accounts. For each account it runs a second
' query that totals debits and credits over a date range. Rows with a nonzero balance go into the
' Detalle table, indented by level. Both reports share the class fields ds, cnn, cnn2, cmd, cmd2,
' dar and dar2, so calls into this class must not overlap.
Imports System.data.sqlclient
Partial Public Class Informes

#Region " Informes Contables "

    ''' <summary>
    ''' Balance sheet for the Activo, Pasivo and Patrimonio account groups, returned in ds. Each
    ''' group's prefix becomes a 13-character account range. An outer reader lists the company's
    ''' accounts in that range in padded-code order. For each account, an inner query totals its
    ''' postings and those of its subaccounts within Desde..Hasta. A signed balance follows from
    ''' whichever prefix the account number starts with, and accounts at or above HastaNivel with a
    ''' nonzero balance become Detalle rows. Errors are swallowed, and whatever ds holds so far is
    ''' returned.
    ''' </summary>
    Public Function InfBalandeDeSituacion(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Desde As String, ByVal Hasta As String, ByVal Activo As String, ByVal Pasivo As String, ByVal Ingresos As String, ByVal Egresos As String, ByVal Resultados As String, ByVal Patrimonio As String, ByVal Futuro1 As String, ByVal Futuro2 As String, ByVal DesdeNivel As String, ByVal HastaNivel As String) As DataSet
        ' ds is a class field reused across calls, so the previous report's DataSet is discarded
        ' before the layout is reloaded from Direccion. The file must define Detalle and Cabecera
        ' tables; ReadXml sits outside the Try, so a bad path or file propagates to the caller.
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)
        Dim cta, f4, f3, CuentaD, CuentaH, nombre, cadena, fila, des, Mes2, Mes, Comp As String
        Dim canti, saldo, Sumas, Sumas2, tab4, a, ctasi As Decimal
        Dim fm1 As DataRow

        Dim b, I, X, Y, Proy, Cont As Integer
        Dim objBD, objBD2 As BD.ABD
        Try

            ' Two connections are needed because dar stays open on cnn while each per-account
            ' total runs. SqlClient allows only one open reader per connection unless MARS is
            ' enabled.
            objBD = New BD.ABD

            cnn = objBD.Abrir

            objBD2 = New BD.ABD
            cnn2 = objBD2.Abrir

            Cont = 0

            ds.Tables("Detalle").Clear()
            ds.Tables("Cabecera").Clear()

            Cont = 0

            ' Pass 0 covers Activo, pass 1 Pasivo and pass 2 Patrimonio; each pass uses the same
            ' prefix for both ends of the range.
            For X = 0 To 2
                Try

                    If X = 0 Then
                        CuentaD = Activo
                        CuentaH = Activo
                    ElseIf X = 1 Then
                        CuentaD = Pasivo
                        CuentaH = Pasivo
                    ElseIf X = 2 Then
                        CuentaD = Patrimonio
                        CuentaH = Patrimonio
                    End If

                    ' Pads the lower bound with zeros to 13 characters: the loop runs from the
                    ' current length to 12. For example, "1" gets 12 zeros and becomes
                    ' "1000000000000", and "110" gets 10. A 13-character value is left as is, and
                    ' longer values are never padded.
                    If Microsoft.VisualBasic.Len(CuentaD) < 14 Then
                        For I = Microsoft.VisualBasic.Len(CuentaD) To 12
                            CuentaD &= "0"
                        Next

                    End If
                    ' Pads the upper bound with nines the same way, so "1" becomes "1999999999999"
                    ' and the range covers every account whose padded code starts with the prefix.
                    If Microsoft.VisualBasic.Len(CuentaH) < 14 Then
                        For I = Microsoft.VisualBasic.Len(CuentaH) To 12
                            CuentaH &= "9"
                        Next
                    End If

                    ' T-SQL preamble that copies the five @p parameters into local variables. It
                    ' is prepended to both queries, so both commands must supply all five
                    ' parameters even when a query does not use them.
                    cadena = " DECLARE @TransporteDebe decimal(13,5), @TransporteHaber decimal(13,5),  " & _
                    " @TransporteSaldoDebe decimal(13,5), @Desde datetime, @Hasta datetime, @TransporteSaldoHaber " & _
                    "decimal(13,5), " & _
                    " @CuentaDesde varchar(25), @CuentaHasta varchar(25), @Empre  numeric(9) " & _
                    " set @Empre 		= @pEmpre		" & _
                    " set @Desde		= @pDesde 		" & _
                    " set @Hasta		= @pHasta		" & _
                    " set @CuentaDesde	= @pCuentaDesde 	 " & _
                    "   set @CuentaHasta	= @pCuentaHasta        "


                    ' Lists the company's accounts whose padded code falls in the inclusive range,
                    ' ordered by that padded code. Only numbers of length 1, 3, 5, 7 or 10 are
                    ' padded to 13 characters; any other length yields NULL, fails both
                    ' comparisons and is left out. Padding makes parents sort before children,
                    ' e.g. "1" → "1000000000000" comes before "110" → "1100000000000".
                    sql = cadena & " /*Todas las cuentas asentables de mi Plan de Cuentas*/ " & _
             " select c.codplancuenta, c.numplancuenta, rtrim(c.desplancuenta) as Desplancuenta, c.NIVELCUENTA as Nivel, " & _
             " (select case len(ppp.numplancuenta) " & _
             "when 1 then cast(ppp.numplancuenta as varchar(18)) + '000000000000' " & _
             "when 3 then cast(ppp.numplancuenta as varchar(18)) + '0000000000' " & _
             "when 5 then cast(ppp.numplancuenta as varchar(18)) + '00000000' " & _
             "when 7 then cast(ppp.numplancuenta as varchar(18)) + '000000' " & _
             "when 10 then cast(ppp.numplancuenta as varchar(18)) + '000' end as Cuenta " & _
             "from plancuentas ppp " & _
             "where ppp.codempresa = @Empre and ppp.codplancuenta = c.codplancuenta) as " & _
             " Cuenta " & _
             " from plancuentas c " & _
             "where c.codempresa = @Empre  " & _
             " and (select case len(p.numplancuenta) " & _
             "when 1 then cast(p.numplancuenta as varchar(18)) + '000000000000' " & _
             "when 3 then cast(p.numplancuenta as varchar(18)) + '0000000000' " & _
             "when 5 then cast(p.numplancuenta as varchar(18)) + '00000000' " & _
             "when 7 then cast(p.numplancuenta as varchar(18)) + '000000' " & _
             "when 10 then cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta " & _
             "from plancuentas p " & _
             "where p.codempresa = @Empre and p.codplancuenta = c.codplancuenta " & _
             ") >= @CuentaDesde  " & _
             " and (select case len(p.numplancuenta) " & _
             "when 1 then cast(p.numplancuenta as varchar(18)) + '000000000000' " & _
             "when 3 then cast(p.numplancuenta as varchar(18)) + '0000000000' " & _
             "when 5 then cast(p.numplancuenta as varchar(18)) + '00000000' " & _
             "when 7 then cast(p.numplancuenta as varchar(18)) + '000000' " & _
             "when 10 then cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta " & _
             "from plancuentas p " & _
             "where p.codempresa = @Empre and p.codplancuenta = c.codplancuenta " & _
             ") <= @CuentaHasta  " & _
             "group by c.codplancuenta, c.NUMPLANCUENTA, c.DESPLANCUENTA, c.NIVELCUENTA " & _
             " Order by Cuenta 	"

                    cmd = New SqlCommand(sql, cnn)
                    ' Supplies @pEmpre, @pDesde, @pHasta and the padded account range referenced
                    ' by the preamble.
                    AgregarParametrosInforme(cmd, EmpCodigo, Desde, Hasta, CuentaD, CuentaH)
                    dar = cmd.ExecuteReader

                    Try


                        While dar.Read

                            ' Totals debits and credits for every posting whose account's padded
                            ' code starts with this account's raw number, within the inclusive
                            ' date range, so a parent's totals include all its subaccounts.
                            ' Grouping by company gives one row, or no row when nothing was
                            ' posted, in which case the account produces no output.
                            Mes2 = cadena & _
                            "  select sum(d.ImporteD) as SumasDebe, Sum(ImporteH) as SumasHaber " & _
                            "  from detasiento d, asientos a where a.codempresa = " & EmpCodigo & _
                            " and a.codasiento = d.codasiento AND  " & _
                            " (select case len(ppp.numplancuenta) " & _
                            "when 1 then cast(ppp.numplancuenta as varchar(18)) + '000000000000' " & _
                            "when 3 then cast(ppp.numplancuenta as varchar(18)) + '0000000000' " & _
                            "when 5 then cast(ppp.numplancuenta as varchar(18)) + '00000000' " & _
                            "when 7 then cast(ppp.numplancuenta as varchar(18)) + '000000' " & _
                            "when 10 then cast(ppp.numplancuenta as varchar(18)) + '000' end as Cuenta " & _
                            "from plancuentas ppp " & _
                            "where ppp.codempresa = @Empre and ppp.codplancuenta = d.codplancuenta) " & _
                            " LIKE @pNumPlanCuenta  + '%' AND " & _
                            "(a.fechaasiento between @Desde and @hasta) " & _
                            " GROUP BY a.codempresa "


                            cmd2 = New SqlCommand(Mes2, cnn2)
                            AgregarParametrosInforme(cmd2, EmpCodigo, Desde, Hasta, CuentaD, CuentaH)
                            ' The raw account number is the LIKE prefix. For example, "110"
                            ' becomes '110%', which matches the padded codes of 110 and of every
                            ' account beneath it.
                            cmd2.Parameters.AddWithValue("@pNumPlanCuenta", dar("NumPlanCuenta").ToString())
                            dar2 = cmd2.ExecuteReader
                            Try
                                ' Totals and balance restart for each account so a previous
                                ' account's figures cannot leak into this one.
                                Sumas = 0
                                saldo = 0

                                While dar2.Read

                                    fm1 = ds.Tables("Detalle").NewRow

                                    Comp = dar("DesPlanCuenta")

                                    Proy = dar("Nivel")
                                    ' A NULL total cannot be converted to Decimal. The resulting
                                    ' exception is swallowed by the Catch paired with dar2's Try,
                                    ' and that account is skipped.
                                    Sumas = dar2("SumasDebe")
                                    Sumas2 = dar2("SumasHaber")

                                    ' Substring throws when the account number is shorter than the
                                    ' prefix being tested. The empty Catch then leaves saldo at 0,
                                    ' so the row is dropped.
                                    Try
                                        cta = dar("NUMPLANCUENTA")
                                        ' Decides the sign by comparing the account's leading
                                        ' digits with each prefix, Ingresos first, using Val on
                                        ' both sides. For Ingresos, Pasivo and Patrimonio the
                                        ' balance is credits minus debits.
                                        Orden = Microsoft.VisualBasic.Val(cta.Substring(0, Microsoft.VisualBasic.Len(Ingresos)))
                                        If Orden = Microsoft.VisualBasic.Val(Ingresos) Then
                                            saldo = Convert.ToDecimal(Sumas2) - Convert.ToDecimal(Sumas)
                                        Else
                                            cta = dar("NUMPLANCUENTA")
                                            Orden = Microsoft.VisualBasic.Val(cta.Substring(0, Microsoft.VisualBasic.Len(Activo)))

                                            ' Asset accounts use debits minus credits. For
                                            ' example, with Activo "1", account "1103" with debits
                                            ' 500 and credits 200 gets saldo 300. An account
                                            ' matching no prefix keeps saldo 0 and is not written.
                                            If Orden = Microsoft.VisualBasic.Val(Activo) Then
                                                saldo = Convert.ToDecimal(Sumas) - Convert.ToDecimal(Sumas2)
                                            Else
                                                Orden = Microsoft.VisualBasic.Val(cta.Substring(0, Microsoft.VisualBasic.Len(Pasivo)))
                                                If Orden = Microsoft.VisualBasic.Val(Pasivo) Then
                                                    saldo = Convert.ToDecimal(Sumas2) - Convert.ToDecimal(Sumas)
                                                Else
                                                    Orden = Microsoft.VisualBasic.Val(cta.Substring(0, Microsoft.VisualBasic.Len(Patrimonio)))
                                                    If Orden = Microsoft.VisualBasic.Val(Patrimonio) Then
                                                        saldo = Convert.ToDecimal(Sumas2) - Convert.ToDecimal(Sumas)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Catch
                                    Finally

                                    End Try

                                    ' HastaNivel is a string compared with an Integer, so it is
                                    ' converted to a number. A non-numeric value throws, and the
                                    ' surrounding Catch skips the account. Deeper levels are left
                                    ' out of the report.
                                    If Proy <= HastaNivel Then
                                        ' Zero balances are omitted, which also covers accounts
                                        ' that matched no prefix.
                                        If saldo <> 0 Then
                                            Sumas = 0
                                            Sumas2 = 0
                                            ' Space-filled template. Each level inserts the
                                            ' description at 4 × (level − 1) characters, so level
                                            ' 1 starts at 0 and level 3 at 8, which produces the
                                            ' indentation. Insert shifts the spaces right instead
                                            ' of overwriting them.
                                            fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "

                                            b = Microsoft.VisualBasic.Len(Microsoft.VisualBasic.Str(saldo))
                                            Select Case Proy
                                                Case 1
                                                    ' A level-1 row is a heading: it carries no amount,
                                                    ' and its description is remembered in nombre.
                                                    fm1.Item("Campo1") = Comp

                                                    nombre = Comp
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(0, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Campo3") = fila
                                                Case 2
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(4, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Campo3") = fila
                                                    ' Level 2 fills both its own column and Numero1.
                                                    fm1.Item("Numero2") = saldo

                                                    fm1.Item("Numero1") = saldo
                                                    ' Tab4 keeps the first nonzero level-2 balance of
                                                    ' the current group. Level-5 rows copy it into
                                                    ' Numero1, and it is reset after each group.
                                                    If Tab4 = 0 Then
                                                        Tab4 = saldo
                                                    End If

                                                Case 3
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(8, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Numero3") = saldo
                                                    fm1.Item("Campo3") = fila
                                                Case 4
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(12, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Numero4") = saldo
                                                    fm1.Item("Campo3") = fila
                                                Case 5
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(16, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Campo3") = fila
                                                    fm1.Item("Numero5") = saldo
                                                    ' Level-5 rows show the group's first level-2
                                                    ' balance in Numero1 beside their own balance in
                                                    ' Numero5.
                                                    fm1.Item("Numero1") = Tab4
                                            End Select
                                            fm1.Item("Campo1") = nombre
                                            ' The row is added before the header fields are
                                            ' filled. Because fm1 is the same DataRow that now
                                            ' sits in the table, the later assignments still land
                                            ' in Detalle.
                                            ds.Tables("Detalle").Rows.Add(fm1)
                                            fm1.Item("Campo10") = EmpDescripcion

                                            fm1.Item("Campo11") = Desde
                                            fm1.Item("Campo12") = Hasta
                                            fm1.Item("Campo13") = DesdeNivel
                                            fm1.Item("Campo14") = HastaNivel

                                            ' Reset after writing so the next row starts from
                                            ' zero.
                                            saldo = 0
                                        End If
                                    End If
                                End While

                            Catch
                            Finally
                                ' Closing the inner reader frees cnn2 for the next account's
                                ' query, even when an exception ended the loop.
                                dar2.Close()
                            End Try

                        End While
                    Catch
                    Finally
                        ' Closing the outer reader frees cnn for the next group's account query.
                        dar.Close()

                    End Try
                Catch
                Finally
                End Try
                ' Tab4 is scoped to one group, so a group's level-5 rows never show another
                ' group's level-2 balance.
                Tab4 = 0

            Next
        Catch
        Finally
            ' Connections are closed in Finally, whether or not a step failed. Because the inner
            ' Catches are empty, a failed group or account simply leaves ds partially filled.
            If objBD IsNot Nothing AndAlso cnn IsNot Nothing Then
                objBD.Cerrar(cnn)
            End If

            If objBD2 IsNot Nothing AndAlso cnn2 IsNot Nothing Then
                objBD2.Cerrar(cnn2)
            End If
        End Try

        Return ds

    End Function
    ''' <summary>
    ''' Income statement for the Ingresos and Egresos groups, returned in ds. The account range,
    ''' per-account totals and row layout follow InfBalandeDeSituacion. There are three differences:
    ''' the first account with postings in each group is forced to level 1 as the heading, the
    ''' amount shown is the gross credit or debit total rather than the net balance, and Campo1
    ''' carries "INGRESOS" or "EGRESOS". Errors are swallowed, and the partially filled ds is
    ''' returned.
    ''' </summary>
    Public Function InfEstadoDeResultados(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Desde As String, ByVal Hasta As String, ByVal Activo As String, ByVal Pasivo As String, ByVal Ingresos As String, ByVal Egresos As String, ByVal Resultados As String, ByVal Patrimonio As String, ByVal Futuro1 As String, ByVal Futuro2 As String, ByVal Inicio As String, ByVal Fin As String, ByVal DesdeNivel As String, ByVal HastaNivel As String) As DataSet
        ' The shared ds field is replaced with a fresh DataSet loaded from the XML layout at
        ' Direccion, which must contain Detalle and Cabecera.
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)
        Dim cta, f4, f3, CuentaD, CuentaH, nombre, cadena, fila, des, Mes2, Mes, Comp As String
        Dim canti, saldo, Sumas, Sumas2, tab4, a, ctasi As Decimal
        Dim fm1 As DataRow

        Dim b, I, X, Y, Proy, Cont, sw As Integer
        Dim objBD, objBD2 As BD.ABD
        Try

            objBD = New BD.ABD

            cnn = objBD.Abrir
            ' A second connection lets the per-account totals run while the account reader is
            ' still open on cnn.
            objBD2 = New BD.ABD
            cnn2 = objBD2.Abrir
            Cont = 0
            sw = 0
            ds.Tables("Detalle").Clear()
            ds.Tables("Cabecera").Clear()

            Cont = 0

            ' Pass 0 covers Ingresos and pass 1 Egresos. X is also used below to choose the amount
            ' column and the heading text.
            For X = 0 To 1
                ' sw marks whether this group has produced its first posted account yet, so it is
                ' reset for each group.
                sw = 0

                Try

                    If X = 0 Then
                        CuentaD = Ingresos
                        CuentaH = Ingresos
                    Else
                        CuentaD = Egresos
                        CuentaH = Egresos
                    End If

                    ' Pads the prefix with zeros to 13 characters for the lower bound, e.g. "4"
                    ' becomes "4000000000000".
                    If Microsoft.VisualBasic.Len(CuentaD) < 14 Then
                        For I = Microsoft.VisualBasic.Len(CuentaD) To 12
                            CuentaD &= "0"
                        Next

                    End If
                    ' Pads with nines for the upper bound, so the range spans every account whose
                    ' padded code starts with the prefix.
                    If Microsoft.VisualBasic.Len(CuentaH) < 14 Then
                        For I = Microsoft.VisualBasic.Len(CuentaH) To 12
                            CuentaH &= "9"
                        Next
                    End If

                    cadena = " DECLARE @TransporteDebe decimal(13,5), @TransporteHaber decimal(13,5),  " & _
                    " @TransporteSaldoDebe decimal(13,5), @Desde datetime, @Hasta datetime, @TransporteSaldoHaber " & _
                    "decimal(13,5), " & _
                    " @CuentaDesde varchar(25), @CuentaHasta varchar(25), @Empre  numeric(9) " & _
                    " set @Empre 		= @pEmpre		" & _
                    " set @Desde		= @pDesde 		" & _
                    " set @Hasta		= @pHasta		" & _
                    " set @CuentaDesde	= @pCuentaDesde 	 " & _
                    "   set @CuentaHasta	= @pCuentaHasta        "


                    ' Same account listing as the balance sheet: only numbers of length 1, 3, 5, 7
                    ' or 10 are padded and can fall inside the range, ordered so parents come
                    ' before children.
                    sql = cadena & " /*Todas las cuentas asentables de mi Plan de Cuentas*/ " & _
             " select c.codplancuenta, c.numplancuenta, rtrim(c.desplancuenta) as Desplancuenta, c.NIVELCUENTA as Nivel, " & _
             " (select case len(ppp.numplancuenta) " & _
             "when 1 then cast(ppp.numplancuenta as varchar(18)) + '000000000000' " & _
             "when 3 then cast(ppp.numplancuenta as varchar(18)) + '0000000000' " & _
             "when 5 then cast(ppp.numplancuenta as varchar(18)) + '00000000' " & _
             "when 7 then cast(ppp.numplancuenta as varchar(18)) + '000000' " & _
             "when 10 then cast(ppp.numplancuenta as varchar(18)) + '000' end as Cuenta " & _
             "from plancuentas ppp " & _
             "where ppp.codempresa = @Empre and ppp.codplancuenta = c.codplancuenta) as " & _
             " Cuenta " & _
             " from plancuentas c " & _
             "where c.codempresa = @Empre  " & _
             " and (select case len(p.numplancuenta) " & _
             "when 1 then cast(p.numplancuenta as varchar(18)) + '000000000000' " & _
             "when 3 then cast(p.numplancuenta as varchar(18)) + '0000000000' " & _
             "when 5 then cast(p.numplancuenta as varchar(18)) + '00000000' " & _
             "when 7 then cast(p.numplancuenta as varchar(18)) + '000000' " & _
             "when 10 then cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta " & _
             "from plancuentas p " & _
             "where p.codempresa = @Empre and p.codplancuenta = c.codplancuenta " & _
             ") >= @CuentaDesde  " & _
             " and (select case len(p.numplancuenta) " & _
             "when 1 then cast(p.numplancuenta as varchar(18)) + '000000000000' " & _
             "when 3 then cast(p.numplancuenta as varchar(18)) + '0000000000' " & _
             "when 5 then cast(p.numplancuenta as varchar(18)) + '00000000' " & _
             "when 7 then cast(p.numplancuenta as varchar(18)) + '000000' " & _
             "when 10 then cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta " & _
             "from plancuentas p " & _
             "where p.codempresa = @Empre and p.codplancuenta = c.codplancuenta " & _
             ") <= @CuentaHasta  " & _
             "group by c.codplancuenta, c.NUMPLANCUENTA, c.DESPLANCUENTA, c.NIVELCUENTA " & _
             " Order by Cuenta 	"

                    cmd = New SqlCommand(sql, cnn)
                    AgregarParametrosInforme(cmd, EmpCodigo, Desde, Hasta, CuentaD, CuentaH)
                    dar = cmd.ExecuteReader

                    Try


                        While dar.Read

                            ' Totals postings of this account and its subaccounts by LIKE prefix
                            ' within the date range. The company here is filtered through @empre,
                            ' and the query returns no row when nothing was posted.
                            Mes2 = cadena & _
                            "  select sum(d.ImporteD) as SumasDebe, Sum(ImporteH) as SumasHaber " & _
                            "  from detasiento d, asientos a where a.codempresa = @empre " & _
                            " and a.codasiento = d.codasiento AND  " & _
                            " (select case len(ppp.numplancuenta) " & _
                            "when 1 then cast(ppp.numplancuenta as varchar(18)) + '000000000000' " & _
                            "when 3 then cast(ppp.numplancuenta as varchar(18)) + '0000000000' " & _
                            "when 5 then cast(ppp.numplancuenta as varchar(18)) + '00000000' " & _
                            "when 7 then cast(ppp.numplancuenta as varchar(18)) + '000000' " & _
                            "when 10 then cast(ppp.numplancuenta as varchar(18)) + '000' end as Cuenta " & _
                            "from plancuentas ppp " & _
                            "where ppp.codempresa = @Empre and ppp.codplancuenta = d.codplancuenta) " & _
                            " LIKE @pNumPlanCuenta  + '%' AND " & _
                            "(a.fechaasiento between @Desde and @hasta) " & _
                            " GROUP BY a.codempresa "


                            cmd2 = New SqlCommand(Mes2, cnn2)
                            AgregarParametrosInforme(cmd2, EmpCodigo, Desde, Hasta, CuentaD, CuentaH)
                            ' The raw account number is the prefix for LIKE, so a parent's totals
                            ' include every account beneath it.
                            cmd2.Parameters.AddWithValue("@pNumPlanCuenta", dar("NumPlanCuenta").ToString())
                            dar2 = cmd2.ExecuteReader
                            Try

                                Sumas = 0
                                saldo = 0
                                While dar2.Read

                                    fm1 = ds.Tables("Detalle").NewRow

                                    Comp = dar("DesPlanCuenta")

                                    Proy = dar("Nivel")
                                    ' A NULL total throws on conversion, and the Catch paired with
                                    ' dar2's Try then skips the account.
                                    Sumas = dar2("SumasDebe")
                                    Sumas2 = dar2("SumasHaber")


                                    ' Income accounts take credits minus debits and expense
                                    ' accounts debits minus credits. An account shorter than a
                                    ' prefix makes Substring throw, which leaves saldo at 0.
                                    Try
                                        cta = dar("NUMPLANCUENTA")

                                        Orden = Microsoft.VisualBasic.Val(cta.Substring(0, Microsoft.VisualBasic.Len(Ingresos)))
                                        If Orden = Microsoft.VisualBasic.Val(Ingresos) Then
                                            saldo = Convert.ToDecimal(Sumas2) - Convert.ToDecimal(Sumas)
                                        Else

                                            Orden = Microsoft.VisualBasic.Val(cta.Substring(0, Microsoft.VisualBasic.Len(Egresos)))

                                            If Orden = Microsoft.VisualBasic.Val(Egresos) Then
                                                saldo = Convert.ToDecimal(Sumas) - Convert.ToDecimal(Sumas2)
                                            End If
                                        End If
                                    Catch
                                    Finally

                                    End Try

                                    ' The net balance only decides whether the account is shown.
                                    ' The displayed amount is replaced by gross credits for income
                                    ' or gross debits for expenses. For example, credits 1000 and
                                    ' debits 200 give net 800, which is nonzero, so 1000 is shown.
                                    If saldo <> 0 Then
                                        If X = 0 Then
                                            saldo = Sumas2
                                        Else
                                            saldo = Sumas
                                        End If
                                    End If

                                    ' The first account read in each group is treated as level 1
                                    ' whatever its stored level. This happens even when its
                                    ' balance is zero, in which case no heading row is written.
                                    If sw = 0 Then
                                        Proy = 1
                                        sw = 1
                                    End If

                                    ' HastaNivel is converted to a number for the comparison. A
                                    ' non-numeric value throws, and the account is skipped.
                                    If Proy <= HastaNivel Then
                                        If saldo <> 0 Then
                                            Sumas = 0
                                            Sumas2 = 0
                                            fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "

                                            b = Microsoft.VisualBasic.Len(Microsoft.VisualBasic.Str(saldo))
                                            Select Case Proy
                                                Case 1
                                                    ' des is set only when a level-1 row is written.
                                                    ' Later rows reuse it, including rows of the next
                                                    ' group until that group writes its own level-1 row.
                                                    If X = 0 Then
                                                        des = "INGRESOS"
                                                    Else
                                                        des = "EGRESOS"

                                                    End If

                                                    fm1.Item("Campo1") = Comp
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    ' Level 1 starts at column 0; each deeper level
                                                    ' inserts four more spaces before the description.
                                                    fila = fila.Insert(0, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Campo3") = fila
                                                Case 2
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(4, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Campo3") = fila
                                                    ' Level 2 writes its amount to both Numero2 and
                                                    ' Numero1.
                                                    fm1.Item("Numero2") = saldo
                                                    fm1.Item("Numero1") = saldo
                                                    ' Tab4 keeps the group's first nonzero level-2
                                                    ' amount for reuse in level-5 rows.
                                                    If Tab4 = 0 Then
                                                        Tab4 = saldo
                                                    End If
                                                Case 3
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(8, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Numero3") = saldo
                                                    fm1.Item("Campo3") = fila
                                                Case 4
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(12, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Numero4") = saldo
                                                    fm1.Item("Campo3") = fila
                                                Case 5
                                                    fila = "                                                                                                                 " & _
                                            "                                                                                                                                                                  "
                                                    fila = fila.Insert(16, Comp)
                                                    fm1.Item("Campo2") = dar("NUMPLANCUENTA")
                                                    fm1.Item("Campo3") = fila
                                                    fm1.Item("Numero5") = saldo
                                                    ' Level-5 rows repeat the group's first level-2
                                                    ' amount in Numero1.
                                                    fm1.Item("Numero1") = Tab4
                                            End Select
                                            ' Campo1 gets the group heading, not the account
                                            ' description, which stays in Campo3.
                                            fm1.Item("Campo1") = des
                                            ' The header fields are set after Add; they still
                                            ' reach the table because fm1 is the row the table
                                            ' holds.
                                            ds.Tables("Detalle").Rows.Add(fm1)

                                            fm1.Item("Campo10") = EmpDescripcion

                                            fm1.Item("Campo11") = Desde
                                            fm1.Item("Campo12") = Hasta
                                            fm1.Item("Campo13") = DesdeNivel
                                            fm1.Item("Campo14") = HastaNivel

                                            saldo = 0
                                        End If
                                    End If
                                End While

                            Catch
                            Finally
                                ' Closing dar2 here frees cnn2 for the next account's totals
                                ' query.
                                dar2.Close()
                            End Try

                        End While
                    Catch
                    Finally
                        dar.Close()

                    End Try
                Catch
                Finally
                End Try
                ' Clears the level-2 amount so the next group starts without one.
                Tab4 = 0

            Next

        Catch
        Finally
            ' Both connections are closed through their owning objects, even after a swallowed
            ' error.
            If objBD IsNot Nothing AndAlso cnn IsNot Nothing Then
                objBD.Cerrar(cnn)
            End If
            If objBD2 IsNot Nothing AndAlso cnn2 IsNot Nothing Then
                objBD2.Cerrar(cnn2)
            End If
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Adds the five parameters that the shared preamble reads. Nothing strings become empty
    ''' strings, because a parameter whose value is Nothing is not sent to SQL Server and the query
    ''' would then fail with a missing parameter.
    ''' </summary>
    Private Sub AgregarParametrosInforme(ByVal Comando As SqlCommand, ByVal EmpCodigo As Long, ByVal Desde As String, ByVal Hasta As String, ByVal CuentaDesde As String, ByVal CuentaHasta As String)
        Comando.Parameters.AddWithValue("@pEmpre", EmpCodigo)
        Comando.Parameters.AddWithValue("@pDesde", If(Desde, ""))
        Comando.Parameters.AddWithValue("@pHasta", If(Hasta, ""))
        Comando.Parameters.AddWithValue("@pCuentaDesde", If(CuentaDesde, ""))
        Comando.Parameters.AddWithValue("@pCuentaHasta", If(CuentaHasta, ""))
    End Sub

#End Region


    ''' <summary>
    ''' Keeps only the characters of text that appear in ValidChars, in their original order. InStr
    ''' returns 0 for a character not in the set, which counts as False. For example, "1.234,5"
    ''' filtered by digits gives "12345". Empty text returns Nothing, and neither ByRef argument is
    ''' changed.
    ''' </summary>
    Public Shared Function FilterString(ByRef text As String, ByRef ValidChars As String) As String
        Dim Index As Integer
        Dim s As String
        For Index = 1 To Microsoft.VisualBasic.Len(text)
            If InStr(ValidChars, Microsoft.VisualBasic.Mid(text, Index, 1)) Then s = s & Microsoft.VisualBasic.Mid(text, Index, 1)
        Next Index
        ' Return the string. 
        FilterString = s
    End Function

    ''' <summary>
    ''' Keeps digits only, dropping signs and separators.
    ''' </summary>
    Public Shared Function SoloNumeros(ByVal Micadena As String) As String
        Dim validChars As String
        validChars = "0123456789"
        Return FilterString(Micadena, validChars)
    End Function

    ''' <summary>
    ''' Keeps digits, minus signs and commas.
    ''' </summary>
    Public Shared Function Numeros(ByVal Micadena As String) As String
        Dim validChars As String
        validChars = "-,0123456789"
        Return FilterString(Micadena, validChars)
    End Function

    ''' <summary>
    ''' Keeps digits, minus signs, commas and dots, as Texto needs before it normalises the
    ''' separator.
    ''' </summary>
    Public Shared Function NumerosCompletos(ByVal Micadena As String) As String
        Dim validChars As String
        validChars = "-,.0123456789"
        Return FilterString(Micadena, validChars)
    End Function

    ''' <summary>
    ''' Empty or Nothing input returns "". Otherwise every occurrence of cadena is replaced; an
    ''' empty cadena makes String.Replace throw.
    ''' </summary>
    Public Shared Function Reemplazar(ByVal micadena As String, ByVal cadena As String, ByVal Nuevo As String) As String
        If micadena = "" Then
            Return ""
        End If
        Return micadena.Replace(cadena, Nuevo)
    End Function

    ''' <summary>
    ''' Returns everything after the first "." and nothing before it, e.g. "1234.56" gives "56" and
    ''' "1.2.3" gives "2.3". With no dot, or a dot as the last character, the result is Nothing.
    ''' </summary>
    Public Function Decimales(ByVal letter As String) As String
        Dim dec, deci As String
        Dim a, z As Integer
        For a = 0 To Microsoft.VisualBasic.Len(letter) - 1
            If (letter.Substring(a, 1) = ".") Then
                a = a + 1
                For z = a To Microsoft.VisualBasic.Len(letter) - 1
                    deci = deci + letter.Substring(z, 1)
                Next
                dec = deci
                Exit For
            End If
        Next
        Return dec
    End Function

    ''' <summary>
    ''' Formats numeric text with "." as thousands separator and "," as decimal separator. For
    ''' example, "-1234567,89" is filtered, "," becomes ".", the digits after the dot are kept as
    ''' "89", and the integer part "1234567" is grouped from the right. The result is
    ''' "-1.234.567,89". Empty input returns Nothing.
    ''' </summary>
    Public Function Texto(ByVal letter As String) As String
        Dim Signo2, coma, num, Dece, Num2, ubi, NuS, paso As String
        Dim car, a, c, comas As Integer
        Dim Txn8_0, scop As String
        Dim inies As Integer
        Dim Txn7_0, buff As String
        Dim i As Integer
        Dim aaa, sig2, sig3 As String
        Dim Signo3 As String
        Dim sigg As String

        Signo2 = 2
        If letter <> "" Then

            ' Strips everything except digits, signs and separators, then turns commas into dots
            ' so Decimales and the integer split below see a single kind of separator.
            letter = NumerosCompletos(letter)
            letter = Reemplazar(letter, ",", ".")

            sig2 = ""
            ' A "-" anywhere in the text makes the result negative; the minus is always placed at
            ' the front.
            For a = 0 To Microsoft.VisualBasic.Len(letter) - 1
                If (letter.Substring(a, 1) = "-") Then
                    sig2 = "-"
                    Exit For
                End If
            Next
            sigg = sig2

            Dece = Decimales(letter)

            ' Decimales returns Nothing when there is no fractional part, and in VB Nothing equals
            ' "". So input without a fractional part, e.g. "1000", gets no comma.
            If Dece = "" Then
                coma = ""
            Else
                coma = ","
            End If

            '----sacar sin decimales---
            For a = 0 To Microsoft.VisualBasic.Len(letter) - 1
                If (letter.Substring(a, 1) = ".") Then
                    Exit For
                Else
                    num = num + letter.Substring(a, 1)
                End If
            Next
            '----sacar sin decimales---

            i = 0
            NuS = SoloNumeros(num)
            ' Walks the integer digits right to left and inserts a dot before every fourth digit.
            ' For example, "1234567" builds "567", then ".567", "4.567", "234.567" and finally
            ' "1.234.567".
            For a = Microsoft.VisualBasic.Len(NuS) To 1 Step -1
                If (i = 3) Then
                    Txn8_0 = "." + Txn8_0
                    i = 0
                End If
                Txn8_0 = NuS.Substring(a - 1, 1) + Txn8_0
                i = i + 1
            Next
            Num2 = Txn8_0

            ' Sign, grouped integer part, comma and decimals are joined; the function's implicit
            ' return variable carries the result to the Return below.
            paso = sigg + Num2 + coma + Dece
            Texto = paso
        Else

        End If
        Return Texto
    End Function

 End Class
