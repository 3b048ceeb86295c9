' Builds report datasets for purchase and sales ledgers, a filtered control listing of purchases,
' numbered pages for a stamped general ledger and a communication form, and sums ledger movements
' into an account balance. Each Inf method disposes the class-level ds, reloads its schema from
' the XML file at Direccion (which must define "Cabecera" and "Detalle" tables), fills "Detalle"
' with one row per result and "Cabecera" with one header row, then returns ds. The query methods
' share the class fields ser, cnn, cmd, dar and sql, which each call overwrites, so two calls on
' one instance must not overlap. FormularioDeComunicacion hands back an open reader instead, and
' Saldo returns an array of totals.
Imports BD.funcion
Imports System.Data.SqlClient


Partial Public Class Informes

#Region "Procedimiento para imprimir el libro de compra"
    'METODO para envio de informacion 
    Public Function InfLibroCompra(ByVal Direccion As String, ByVal EmpCodigo As Long, _
    ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
    ByVal Fecha_Desde As String, ByVal Fecha_Hasta As String, ByVal Nulo As Integer) As DataSet
        ' ds must already hold an object, because Dispose on Nothing throws. The new DataSet gets
        ' its tables only from ReadXml, so the "Detalle" and "Cabecera" lookups below fail unless
        ' that file defines them.
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)

        ' The connection is opened before the Try, so if Abrir throws, the Finally cleanup does
        ' not run.
        ser = New BD.ABD
        cnn = ser.Abrir
        ' Any error inside this block is passed on to the caller, and the reader and connection
        ' are released either way.
        Try
            ' Day strings become whole-day bounds. With SQL Server datetime, .997 is the last time
            ' it can store before midnight, because .999 rounds up into the next day.
            Fecha_Desde += " 00:00:00.000"
            Fecha_Hasta += " 23:59:59.997"
            Dim DR As DataRow
            sql = ""
            ' EmpCodigo is a Long, so only digits are inserted into the text. TOTAL is computed in
            ' the query as taxed plus tax plus exempt amounts.
            sql = " SELECT COM.NUMCOMPROBANTE, COM.FECCOMPROBANTE, COM.CODCONCOMPRA, COM.NUMCOMPRA, " & _
             "   (RTRIM(PRO.APELLIDO) + ' ' + RTRIM(PRO.NOMBRE)) AS PROVEEDOR, PRO.RUC, " & _
             "   COM.IMPORTEGRABADA  AS GRAVADAS, COM.IMPORTEIVA  AS IMPUESTOS, COM.IMPORTEEXENTA  AS EXENTAS,  " & _
             " (COM.IMPORTEGRABADA + COM.IMPORTEIVA + COM.IMPORTEEXENTA) AS TOTAL " & _
             " FROM CONCOMPRAS COM, PROVEEDOR PRO  " & _
             " WHERE COM.CODEMPRESA = " & EmpCodigo & " " & _
             " AND PRO.CODPROVEEDOR = COM.CODPROVEEDOR "
            ' Nulo 1 keeps only purchases with an accounting entry, 2 keeps only those without
            ' one, and any other value applies no filter.
            Select Case Nulo
                Case 1
                    sql += " AND COM.CODASIENTO IS NOT NULL "
                Case 2
                    sql += " AND COM.CODASIENTO IS NULL "
            End Select

            'COMPLEMENTAR EL SQL TERMINANDO CON EL ORDER BY
            sql = sql & " AND COM.FECCOMPROBANTE BETWEEN @FechaDesde AND @FechaHasta " & _
            " ORDER BY COM.FECCOMPROBANTE, COM.NUMCOMPROBANTE "

            ' The dates go as string parameters, and the server converts them when comparing with
            ' FECCOMPROBANTE.
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.Add(New SqlParameter("@FechaDesde", Fecha_Desde))
            cmd.Parameters.Add(New SqlParameter("@FechaHasta", Fecha_Hasta))
            dar = cmd.ExecuteReader
            Dim NUMCOMPRA As String
            Dim NUMCOMPROBANTE As Long
            While dar.Read
                ' BETWEEN excludes NULL dates, so every row read has a date and the Date
                ' conversion below does not meet DBNull.
                DR = ds.Tables("Detalle").NewRow
                DR.Item("Campo1") = dar.Item("NUMCOMPRA")
                DR.Item("Campo2") = dar.Item("NUMCOMPROBANTE")
                DR.Item("Campo3") = dar.Item("FECCOMPROBANTE")
                Dim fecha As Date = dar.Item("FECCOMPROBANTE")
                DR.Item("Campo4") = dar.Item("PROVEEDOR")
                DR.Item("Campo5") = dar.Item("RUC")
                ' Campo6 gets the full month name in the current culture and Campo7 the four-digit
                ' year. Numero5 gets the two-digit month ("03" for March), so the report can group
                ' rows by month.
                DR.Item("Campo6") = Format(fecha, "MMMM")
                DR.Item("Campo7") = Format(fecha, "yyyy")
                DR.Item("Numero1") = dar.Item("GRAVADAS")
                DR.Item("Numero2") = dar.Item("IMPUESTOS")
                DR.Item("Numero3") = dar.Item("EXENTAS")
                DR.Item("Numero4") = dar.Item("TOTAL")
                DR.Item("Numero5") = Format(fecha, "MM")
                ds.Tables("Detalle").Rows.Add(DR)
            End While

            ' Only one header row is added, and both of its columns take the company description.
            DR = ds.Tables("Cabecera").NewRow
            DR.Item("Campo1") = EmpDescripcion
            DR.Item("Campo2") = EmpDescripcion
            ds.Tables("Cabecera").Rows.Add(DR)
        Catch
            ' A bare Throw rethrows the same exception with its stack trace.
            Throw
        Finally
            ' The reader is closed before the connection because it holds that connection open.
            ' Closing a SqlConnection that is already closed has no effect.
            If dar IsNot Nothing Then dar.Close()
            ser.Cerrar(cnn)
            cnn.Close()
        End Try
        Return ds
    End Function
