' Builds report DataSets. Each function loads a DataSet from the XML file at Direccion, runs SQL
' built from its arguments, and fills a "Cabecera" header table and a "Detalle" table through
' generic Campo and Numero columns. The trial-balance function reads the company's chart of
' accounts. For each account it runs two more queries on separate connections, summing debits and
' credits before the period and inside it, and the account number's prefix then decides which side
' each balance goes on. The catalog listings share one pattern: one query, one detail row per
' result row, then a header row with the company description and the row count. Connection,
' command, reader and SQL text live in class-level fields, so overlapping calls on one instance
' would overwrite each other's state.
Imports System.Data.SqlClient

Partial Public Class Informes

    ''' <summary>
    ''' Produces sums and balances for company EmpCodigo between Desde and Hasta. Activo, Pasivo,
    ''' Patrimonio, Ingresos, Egresos and Resultados are leading digits of account numbers that mark
    ''' each group, and they decide whether an account's balance lands on the debit or the credit
    ''' side. Each detail row holds the account description in Campo1, the prior debit and credit in
    ''' Numero1 and Numero2, the period sums in Numero3 and Numero4, and the closing debit or credit
    ''' balance in Numero5 or Numero6.
    ''' </summary>
    Public Function InfBalanceSumasSaldo(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Desde As String, ByVal Hasta As String, ByVal Activo As String, ByVal Pasivo As String, ByVal Ingresos As String, ByVal Egresos As String, ByVal Resultados As String, ByVal Patrimonio As String) As DataSet
        Dim Imprimir As Boolean
        Dim CodCuenta As Long
        Dim NumCuenta, DesCuenta As String
        Dim drow As DataRow
        Dim TotalDebe, TotalHaber, Debe, Haber, SaldoDebe, SaldoHaber As Decimal

        ' Unlike the other functions, this one works on the class-level ds field. The field must
        ' already hold a DataSet because Dispose is called on it. The object returned by the
        ' previous call is disposed before a fresh one is loaded from the XML file, which has to
        ' define the Cabecera and Detalle tables.
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)

        ' Abrimos la conexión administrativa
        Dim ser As BD.ABD = New BD.ABD
        ' Three connections are opened because the reader on cnn stays open for the whole account
        ' loop while the per-account queries run. A SqlConnection without multiple active result
        ' sets allows one open reader at a time, so the two nested queries use cnn2 and cnn3. Only
        ' the last BD.ABD instance is kept in ser, and it closes all three in the Finally block.
        cnn = ser.Abrir
        ser = New BD.ABD
        cnn2 = ser.Abrir
        ser = New BD.ABD
        cnn3 = ser.Abrir

        Try
            ' Definimos las variables de fechas a utilizar para calcular el
            ' saldo anterior a la fecha "Desde"
            Dim FechaInicio As Date = CDate("01/01/" & (CDate(Desde).Year - 1))
            ' The prior balance runs from 01/01 of the year before Desde up to the day before
            ' Desde. CDate parses the start string with the current culture, which must read the
            ' day before the month.
            Dim FechaFin As Date = CDate(Desde).AddDays(-1)

            ' Definimos la summa del plan de cuenta del asiento
            Dim SqlPlanCuentaAso As String = ""
            ' Definimos la variable de comando SQL a ejecutar
            Dim SqlPlanCuenta As String = ""

            ' SqlPlanCuentaAso is a T-SQL prefix of DECLARE and SET statements placed at the start
            ' of every query here, so each batch sees @Empre, @Desde, @Hasta and the account
            ' range. The dates enter as text produced by CDate under the current culture and are
            ' parsed back by SQL Server under its own date settings, so both must read day and
            ' month the same way. The bounds are 13-character strings matching the padded account
            ' numbers built below.
            SqlPlanCuentaAso = " DECLARE @TransporteDebe decimal(13,5), @TransporteHaber decimal(13,5), " & _
            "  @TransporteSaldoDebe decimal(13,5), @Desde datetime, @Hasta datetime, @TransporteSaldoHaber decimal(13,5), " & _
            " @CuentaDesde varchar(25), @CuentaHasta varchar(25), @Empre  numeric(9) " & _
            " set @Empre " & vbTab & vbTab & "= " & EmpCodigo & vbTab & vbTab & " set @Desde" & vbTab & vbTab & "= '" & CDate(Desde) & "' " & vbTab & vbTab & _
            " set @Hasta" & vbTab & vbTab & "= '" & CDate(Hasta) & "'" & vbTab & vbTab & " set @CuentaDesde" & vbTab & "= '1000000000000'" & vbTab & _
            "     set @CuentaHasta" & vbTab & "= '9000000000000'        "
            ' Definimos la variable de comando SQL a ejecutar
            ' Seleccionamos todas las cuentas asentables de mi Plan de Cuentas
            SqlPlanCuenta = SqlPlanCuentaAso & " /*Todas las cuentas asentables de mi Plan de Cuentas*/ " & _
            " select c.codplancuenta, c.numplancuenta, rtrim(c.desplancuenta) as Desplancuenta," & _
            " c.NIVELCUENTA as Nivel,  (select case len(ppp.numplancuenta) when 1 then cast(ppp.numplancuenta" & _
            " as varchar(18)) + '000000000000' when 3 then cast(ppp.numplancuenta as varchar(18)) +" & _
            " '0000000000' when 5 then cast(ppp.numplancuenta as varchar(18)) + '00000000' when 7" & _
            " then cast(ppp.numplancuenta as varchar(18)) + '000000' when 10 then cast(ppp.numplancuenta" & _
            " as varchar(18)) + '000' end as Cuenta from plancuentas ppp where ppp.codempresa =" & _
            " @Empre and ppp.codplancuenta = c.codplancuenta) as  Cuenta " & _
            " from plancuentas c where c.codempresa = @Empre " & _
            "  and (select case len(p.numplancuenta) when 1 then cast(p.numplancuenta" & _
            " as varchar(18)) + '000000000000' when 3 then cast(p.numplancuenta as varchar(18)) +" & _
            " '0000000000' when 5 then cast(p.numplancuenta as varchar(18)) + '00000000' when 7" & _
            " then cast(p.numplancuenta as varchar(18)) + '000000' when 10 then cast(p.numplancuenta" & _
            " as varchar(18)) + '000' end as Cuenta from plancuentas p where p.codempresa = @Empre" & _
            " and p.codplancuenta = c.codplancuenta ) >= @CuentaDesde " & _
            "  and (select case len(p.numplancuenta) when 1 then cast(p.numplancuenta" & _
            " as varchar(18)) + '000000000000' when 3 then cast(p.numplancuenta as varchar(18)) +" & _
            " '0000000000' when 5 then cast(p.numplancuenta as varchar(18)) + '00000000' when 7" & _
            " then cast(p.numplancuenta as varchar(18)) + '000000' when 10 then cast(p.numplancuenta" & _
            " as varchar(18)) + '000' end as Cuenta from plancuentas p where p.codempresa = @Empre" & _
            " and p.codplancuenta = c.codplancuenta )" & _
            " <= @CuentaHasta  " & _
            " group by c.codplancuenta, c.NUMPLANCUENTA, c.DESPLANCUENTA, c.NIVELCUENTA " & _
            " Order by Cuenta " & vbTab

            ' The main query pads each account number to 13 characters by its length: length 1
            ' gets twelve zeros, 3 gets ten, 5 gets eight, 7 gets six and 10 gets three, so '110'
            ' becomes '1100000000000'. An account of any other length gets a NULL Cuenta, which
            ' fails both range comparisons, so it never appears. The padded values are compared as
            ' text against the bounds, and the rows are sorted by them.
            Try
                Me.cmd = New SqlCommand(SqlPlanCuenta, Me.cnn)
                Me.dar = cmd.ExecuteReader

                ' The header row is added before any account is read, so it exists even when no
                ' account has movement; Campo2 and Campo3 get Desde and Hasta exactly as passed.
                drow = ds.Tables.Item("Cabecera").NewRow()
                drow.Item("Campo1") = EmpDescripcion
                drow.Item("Campo2") = Desde
                drow.Item("Campo3") = Hasta
                ds.Tables.Item("Cabecera").Rows.Add(drow)

                ' One pass per account. Imprimir starts False and becomes True only when one of
                ' the six figures computed below is non-zero, which decides whether the account
                ' reaches Detalle.
                While dar.Read
                    Imprimir = False

                    ' Obteniendo los datos que son enviados al dataset 
                    drow = ds.Tables.Item("Detalle").NewRow()

                    ' Buscamos el detalle de esta cuenta y luego obtenemos la sumatoria
                    CodCuenta = dar.Item("codplancuenta")
                    DesCuenta = dar.Item("Desplancuenta")

                    Dim SqlCuentaDetalle As String = ""
                    Dim SqlCuentaSaldoAnt As String = ""

                    ' This query uses the prior-balance dates written as literals, not the declared
                    ' variables. It is run once per account, so N accounts cost 2N extra round
                    ' trips.
                    SqlCuentaSaldoAnt = SqlPlanCuentaAso & _
                    "  /*Saldo Anterior de la Cuenta*/ " & _
                    " select d.coddetasiento, a.numasiento, a.fechaasiento, rtrim(d.comentario) as Comentario, d.ImporteD, d.ImporteH " & _
                    "  from detasiento d, asientos a where a.codempresa = @empre and a.codasiento = d.codasiento" & _
                    " AND d.codplancuenta = " & CodCuenta & _
                    "  AND (a.fechaasiento between '" & FechaInicio & "' and '" & FechaFin & "')" & _
                    " /*AND (a.fechaasiento between @Inicio and @Fin) */ " & _
                    " order by a.numasiento, a.fechaasiento, d.comentario "

                    Me.cmd2 = New SqlCommand(SqlCuentaSaldoAnt, Me.cnn2)
                    Me.dar2 = cmd2.ExecuteReader

                    ' Sumatorias del Detalle(Asientos de la Cuenta)
                    Debe = 0
                    Haber = 0

                    ' Debe and Haber accumulate every debit and credit amount for this account
                    ' from FechaInicio to FechaFin; resetting them per account keeps figures from
                    ' carrying over.
                    While dar2.Read
                        Debe = Debe + dar2.Item("ImporteD")
                        Haber = Haber + dar2.Item("ImporteH")
                    End While
                    ' dar2 must be closed here, before the next account reuses cnn2, because that
                    ' connection accepts only one open reader.
                    dar2.Close()


                    ' Definimos la variable de comando SQL a ejecutar
                    SqlCuentaDetalle = SqlPlanCuentaAso & _
                    "  /*Sumas de la Cuenta entre el Desde y el Hasta*/ " & _
                    " select d.coddetasiento, a.numasiento," & _
                    " a.fechaasiento, rtrim(d.comentario) as Comentario, d.ImporteD, d.ImporteH " & _
                    "  from detasiento d, asientos a where a.codempresa = @Empre and a.codasiento = d.codasiento" & _
                    " AND d.codplancuenta = " & CodCuenta & _
                    "  AND (a.fechaasiento between @Desde and @hasta) " & _
                    " /*AND (a.fechaasiento between @Inicio and @Fin) */  " & _
                    " order by a.numasiento, a.fechaasiento, d.comentario "

                    ' Same pattern on cnn3 for entries between @Desde and @Hasta; BETWEEN includes
                    ' both end dates.
                    cmd3 = New SqlCommand(SqlCuentaDetalle, Me.cnn3)
                    dar3 = cmd3.ExecuteReader

                    ' Sumatorias del Detalle(Asientos de la Cuenta)
                    TotalDebe = 0
                    TotalHaber = 0

                    ' TotalDebe and TotalHaber are the period's debit and credit sums. They go to
                    ' Numero3 and Numero4 unchanged, whatever group the account falls in.
                    While dar3.Read
                        TotalDebe = TotalDebe + dar3.Item("ImporteD")
                        TotalHaber = TotalHaber + dar3.Item("ImporteH")
                    End While
                    dar3.Close()

                    ' Calculamos los Saldos
                    SaldoDebe = 0
                    SaldoHaber = 0

                    ' OrdenCuenta and Orden are class-level fields. OrdenCuenta takes the raw,
                    ' unpadded account number, which is what the group prefixes are compared
                    ' against.
                    OrdenCuenta = dar.Item("NUMPLANCUENTA")

                    ' Groups are tested in the order Activo, Patrimonio, Pasivo, Ingresos,
                    ' Egresos, Resultados, and the first matching prefix wins. Each test passes
                    ' the first Len(prefix) characters of the account number through Val and
                    ' compares them with Val(prefix). Activo and Egresos net to the debit side;
                    ' the rest net to the credit side. When no prefix matches, Debe and Haber keep
                    ' the raw prior sums and both closing balances stay zero.
                    Try

                        ' If the account number is shorter than a prefix being tested, Substring
                        ' throws before any figure has been changed. The empty Catch swallows it,
                        ' leaving the raw prior sums and no closing balance.
                        Orden = Val(OrdenCuenta.Substring(0, Len(Activo)))
                        If Orden = Val(Activo) Then
                            ' Example with Activo = "1" and account "110": prior Debe 500 and
                            ' Haber 200 become Debe 300 and Haber 0. With period sums of 300 debit
                            ' and 100 credit, SaldoDebe = 300 + 300 - 100 = 500. A balance running
                            ' the other way stays on the same side as a negative number.
                            Debe = Debe - Haber
                            SaldoDebe = Debe + TotalDebe - TotalHaber
                            Haber = 0
                        Else

                            Orden = Val(OrdenCuenta.Substring(0, Len(Patrimonio)))
                            If Orden = Val(Patrimonio) Then
                                Haber = Haber - Debe
                                SaldoHaber = Haber + TotalHaber - TotalDebe
                                Debe = 0
                            Else

                                Orden = Val(OrdenCuenta.Substring(0, Len(Pasivo)))
                                If Orden = Val(Pasivo) Then
                                    Haber = Haber - Debe
                                    SaldoHaber = Haber + TotalHaber - TotalDebe
                                    Debe = 0
                                Else

                                    Orden = Val(OrdenCuenta.Substring(0, Len(Ingresos)))
                                    If Orden = Val(Ingresos) Then
                                        Haber = Haber - Debe
                                        SaldoHaber = Haber + TotalHaber - TotalDebe
                                        Debe = 0
                                    Else

                                        Orden = Val(OrdenCuenta.Substring(0, Len(Egresos)))
                                        If Orden = Val(Egresos) Then
                                            Debe = Debe - Haber
                                            SaldoDebe = Debe + TotalDebe - TotalHaber
                                            Haber = 0
                                        Else

                                            Orden = Val(OrdenCuenta.Substring(0, Len(Resultados)))
                                            If Orden = Val(Resultados) Then
                                                Haber = Haber - Debe
                                                SaldoHaber = Haber + TotalHaber - TotalDebe
                                                Debe = 0
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try

                    ' Filtramos las cuentas que tengan saldo diferente a cero
                    If Debe <> 0 Then
                        ' Each Numero column is written only when its figure is non-zero, so a
                        ' zero figure leaves the column at its default value rather than showing
                        ' 0.
                        drow.Item("Numero1") = Debe
                        Imprimir = True
                    End If

                    If Haber <> 0 Then
                        drow.Item("Numero2") = Haber
                        Imprimir = True
                    End If

                    If TotalDebe <> 0 Then
                        drow.Item("Numero3") = TotalDebe
                        Imprimir = True
                    End If

                    If TotalHaber <> 0 Then
                        drow.Item("Numero4") = TotalHaber
                        Imprimir = True
                    End If

                    If SaldoDebe <> 0 Then
                        drow.Item("Numero5") = SaldoDebe
                        Imprimir = True
                    End If

                    If SaldoHaber <> 0 Then
                        drow.Item("Numero6") = SaldoHaber
                        Imprimir = True
                    End If

                    ' Agregando al datadet
                    If Imprimir = True Then
                        ' Accounts whose six figures are all zero never get a row added; the
                        ' filled DataRow is dropped when drow is replaced on the next pass.
                        drow.Item("Campo1") = DesCuenta
                        ds.Tables.Item("Detalle").Rows.Add(drow)
                    End If

                End While

            Finally                    ' Cerramos el datareader y la conexión
                ' dar2 and dar3 are closed inside the loop, so only the outer reader is closed
                ' here.
                If dar IsNot Nothing Then dar.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn2)
                ser.Cerrar(cnn3)
            End Try

        Finally
        End Try

        ' The returned object is the class-level ds, the same one the next call to this method
        ' disposes and replaces.
        Return ds

    End Function


    ''' <summary>
    ''' Lists the company's rubros into Detalle: number, description, line description, FECGRA and
    ''' the recording user's name go to Campo1 to Campo5. The header row gets the company
    ''' description and the number of rows listed.
    ''' </summary>
    Public Function InfRubro(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet
        Dim drow As DataRow
        Dim ds As DataSet = New DataSet
        ' The DataSet is local, so each call returns a separate object. Here ser and cnn are the
        ' class-level fields, so ser must already refer to a BD.ABD instance.
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""

        ' The comma joins are inner joins, so a rubro with no matching USUARIO or LINEA row is
        ' left out, and one with several matches appears once per match. RTRIM also turns FECGRA
        ' into text using SQL Server's implicit conversion format.
        sql = " SELECT RTRIM(C.NUMRUBRO) AS NUMRUBRO, RTRIM(C.DESRUBRO) AS DESRUBRO, " & _
        "RTRIM(L.DESLINEA) AS LINEA, RTRIM(C.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
        " FROM RUBRO C, USUARIO U, LINEA L WHERE C.CODEMPRESA = " & EmpCodigo & _
        " AND C.CODUSUARIO = U.CODUSUARIO AND C.CODLINEA = L.CODLINEA"

        ' A failure while running the query or reading its rows reaches the caller once the
        ' reader and the connection are closed.
        Try
            Me.cmd = New SqlCommand(sql, Me.cnn)
            Me.dar = cmd.ExecuteReader
            ' i counts the detail rows added. The header row is written after the loop, so its
            ' Numero1 equals the Detalle row count, or 0 when the query returns nothing.
            Dim i As Long = 0
            While dar.Read
                drow = ds.Tables.Item("Detalle").NewRow()
                drow.Item("Campo1") = dar.Item("NUMRUBRO")
                drow.Item("Campo2") = dar.Item("DESRUBRO")
                drow.Item("Campo3") = dar.Item("LINEA")
                drow.Item("Campo4") = dar.Item("FECGRA")
                drow.Item("Campo5") = dar.Item("DESUSUARIO")

                ds.Tables.Item("Detalle").Rows.Add(drow)
                i = i + 1
            End While

            ' Obtenemos los datos de la empresa
            drow = ds.Tables.Item("Cabecera").NewRow()
            drow.Item("Campo1") = EmpDescripcion
            drow.Item("Numero1") = i

            ds.Tables.Item("Cabecera").Rows.Add(drow)


        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            ' cnn.Close runs before ser.Cerrar(cnn); SqlConnection.Close can be called again on a
            ' closed connection without raising an error.
            cnn.Close()
            ser.Cerrar(cnn)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Same pattern as InfRubro for FAMILIA, without a line column: number, description, FECGRA and
    ''' user go to Campo1 to Campo4. Only families whose CODUSUARIO matches a USUARIO row are
    ''' listed.
    ''' </summary>
    Public Function InfFamilia(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet
        Dim drow As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""

        sql = " SELECT RTRIM(C.NUMFAMILIA) AS NUMFAMILIA, RTRIM(C.DESFAMILIA) AS DESFAMILIA, " & _
        "RTRIM(C.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
        " FROM FAMILIA C, USUARIO U WHERE C.CODEMPRESA = " & EmpCodigo & _
        " AND C.CODUSUARIO = U.CODUSUARIO "

        Try
            Me.cmd = New SqlCommand(sql, Me.cnn)
            Me.dar = cmd.ExecuteReader
            Dim i As Long = 0
            While dar.Read
                drow = ds.Tables.Item("Detalle").NewRow()
                drow.Item("Campo1") = dar.Item("NUMFAMILIA")
                drow.Item("Campo2") = dar.Item("DESFAMILIA")
                drow.Item("Campo3") = dar.Item("FECGRA")
                drow.Item("Campo4") = dar.Item("DESUSUARIO")

                ds.Tables.Item("Detalle").Rows.Add(drow)
                i = i + 1
            End While

            ' Obtenemos los datos de la empresa
            drow = ds.Tables.Item("Cabecera").NewRow()
            drow.Item("Campo1") = EmpDescripcion
            drow.Item("Numero1") = i

            ds.Tables.Item("Cabecera").Rows.Add(drow)


        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            cnn.Close()
            ser.Cerrar(cnn)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Same pattern for LINEA, with Campo3 holding the description of the family reached through
    ''' CODFAMILIA. Lines without a matching family or user are left out by the inner joins.
    ''' </summary>
    Public Function InfLinea(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet
        Dim drow As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""

        sql = " SELECT RTRIM(C.NUMLINEA) AS NUMLINEA, RTRIM(C.DESLINEA) AS DESLINEA, " & _
        "RTRIM(F.DESFAMILIA) AS FAMILIA, RTRIM(C.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
        " FROM LINEA C, USUARIO U, FAMILIA F WHERE C.CODEMPRESA = " & EmpCodigo & _
        " AND C.CODUSUARIO = U.CODUSUARIO AND C.CODFAMILIA = F.CODFAMILIA"

        Try
            Me.cmd = New SqlCommand(sql, Me.cnn)
            Me.dar = cmd.ExecuteReader
            Dim i As Long = 0
            While dar.Read
                drow = ds.Tables.Item("Detalle").NewRow()
                drow.Item("Campo1") = dar.Item("NUMLINEA")
                drow.Item("Campo2") = dar.Item("DESLINEA")
                drow.Item("Campo3") = dar.Item("FAMILIA")
                drow.Item("Campo4") = dar.Item("FECGRA")
                drow.Item("Campo5") = dar.Item("DESUSUARIO")

                ds.Tables.Item("Detalle").Rows.Add(drow)
                i = i + 1
            End While

            ' Obtenemos los datos de la empresa
            drow = ds.Tables.Item("Cabecera").NewRow()
            drow.Item("Campo1") = EmpDescripcion
            drow.Item("Numero1") = i

            ds.Tables.Item("Cabecera").Rows.Add(drow)


        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            cnn.Close()
            ser.Cerrar(cnn)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Same pattern for UNIDADMEDIDA: number, description, FECGRA and user go to Campo1 to Campo4,
    ''' and the header row holds the count.
    ''' </summary>
    Public Function InfUnidadMedida(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet
        Dim drow As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""

        sql = " SELECT RTRIM(C.NUMMEDIDA) AS NUMMEDIDA, RTRIM(C.DESMEDIDA) AS DESMEDIDA, RTRIM(C.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
        " FROM UNIDADMEDIDA C, USUARIO U WHERE C.CODEMPRESA = " & EmpCodigo & _
        " AND C.CODUSUARIO = U.CODUSUARIO "

        Try
            Me.cmd = New SqlCommand(sql, Me.cnn)
            Me.dar = cmd.ExecuteReader
            Dim i As Long = 0
            While dar.Read
                drow = ds.Tables.Item("Detalle").NewRow()
                drow.Item("Campo1") = dar.Item("NUMMEDIDA")
                drow.Item("Campo2") = dar.Item("DESMEDIDA")
                drow.Item("Campo3") = dar.Item("FECGRA")
                drow.Item("Campo4") = dar.Item("DESUSUARIO")

                ds.Tables.Item("Detalle").Rows.Add(drow)
                i = i + 1
            End While

            ' Obtenemos los datos de la empresa
            drow = ds.Tables.Item("Cabecera").NewRow()
            drow.Item("Campo1") = EmpDescripcion
            drow.Item("Numero1") = i

            ds.Tables.Item("Cabecera").Rows.Add(drow)


        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            cnn.Close()
            ser.Cerrar(cnn)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Same pattern for ESTADOPRODUCTO, with four detail columns and the row count in the header.
    ''' </summary>
    Public Function InfEstadoProducto(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet
        Dim drow As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""

        sql = " SELECT RTRIM(C.NUMESTADOPRODUCTO) AS NUMESTADOPRODUCTO, RTRIM(C.DESESTADOPRODUCTO) AS DESESTADOPRODUCTO, " & _
        "RTRIM(C.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
        " FROM ESTADOPRODUCTO C, USUARIO U WHERE C.CODEMPRESA = " & EmpCodigo & _
        " AND C.CODUSUARIO = U.CODUSUARIO "

        Try
            Me.cmd = New SqlCommand(sql, Me.cnn)
            Me.dar = cmd.ExecuteReader
            Dim i As Long = 0
            While dar.Read
                drow = ds.Tables.Item("Detalle").NewRow()
                drow.Item("Campo1") = dar.Item("NUMESTADOPRODUCTO")
                drow.Item("Campo2") = dar.Item("DESESTADOPRODUCTO")
                drow.Item("Campo3") = dar.Item("FECGRA")
                drow.Item("Campo4") = dar.Item("DESUSUARIO")

                ds.Tables.Item("Detalle").Rows.Add(drow)
                i = i + 1
            End While

            ' Obtenemos los datos de la empresa
            drow = ds.Tables.Item("Cabecera").NewRow()
            drow.Item("Campo1") = EmpDescripcion
            drow.Item("Numero1") = i

            ds.Tables.Item("Cabecera").Rows.Add(drow)


        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            cnn.Close()
            ser.Cerrar(cnn)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Same pattern for DESCUENTOPRODUCTO. Campo2 carries PORCENTAJEDESCUENTO, which RTRIM has
    ''' already turned into text on the server, so the report receives the percentage as a string.
    ''' </summary>
    Public Function InfDescuentoProducto(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet
        Dim drow As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""

        sql = " SELECT RTRIM(C.NUMDESCUENTO) AS NUMDESCUENTO, RTRIM(C.PORCENTAJEDESCUENTO) AS PORCENTAJEDESCUENTO, " & _
        "RTRIM(C.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
        " FROM DESCUENTOPRODUCTO C, USUARIO U WHERE C.CODEMPRESA = " & EmpCodigo & _
        " AND C.CODUSUARIO = U.CODUSUARIO "

        Try
            Me.cmd = New SqlCommand(sql, Me.cnn)
            Me.dar = cmd.ExecuteReader
            Dim i As Long = 0
            While dar.Read
                drow = ds.Tables.Item("Detalle").NewRow()
                drow.Item("Campo1") = dar.Item("NUMDESCUENTO")
                drow.Item("Campo2") = dar.Item("PORCENTAJEDESCUENTO")
                drow.Item("Campo3") = dar.Item("FECGRA")
                drow.Item("Campo4") = dar.Item("DESUSUARIO")

                ds.Tables.Item("Detalle").Rows.Add(drow)
                i = i + 1
            End While

            ' Obtenemos los datos de la empresa
            drow = ds.Tables.Item("Cabecera").NewRow()
            drow.Item("Campo1") = EmpDescripcion
            drow.Item("Numero1") = i

            ds.Tables.Item("Cabecera").Rows.Add(drow)


        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            cnn.Close()
            ser.Cerrar(cnn)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Lists cheque types with number, description, FECGRA, user and a PREDETERMINADO flag in
    ''' Campo1 to Campo5, plus the usual header row with the company description and row count.
    ''' </summary>
    Public Function InfTipoCheque(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet
        Dim drow As DataRow
        Dim ds As DataSet = New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""
        ' PREDETERMINADO comes from PRIORIDAD through correlated subqueries on the same TIPOCHEQUE
        ' row: 0 gives 'NO', 1 gives 'SI', and any other value or NULL gives NULL, which reaches
        ' Campo5 as DBNull. The unqualified CODEMPRESA inside each subquery resolves to TS, the
        ' innermost table.
        sql = " SELECT T.CODTIPOCHEQUE AS CODTIPOCHEQUE," + _
        "RTRIM(T.NUMTIPOCHEQUE) AS NUMTIPOCHEQUE," + _
        " RTRIM(T.DESTIPOCHEQUE) AS DESTIPOCHEQUE," + _
        "RTRIM(T.PRIORIDAD) AS PRIORIDAD," + _
        "RTRIM(T.FECGRA) AS FECGRA," + _
        " RTRIM(U.DESUSUARIO) AS DESUSUARIO," + _
        " (SELECT CASE WHEN(SELECT (TS.PRIORIDAD) FROM TIPOCHEQUE TS WHERE T.CODTIPOCHEQUE = TS.CODTIPOCHEQUE" + _
        " AND CODEMPRESA = " & EmpCodigo & ") = 0 THEN 'NO'" + _
        " WHEN(SELECT (TS.PRIORIDAD) FROM TIPOCHEQUE TS WHERE T.CODTIPOCHEQUE = TS.CODTIPOCHEQUE AND CODEMPRESA = " & EmpCodigo & ") = 1 THEN 'SI'" + _
        " END AS PREDETERMINADO) AS PREDETERMINADO" + _
        " FROM TIPOCHEQUE T,USUARIO U WHERE T.CODEMPRESA = " & EmpCodigo & " AND T.CODUSUARIO = U.CODUSUARIO"

        Try
            Me.cmd = New SqlCommand(sql, Me.cnn)
            Me.dar = cmd.ExecuteReader
            Dim i As Long = 0
            While dar.Read
                drow = ds.Tables.Item("Detalle").NewRow()
                drow.Item("Campo1") = dar.Item("NUMTIPOCHEQUE")
                drow.Item("Campo2") = dar.Item("DESTIPOCHEQUE")
                drow.Item("Campo3") = dar.Item("FECGRA")
                drow.Item("Campo4") = dar.Item("DESUSUARIO")
                drow.Item("Campo5") = dar.Item("PREDETERMINADO")
                ds.Tables.Item("Detalle").Rows.Add(drow)
                i = i + 1
            End While

            ' Obtenemos los datos de la empresa
            drow = ds.Tables.Item("Cabecera").NewRow()
            drow.Item("Campo1") = EmpDescripcion
            drow.Item("Numero1") = i

            ds.Tables.Item("Cabecera").Rows.Add(drow)


        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            cnn.Close()
            ser.Cerrar(cnn)
        End Try

        Return ds
    End Function


End Class
