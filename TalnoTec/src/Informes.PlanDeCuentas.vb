' Builds report DataSets from a SQL Server database. Each public function loads an empty layout
' from the XML file at Direccion, opens a connection with ser.Abrir, and runs one query through
' the shared cnn, cmd, dar and sql variables. It then copies the reader rows into the layout's
' tables. Most reports fill "Detalle" and finish with one "Cabecera" row holding the company
' description and the detail count, while the chart-of-accounts reports use the first two tables
' by position. Because those variables are not local, overlapping calls would overwrite each
' other's connection and reader.
Imports sentAdecuacion
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports BD
Imports System.Math
Imports TxtMoneda.Conversor
Imports Funcion

Partial Public Class Informes

#Region "Informe de Síntesis de presupuesto"

#Region "Información de vida útil de bienes do actívo"
    ''' <summary>
    ''' Lists the useful-life records of company EmpCodigo, each with the name of the user who
    ''' recorded it. The XML at Direccion must define Detalle with Campo1 to Campo5 and Cabecera
    ''' with Campo1 and Numero1.
    ''' </summary>
    Public Function InfVidaUtil(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String) As DataSet
        Dim Datos As New DataSet
        Dim Dr As DataRow
        Dim Cont As Long
        Datos.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""
        ' The join to USUARIO is an inner join written in the WHERE clause, so a record whose user
        ' has no USUARIO row is left out.
        sql = " SELECT V.codVidaUtil, rtrim(V.DESVIDAUTIL) as desvidautil, V.CANTIDADANHO, RTRIM(V.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
              " FROM VIDAUTIL V, USUARIO U WHERE V.CODEMPRESA = " & EmpCodigo & " AND V.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Cont = 0
                While dar.Read
                    Dr = Datos.Tables("Detalle").NewRow
                    Dr("Campo1") = dar("CODVIDAUTIL")
                    Dr("Campo2") = dar("DESVIDAUTIL")
                    Dr("Campo3") = dar("FECGRA")
                    Dr("Campo4") = dar("DESUSUARIO")
                    Dr("Campo5") = dar("CANTIDADANHO")
                    Datos.Tables("Detalle").Rows.Add(Dr)
                    Cont = Cont + 1
                End While
                ' The header row is added only after the loop ends normally. An exception while
                ' reading jumps to the empty Catch, so the caller gets the detail rows read so far
                ' and no Cabecera row.
                Dr = Datos.Tables("Cabecera").NewRow
                Dr("Campo1") = EmpDescripcion
                Dr("Numero1") = Cont
                Datos.Tables("Cabecera").Rows.Add(Dr)
            Catch
            Finally
                ' Runs both on success and after a swallowed exception, closing the reader before
                ' ser.Cerrar releases the connection.
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
        Return Datos
    End Function
#End Region

#Region "Medidas de los Coeficientes Legales"
    ''' <summary>
    ''' Lists the depreciation rates recorded for company EmpCodigo by year and month, showing each
    ''' month by its Spanish name.
    ''' </summary>
    Public Function InfCoeficientes(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String) As DataSet
        Dim Datos As New DataSet
        Dim Dr As DataRow
        Dim Cont As Long
        ' Only column 1 of rows 1 to 12 is filled; row 0 and column 0 stay Nothing, so the array
        ' works as a lookup from month number to month name.
        Dim Meses(0 To 12, 0 To 1)
        Meses(1, 1) = "Enero"
        Meses(2, 1) = "Febrero"
        Meses(3, 1) = "Marzo"
        Meses(4, 1) = "Abril"
        Meses(5, 1) = "Mayo"
        Meses(6, 1) = "Junio"
        Meses(7, 1) = "Julio"
        Meses(8, 1) = "Agosto"
        Meses(9, 1) = "Setiembre"
        Meses(10, 1) = "Octubre"
        Meses(11, 1) = "Noviembre"
        Meses(12, 1) = "Diciembre"
        Datos.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""
        sql = " SELECT D.ANHODEPRE, D.MESDEPRE, D.TASADEPRE, RTRIM(D.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
              " FROM DEPRECIACION D, USUARIO U WHERE D.CODEMPRESA = " & EmpCodigo & " AND D.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Cont = 0
                While dar.Read
                    Dr = Datos.Tables("Detalle").NewRow
                    Dr("Campo1") = dar("ANHODEPRE")
                    ' MESDEPRE indexes Meses directly: 3 gives "Marzo" and 0 gives Nothing. A
                    ' value above 12 raises an index error, which the empty Catch turns into an
                    ' early end with no Cabecera row.
                    Dr("Campo2") = Meses(dar("MESDEPRE"), 1)
                    Dr("Campo3") = dar("FECGRA")
                    Dr("Campo4") = dar("DESUSUARIO")
                    Dr("Campo5") = dar("TASADEPRE")
                    Datos.Tables("Detalle").Rows.Add(Dr)
                    Cont = Cont + 1
                End While
                Dr = Datos.Tables("Cabecera").NewRow
                Dr("Campo1") = EmpDescripcion
                Dr("Numero1") = Cont
                Datos.Tables("Cabecera").Rows.Add(Dr)
            Catch
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
        Return Datos
    End Function
#End Region

#Region "Informe de Ejecución Presupuestaria"
    ''' <summary>
    ''' Compares budget with accounting movements for income and expense accounts. For each account
    ''' it gives budget and executed amounts, first for months mes to ames and then for the year to
    ''' date, with remainders and percentages. Ingresos and Egresos are account-number prefixes.
    ''' fecini and fecfin bound the entry dates, fecini's year selects the budget year, and texmes
    ''' and texames only go into the header.
    ''' </summary>
    Public Function InfEjecucion(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
                                ByVal fecini As String, ByVal fecfin As String, ByVal mes As Integer, ByVal ames As Integer, _
                                    ByVal Ingresos As String, ByVal Egresos As String, ByVal texmes As String, ByVal texames As String) As DataSet
        Dim Datos As New DataSet
        Dim Dr As DataRow
        Dim Cont As Long
        Dim Nombre As String = " "
        Dim colu As String
        Dim verificador As Integer
        ' fbmes1 to fbmes12 hold the twelve monthly budget amounts of the current row. They are
        ' reassigned on every row after the break check, so at a break they still describe the
        ' previous account.
        Dim fbmes1, fbmes2, fbmes3, fbmes4, fbmes5, fbmes6, fbmes7, fbmes8, fbmes9, fbmes10, fbmes11, fbmes12 As Decimal
        ' fdebe and fhaber accumulate debits and credits of months mes to ames, while idebe and
        ' ihaber accumulate those of months 1 to ames. Both pairs are reset at each account break.
        Dim idebe, ihaber, fdebe, fhaber As Decimal
        Dim iddebe, idhaber As Decimal
        ' amesmes is the budget of the current account summed over months mes to ames.
        Dim amesmes, pormes, porames As Decimal
        Dim cod As Long
        Dim mescod As Integer
        Dim nomcuenta As String
        Dim tipcuen As String

        Datos.ReadXml(Direccion)
        cnn = ser.Abrir

        sql = ""
        ' Returns one row per budget account and per month in which it has entries, sorted so all
        ' rows of an account are consecutive, which the control break relies on. MAX collapses the
        ' budget columns repeated by the joined detail lines. Detail lines with no matching entry
        ' in the range give mesmovi 0. With Ingresos "4", account 40101 is labeled INGRESOS and
        ' every other selected account is labeled GASTOS.
        sql = "select pr.codpresupuesto, pl.numplancuenta, pl.desplancuenta, " & _
              "(CASE when Substring(cast(pl.numplancuenta as VARCHAR(13)),1, len(@Ingresos)) = @Ingresos then 'INGRESOS' " & _
              "else 'GASTOS' End) as tipo, " & _
              "max(pr.mes1) as mes1, max(pr.mes2) as mes2, max(pr.mes3) as mes3, max(pr.mes4) as mes4, max(pr.mes5) as mes5, " & _
              "max(pr.mes6) as mes6, max(pr.mes7) as mes7, max(pr.mes8) as mes8, max(pr.mes9) as mes9, max(pr.mes10) as mes10, " & _
              "max(pr.mes11) as mes11, max(pr.mes12) as mes12, isnull(sum(d.ImporteD),0) as debe, isnull(sum(d.ImporteH),0) as haber, " & _
              "max(isnull(MONTH(a.fechaasiento),0)) as mesmovi " & _
              "from plancuentas pl, presupuesto pr left join detasiento as d on d.codplancuenta = pr.codpresupuesto " & _
              "left join asientos a on a.fechaasiento between @fecini and @fecfin" & _
              " AND MONTH(a.fechaasiento) <= " & ames & " and a.codasiento = d.codasiento and a.codempresa = " & EmpCodigo & " " & _
              "where(pr.codpresupuesto = pl.codplancuenta) and pr.codanho = year(@fecini) " & _
              "and (Substring(cast(numplancuenta as VARCHAR(13)),1, len(@Ingresos)) = @Ingresos or Substring(cast(numplancuenta as VARCHAR(13)),1, len(@Egresos)) = @Egresos) " & _
              "group by pr.codpresupuesto, pl.numplancuenta, pl.desplancuenta, MONTH(a.fechaasiento) " & _
              "order by pr.codpresupuesto, pl.numplancuenta, pl.desplancuenta "

        Try
            cmd = New SqlCommand(sql, cnn)
            ' If() turns Nothing into an empty string. An empty Ingresos prefix has length 0, so
            ' the prefix test matches every account and all accounts are labeled INGRESOS.
            cmd.Parameters.AddWithValue("@Ingresos", If(Ingresos, ""))
            cmd.Parameters.AddWithValue("@Egresos", If(Egresos, ""))
            cmd.Parameters.AddWithValue("@fecini", If(fecini, ""))
            cmd.Parameters.AddWithValue("@fecfin", If(fecfin, ""))
            dar = cmd.ExecuteReader
            Try
                Cont = 0
                verificador = 0
                idebe = 0
                ihaber = 0
                fdebe = 0
                fhaber = 0
                cod = 0
                amesmes = 0
                ' Str puts a leading space before positive numbers, so Trim is needed: mes 3
                ' yields "mes3", which is a column name of the query.
                colu = "mes" & Str(mes).Trim
                While dar.Read
                    ' The first row only seeds the current account. Because cod then equals this
                    ' row's number, the break test below does not fire for it.
                    If verificador = 0 Then
                        cod = dar("numplancuenta")
                        nomcuenta = dar("DESPLANCUENTA")
                        tipcuen = dar("TIPO")
                        mescod = 0
                        ' Example: with mes 3 and ames 5, columns mes3, mes4 and mes5 of this row
                        ' are added into amesmes. If mes exceeds ames, the loop does not run and
                        ' amesmes stays 0.
                        For mescod = mes To ames
                            colu = "mes" & Str(mescod).Trim
                            amesmes += dar("" & colu & "")
                        Next
                        verificador = 1
                    End If
                    ' Account break: the finished account is written before this row's values are
                    ' read, which is why the fbmes values and the accumulators still belong to it.
                    If cod <> dar("numplancuenta") Then
                        Dr = Datos.Tables("Detalle").NewRow
                        Dr("Campo1") = cod
                        Dr("Campo2") = nomcuenta
                        Dr("Campo3") = tipcuen
                        ' Executed amounts are net debit for GASTOS and net credit for INGRESOS,
                        ' so each type is measured on its own side. iddebe is the period figure
                        ' and idhaber the year-to-date figure.
                        If tipcuen = "GASTOS" Then
                            iddebe = fdebe - fhaber
                            idhaber = idebe - ihaber
                        Else
                            iddebe = fhaber - fdebe
                            idhaber = ihaber - idebe
                        End If
                        ' Numero1 to Numero3 are the period budget, executed amount and remainder.
                        ' Numero4 to Numero6 are the twelve-month budget, the year-to-date
                        ' executed amount and its remainder.
                        Dr("Numero1") = amesmes
                        Dr("Numero2") = iddebe
                        Dr("Numero3") = Dr("numero1") - Dr("numero2")
                        ' Example: iddebe 250 against amesmes 1000 gives 25. Decimal division by
                        ' zero throws, so an account with zero period or annual budget ends the
                        ' loop through the empty Catch, and no later rows and no Cabecera row are
                        ' added.
                        porames = iddebe * 100 / amesmes
                        Dr("Numero7") = porames
                        Dr("Numero4") = fbmes1 + fbmes2 + fbmes3 + fbmes4 + fbmes5 + fbmes6 + fbmes7 + fbmes8 + fbmes9 + fbmes10 + fbmes11 + fbmes12
                        Dr("Numero5") = idhaber
                        Dr("Numero6") = Dr("numero4") - Dr("numero5")
                        pormes = idhaber * 100 / (fbmes1 + fbmes2 + fbmes3 + fbmes4 + fbmes5 + fbmes6 + fbmes7 + fbmes8 + fbmes9 + fbmes10 + fbmes11 + fbmes12)
                        Dr("Numero8") = pormes
                        Datos.Tables("Detalle").Rows.Add(Dr)
                        Cont = Cont + 1
                        ' Seeds the next account from the current row the same way the first-row
                        ' block does, then clears the accumulators before this row's amounts are
                        ' added to them.
                        cod = dar("numplancuenta")
                        nomcuenta = dar("DESPLANCUENTA")
                        tipcuen = dar("TIPO")
                        amesmes = 0
                        mescod = 0
                        For mescod = mes To ames
                            colu = "mes" & Str(mescod).Trim
                            amesmes += dar("" & colu & "")
                        Next
                        idebe = 0
                        ihaber = 0
                        fdebe = 0
                        fhaber = 0
                    End If

                    fbmes1 = dar("mes1")
                    fbmes2 = dar("mes2")
                    fbmes3 = dar("mes3")
                    fbmes4 = dar("mes4")
                    fbmes5 = dar("mes5")
                    fbmes6 = dar("mes6")
                    fbmes7 = dar("mes7")
                    fbmes8 = dar("mes8")
                    fbmes9 = dar("mes9")
                    fbmes10 = dar("mes10")
                    fbmes11 = dar("mes11")
                    fbmes12 = dar("mes12")

                    ' Example with mes 3 and ames 5: a row with mesmovi 4 adds to both pairs, one
                    ' with mesmovi 2 only to the year-to-date pair, and, when mes is at least 1,
                    ' one with mesmovi 0 to neither.
                    If dar("mesmovi") >= mes And dar("mesmovi") <= ames Then
                        fdebe += dar("debe")
                        fhaber += dar("haber")
                    End If

                    If dar("mesmovi") > 0 And dar("mesmovi") <= ames Then
                        idebe += dar("debe")
                        ihaber += dar("haber")
                    End If

                End While
                ' Writes the last account, since no break follows it. With no rows at all this
                ' block runs on cod 0 and amesmes 0, so it throws by the division at the latest
                ' and no Cabecera row is added.
                Dr = Datos.Tables("Detalle").NewRow
                Dr("Campo1") = cod
                Dr("Campo2") = nomcuenta
                Dr("Campo3") = tipcuen
                If tipcuen = "GASTOS" Then
                    iddebe = fdebe - fhaber
                    idhaber = idebe - ihaber
                Else
                    iddebe = fhaber - fdebe
                    idhaber = ihaber - idebe
                End If
                Dr("Numero1") = amesmes
                Dr("Numero2") = iddebe
                Dr("Numero3") = Dr("numero1") - Dr("numero2")
                porames = iddebe * 100 / amesmes
                Dr("Numero7") = porames
                Dr("Numero4") = fbmes1 + fbmes2 + fbmes3 + fbmes4 + fbmes5 + fbmes6 + fbmes7 + fbmes8 + fbmes9 + fbmes10 + fbmes11 + fbmes12
                Dr("Numero5") = idhaber
                Dr("Numero6") = Dr("numero4") - Dr("numero5")
                pormes = idhaber * 100 / (fbmes1 + fbmes2 + fbmes3 + fbmes4 + fbmes5 + fbmes6 + fbmes7 + fbmes8 + fbmes9 + fbmes10 + fbmes11 + fbmes12)
                Dr("Numero8") = pormes
                Datos.Tables("Detalle").Rows.Add(Dr)
                Cont = Cont + 1

                ' Header row carrying the period labels and the date range, together with the
                ' number of account rows written.
                Dr = Datos.Tables("Cabecera").NewRow
                Dr("Campo1") = EmpDescripcion
                Dr("Campo2") = texmes
                Dr("Campo3") = texames
                Dr("Campo4") = fecini
                Dr("Campo5") = fecfin
                Dr("Numero1") = Cont
                Datos.Tables("Cabecera").Rows.Add(Dr)
            Catch
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
        Return Datos
    End Function