#End Region

#Region "Procedimiento para imprimir el libro de venta"
    'METODO para envio de informacion 
    Public Function InfLibroVenta(ByVal Direccion As String, ByVal EmpCodigo As Long, _
    ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
    ByVal Fecha_Desde As String, ByVal Fecha_Hasta As String, ByVal Nulo As Integer) As DataSet
        ' The sales ledger follows the same schema reload, connection and cleanup steps as the
        ' purchase ledger.
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)

        ser = New BD.ABD
        cnn = ser.Abrir
        Try
            Fecha_Desde += " 00:00:00.000"
            Fecha_Hasta += " 23:59:59.997"
            Dim DR As DataRow
            sql = ""
            ' Reads sales (CONVENTAS) joined to customers instead of purchases joined to
            ' suppliers, and also returns the ticket range for each sale.
            sql = " SELECT COM.NUMCOMPROBANTE, COM.FECCOMPROBANTE, COM.CODCONVENTAS, COM.NUMVENTA, " & _
             "   COM.DESDETICKET, COM.HASTATICKET, (RTRIM(CLI.APELLIDO) + ' ' + RTRIM(CLI.NOMBRE)) AS CLIENTES, RTRIM(CLI.RUC) AS RUC, " & _
             "   COM.IMPORTEGRABADA  AS GRAVADAS, COM.IMPORTEIVA  AS IMPUESTOS, COM.IMPORTEEXENTA  AS EXENTAS,  " & _
             " (COM.IMPORTEGRABADA + COM.IMPORTEIVA + COM.IMPORTEEXENTA) AS TOTAL " & _
             " FROM CONVENTAS COM, CLIENTES CLI  " & _
             " WHERE COM.CODEMPRESA = " & EmpCodigo & " " & _
             " AND CLI.CODCLIENTE = COM.CODCLIENTE "
            ' Same Nulo rule: 1 keeps sales with an accounting entry, 2 keeps those without one,
            ' and other values apply no filter.
            Select Case Nulo
                Case 1
                    sql += " AND COM.CODASIENTO IS NOT NULL "
                Case 2
                    sql += " AND COM.CODASIENTO IS NULL "
            End Select


            'COMPLEMENTAR EL SQL TERMINANDO CON EL ORDER BY
            sql = sql & " AND COM.FECCOMPROBANTE BETWEEN @FechaDesde AND @FechaHasta " & _
            " ORDER BY COM.FECCOMPROBANTE, COM.NUMCOMPROBANTE "

            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.Add(New SqlParameter("@FechaDesde", Fecha_Desde))
            cmd.Parameters.Add(New SqlParameter("@FechaHasta", Fecha_Hasta))
            dar = cmd.ExecuteReader
            Dim NUMCOMPRA As String
            Dim NUMCOMPROBANTE As Long
            While dar.Read
                ' Campo1 takes the sale number, and Campo8/Campo9 take the first and last ticket.
                ' The other columns match the purchase ledger layout.
                DR = ds.Tables("Detalle").NewRow
                DR.Item("Campo1") = dar.Item("NUMVENTA")
                DR.Item("Campo2") = dar.Item("NUMCOMPROBANTE")
                DR.Item("Campo3") = dar.Item("FECCOMPROBANTE")
                Dim fecha As Date = dar.Item("FECCOMPROBANTE")
                DR.Item("Campo4") = dar.Item("CLIENTES")
                DR.Item("Campo5") = dar.Item("RUC")
                DR.Item("Campo6") = Format(fecha, "MMMM")
                DR.Item("Campo7") = Format(fecha, "yyyy")
                DR.Item("Campo8") = dar.Item("DESDETICKET")
                DR.Item("Campo9") = dar.Item("HASTATICKET")
                DR.Item("Numero1") = dar.Item("GRAVADAS")
                DR.Item("Numero2") = dar.Item("IMPUESTOS")
                DR.Item("Numero3") = dar.Item("EXENTAS")
                DR.Item("Numero4") = dar.Item("TOTAL")
                DR.Item("Numero5") = Format(fecha, "MM")
                ds.Tables("Detalle").Rows.Add(DR)
            End While

            ' As in the purchase ledger, the single header row repeats the company description in
            ' Campo1 and Campo2.
            DR = ds.Tables("Cabecera").NewRow
            DR.Item("Campo1") = EmpDescripcion
            DR.Item("Campo2") = EmpDescripcion
            ds.Tables("Cabecera").Rows.Add(DR)
        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            ser.Cerrar(cnn)
            cnn.Close()
        End Try
        Return ds
    End Function
