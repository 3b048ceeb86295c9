Imports BD.EDB
Imports BD.SEDB
Imports BD.ADB
Imports BD.Estructura
Imports sentAdecuacion
Imports System.Data.SqlClient
Imports System.Environment

Partial Public Class Informes

    ''' <summary>
    ''' Builds report DataSets for countries, suppliers, a bank ledger and issued cheques. Each
    ''' function loads the report's table layout from the XML file at Direccion, opens a connection
    ''' through ser.Abrir and runs one query. It copies every reader row into the "Detalle" table's
    ''' generic CampoN/NumeroN columns, then adds one "Cabecera" row with the company description
    ''' and the detail count. The functions share the class-level cnn, sql, cmd and dar fields, so
    ''' one call on an instance must finish before another starts. Each closes its reader and
    ''' connection before returning.
    ''' </summary>
    Public Function Infpaisr(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                          ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", _
                            Optional ByVal menu As Long = 0) As DataSet

        ' ReadXml gives ds both its schema and any rows already in the file; the file must define
        ' "Detalle" and "Cabecera" tables with every column written below, or the Item assignments
        ' throw.
        Dim ds As New DataSet
        Dim dr As DataRow
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""

        ' The company filter is EmpCodigo concatenated into the text, and the plain join means
        ' only countries whose CODUSUARIO matches a USUARIO row are listed.
        sql = " SELECT P.CODPAIS AS CODPAIS," +
        "RTRIM(P.NUMPAIS) AS NUMPAIS, " +
        "RTRIM(P.DESPAIS) AS DESPAIS," +
        "RTRIM(P.PRIORIDAD) AS PRIORIDAD," +
        "RTRIM(P.FECGRA) AS FECGRA, " +
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " +
        "(SELECT CASE WHEN(SELECT (PS.PRIORIDAD) " +
        "FROM PAIS PS WHERE P.CODPAIS = PS.CODPAIS AND CODEMPRESA = " & EmpCodigo & ") = 0 THEN 'NO' " +
        "WHEN(SELECT (PS.PRIORIDAD) " +
        "FROM PAIS PS WHERE P.CODPAIS = PS.CODPAIS AND CODEMPRESA = " & EmpCodigo & ") = 1 THEN 'SI' END AS PREDETERMINADO) AS PREDETERMINADO " +
        "FROM PAIS P,USUARIO U " +
        "WHERE P.CODEMPRESA = " & EmpCodigo & " AND P.CODUSUARIO = U.CODUSUARIO "

        ' The outer Try guards only the connection: if creating the command or ExecuteReader
        ' throws, the inner Finally never runs, so the outer Finally closes it instead.
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                ' numreg counts detail rows; with an empty result the header still gets one row,
                ' with Numero1 = 0.
                Dim numreg As Long = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow
                    dr.Item("Campo1") = dar.Item("NUMPAIS")
                    dr.Item("Campo2") = dar.Item("DESPAIS")
                    dr.Item("Campo3") = dar.Item("FECGRA")
                    dr.Item("Campo4") = dar.Item("DESUSUARIO")
                    dr.Item("Campo5") = dar.Item("PREDETERMINADO")
                    ds.Tables("Detalle").Rows.Add(dr)
                    numreg = numreg + 1
                End While
                dr = ds.Tables("Cabecera").NewRow()
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = numreg
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                ' Rethrows the original exception unchanged, after the Finally below has closed
                ' the reader and the connection.
                Throw
            Finally
                ' Closing here leaves cnn Closed, so the outer Finally's state check skips a
                ' second close.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return ds
    End Function
    ''' <summary>
    ''' Lists the company's suppliers with their zone and recording user, using the same load, copy
    ''' and header steps as the country report.
    ''' </summary>
    Public Function InfProveedores(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                              ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal condiciones As String = "") As DataSet
        Dim ds As New DataSet
        Dim dr As DataRow

        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT RTRIM(P.NUMPROVEEDOR) AS NUMPROVEEDOR, RTRIM(P.NOMBRE) AS NOMBRE, RTRIM(P.APELLIDO) AS APELLIDO, RTRIM(P.TELEFONO) AS TELEFONO," & _
        "RTRIM(P.RUC) AS RUC," & _
        "RTRIM(P.DIRECCION) AS DIRECCION," & _
        "RTRIM(P.FECGRA)AS FECHAGRABACION, RTRIM(Z.NUMZONA) AS NUMZONA, RTRIM(Z.DESZONA) AS DESZONA,(U.DESUSUARIO) AS DESUSUARIO FROM PROVEEDOR P, ZONA Z, USUARIO U WHERE P.CODEMPRESA = " & EmpCodigo & " And P.CODUSUARIO = U.CODUSUARIO AND P.CODZONA = Z.CODZONA "
        ' condiciones is appended verbatim after the last join clause, so it must begin with its
        ' own connector such as " AND ...", or with an ORDER BY.
        If condiciones.Trim.Length <> 0 Then
            sql = sql & condiciones
        End If

        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Dim numreg As Long = 0
                While dar.Read
                    dr = ds.Tables("Detalle").NewRow
                    dr.Item("Campo1") = dar.Item("NUMPROVEEDOR")
                    dr.Item("Campo2") = dar.Item("NOMBRE")
                    dr.Item("Campo3") = dar.Item("APELLIDO")
                    dr.Item("Campo4") = dar.Item("DIRECCION")
                    dr.Item("Campo5") = dar.Item("TELEFONO")
                    ' The Campo numbers follow the report layout, not the select order; RUC goes
                    ' to Campo10 and the zone description to Campo9.
                    dr.Item("Campo10") = dar.Item("RUC")
                    dr.Item("Campo6") = dar.Item("NUMZONA")
                    dr.Item("Campo9") = dar.Item("DESZONA")
                    dr.Item("Campo7") = dar.Item("FECHAGRABACION")
                    dr.Item("Campo8") = dar.Item("DESUSUARIO")
                    ds.Tables("Detalle").Rows.Add(dr)
                    numreg = numreg + 1
                End While
                dr = ds.Tables("Cabecera").NewRow()
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = numreg
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return ds
    End Function
    ''' <summary>
    ''' Produces a bank-book for one bank account over a date range, with debits and credits
    ''' interleaved by date and a running balance per row.
    ''' </summary>
    Public Function InfLibroBancos(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                             ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Banco As String, ByVal NumBanco As String, _
                             ByVal DesBanco As String, ByVal Cuenta As String, _
                             ByVal RangoFecha1 As String, ByVal RangoFecha2 As String) As DataSet

        Dim ds As New DataSet
        Dim dr As DataRow
        ds.ReadXml(Direccion)
        Dim condiciones As String = ""
        cnn = ser.Abrir
        sql = ""
        ' @a is the opening balance at @fecha1: credits (IMPORTE+EFECTIVO) dated before the start,
        ' minus debits still marked DEBITADO = 0 and due before it. Each SUM falls back to 0 when
        ' no rows match, and both dates are converted with style 103 (dd/mm/yyyy) for the
        ' comparison.
        sql = " declare @a as decimal(25,5) " _
            & " set @a = (SELECT ISNULL(SUM(C.IMPORTE+C.EFECTIVO),0) as cred " _
            & " FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO and C.CODBANCO = @banco and C.NUMCUENTA = @cuenta and CONVERT(datetime,C.FECHA,103) <  CONVERT(datetime,@fecha1,103)) " _
            & " - (select ISNULL(SUM(D.IMPORTE),0) as debe " _
            & " FROM DEBITOS D, BANCO B WHERE D.CODBANCO = B.CODBANCO  and D.DEBITADO = 0 and D.CODBANCO = @banco and D.NUMCUENTA = @cuenta" _
            & " and CONVERT(datetime,D.FECHAVENCIMIENTO,103) <   CONVERT(datetime,@fecha1,103))   " _
            & " select 1 as debcre, @a as uio, D.fecha, D.FECHAVENCIMIENTO, CAST(D.FECHA AS DATETIME) AS FECHAORDEN, D.NUMBOLETA, RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE, D.NUMCUENTA, " _
            & " D.CODBANCO, RTRIM(B.DESBANCO)AS DESCRIPCION " _
            & " FROM DEBITOS D, BANCO B WHERE D.CODBANCO = B.CODBANCO and D.DEBITADO = 0" _
            & " AND D.CODBANCO = @banco " _
            & " AND D.NUMCUENTA = @cuenta" _
            & " AND (D.FECHAVENCIMIENTO BETWEEN @fecha1 AND ' ' + @fecha2)" _
            & " UNION " _
            & " SELECT 2 AS debcre,@a as uio, C.FECHA, C.FECHA , CAST(C.FECHA AS DATETIME) AS FECHAORDEN , C.NUMDEPOSITO, RTRIM (C.DETALLE) AS BENEFICIARIO, (C.IMPORTE+C.EFECTIVO) AS IMPORTE, C.NUMCUENTA, C.CODBANCO, " _
            & " RTRIM(B.DESBANCO) AS DESCRIPCION " _
            & " FROM CREDITOS C, BANCO B WHERE C.CODBANCO = B.CODBANCO" _
            & " AND C.CODBANCO = @banco " _
            & " AND C.NUMCUENTA = @cuenta" _
            & " AND (C.FECHA BETWEEN @fecha1 AND ' ' + @fecha2)"


        If condiciones.Trim.Length <> 0 Then
            sql = sql & condiciones
        End If
        ' A single ORDER BY over the union puts debits and credits in one date sequence, which the
        ' running balance below depends on.
        sql = sql & " ORDER BY FECHAORDEN ASC"

        Try
            cmd = New SqlCommand(sql, cnn)
            ' The filters are passed as VarChar strings; @fecha1 is also read with style 103 in
            ' the opening-balance query, so it must be in dd/mm/yyyy form.
            cmd.Parameters.Add("@banco", SqlDbType.VarChar).Value = Banco
            cmd.Parameters.Add("@cuenta", SqlDbType.VarChar).Value = Cuenta
            cmd.Parameters.Add("@fecha1", SqlDbType.VarChar).Value = RangoFecha1
            cmd.Parameters.Add("@fecha2", SqlDbType.VarChar).Value = RangoFecha2
            dar = cmd.ExecuteReader
            Try
                Dim numreg As Long = 0
                Dim vtotal As Decimal = 0
                Dim vneto As Decimal = 0
                Dim vfinal As Decimal = 0
                Dim contaprimero As Integer = 0

                While dar.Read
                    dr = ds.Tables("Detalle").NewRow
                    dr.Item("Campo11") = dar.Item("DEBCRE")
                    dr.Item("Campo2") = dar.Item("FECHA")
                    dr.Item("Campo3") = dar.Item("NUMBOLETA")
                    dr.Item("Campo4") = dar.Item("BENEFICIARIO")
                    vneto = 0
                    dr.Item("Numero4") = dar.Item("uio")

                    ' Only the first row seeds vtotal from uio; since every row carries the same
                    ' @a, later rows keep the accumulated balance instead of resetting it.
                    If contaprimero = 0 Then
                        contaprimero = 1
                        vtotal = dr.Item("Numero4")
                    End If


                    ' Debits subtract and credits add. Example: opening balance 1000, then a debit
                    ' of 200 gives Numero3 = 800, then a credit of 50 gives 850. Debit amounts
                    ' fill Campo5/Numero1 and credit amounts fill Campo6/Numero2.
                    If dar.Item("DEBCRE") = 1 Then
                        dr.Item("Campo5") = dar.Item("IMPORTE")
                        dr.Item("Numero1") = dar.Item("IMPORTE")
                        vneto = dar.Item("IMPORTE")
                        vtotal = vtotal - vneto
                        dr.Item("Numero3") = vtotal
                    Else
                        dr.Item("Campo6") = dar.Item("IMPORTE")
                        dr.Item("Numero2") = dar.Item("IMPORTE")
                        vneto = dar.Item("IMPORTE")
                        vtotal = vtotal + vneto
                        dr.Item("Numero3") = vtotal
                    End If


                    dr.Item("Campo7") = dar.Item("NUMCUENTA")
                    dr.Item("Campo8") = dar.Item("CODBANCO")
                    dr.Item("Campo10") = dar.Item("DESCRIPCION")
                    ds.Tables("Detalle").Rows.Add(dr)
                    numreg = numreg + 1
                End While
                ' The header gets the bank number and name and the two date strings exactly as the
                ' caller passed them.
                dr = ds.Tables("Cabecera").NewRow()
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Campo2") = NumBanco
                dr.Item("Campo3") = DesBanco
                dr.Item("Numero1") = numreg
                dr.Item("Campo14") = RangoFecha1
                dr.Item("Campo15") = RangoFecha2
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return ds
    End Function
    ''' <summary>
    ''' Lists cheque-type debits for the company, split into pending and debited columns, with
    ''' amounts converted to the report currency and two separate running totals.
    ''' </summary>
    Public Function InfChequesEmitidos(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                             ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Banco As String, ByVal Cuenta As String, _
                             ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal codMoneda As Long, ByVal cotizacion As String, _
                             ByVal condiciones As String, ByVal candecimales As Integer, ByVal desMoneda As String, ByVal desCuenta As String) As DataSet

        Dim ds As New DataSet
        Dim dr As DataRow
        ds.ReadXml(Direccion)

        cnn = ser.Abrir
        sql = ""
        ' Keeps only non-annulled debits of types with IMPRIMECHEQUE = 1. The DEBITADO test admits
        ' NULL, 5, 0 and 1. CODMONEDA is the account's currency from CUENTABANCARIA, or 0 when no
        ' account row matches. condiciones is spliced in before ORDER BY, so it must start with a
        ' connector such as " AND ".
        sql = " SELECT 1 AS DEBCRE," &
              "CONVERT (VARCHAR(10),D.FECHA,103) AS FECHA, " &
              " CONVERT (VARCHAR (10),D.FECHAVENCIMIENTO,103)AS FECHAVENCIMIENTO, " &
              " RTRIM (D.NUMBOLETA)AS NUMBOLETA," &
        " RTRIM(D.NOMBREBENE) AS BENEFICIARIO, D.IMPORTE AS IMPORTE, (D.IMPORTE * COTIZACION1) AS IMPORTEINFORME, " &
        " RTRIM (D.NUMCUENTA) AS NUMCUENTA, " &
        " TD.IMPRIMECHEQUE, RTRIM(TD.DESTIPODEBITO)AS DES, D.CODBANCO, B.NUMBANCO, " &
        " RTRIM(B.DESBANCO)AS DESCRIPCION, D.DEBITADO, D.CODTIPODEBITO, " &
        " ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA " &
        " WHERE NUMCUENTA = D.NUMCUENTA AND CODBANCO = D.CODBANCO),0) AS CODMONEDA " &
        " FROM DEBITOS D, BANCO B, TIPODEBITO TD " &
        " WHERE ISNULL(D.ANULADO,0) = 0" &
        " AND D.CODTIPODEBITO = TD.CODTIPODEBITO" &
        " AND D.CODBANCO = B.CODBANCO " &
        " AND TD.IMPRIMECHEQUE = 1" &
        " AND (ISNULL(DEBITADO,5)=5 OR DEBITADO = 1 OR DEBITADO = 0) " &
        " AND D.CODEMPRESA = " & EmpCodigo & " " & condiciones & "  " &
        " ORDER BY D.CODTIPODEBITO, CONVERT(datetime,fecha,103), D.NUMBOLETA "
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                Dim numreg As Long = 0
                Dim debitado As Decimal = 0
                Dim vneto As Decimal = 0
                Dim vfinal As Decimal = 0
                Dim vNetodebitoso As Decimal = 0
                Dim vfinaldebitoso As Decimal = 0
                Dim contaprimero As Integer = 0

                While dar.Read
                    dr = ds.Tables("Detalle").NewRow

                    ' debitado picks the column set. 0 fills Campo9, 2, 3, 11 and Numero10, with
                    ' the running total in Numero2; 1 fills Campo4, 5, 6, 13 and Numero3, with the
                    ' running total in Numero5. Any other value leaves both sets empty, but the
                    ' row is still added.
                    debitado = dar.Item("DEBITADO")
                    vneto = 0
                    vNetodebitoso = 0
                    dr.Item("Campo1") = dar.Item("CODTIPODEBITO")
                    dr.Item("Campo12") = dar.Item("DES")
                    If debitado = 0 Then
                        dr.Item("Campo9") = dar.Item("FECHA")
                        dr.Item("Campo2") = dar.Item("BENEFICIARIO")
                        dr.Item("Campo3") = dar.Item("FECHAVENCIMIENTO")
                        dr.Item("Campo11") = dar.Item("NUMBOLETA")

                        ' When the account currency equals codMoneda, IMPORTE is used as stored;
                        ' otherwise IMPORTEINFORME (IMPORTE × COTIZACION1) is divided by
                        ' cotizacion. Example: IMPORTE 50, COTIZACION1 6000 and cotizacion "7500"
                        ' give 300000 / 7500 = 40, rounded to candecimales places.
                        If codMoneda = dar.Item("CODMONEDA") Then
                            dr.Item("Numero10") = Math.Round(dar.Item("IMPORTE"), candecimales)
                            vneto = Math.Round(dar.Item("IMPORTE"), candecimales)
                            ' vfinal and vfinaldebitoso are never reset when CODTIPODEBITO
                            ' changes, so Numero2 and Numero5 run across the whole report, not per
                            ' debit type.
                            vfinal = vfinal + vneto
                            dr.Item("Numero2") = vfinal
                        Else
                            dr.Item("Numero10") = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                            vneto = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                            vfinal = vfinal + vneto
                            dr.Item("Numero2") = vfinal
                        End If
                    End If

                    If debitado = 1 Then
                        dr.Item("Campo4") = dar.Item("FECHA")
                        dr.Item("Campo5") = dar.Item("BENEFICIARIO")
                        dr.Item("Campo6") = dar.Item("FECHAVENCIMIENTO")
                        dr.Item("Campo13") = dar.Item("NUMBOLETA")

                        If codMoneda = dar.Item("CODMONEDA") Then
                            dr.Item("Numero3") = Math.Round(dar.Item("IMPORTE"), candecimales)
                            vNetodebitoso = Math.Round(dar.Item("IMPORTE"), candecimales)
                            vfinaldebitoso = vfinaldebitoso + vNetodebitoso
                            dr.Item("Numero5") = vfinaldebitoso
                        Else
                            dr.Item("Numero3") = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                            vNetodebitoso = Math.Round(dar.Item("IMPORTEINFORME") / cotizacion, candecimales)
                            vfinaldebitoso = vfinaldebitoso + vNetodebitoso
                            dr.Item("Numero5") = vfinaldebitoso
                        End If
                    End If

                    dr.Item("Campo7") = dar.Item("NUMCUENTA")
                    dr.Item("Campo8") = dar.Item("NUMBANCO")
                    dr.Item("Campo10") = dar.Item("DESCRIPCION")
                    ds.Tables("Detalle").Rows.Add(dr)
                    numreg = numreg + 1
                End While
                ' The header takes the caller's Banco and Cuenta values directly, plus the account
                ' and currency descriptions and the date range strings.
                dr = ds.Tables("Cabecera").NewRow()
                dr.Item("Campo1") = EmpDescripcion
                dr.Item("Numero1") = numreg
                dr.Item("Campo2") = Banco
                dr.Item("Campo3") = Cuenta
                dr.Item("Campo4") = desCuenta
                dr.Item("Campo14") = RangoFecha1
                dr.Item("Campo15") = RangoFecha2
                dr.Item("Campo5") = desMoneda

                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            If cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return ds
    End Function
End Class