#End Region

#End Region

#Region "Informe de Empresas"
    ''' <summary>
    ''' Lists every row of EMPRESA; EmpCodigo does not filter it, and EmpDescripcion only labels the
    ''' header.
    ''' </summary>
    Public Function InfEmpresa(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String) As DataSet
        Dim Datos As New DataSet
        Dim Dr As DataRow
        Dim Cont As Long
        Datos.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT CODEMPRESA, RTRIM(NOMFANTASIA) AS NOMFANTASIA, RTRIM(NOMCONTRIBUYENTE) AS NOMCONTRIBUYENTE, RTRIM(RUCCONTRIBUYENTE) AS RUCCONTRIBUYENTE, " & _
              " RTRIM(DESEMPRESA) AS DESEMPRESA, RTRIM(DIRECCION) AS DIRECCION, RTRIM(TELEFONO) AS TELEFONO FROM EMPRESA"
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Cont = 0
                While dar.Read
                    Dr = Datos.Tables("Detalle").NewRow
                    Dr("Campo1") = dar("CODEMPRESA")
                    Dr("Campo2") = dar("NOMFANTASIA")
                    Dr("Campo3") = dar("NOMCONTRIBUYENTE")
                    Dr("Campo4") = dar("RUCCONTRIBUYENTE")
                    Dr("Campo5") = dar("DESEMPRESA")
                    Dr("Campo6") = dar("DIRECCION")
                    Dr("Campo7") = dar("TELEFONO")
                    Datos.Tables("Detalle").Rows.Add(Dr)
                    Cont = Cont + 1
                End While
                Dr = Datos.Tables("Cabecera").NewRow
                Dr("Campo1") = EmpDescripcion
                Dr("Numero1") = Cont
                Datos.Tables("Cabecera").Rows.Add(Dr)
            Catch
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
        Return Datos
    End Function