#End Region

#Region "Procedimiento para imprimir el libro de compra sin asiento en Control"
    'METODO para envio de informacion 
    Public Function InfLibroCompraControl(ByVal Direccion As String, ByVal EmpCodigo As Long, _
    ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
    ByVal Desde_Fecha_Comprobante As String, ByVal Hasta_Fecha_Comprobante As String, _
    ByVal Desde_Numero_Comprobante As Long, ByVal Hasta_Numero_Comprobante As Long, _
    ByVal Desde_Numero_Compra As Long, ByVal Hasta_Numero_Compra As Long, _
    ByVal Desde_Fecha_Grabacion As String, ByVal Hasta_Fecha_Grabacion As String, ByVal Nulo As Integer) As DataSet
        ' The control listing uses the same schema reload, but its filters are optional and built
        ' up one at a time.
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)

        ser = New BD.ABD
        cnn = ser.Abrir
        Try
            Dim DR As DataRow
            ' Collects only the parameters whose placeholders are actually added to the SQL, so
            ' the command never carries unused names.
            Dim Parametros As New ArrayList
            sql = ""
            ' @EMPRE is declared once and reused by the main filter and the three subqueries.
            ' DEBITO and CREDITO are the account numbers for CUENTAD and CUENTAH, and NRO is the
            ' entry number. ISNULL turns each missing lookup into 0. The join with TIPOCOMPROBANTE
            ' leaves out purchases whose document type has no match.
            sql = " DECLARE @EMPRE AS NUMERIC(9)" & vbTab & _
                  "      SET @EMPRE = " & EmpCodigo & vbTab & _
                  "      SELECT COM.NUMCOMPROBANTE, COM.CODCOMPROBANTE, RTRIM(COMPRO.DESCOMPROBANTE) AS DESCOMPROBANTE,   " & _
                  "   COM.FECCOMPROBANTE, COM.CODCONCOMPRA, COM.NUMCOMPRA,  " & vbTab & vbTab & vbTab & vbTab & _
                  "       (RTRIM(PRO.APELLIDO) + ' ' + RTRIM(PRO.NOMBRE)) AS PROVEEDOR, PRO.RUC,  " & vbTab & vbTab & _
                  "       COM.IMPORTEGRABADA AS GRAVADAS, COM.IMPORTEIVA AS IMPUESTOS, COM.IMPORTEEXENTA AS EXENTAS,  " & _
                  " (COM.IMPORTEGRABADA + COM.IMPORTEIVA + COM.IMPORTEEXENTA) AS TOTAL," & vbTab & vbTab & vbTab & _
                  "       ISNULL((SELECT PLA.NUMPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAD AND PLA.CODEMPRESA = @EMPRE),0) AS DEBITO," & vbTab & _
                  "      ISNULL((SELECT PLA.NUMPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAH AND PLA.CODEMPRESA = @EMPRE),0) AS CREDITO," & vbTab & _
                  "      ISNULL((SELECT A.NUMASIENTO FROM ASIENTOS A WHERE A.CODEMPRESA = @EMPRE AND A.CODASIENTO = COM.CODASIENTO)              ,0) AS NRO" & vbTab & vbTab & _
                  "      FROM CONCOMPRAS COM, PROVEEDOR PRO, TIPOCOMPROBANTE COMPRO" & vbTab & vbTab & vbTab & vbTab & _
                  "       WHERE COM.CODEMPRESA = @EMPRE AND PRO.CODPROVEEDOR = COM.CODPROVEEDOR" & vbTab & vbTab & vbTab & _
                  "       AND COM.CODCOMPROBANTE = COMPRO.CODCOMPROBANTE" & vbTab & vbTab & vbTab & vbTab & vbTab & _
                  "      "
            ' Nulo works as in the ledgers: 1 keeps purchases with an entry, 2 keeps those without
            ' one, and other values apply no filter.
            Select Case Nulo
                Case 1
                    sql += " AND COM.CODASIENTO IS NOT NULL "
                Case 2
                    sql += " AND COM.CODASIENTO IS NULL "
            End Select

            ' A range filter applies only when both bounds are given; a single bound is ignored.
            ' Dates expand to whole days, with 00:00:00.000 added to the start and 23:59:59.997 to
            ' the end.
            If Desde_Fecha_Comprobante <> "" And Hasta_Fecha_Comprobante <> "" Then
                Dim Desde_Fecha_Comprobante1 As String = Desde_Fecha_Comprobante & " 00:00:00.000"
                Dim Hasta_Fecha_Comprobante1 As String = Hasta_Fecha_Comprobante & " 23:59:59.997"
                sql += " AND COM.FECCOMPROBANTE BETWEEN @DesdeFechaComprobante AND @HastaFechaComprobante" & _
                "      "
                Parametros.Add(New SqlParameter("@DesdeFechaComprobante", Desde_Fecha_Comprobante1))
                Parametros.Add(New SqlParameter("@HastaFechaComprobante", Hasta_Fecha_Comprobante1))
            End If
            ' Zero means "not given" for number ranges, so from 100 and to 0 add no filter. Both
            ' bounds are Long, so they are inserted as digits only.
            If Desde_Numero_Comprobante <> 0 And Hasta_Numero_Comprobante <> 0 Then
                sql += " AND COM.NUMCOMPROBANTE BETWEEN " & Desde_Numero_Comprobante & "  AND " & Hasta_Numero_Comprobante & ""
            End If
            If Desde_Numero_Compra <> 0 And Hasta_Numero_Compra <> 0 Then
                sql += " AND COM.NUMCOMPRA      BETWEEN " & Desde_Numero_Compra & " AND " & Hasta_Numero_Compra & "   "
            End If
            ' FECGRA, the recording date, is filtered with the same whole-day expansion as the
            ' document date.
            If Desde_Fecha_Grabacion <> "" And Hasta_Fecha_Grabacion <> "" Then
                Dim Desde_Fecha_Grabacion1 As String = Desde_Fecha_Grabacion & " 00:00:00.000"
                Dim Hasta_Fecha_Grabacion1 As String = Hasta_Fecha_Grabacion & " 23:59:59.997"
                sql += "  AND COM.FECGRA         BETWEEN @DesdeFechaGrabacion AND @HastaFechaGrabacion"
                Parametros.Add(New SqlParameter("@DesdeFechaGrabacion", Desde_Fecha_Grabacion1))
                Parametros.Add(New SqlParameter("@HastaFechaGrabacion", Hasta_Fecha_Grabacion1))
            End If
            ' Rows are ordered by date, then document type, then number, which fits the month and
            ' type grouping written below.
            sql += " ORDER BY COM.FECCOMPROBANTE, COM.CODCOMPROBANTE,  COM.NUMCOMPROBANTE  "

            cmd = New SqlClient.SqlCommand(sql, cnn)
            ' Moves the collected parameters onto the command. With no date filters, none are
            ' added.
            For Each Parametro As SqlParameter In Parametros
                cmd.Parameters.Add(Parametro)
            Next
            dar = cmd.ExecuteReader
            Dim NUMCOMPRA As String
            Dim NUMCOMPROBANTE As Long
            While dar.Read
                DR = ds.Tables("Detalle").NewRow
                ' Numero10/Campo10 hold the month number and name, and Numero11/Campo11 the
                ' document type code and description, for grouping. Numero6 holds the entry
                ' number, or 0 when the purchase has no entry.
                Dim fecha As Date = dar.Item("FECCOMPROBANTE")
                DR.Item("Numero10") = Format(fecha, "MM")
                DR.Item("Campo10") = Format(fecha, "MMMM")
                DR.Item("Numero11") = dar.Item("CODCOMPROBANTE")
                DR.Item("Campo11") = dar.Item("DESCOMPROBANTE")
                DR.Item("Campo1") = dar.Item("NUMCOMPROBANTE")
                DR.Item("Campo2") = dar.Item("FECCOMPROBANTE")
                DR.Item("Campo3") = dar.Item("PROVEEDOR")
                DR.Item("Campo4") = dar.Item("RUC")
                DR.Item("Campo5") = dar.Item("NUMCOMPRA")
                DR.Item("Numero1") = dar.Item("GRAVADAS")
                DR.Item("Numero2") = dar.Item("IMPUESTOS")
                DR.Item("Numero3") = dar.Item("EXENTAS")
                DR.Item("Numero4") = dar.Item("DEBITO")
                DR.Item("Numero5") = dar.Item("CREDITO")
                DR.Item("Numero6") = dar.Item("NRO")
                ds.Tables("Detalle").Rows.Add(DR)
            End While

            ' The header row describes the filters in use, and each pair of columns is filled only
            ' under the same both-bounds rule used for the query. Columns for filters not used
            ' stay empty.
            DR = ds.Tables("Cabecera").NewRow
            If Desde_Fecha_Comprobante <> "" And Hasta_Fecha_Comprobante <> "" Then
                DR.Item("Campo1") = "Desde Fecha " & Desde_Fecha_Comprobante
                DR.Item("Campo2") = "Hasta Fecha " & Hasta_Fecha_Comprobante
            End If
            If Desde_Numero_Comprobante <> 0 And Hasta_Numero_Comprobante <> 0 Then
                DR.Item("Campo3") = "Desde Nº Comprobante " & Desde_Numero_Comprobante
                DR.Item("Campo4") = "Hasta Nº Comprobante " & Hasta_Numero_Comprobante
            End If
            If Desde_Numero_Compra <> 0 And Hasta_Numero_Compra <> 0 Then
                DR.Item("Campo5") = "Desde Nº Compra " & Desde_Numero_Compra
                DR.Item("Campo6") = "Hasta Nº Compra " & Hasta_Numero_Compra
            End If
            If Desde_Fecha_Grabacion <> "" And Hasta_Fecha_Grabacion <> "" Then
                DR.Item("Campo7") = "Desde Fecha de Grabación " & Desde_Fecha_Grabacion
                DR.Item("Campo8") = "Hasta Fecha de Grabación" & Hasta_Fecha_Grabacion
            End If
            ds.Tables("Cabecera").Rows.Add(DR)
        Catch
            Throw
        Finally
            If dar IsNot Nothing Then dar.Close()
            ser.Cerrar(cnn)
            cnn.Close()
        End Try
        Return ds
    End Function
