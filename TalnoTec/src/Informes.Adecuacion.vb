' Builds balance-sheet style report data from posted journal entries. CalculoAuxiliar combines
' results of Saldo over three date ranges, chosen by an action word and a sign. Cuentas returns an
' open reader over the chart of accounts whose padded code falls in a fixed range.
' AdecuacionBalanceGeneral walks the lines of report layout 1, reads each line's account and
' action code, sums debits and credits for amount lines, and fills the "Detalle" table of a
' DataSet loaded from an XML file. The variables cnn, cmd and dar are declared outside these
' methods and are reassigned by both Cuentas and AdecuacionBalanceGeneral, so a later call
' replaces an earlier call's references.
Option Strict Off
Option Explicit On
Imports BD
Imports System.Data.SqlClient
Imports Funcion

Partial Public Class Informes
    ''' <summary>
    ''' Returns a three-slot array in which slot 0 stays 0, and slots 1 and 2 hold element (1) of
    ''' Saldo's result for two period pairs. "Anterior" uses periods 2 and 3, "Actual" uses periods
    ''' 1 and 2, and "Variacion" uses differences of consecutive periods. Any other Accion leaves
    ''' both slots at 0. For example, with "Variacion", "+" and balances 500, 300 and 200 for
    ''' periods 1 to 3, the result is {0, 200, 100}; with any other sign it is {0, -200, -100}.
    ''' </summary>
    Public Function CalculoAuxiliar(ByVal EmpCodigo As Long, ByVal SucCodigo As Long, ByVal UsuCodigo As Long, ByVal Desde1 As String, ByVal Hasta1 As String, ByVal Desde2 As String, ByVal Hasta2 As String, ByVal Desde3 As String, ByVal Hasta3 As String, ByVal Activo As String, ByVal Pasivo As String, ByVal Ingresos As String, ByVal Egresos As String, ByVal Resultados As String, ByVal Patrimonio As String, ByVal Cuenta As String, ByVal Accion As String, ByVal Simbolo As String) As Decimal()
        ' Each bound is wrapped in single quotes with a time of day added, so the whole day is
        ' covered. For example, D becomes 'D 00:00:00.000' and the matching upper bound becomes 'D
        ' 23:59:59.999'. Saldo receives these quoted strings.
        Desde1 = "'" + Desde1 + " 00:00:00.000'"
        Hasta1 = "'" + Hasta1 + " 23:59:59.999'"
        Desde2 = "'" + Desde2 + " 00:00:00.000'"
        Hasta2 = "'" + Hasta2 + " 23:59:59.999'"
        Desde3 = "'" + Desde3 + " 00:00:00.000'"
        Hasta3 = "'" + Hasta3 + " 23:59:59.999'"
        Dim oVal2 As Decimal
        Dim oVal1 As Decimal
        Dim oSym As String
        Dim oAccount As String
        Dim CalculoAux As Decimal() = New Decimal(2) {}
        oVal1 = 0
        oVal2 = 0
        oAccount = Cuenta
        oSym = Simbolo
        Select Case Accion
            Case "Anterior"
                ' Simbolo is trimmed before the comparison, so " + " counts as plus. Any other
                ' value, including an empty one, subtracts the balance instead.
                If oSym.Trim = "+" Then
                    oVal1 = oVal1 + Saldo(oAccount, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                    oVal2 = oVal2 + Saldo(oAccount, EmpCodigo, SucCodigo, Desde3, Hasta3, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                Else
                    oVal1 = oVal1 - Saldo(oAccount, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                    oVal2 = oVal2 - Saldo(oAccount, EmpCodigo, SucCodigo, Desde3, Hasta3, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                End If
            Case "Actual"
                If oSym.Trim = "+" Then
                    oVal1 = oVal1 + Saldo(oAccount, EmpCodigo, SucCodigo, Desde1, Hasta1, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                    oVal2 = oVal2 + Saldo(oAccount, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                Else
                    oVal1 = oVal1 - Saldo(oAccount, EmpCodigo, SucCodigo, Desde1, Hasta1, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                    oVal2 = oVal2 - Saldo(oAccount, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1)
                End If
            Case "Variacion"
                If oSym.Trim = "+" Then
                    oVal1 = oVal1 + (Saldo(oAccount, EmpCodigo, SucCodigo, Desde1, Hasta1, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1) - Saldo(oAccount, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1))
                    oVal2 = oVal2 + (Saldo(oAccount, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1) - Saldo(oAccount, EmpCodigo, SucCodigo, Desde3, Hasta3, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1))
                Else
                    oVal1 = oVal1 - (Saldo(oAccount, EmpCodigo, SucCodigo, Desde1, Hasta1, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1) - Saldo(oAccount, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1))
                    oVal2 = oVal2 - (Saldo(oAccount, EmpCodigo, SucCodigo, Desde2, Hasta2, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1) - Saldo(oAccount, EmpCodigo, SucCodigo, Desde3, Hasta3, Activo, Pasivo, Patrimonio, Ingresos, Egresos, Resultados, 1, 1)(1))
                End If
        End Select
        CalculoAux(1) = oVal1
        CalculoAux(2) = oVal2
        Return CalculoAux
    End Function

    ''' <summary>
    ''' Returns a reader opened with CloseConnection, so the caller must close it, and closing it
    ''' also closes cnn.
    ''' </summary>
    Public Function Cuentas(ByVal EmpCodigo As Long, ByVal Desde As String, ByVal Hasta As String) As SqlDataReader
        cnn = ser.Abrir
        Dim CuentaDesde As String = "1"
        Dim CuentaHasta As String = "2"

        ' The loop runs from the current length to 12, which appends 12 characters to the
        ' one-digit start. This gives "1000000000000" and "2999999999999", 13 characters each, the
        ' same width the query pads account numbers to.
        If Len(CuentaDesde) < 14 Then
            For IndexZero As Integer = Len(CuentaDesde) To 12
                CuentaDesde = CuentaDesde & "0"
            Next IndexZero
        End If

        If Len(CuentaHasta) < 14 Then
            For IndexZero As Integer = Len(CuentaHasta) To 12
                CuentaHasta = CuentaHasta & "9"
            Next IndexZero
        End If

        ' Each account number is padded to 13 characters according to its length, which must be 1,
        ' 3, 5, 7 or 10. Any other length yields NULL from the CASE, so that account fails both
        ' range tests and is left out. The range keeps padded codes from "1000000000000" to
        ' "2999999999999" by string comparison, meaning codes that start with 1 or 2, ordered by
        ' the padded code.
        Dim str1 As String = " DECLARE @TransporteDebe decimal(13,5), @TransporteHaber decimal(13,5), " & _
                          "   @Inicio datetime, @Fin datetime,  " & _
                          " @TransporteSaldoDebe decimal(13,5), @Desde datetime, @Hasta datetime, " & _
                          "@TransporteSaldoHaber decimal(13,5), " & _
                          "  @CuentaDesde varchar(25), @CuentaHasta varchar(25), @Empre  numeric(9) " & _
                          "  set @Empre 		= " & EmpCodigo & _
                          "	 set @CuentaDesde	= '" & CuentaDesde & "' " & _
                          " 	 set @CuentaHasta	= '" & CuentaHasta & "' " & _
                          " 	       /*Todas las cuentas asentables de mi Plan de Cuentas*/ " & _
                          "  select c.codplancuenta, c.numplancuenta, " & _
                          "rtrim(c.desplancuenta) as Desplancuenta, " & _
                          " c.NivelCuenta,  " & _
                          " (select case len(ppp.numplancuenta) when 1 then " & _
                          "cast(ppp.numplancuenta as varchar(18)) + '000000000000' when 3 then " & _
                          "cast(ppp.numplancuenta as varchar(18)) + '0000000000' when 5 then " & _
                          "cast(ppp.numplancuenta as varchar(18)) + '00000000' when 7 then " & _
                          "cast(ppp.numplancuenta as varchar(18)) + '000000' when 10 then " & _
                          "cast(ppp.numplancuenta as varchar(18)) + '000' end as Cuenta from plancuentas ppp" & _
                          " where ppp.codempresa = @Empre and ppp.codplancuenta = c.codplancuenta) as  Cuenta" & _
                          "   from plancuentas c where c.codempresa = @Empre " & _
                          "						    and (select case len(p.numplancuenta) when 1 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '000000000000' when 3 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '0000000000' when 5 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '00000000' when 7 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '000000' when 10 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta from plancuentas p" & _
                          " where p.codempresa = @Empre and " & _
                          "p.codplancuenta = c.codplancuenta ) >= @CuentaDesde " & _
                          "  and (select case len(p.numplancuenta) when 1 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '000000000000' when 3 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '0000000000' when 5 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '00000000' when 7 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '000000' when 10 then " & _
                          "cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta from plancuentas p" & _
                          " where p.codempresa = @Empre and " & _
                          "p.codplancuenta = c.codplancuenta ) <= @CuentaHasta " & _
                          "  Order by Cuenta "

        cmd = New SqlCommand(str1, cnn)
        dar = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Return dar
    End Function
    Public Function AdecuacionBalanceGeneral(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                                       ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
                                       ByVal Desde As String, ByVal Hasta As String, _
                                       ByVal Inicio As String, ByVal Fin As String, _
                                       ByVal Activo As String, ByVal Pasivo As String, _
                                       ByVal Patrimonio As String) As DataSet
        ' contador is written to Numero3 of rows. It advances only on an "E" line while flag is
        ' set, and on a ")" line.
        Dim contador As Long = 1
        Dim Descripcion As String
        Dim Accion As String
        Dim Cuenta As String
        Dim Grupo As Boolean
        Dim EsPatrimonio As Boolean
        Dim flag As Boolean
        Dim Sql As String
        Dim Sql2 As String
        Dim Sql3 As String
        ' ContadorClave starts at 1, rises on each "((" line, and is stored in Numero9 of tagged
        ' rows.
        Dim ContadorClave As Long = 1
        Dim SaldoStack As Decimal
        Dim SaldoBalanceAuxAcumulador As Decimal
        Dim SaldoBalanceAuxTotalGeneral As Decimal
        Dim SaldoBalanceAuxTransporteAcumulador As Decimal
        Dim AccionT As Decimal
        Dim SaldoBalanceAux As Decimal
        Dim Dr As DataRow
        Dim AdecuacionCabeceraDescripcion As String
        Dim AdecuacionCabeceraCuenta As String

        Dim debe As Decimal
        Dim haber As Decimal

        ' flag decides whether title, blank and tag rows are written. An Activo or Pasivo title
        ' line clears it, "((" sets it again, and "))" clears it.
        flag = True

        '1) Remove all existing data
        ds.Dispose()

        '2) Create a new empty table
        ds = New DataSet

        '3) read the schema into the table
        ds.ReadXml(Direccion)

        ' Clear removes any rows the XML brought into Detalle while keeping its columns.
        ds.Tables("Detalle").Clear()

        ' Two connections are needed because cnn keeps the outer reader open while every inner
        ' command runs on cnn2. An ADO.NET connection cannot run a second command while one of its
        ' readers is still open.
        cnn = ser.Abrir
        cnn2 = ser.Abrir

        Sql = "SELECT * FROM DETADECUACION WHERE CODADECUACION = 1"
        cmd = New SqlCommand(Sql, cnn)
        dar = cmd.ExecuteReader()
        While dar.Read
            Sql2 = ""
            Sql2 = "SELECT rtrim(CUENTA) AS CUENTA, RTRIM(ACCION) AS ACCION FROM DET2ADECUACION WHERE LINEA = " & _
                        dar("LINEA") & "  AND CODADECUACION = " & dar("CODADECUACION") & "  AND COLADECUACION = " & _
                        dar("COLADECUACION") & " "
            cmd2 = New SqlCommand(Sql2, cnn2)
            dar2 = cmd2.ExecuteReader
            ' If several DET2ADECUACION rows match, the last one read wins. If none match, Accion
            ' and AdecuacionCabeceraCuenta keep the values from the previous layout line, because
            ' both are declared outside the loop.
            While dar2.Read
                Accion = dar2("ACCION")
                AdecuacionCabeceraCuenta = (dar2("CUENTA"))
            End While
            dar2.Close()
            AdecuacionCabeceraDescripcion = dar("Descripcion")

            If Accion = "S" Then

                Sql3 = ""
                ' Sums postings whose padded account code starts with the layout account and whose
                ' date lies inside both Desde-Hasta and Inicio-Fin. GROUP BY returns no row when
                ' nothing matches, and Debe and Haber then stay at 0.
                Sql3 = " DECLARE @Inicio datetime, @Fin datetime, " & _
                       " @TransporteSaldoDebe decimal(13,5), @Desde datetime, @Hasta datetime, " & _
                       " @CuentaDesde varchar(25), @CuentaHasta varchar(25), @Empre  numeric(9) " & _
                       " set @Empre 		= " & EmpCodigo & _
                       "      set @Inicio		= @pInicio" & _
                       "		 set @Fin		    = @pFin" & _
                       "		     set @Desde		= @pDesde" & _
                       "		 set @Hasta		= @pHasta" & _
                       "	     select sum(d.ImporteD) as SumasDebe, Sum(ImporteH) as SumasHaber " & _
                       "  from detasiento d, asientos a where a.codempresa = @empre and " & _
                       "a.codasiento = d.codasiento AND  " & _
                       " (select case len(ppp.numplancuenta) when 1 then " & _
                       "cast(ppp.numplancuenta as varchar(18)) + '000000000000' when 3 then " & _
                       "cast(ppp.numplancuenta as varchar(18)) + '0000000000' when 5 then " & _
                       "cast(ppp.numplancuenta as varchar(18)) + '00000000' when 7 then " & _
                       "cast(ppp.numplancuenta as varchar(18)) + '000000' when 10 then " & _
                       "cast(ppp.numplancuenta as varchar(18)) + '000' end as Cuenta from plancuentas ppp" & _
                       " where ppp.codempresa = @Empre and ppp.codplancuenta = d.codplancuenta)  LIKE @pCuenta" & _
                       "  + '%' AND (a.fechaasiento between @Desde and @hasta) AND " & _
                       "(a.fechaasiento between @Inicio and @Fin)  GROUP BY a.codempresa "

                cmd3 = New SqlCommand(Sql3, cnn2)
                cmd3.Parameters.AddWithValue("@pInicio", If(Inicio, ""))
                cmd3.Parameters.AddWithValue("@pFin", If(Fin, ""))
                cmd3.Parameters.AddWithValue("@pDesde", If(Desde, ""))
                cmd3.Parameters.AddWithValue("@pHasta", If(Hasta, ""))
                ' A "(-)" prefix is removed before matching. When the account is Nothing the
                ' parameter becomes "", so LIKE '' + '%' matches every non-null padded code.
                cmd3.Parameters.AddWithValue("@pCuenta", If(SinSigno(AdecuacionCabeceraCuenta), ""))
                dar3 = cmd3.ExecuteReader

                ' Debe and Haber are the debe and haber variables declared above, since Visual
                ' Basic names are case-insensitive. They are reset so that a line with no matching
                ' postings shows 0.
                Debe = 0
                Haber = 0

                While dar3.Read
                    Debe = (dar3("SumasDebe"))
                    Haber = (dar3("SumasHaber"))
                End While
                dar3.Close()

            End If

            Select Case Accion
                Case "T" 'Titulo
                    ' Title lines are compared by exact string equality with Activo and Pasivo. A
                    ' match adds a row holding only Numero3 and stops later title and blank rows
                    ' until a "((" line.
                    If AdecuacionCabeceraCuenta = Activo Then
                        Dr = ds.Tables("Detalle").NewRow
                        Dr.Item("Numero3") = contador
                        ds.Tables("Detalle").Rows.Add(Dr)
                        Cuenta = AdecuacionCabeceraCuenta
                        Descripcion = AdecuacionCabeceraDescripcion
                        flag = False
                    End If
                    If AdecuacionCabeceraCuenta = Pasivo Then
                        Dr = ds.Tables("Detalle").NewRow
                        Dr.Item("Numero3") = contador
                        ds.Tables("Detalle").Rows.Add(Dr)
                        Cuenta = AdecuacionCabeceraCuenta
                        Descripcion = AdecuacionCabeceraDescripcion
                        flag = False
                    End If

                    ' A plain title row is marked with Numero4 = 100 and carries the line's
                    ' account and description.
                    If flag Then
                        Dr = ds.Tables("Detalle").NewRow
                        Dr.Item("Campo1") = AdecuacionCabeceraCuenta
                        Dr.Item("Campo2") = AdecuacionCabeceraDescripcion
                        Dr.Item("Numero3") = contador
                        Dr.Item("Numero4") = 100
                        ds.Tables("Detalle").Rows.Add(Dr)
                    End If

                Case "S"
                    ' Substring requires the unsigned account to be at least as long as Activo,
                    ' Patrimonio and Pasivo. A shorter code raises an exception that is not caught
                    ' in this method.
                    OrdenCuenta = SinSigno(AdecuacionCabeceraCuenta)
                    Orden = Val(OrdenCuenta.Substring(0, Len(Activo)))
                    ' The sign follows the account class. For example, with Activo "1", a line
                    ' "(-)1105" with Debe 800 and Haber 300 gives 800 - 300 = 500, and the "(-)"
                    ' prefix stores Numero1 = -500 with Campo1 "1105". If no prefix matches,
                    ' SaldoBalanceAux keeps the previous line's value.
                    If Orden = Val(Activo) Then
                        SaldoBalanceAux = (Debe) - (Haber)
                    End If
                    Orden = Val(OrdenCuenta.Substring(0, Len(Patrimonio)))
                    EsPatrimonio = False

                    ' Patrimonio is tested before Pasivo, and EsPatrimonio then blocks the Pasivo
                    ' test. With Pasivo "2" and Patrimonio "24", account "2401" is therefore
                    ' treated as Patrimonio.
                    If Orden = Val(Patrimonio) Then
                        EsPatrimonio = True
                        SaldoBalanceAux = (Haber) - (Debe)
                    End If

                    Orden = Val(OrdenCuenta.Substring(0, Len(Pasivo)))
                    If Orden = Val(Pasivo) And Not EsPatrimonio Then
                        SaldoBalanceAux = (Haber) - (Debe)
                    End If

                    Dr = ds.Tables("Detalle").NewRow
                    If AdecuacionCabeceraCuenta.Substring(0, 3) = "(-)" Then
                        Dr.Item("Numero1") = -SaldoBalanceAux
                        AdecuacionCabeceraCuenta = AdecuacionCabeceraCuenta.Substring(3, Len(AdecuacionCabeceraCuenta) - 3)
                    Else
                        Dr.Item("Numero1") = SaldoBalanceAux
                    End If
                    ' Both accumulators add the signed amount stored in the row. A "(" line resets
                    ' the first and a "((" line resets the second.
                    SaldoBalanceAuxAcumulador += Dr.Item("Numero1")
                    SaldoBalanceAuxTransporteAcumulador += Dr.Item("Numero1")
                    Dr.Item("Campo1") = AdecuacionCabeceraCuenta
                    Dr.Item("Campo2") = AdecuacionCabeceraDescripcion
                    Dr.Item("Numero3") = contador
                    ds.Tables("Detalle").Rows.Add(Dr)

                Case "E"
                    ' A blank separator row is written only while flag is set, and it moves
                    ' contador to the next value.
                    If flag Then
                        Dr = ds.Tables("Detalle").NewRow
                        Dr.Item("Campo1") = ""
                        Dr.Item("Campo2") = ""
                        Dr.Item("Numero3") = contador
                        ds.Tables("Detalle").Rows.Add(Dr)
                        contador = contador + 1
                    End If

                Case "("
                    SaldoBalanceAuxAcumulador = 0

                ' Opens a new keyed block. flag is set again so its title, blank and tag rows are
                ' written, and a new ContadorClave value is used for them.
                Case "(("
                    ContadorClave = ContadorClave + 1
                    flag = True
                    SaldoBalanceAuxTransporteAcumulador = 0

                Case "((("
                    SaldoBalanceAuxTotalGeneral = 0

                Case "(((("
                    SaldoStack = 0

                Case ")"
                    contador = contador + 1

                Case "))"
                    flag = False

                Case ")))"

                Case "))))"
                    ' Writes a row with the line's description and SaldoStack in Numero4.
                    ' SaldoStack is also copied to AccionT.
                    Dr = ds.Tables("Detalle").NewRow
                    Dr.Item("Campo2") = AdecuacionCabeceraDescripcion
                    Dr.Item("Numero4") = SaldoStack
                    AccionT = SaldoStack
                    Dr.Item("Numero3") = contador
                    ds.Tables("Detalle").Rows.Add(Dr)
            End Select

            Try
                If AdecuacionCabeceraCuenta = Activo Then
                    Cuenta = AdecuacionCabeceraCuenta
                    Descripcion = AdecuacionCabeceraDescripcion
                End If
                ' Grupo becomes True at the first line whose account equals Pasivo and is not
                ' reset later in the call. From then on, Numero10 is 101 on tagged rows.
                If AdecuacionCabeceraCuenta = Pasivo Then
                    Cuenta = AdecuacionCabeceraCuenta
                    Descripcion = AdecuacionCabeceraDescripcion
                    Grupo = True
                End If
            Catch ex As Exception
            End Try

            ' Tags Dr, the last row created, which comes from an earlier line when this one added
            ' none. Numero10 is 100 before the Pasivo header and 101 after it; Numero1 becomes 1
            ' only on a row that holds no amount of its own. Errors here, including Dr still being
            ' Nothing or Activo not being numeric, are caught and ignored, and the loop moves to
            ' the next line.
            Try
                If ((Val(AdecuacionCabeceraCuenta) <> Activo) And ((Val(AdecuacionCabeceraCuenta) <> Pasivo)) And (flag)) Then
                    If Not Grupo Then
                        Dr.Item("Numero10") = 100
                    Else
                        Dr.Item("Numero10") = 101
                    End If

                    ' Every tagged row carries the description and account of the most recent
                    ' Activo or Pasivo header in Campo10 and Campo11, along with the current block
                    ' number.
                    Dr.Item("Numero9") = ContadorClave
                    Dr.Item("Campo10") = Descripcion
                    Dr.Item("Campo11") = Cuenta
                    If IsDBNull(Dr.Item("Numero1")) Then Dr.Item("Numero1") = 1
                    Dr.Item("Numero2") = 2

                End If
            Catch ex As Exception
            End Try
        End While
        ' The outer reader and both connections are closed only after every layout line has been
        ' read, because cnn2 is used throughout the loop.
        dar.Close()
        cnn.Close()
        cnn2.Close()

        Return ds

    End Function

    ''' <summary>
    ''' Strips a leading "(-)" marker from an account code. Any other value, including Nothing, is
    ''' returned unchanged.
    ''' </summary>
    Private Function SinSigno(ByVal Cuenta As String) As String
        If Cuenta IsNot Nothing AndAlso Cuenta.StartsWith("(-)") Then Return Cuenta.Substring(3)
        Return Cuenta
    End Function

End Class