#End Region

#Region "Informe de Plan de Cuentas"
    ''' <summary>
    ''' Builds the chart-of-accounts listing of company EmpCodigo. Table 0 of the layout receives
    ''' one row of company and branch data, and table 1 receives one row per account in account
    ''' order, with each description indented by its level.
    ''' </summary>
    Public Function InfPlanDeCuentas(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String) As DataSet
        Dim I As Long
        Dim Dr As DataRow
        Dim Datos As New DataSet
        Datos.ReadXml(Direccion)
        ' The loop runs exactly once, adding the single header row.
        For I = 0 To 0
            Dr = Datos.Tables(0).NewRow
            Dr("EmpCodigo") = EmpCodigo
            Dr("EmpDescripcion") = EmpDescripcion
            Dr("SucCodigo") = SucCodigo
            Dr("SucDescripcion") = SucDescripcion
            Datos.Tables(0).Rows.Add(Dr)
        Next
        Dim Fila As Integer
        Dim Cont As Long = 0
        cnn = ser.Abrir
        sql = ""
        ' Cuenta pads the account number to 13 characters according to its length, so a text sort
        ' puts each parent before its children: 101 becomes 1010000000000 and 10101 becomes
        ' 1010100000000. Ten-digit numbers are kept as they are, and any other length gives NULL,
        ' which sorts first. The level and the Sí/No flags come with leading spaces.
        sql = "select codplancuenta, numplancuenta, case len(numplancuenta) when 1 then cast(numplancuenta as varchar(18)) + '000000000000' " & _
              "when 3 then cast(numplancuenta as varchar(18)) + '0000000000' when 5 then cast(numplancuenta as varchar(18)) + '00000000' " & _
              "when 7 then cast(numplancuenta as varchar(18)) + '000000' when 10 then cast(numplancuenta as varchar(18)) + '' end as Cuenta, " & _
              "'    ' + cast(nivelcuenta as varchar(1)) as NivelCuenta, rtrim(desplancuenta) as desplancuenta, " & _
              "case tipocuenta when 1 then '   Sí' else '   No' end as Orden,  case asentable when 1 then '      Sí' else '      No' end as Imputable " & _
              "from plancuentas where codempresa = " & EmpCodigo & " order by Cuenta"
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Cont = 0
                While dar.Read
                    ' Table 1 is addressed by position, so the layout's second table must contain
                    ' CodCuenta, DesCuenta, Orden, Imputable and Nivel.
                    Dr = Datos.Tables(1).NewRow
                    Dr("CodCuenta") = dar("NumPlanCuenta")
                    Dr("DesCuenta") = dar("DesPlanCuenta")
                    Dr("Orden") = dar("Orden")
                    Dr("Imputable") = dar("Imputable")
                    Dr("Nivel") = dar("NivelCuenta")
                    Datos.Tables(1).Rows.Add(Dr)
                    Cont = Cont + 1
                End While
            Catch
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
        Fila = 0
        ' Runs after the connection is closed, over whatever rows were read. The level value, such
        ' as "    3", compares as a number, so levels 2 to 5 get 3, 7, 11 or 15 leading spaces and
        ' level 1 gets none.
        For Fila = 0 To Datos.Tables(1).Rows.Count - 1
            Select Case Datos.Tables(1).Rows(Fila)("Nivel")
                Case 2
                    Datos.Tables(1).Rows(Fila)("DesCuenta") = "   " & Datos.Tables(1).Rows(Fila)("DesCuenta")
                Case 3
                    Datos.Tables(1).Rows(Fila)("DesCuenta") = "       " & Datos.Tables(1).Rows(Fila)("DesCuenta")
                Case 4
                    Datos.Tables(1).Rows(Fila)("DesCuenta") = "           " & Datos.Tables(1).Rows(Fila)("DesCuenta")
                Case 5
                    Datos.Tables(1).Rows(Fila)("DesCuenta") = "               " & Datos.Tables(1).Rows(Fila)("DesCuenta")
            End Select
        Next
        Return Datos
    End Function

    ''' <summary>
    ''' Produces the same listing as InfPlanDeCuentas, but for the template chart stored in planes
    ''' under Codigo_de_Modelo. The model code and description go into the EmpCodigo and
    ''' EmpDescripcion columns of the header row.
    ''' </summary>
    Public Function InfPlanDeCuentasModelo(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Codigo_de_Modelo As Long, ByVal Descripcion_Modelo As String) As DataSet
        Dim I As Long
        Dim Dr As DataRow
        Dim Datos As New DataSet
        Datos.ReadXml(Direccion)
        For I = 0 To 0
            Dr = Datos.Tables(0).NewRow
            Dr("EmpCodigo") = Codigo_de_Modelo
            Dr("EmpDescripcion") = Descripcion_Modelo
            Dr("SucCodigo") = SucCodigo
            Dr("SucDescripcion") = SucDescripcion
            Datos.Tables(0).Rows.Add(Dr)
        Next
        Dim Fila As Integer
        Dim Cont As Long = 0
        cnn = ser.Abrir
        sql = ""
        ' The *mod columns are aliased to the names used by the company query, so the fill loop
        ' and the Cuenta ordering behave as in InfPlanDeCuentas.
        sql = "select codplancuentamod as codplancuenta, numplancuentamod as numplancuenta, " & _
              " case len(numplancuentamod) when 1 then cast(numplancuentamod as varchar(18)) + '000000000000' " & _
              "when 3 then cast(numplancuentamod as varchar(18)) + '0000000000' when 5 then cast(numplancuentamod as varchar(18)) + '00000000' " & _
              "when 7 then cast(numplancuentamod as varchar(18)) + '000000' when 10 then cast(numplancuentamod as varchar(18)) + '' end as Cuenta, " & _
              " '    ' + cast(nivelcuentamod as varchar(1)) as NivelCuenta, rtrim(desplancuentamod) as desplancuenta, " & _
              " case tipocuentamod when 1 then '   Sí' else '   No' end as Orden, " & _
              "  case asentablemod when 1 then '      Sí' else '      No' end as Imputable from planes " & _
              " where codmodelo = " & Codigo_de_Modelo & "  order by Cuenta "
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Cont = 0
                While dar.Read
                    Dr = Datos.Tables(1).NewRow
                    Dr("CodCuenta") = dar("NumPlanCuenta")
                    Dr("DesCuenta") = dar("DesPlanCuenta")
                    Dr("Orden") = dar("Orden")
                    Dr("Imputable") = dar("Imputable")
                    Dr("Nivel") = dar("NivelCuenta")
                    Datos.Tables(1).Rows.Add(Dr)
                    Cont = Cont + 1
                End While
            Catch
            Finally
                dar.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
        Fila = 0
        ' Indents descriptions as in InfPlanDeCuentas; levels outside 2 to 5 are left as read.
        For Fila = 0 To Datos.Tables(1).Rows.Count - 1
            Select Case Datos.Tables(1).Rows(Fila)("Nivel")
                Case 2
                    Datos.Tables(1).Rows(Fila)("DesCuenta") = "   " & Datos.Tables(1).Rows(Fila)("DesCuenta")
                Case 3
                    Datos.Tables(1).Rows(Fila)("DesCuenta") = "       " & Datos.Tables(1).Rows(Fila)("DesCuenta")
                Case 4
                    Datos.Tables(1).Rows(Fila)("DesCuenta") = "           " & Datos.Tables(1).Rows(Fila)("DesCuenta")
                Case 5
                    Datos.Tables(1).Rows(Fila)("DesCuenta") = "               " & Datos.Tables(1).Rows(Fila)("DesCuenta")
            End Select
        Next
        Return Datos
    End Function
#End Region

End Class