#End Region

#Region "Metodo para imprimir la hoja de rubricado de libro mayor"
    ''' <summary>
    ''' Produces numbered pages for the general ledger. It makes no database call, and its rows come
    ''' only from the arguments.
    ''' </summary>
    Public Function InfLibroMayorRubricado(ByVal Direccion As String, ByVal EmpCodigo As Long, _
    ByVal EmpDescripcion As String, ByVal SucCodigo As Long, _
        ByVal SucDescripcion As String, ByVal NumeroInicio As Long, ByVal Paginas As Long) As DataSet
        ' The schema is reloaded from Direccion as in the other reports.
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)
        ' The Catch is empty, so any error is swallowed and ds is returned with whatever rows were
        ' added before it.
        Try
            Dim DR As DataRow
            DR = ds.Tables("Cabecera").NewRow
            DR.Item("Campo1") = EmpDescripcion
            ds.Tables("Cabecera").Rows.Add(DR)
            ' Adds one Detail row per page, numbered on from NumeroInicio: start 5 with 3 pages
            ' gives 5, 6, 7. A Paginas of zero or less adds no rows. NumeroInicio is ByVal, so the
            ' caller's value does not change.
            For i As Long = 1 To Paginas
                DR = ds.Tables("Detalle").NewRow
                DR.Item("Campo1") = NumeroInicio
                ds.Tables("Detalle").Rows.Add(DR)
                NumeroInicio += 1
            Next
        Catch
        End Try
        Return ds
    End Function
