Partial Public Class Informes


    ''' <summary>
    ''' Builds the check distribution report. It loads the report layout from the XML at Direccion,
    ''' which must define tables Detalle and Cabecera with the CampoN/NumeroN columns written below.
    ''' It adds one Detalle row per non-cancelled debit of the company and one Cabecera row of
    ''' filter captions, and returns the filled DataSet. Amounts are given in the currency
    ''' codMoneda, rounded to candecimales places.
    ''' </summary>
    Public Function InfDistriCheques(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Banco As String, ByVal Cuenta As String, ByVal Cuenta1 As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal condiciones As String, ByVal codMoneda As Long, ByVal DesMoneda As String, ByVal numMoneda As String, ByVal cotizacion As String, ByVal candecimales As Integer, ByVal desCuenta As String, ByVal desCuenta1 As String, ByVal DtipoCheque As String, ByVal Destipocheque1 As String, ByVal Htipocheque As String, ByVal Destipocheque2 As String) As DataSet

        Dim dr As DataRow
        Dim ds As New DataSet
        ' ReadXml loads both the schema and any rows stored in the file, and the rows built below
        ' are appended to whatever it already holds.
        ds.ReadXml(Direccion)

        ' cnn, sql, cmd and dar are not declared in these methods, and every report here assigns
        ' the same members. The connection from ser.Abrir must therefore exist before the command
        ' is built, and each call replaces the objects left by the previous one.
        cnn = ser.Abrir

        sql = ""
        ' condiciones is spliced in raw after the company filter, so it must be empty or begin
        ' with a conjunction such as " AND ...". PEPINO is FECHA kept as a datetime so that the
        ' ORDER BY sorts chronologically. The FECHA column itself is text in style 103
        ' (dd/mm/yyyy), which would sort by day first, putting 02/01 before 15/12. CODMONEDA
        ' becomes 0 when no currency is found for the account.
        sql = " SELECT  CONVERT(VARCHAR(10), D.FECHA,103) AS FECHA, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, " & _
        " CONVERT (DATETIME, D.FECHA,112) AS PEPINO, D.NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE AS IMPORTE, " & _
        "(D.IMPORTE * COTIZACION1) AS IMPORTEINFORME, RTRIM(D.NUMCUENTA) AS NUMCUENTA, " & _
        " D.CODBANCO, TD.IMPRIMECHEQUE, RTRIM(B.DESBANCO)AS DESCRIPCION, D.DEBITADO, RTRIM(CB.DESCRIPCION) AS DESCUENTA, " & _
        " ISNULL((SELECT CODMONEDA  FROM CUENTABANCARIA WHERE NUMCUENTA = D.NUMCUENTA AND CODBANCO = D.CODBANCO),0) AS CODMONEDA, TC.CODTIPOCHEQUE, " & _
        "RTRIM(TC.NUMTIPOCHEQUE) AS NUMTIPOCHEQUE ,RTRIM(TC.DESTIPOCHEQUE) AS DESTIPOCEQUE " & _
        " FROM DEBITOS D, BANCO B, TIPODEBITO TD, CUENTABANCARIA CB, TIPOCHEQUE TC " & _
        " WHERE ISNULL(D.ANULADO, 0) = 0 " & _
        " AND D.CODTIPODEBITO = TD.CODTIPODEBITO AND D.NUMCUENTA = CB.NUMCUENTA AND D.CODBANCO = CB.CODBANCO " & _
        " AND CB.CODBANCO = B.CODBANCO " & _
        " AND D.CODTIPOCHEQUE = TC.CODTIPOCHEQUE " & _
        " AND D.CODEMPRESA = " & EmpCodigo & " " & condiciones & _
        "  ORDER BY NUMCUENTA, PEPINO, NUMBOLETA "


        ' The outer Try has no Catch. Its Finally closes the connection only when the inner
        ' Finally has not already done so, for example when building the command or ExecuteReader
        ' fails before the inner block is entered.
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                Dim numFilas As Long

                numFilas = 0

                Dim sumaTotal As Decimal
                Dim sumaParcial As Decimal
                Dim ImporteParcial As Decimal
                Dim importeFinal As Decimal
                Dim ImporteMoneda As Decimal


                sumaTotal = 0
                sumaParcial = 0
                ImporteParcial = 0
                importeFinal = 0
                ImporteMoneda = 0

                ' Each reader row becomes one Detalle row in query order: by account, then by
                ' date, then by NUMBOLETA.
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow
                    dr.Item("Campo1") = dar.Item("NUMBOLETA")
                    dr.Item("Campo2") = dar.Item("BENEFICIARIO")
                    dr.Item("Campo3") = dar.Item("FECHA")
                    dr.Item("Campo4") = dar.Item("FECHAVENCIMIENTO")
                    ' Rows whose account currency equals codMoneda keep IMPORTE. Others take
                    ' IMPORTEINFORME (IMPORTE * COTIZACION1) divided by cotizacion. For example,
                    ' IMPORTE 10, COTIZACION1 7000, cotizacion "7000" and candecimales 2 give
                    ' 70000 / 7000 = 10.00. An account with CODMONEDA 0 takes the conversion
                    ' branch unless codMoneda is also 0.
                    If codMoneda = dar.Item("CODMONEDA") Then
                        ' Math.Round uses the default midpoint-to-even rule, so 0.125 with 2
                        ' decimals becomes 0.12, not 0.13. The rounded amount, not the raw one,
                        ' feeds the running total.
                        dr.Item("Numero1") = Math.Round(dar.Item("IMPORTE"), candecimales)
                        ImporteParcial = Math.Round(dar.Item("IMPORTE"), candecimales)
                        sumaParcial = sumaParcial + ImporteParcial
                        ' Numero2 is a running total over the whole result in query order. It is
                        ' not reset when NUMCUENTA changes, so with several accounts it keeps
                        ' accumulating across them. For example, 100.46 then 50.00 give Numero2
                        ' values of 100.46 and then 150.46.
                        dr.Item("Numero2") = sumaParcial
                    Else
                        dr.Item("Numero1") = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        ImporteParcial = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        sumaParcial = sumaParcial + ImporteParcial
                        dr.Item("Numero2") = sumaParcial
                    End If
                    ' Cuenta and Cuenta1 are the caller's range captions, copied onto every detail
                    ' row. Campo7 carries the row's own account number.
                    dr.Item("Campo5") = Cuenta
                    dr.Item("Campo6") = Cuenta1
                    dr.Item("Campo7") = dar.Item("NUMCUENTA")
                    dr.Item("Campo8") = dar.Item("CODBANCO")
                    dr.Item("Campo10") = dar.Item("DESCUENTA")
                    ds.Tables("Detalle").Rows.Add(dr)
                    numFilas = numFilas + 1
                End While
                ' The header row is added even when the reader returned nothing, in which case
                ' Numero1 is 0. Numero1 counts only the Detalle rows added by this call.
                dr = ds.Tables("Cabecera").NewRow
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = numFilas
                dr.Item("Campo14") = RangoFecha1
                dr.Item("Campo15") = RangoFecha2
                dr.Item("Campo9") = Banco
                dr.Item("Campo5") = Cuenta
                dr.Item("Campo6") = Cuenta1
                dr.Item("Campo7") = desCuenta
                dr.Item("Campo8") = desCuenta1
                dr.Item("Campo11") = DesMoneda
                dr.Item("Campo12") = DtipoCheque
                dr.Item("Campo13") = Destipocheque1
                dr.Item("Campo2") = Htipocheque
                dr.Item("Campo3") = Destipocheque2
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                ' The reader is closed before its connection, and ser.Cerrar then receives the
                ' already closed connection.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ' This check stops the connection from being closed a second time after the inner
            ' Finally has run.
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Lists pending obligations. These are the company's non-cancelled debits whose due date is
    ''' later than their issue date, ordered by due date, each carrying two running totals. The
    ''' header captions come from the bank, account and currency arguments.
    ''' </summary>
    Public Function InfObliPendientes(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Banco As String, ByVal numCuenta As String, ByVal desCuenta As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal condiciones As String, ByVal codMoneda As Long, ByVal NumMoneda As String, ByVal desMoneda As String, ByVal cotizacion As String, ByVal candecimales As Integer) As DataSet
        Dim dr As DataRow
        Dim ds As New DataSet
        ds.ReadXml(Direccion)

        cnn = ser.Abrir

        sql = ""

        ' FECHAVENCIMIENTO > FECHA keeps only debits due after the day they were dated, so one
        ' dated and due on the same day is left out. The ORDER BY converts the due date again, so
        ' rows are ordered by date rather than by the dd/mm/yyyy text selected above. condiciones
        ' is appended after this filter and must start with a conjunction.
        sql = " SELECT 1 AS DEBCRE, CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, " & _
        " CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, D.NUMBOLETA, " & _
        " RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE AS IMPORTE, (D.IMPORTE * D.COTIZACION1) AS IMPORTEINFORME, D.NUMCUENTA, " & _
        " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION, " & _
        " ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA WHERE NUMCUENTA = D.NUMCUENTA AND CODBANCO = D.CODBANCO),0) AS CODMONEDA " & _
        " FROM DEBITOS D, BANCO B " & _
        " WHERE ISNULL(D.ANULADO,0) = 0" & _
        " AND D.CODBANCO = B.CODBANCO" & _
        " AND D.CODEMPRESA = " & EmpCodigo & " " & _
        " AND D.FECHAVENCIMIENTO > D.FECHA  " & condiciones & _
        "  ORDER BY CONVERT(DATETIME, D.FECHAVENCIMIENTO)"

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                Dim numFilas As Long

                numFilas = 0

                Dim sumaTotal As Decimal
                Dim sumaParcial As Decimal
                Dim ImporteParcial As Decimal
                Dim importeFinal As Decimal
                Dim ImporteMoneda As Decimal


                sumaTotal = 0
                sumaParcial = 0
                ImporteParcial = 0
                importeFinal = 0
                ImporteMoneda = 0

                While dar.Read

                    dr = ds.Tables("Detalle").NewRow
                    dr.Item("Campo1") = dar.Item("NUMBOLETA")
                    dr.Item("Campo2") = dar.Item("BENEFICIARIO")
                    dr.Item("Campo3") = dar.Item("FECHA")
                    dr.Item("Campo4") = dar.Item("FECHAVENCIMIENTO")
                    ' Numero1 and Numero2 hold the amount in each debit's own currency and its
                    ' running sum, so rows in different currencies are added together as plain
                    ' numbers. Numero3 and Numero4 below hold the amount in codMoneda and its own
                    ' running sum.
                    dr.Item("Numero1") = Math.Round(dar.Item("IMPORTE"), candecimales)
                    ImporteParcial = Math.Round(dar.Item("IMPORTE"), candecimales)
                    sumaParcial = sumaParcial + ImporteParcial
                    dr.Item("Numero2") = sumaParcial

                    ' Conversion works as in the check report. For example, IMPORTE 500 with
                    ' COTIZACION1 7000 gives IMPORTEINFORME 3500000, and dividing by cotizacion
                    ' "7000" with candecimales 0 gives 500 in Numero3.
                    If codMoneda = dar.Item("CODMONEDA") Then
                        dr.Item("Numero3") = Math.Round(dar.Item("IMPORTE"), candecimales)
                        ImporteParcial = Math.Round(dar.Item("IMPORTE"), candecimales)
                        sumaTotal = sumaTotal + ImporteParcial
                        dr.Item("Numero4") = sumaTotal
                    Else
                        dr.Item("Numero3") = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        ImporteParcial = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                        sumaTotal = sumaTotal + ImporteParcial
                        dr.Item("Numero4") = sumaTotal
                    End If
                    dr.Item("Campo7") = dar.Item("NUMCUENTA")
                    dr.Item("Campo8") = dar.Item("CODBANCO")
                    ' Campo10 here carries the bank description, whereas the check report puts the
                    ' account description there.
                    dr.Item("Campo10") = dar.Item("DESCRIPCION")

                    ds.Tables("Detalle").Rows.Add(dr)
                    numFilas = numFilas + 1
                End While
                dr = ds.Tables("Cabecera").NewRow
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = numFilas
                dr.Item("Campo14") = RangoFecha1
                dr.Item("Campo15") = RangoFecha2
                dr.Item("Campo5") = Banco
                dr.Item("Campo3") = numCuenta
                dr.Item("Campo4") = desCuenta
                dr.Item("Campo2") = desMoneda
                dr.Item("Campo6") = NumMoneda
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Lists each debit type of the company, joined to the user who recorded it, with a SI/NO flag
    ''' derived from PRIORIDAD.
    ''' </summary>
    Public Function InfTipoDebito(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet

        Dim dr As DataRow
        Dim ds As New DataSet
        ds.ReadXml(Direccion)

        cnn = ser.Abrir

        sql = ""

        ' The CASE maps PRIORIDAD 0 to 'NO' and 1 to 'SI'. Any other value, or NULL, leaves
        ' PREDETERMINADO NULL. Each inner SELECT must return at most one row per CODTIPODEBITO
        ' within the company, otherwise SQL Server raises a subquery error. The unqualified
        ' CODEMPRESA in them resolves to TD. The inner join to USUARIO drops types whose
        ' CODUSUARIO has no user row.
        sql = " SELECT T.CODTIPODEBITO AS CODTIPODEBITO,RTRIM(T.NUMTIPODEBITO) AS NUMTIPODEBITO, " & _
        "RTRIM(T.DESTIPODEBITO) AS DESTIPODEBITO,RTRIM(T.PRIORIDAD) AS PRIORIDAD,RTRIM(T.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
        "(SELECT CASE WHEN(SELECT (TD.PRIORIDAD) " & _
        "FROM TIPODEBITO TD " & _
        "WHERE T.CODTIPODEBITO = TD.CODTIPODEBITO " & _
        "AND CODEMPRESA = " & EmpCodigo & ") = 0 THEN 'NO' " & _
        "WHEN(SELECT (TD.PRIORIDAD) " & _
        "FROM TIPODEBITO TD " & _
        "WHERE T.CODTIPODEBITO = TD.CODTIPODEBITO " & _
        "AND CODEMPRESA = " & EmpCodigo & ") = 1 THEN 'SI' " & _
        "END AS PREDETERMINADO) AS PREDETERMINADO " & _
        "FROM TIPODEBITO T,USUARIO U " & _
        "WHERE T.CODEMPRESA = " & EmpCodigo & " AND T.CODUSUARIO = U.CODUSUARIO "

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                Dim numFilas As Long

                numFilas = 0

                While dar.Read

                    dr = ds.Tables("Detalle").NewRow

                    dr.Item("Campo1") = dar.Item("NUMTIPODEBITO")
                    dr.Item("Campo2") = dar.Item("DESTIPODEBITO")
                    ' FECGRA passes through RTRIM, so it arrives as text in the server's default
                    ' conversion format rather than as a date.
                    dr.Item("Campo3") = dar.Item("FECGRA")
                    dr.Item("Campo4") = dar.Item("DESUSUARIO")
                    dr.Item("Campo5") = dar.Item("PREDETERMINADO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    numFilas = numFilas + 1
                End While
                dr = ds.Tables("Cabecera").NewRow
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = numFilas
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                ' Here an error is shown in a message box and not rethrown. The Finally still
                ' releases the reader, and the method returns the DataSet with whatever rows were
                ' added before the failure, possibly without a Cabecera row.
                MsgBox(ex.ToString)
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return ds

    End Function
    ''' <summary>
    ''' Follows the same steps as InfTipoDebito but over TIPOCUENTA, and here a failure is rethrown
    ''' to the caller.
    ''' </summary>
    Public Function InfTipoCuenta(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet

        Dim dr As DataRow
        Dim ds As New DataSet
        ds.ReadXml(Direccion)

        cnn = ser.Abrir

        sql = ""

        ' PRIORIDAD 0 gives 'NO' and 1 gives 'SI'. Other values leave the flag NULL, which lands
        ' in Campo5 as DBNull.
        sql = " SELECT T.CODTIPOCUENTA AS CODTIPOCUENTA,RTRIM(T.NUMTIPOCUENTA) AS NUMTIPOCUENTA, " & _
        "RTRIM(T.DESTIPOCUENTA) AS DESTIPOCUENTA,RTRIM(T.PRIORIDAD) AS PRIORIDAD,RTRIM(T.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
        "(SELECT CASE WHEN(SELECT (TC.PRIORIDAD) " & _
        "FROM TIPOCUENTA TC " & _
        "WHERE T.CODTIPOCUENTA = TC.CODTIPOCUENTA " & _
        "AND CODEMPRESA = " & EmpCodigo & ") = 0 THEN 'NO' " & _
        "WHEN(SELECT (TC.PRIORIDAD) " & _
        "FROM TIPOCUENTA TC " & _
        "WHERE T.CODTIPOCUENTA = TC.CODTIPOCUENTA " & _
        "AND CODEMPRESA = " & EmpCodigo & ") = 1 THEN 'SI' " & _
        "END AS PREDETERMINADO) AS PREDETERMINADO " & _
        "FROM TIPOCUENTA T,USUARIO U " & _
        "WHERE T.CODEMPRESA = " & EmpCodigo & " AND T.CODUSUARIO = U.CODUSUARIO "

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                Dim numFilas As Long

                numFilas = 0

                While dar.Read

                    dr = ds.Tables("Detalle").NewRow

                    dr.Item("Campo1") = dar.Item("NUMTIPOCUENTA")
                    dr.Item("Campo2") = dar.Item("DESTIPOCUENTA")
                    dr.Item("Campo3") = dar.Item("FECGRA")
                    dr.Item("Campo4") = dar.Item("DESUSUARIO")
                    dr.Item("Campo5") = dar.Item("PREDETERMINADO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    numFilas = numFilas + 1
                End While
                dr = ds.Tables("Cabecera").NewRow
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = numFilas
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return ds

    End Function
    ''' <summary>
    ''' Lists the company's banks with their contact fields and the recording user, one Detalle row
    ''' per bank.
    ''' </summary>
    Public Function InfBanco(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet

        Dim dr As DataRow
        Dim ds As New DataSet
        ds.ReadXml(Direccion)

        cnn = ser.Abrir

        sql = ""

        ' RTRIM strips trailing padding from each text column, while a NULL column stays NULL and
        ' reaches the row as DBNull. Banks whose CODUSUARIO matches no user are excluded by the
        ' join.
        sql = " SELECT RTRIM(B.NUMBANCO) AS NUMBANCO, RTRIM(B.DESBANCO) AS DESBANCO, RTRIM(B.DIRECCION) AS DIRECCION, " & _
        " RTRIM(B.TELEFONO) AS TELEFONO, RTRIM(B.WEB) AS WEB, RTRIM(B.EMAIL) AS EMAIL, RTRIM(B.FECGRA) AS FECGRA, RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
        " FROM BANCO B, USUARIO U" & _
        " WHERE B.CODEMPRESA = " & EmpCodigo & " AND B.CODUSUARIO = U.CODUSUARIO "

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                Dim numFilas As Long

                numFilas = 0

                While dar.Read

                    dr = ds.Tables("Detalle").NewRow

                    dr.Item("Campo1") = dar.Item("NUMBANCO")
                    dr.Item("Campo2") = dar.Item("DESBANCO")
                    dr.Item("Campo3") = dar.Item("DIRECCION")
                    dr.Item("Campo4") = dar.Item("TELEFONO")
                    dr.Item("Campo5") = dar.Item("WEB")
                    dr.Item("Campo6") = dar.Item("EMAIL")
                    dr.Item("Campo7") = dar.Item("FECGRA")
                    dr.Item("Campo8") = dar.Item("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(dr)

                    numFilas = numFilas + 1
                End While
                dr = ds.Tables("Cabecera").NewRow
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = numFilas
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return ds

    End Function
End Class