#End Region

#Region "Metodo para imprimir El Formulario de Comunicación"
    ''' <summary>
    ''' Returns an open reader instead of a dataset. With CommandBehavior.CloseConnection, closing
    ''' the reader also closes the connection, so the caller must close it. The join goes through
    ''' sucursal on the company code, so a company with several branches returns one row per branch.
    ''' </summary>
    Public Function FormularioDeComunicacion(ByVal Codigo_De_Empresa As Long) As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = " select rtrim(e.nomcontribuyente) as nomcontribuyente, rtrim(e.ruccontribuyente) as ruccontribuyente, " & _
              "  rtrim(e.direccion) as direccion, rtrim(z.DESZONA) as DESZONA, RTRIM(C.DESCIUDAD) AS DESCIUDAD, " & _
              "  rtrim(d.desdepartamento) as desdepartamento, rtrim(e.telefono) as telefono, rtrim(e.email) as email, " & _
              "  RTRIM(P.NOMCONTADOR) AS NOMCONTADOR, RTRIM(P.RUCCONTADOR) AS RUCCONTADOR " & _
              "  from empresa e, zona z, sucursal s, departamento d, ciudad c, CONPARAMETRO P " & _
              "  where s.codempresa = e.codempresa and s.codzona = z.codzona AND Z.CODCIUDAD = C.CODCIUDAD " & _
              " AND C.CODDEPARTAMENTO = D.CODDEPARTAMENTO AND P.CODEMPRESA = E.CODEMPRESA AND E.CODEMPRESA = " & _
              Codigo_De_Empresa & "  "
        Try
            cmd = New SqlCommand(sql, cnn)
            ' dr is a class field, so a later call replaces it. The caller should keep its own
            ' reference.
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Fills the communication form directly from its arguments, with one header row and one detail
    ''' row, and opens no connection.
    ''' </summary>
    Public Function InfFormularioDeComunicacion(ByVal Direccion As String, ByVal EmpCodigo As Long, _
    ByVal EmpDescripcion As String, ByVal SucCodigo As Long, ByVal SucDescripcion As String, _
    ByVal CCampo1 As String, ByVal CCampo2 As String, ByVal CCampo3 As String, ByVal CCampo4 As String, _
    ByVal CCampo5 As String, ByVal CCampo6 As String, ByVal CCampo7 As String, ByVal CCampo8 As String, _
    ByVal CCampo9 As String, ByVal CCampo10 As String, ByVal CCampo11 As String, ByVal CCampo12 As String, _
    ByVal CCampo13 As String, ByVal CCampo14 As String, ByVal CCampo15 As String, _
    ByVal DCampo1 As String, ByVal DCampo2 As String, ByVal DCampo3 As String, ByVal DCampo4 As String, _
    ByVal DCampo5 As String, ByVal DCampo6 As String, ByVal DCampo7 As String, ByVal DCampo8 As String, _
    ByVal DCampo9 As String, ByVal DCampo10 As String, ByVal DCampo11 As String, ByVal DCampo12 As String, _
    ByVal DCampo13 As String, ByVal DCampo14 As String, ByVal DNumero1 As Long, ByVal DNumero2 As Long, _
    ByVal DNumero3 As Long, ByVal DNumero4 As Long, ByVal DNumero5 As Long, ByVal DNumero6 As Long, _
    ByVal DNumero7 As Long, ByVal DNumero8 As Long, ByVal DNumero9 As Long, ByVal DNumero10 As Long, _
    ByVal DNumero11 As Long, ByVal DNumero12 As Long, ByVal DNumero13 As Long, ByVal DNumero14 As Long) As DataSet
        ' As in the other reports, the existing ds must not be Nothing, and the XML must define
        ' "Cabecera" and "Detalle".
        ds.Dispose()
        ds = New DataSet
        ds.ReadXml(Direccion)
        Dim DR As DataRow

        'LLENAR LOS CAMPOS DE LA CABECERA
        DR = ds.Tables("Cabecera").NewRow
        DR.Item("Campo1") = CCampo1
        DR.Item("Campo2") = CCampo2
        DR.Item("Campo3") = CCampo3
        DR.Item("Campo4") = CCampo4
        DR.Item("Campo5") = CCampo5
        DR.Item("Campo6") = CCampo6
        DR.Item("Campo7") = CCampo7
        DR.Item("Campo8") = CCampo8
        DR.Item("Campo9") = CCampo9
        DR.Item("Campo10") = CCampo10
        DR.Item("Campo11") = CCampo11
        DR.Item("Campo12") = CCampo12
        DR.Item("Campo13") = CCampo13
        DR.Item("Campo14") = CCampo14
        DR.Item("Campo15") = CCampo15
        ds.Tables("Cabecera").Rows.Add(DR)

        'LLENAR LOS CAMPOS DEL DETALLE
        DR = ds.Tables("Detalle").NewRow
        DR.Item("Campo1") = DCampo1
        DR.Item("Campo2") = DCampo2
        DR.Item("Campo3") = DCampo3
        DR.Item("Campo4") = DCampo4
        DR.Item("Campo5") = DCampo5
        DR.Item("Campo6") = DCampo6
        DR.Item("Campo7") = DCampo7
        DR.Item("Campo8") = DCampo8
        DR.Item("Campo9") = DCampo9
        DR.Item("Campo10") = DCampo10
        DR.Item("Campo11") = DCampo11
        DR.Item("Campo12") = DCampo12
        DR.Item("Campo13") = DCampo13
        DR.Item("Campo14") = DCampo14
        DR.Item("Numero1") = DNumero1
        DR.Item("Numero2") = DNumero2
        DR.Item("Numero3") = DNumero3
        DR.Item("Numero4") = DNumero4
        DR.Item("Numero5") = DNumero5
        DR.Item("Numero6") = DNumero6
        DR.Item("Numero7") = DNumero7
        DR.Item("Numero8") = DNumero8
        DR.Item("Numero9") = DNumero9
        DR.Item("Numero10") = DNumero10
        DR.Item("Numero11") = DNumero11
        DR.Item("Numero12") = DNumero12
        DR.Item("Numero13") = DNumero13
        DR.Item("Numero14") = DNumero14
        ds.Tables("Detalle").Rows.Add(DR)

        Return ds
    End Function
#End Region

    'Metodo para el saldo de las cuentas en el mayor 
    Public Function Saldo(ByVal Cuenta As String, ByVal EmpCodigo As Long, _
    ByVal SucCodigo As Long, ByVal Desde As String, ByVal Hasta As String, _
    ByVal Activo As String, ByVal Pasivo As String, ByVal Patrimonio As String, _
    ByVal Ingresos As String, ByVal Egresos As String, ByVal Resultados As String, _
    ByVal Futuro1 As String, ByVal Futuro2 As String) As Decimal()
        ' Valores(5) has six slots, 0 to 5. Slot 1 gets the balance, 2 total debits, 3 total
        ' credits and 4 the side code (1 for debit-normal, 2 for credit-normal). Slots 0 and 5
        ' stay 0.
        Dim Valores(5) As Decimal
        Dim cnn1 As SqlConnection
        Dim cett As Long
        Dim darr As SqlDataReader
        Dim numplan As String
        Dim desplan As String
        Dim Debe As Decimal
        Dim Haber As Decimal
        Dim Cantidad As Integer
        Dim Estado As Integer = 0

        ' The new SqlConnection is replaced at once by ser.Abrir. ser is the class field and must
        ' already be set by an earlier call, or this line throws.
        cnn1 = New SqlConnection
        cnn1 = ser.Abrir
        Try
            sql = ""
            ' Adds up the debit and credit lines of entries that are not deleted, have a closing
            ' mark below 2, belong to the company and fall in the date range. An account matches
            ' when its number, padded with zeros to 13 characters, starts with the trimmed
            ' @Cuenta. A number of length 1, 3, 5, 7 or 10 is padded ("101" becomes
            ' "1010000000000" and matches "1" or "101"). Any other length gives NULL and never
            ' matches.
            sql = " DECLARE @Desde datetime, @Hasta datetime, @Cuenta char(30), @Empre  numeric(9)" & _
                  "                                 set @Empre   = " & EmpCodigo & _
                  "                                                                                 set @Desde  = @DesdeValor" & _
                  "                                                         set @Hasta  = @HastaValor" & _
                  "                                               set @Cuenta       = @CuentaValor" & _
                  "                                                                    select d.codplancuenta, rtrim(p.desplancuenta) as DesPlanCuenta, p.numplancuenta, d.Imported as Debe, d.ImporteH as Haber      from detasiento d, asientos a, plancuentas p                                   where d.codasiento = a.codasiento and d.codplancuenta =  p.codplancuenta                                   AND a.eliminado = 0 AND a.marcacierre < 2 AND a.codempresa = @empre                               and (a.fechaasiento between  @Desde AND @Hasta)                                                   AND d.codplancuenta  in (                                                                     select c.codplancuenta from plancuentas c where c.codempresa = @Empre and (select case len(p.numplancuenta) when 1 then cast(p.numplancuenta as varchar(18)) + '000000000000' when 3 then cast(p.numplancuenta as varchar(18)) + '0000000000' when 5 then cast(p.numplancuenta as varchar(18)) + '00000000' when 7 then cast(p.numplancuenta as varchar(18)) + '000000' when 10 then cast(p.numplancuenta as varchar(18)) + '000' end as Cuenta from plancuentas p where p.codempresa = @Empre and p.codplancuenta = c.codplancuenta ) like(rtrim(@Cuenta) + '%'))  "
            cmd = New SqlClient.SqlCommand(sql, cnn1)
            cmd.Parameters.Add(New SqlParameter("@CuentaValor", Cuenta & ""))
            ' Appending "" turns Nothing into an empty string. Trimming spaces and then single
            ' quotes lets dates arrive already quoted.
            cmd.Parameters.Add(New SqlParameter("@DesdeValor", (Desde & "").Trim().Trim("'"c)))
            cmd.Parameters.Add(New SqlParameter("@HastaValor", (Hasta & "").Trim().Trim("'"c)))
            darr = cmd.ExecuteReader()
            Try
                While darr.Read
                    ' Each row overwrites the single-value variables, so only the last row's
                    ' values remain. Cantidad is the first digit of the account number, converted
                    ' to Integer. If no rows are read, Debe, Haber and Cantidad stay 0.
                    cett = darr("codplancuenta")
                    numplan = darr("numplancuenta")
                    desplan = darr("desplancuenta") 'Nombre de la Cuenta
                    Debe = Debe + darr("debe") 'Suma de todo el debe para la cuenta especifica
                    Haber = Haber + darr("haber") 'Suma de todo el haber para la cuenta especifica
                    Cantidad = numplan.Substring(0, 1)
                End While
            Catch
                ' If reading fails partway, the error is passed on to the caller, and Finally
                ' closes the reader either way.
                Throw
            Finally
                ' The reader is closed here whether reading succeeded or not, before the outer
                ' Finally releases the connection.
                darr.Close()
            End Try

            Valores(2) = Debe
            Valores(3) = Haber

            ' Val converts each class code string to a number for comparison with the leading
            ' digit. The checks are separate Ifs, not ElseIf, so if two codes are equal the last
            ' match wins. With Debe 500 and Haber 200, an asset account gives Valores(1) = 300 and
            ' side 1, and a liability gives -300 and side 2. If no code matches, slots 1 and 4
            ' stay 0.
            If Cantidad = Val(Activo) Then 'Calculamos Saldo para Cuenta Tipo Activo
                Valores(4) = 1
                Valores(1) = Debe - Haber
            End If

            If Cantidad = Val(Pasivo) Then 'Calculamos Saldo para Cuenta Tipo Pasivo
                Valores(4) = 2
                Valores(1) = Haber - Debe
            End If

            If Cantidad = Val(Patrimonio) Then 'Calculamos Saldo para Cuenta Tipo Patrimonio
                Valores(4) = 2
                Valores(1) = Haber - Debe
            End If

            If Cantidad = Val(Ingresos) Then 'Calculamos Saldo para Cuenta Tipo Ingresos
                Valores(4) = 2
                Valores(1) = Haber - Debe
            End If

            If Cantidad = Val(Egresos) Then 'Calculamos Saldo para Cuenta Tipo Egresos
                Valores(4) = 1
                Valores(1) = Debe - Haber
            End If

            If Cantidad = Val(Resultados) Then 'Calculamos Saldo para Cuenta Tipo Resultados
                Valores(4) = 2
                Valores(1) = Haber - Debe
            End If
        Finally
            ' Runs even when the query or the reading throws, so the connection is always handed
            ' back to Cerrar and closed.
            ser.Cerrar(cnn1)
            cnn1.Close()
        End Try
        Return Valores
    End Function

End Class
