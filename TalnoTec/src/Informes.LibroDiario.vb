' Builds the DataSets behind four accounting reports: a journal-entry control list, the general
' journal, and purchase and sales sub-journals. Each method follows the same path. It replaces the
' class's shared ds with a DataSet read from the XML at Direccion and adds one Cabecera row
' describing company, branch and filter. It then opens a connection through ser, builds a SELECT
' whose WHERE clause depends on Criterio, and copies each reader row into Detalle. The methods
' share ds, cnn, cmd, dar and sql as class members, so calls must not overlap, and each call
' disposes whatever ds held, which is the DataSet the previous call returned.
Option Strict Off
Option Explicit On 
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class Informes


#Region " Variables "

#End Region

    ''' <summary>
    ''' Returns the journal lines of company EmpCodigo, one Detalle row per detasiento line joined
    ''' to its account and entry header, ordered by entry date, entry number and line. Criterio 1
    ''' filters by entry number and also by Desde_Fecha..Hasta_Fecha on the entry date. Criterio 2
    ''' filters by entry date and 3 by fecgra. Desde and Hasta are bound as given, without the time
    ''' suffixes InfLibroDiario appends.
    ''' </summary>
    Public Function InfControlDeAsientos( _
                                        ByVal Direccion As String _
                                        , ByVal EmpCodigo As Int64 _
                                        , ByVal EmpDescripcion As String _
                                        , ByVal SucCodigo As Int64 _
                                        , ByVal SucDescripcion As String _
                                        , ByVal Criterio As Int16 _
                                        , ByVal Desde As String _
                                        , ByVal Hasta As String _
                                        , Optional ByVal Desde_Fecha As String = "" _
                                        , Optional ByVal Hasta_Fecha As String = "" _
                                    ) As System.Data.DataSet

        ' Disposes the previous call's DataSet before replacing it, so a caller still holding that
        ' result must not rely on it after the next report is built. ReadXml then fills the new
        ' set from the file at Direccion, which must define Cabecera and Detalle with the columns
        ' assigned below.
        ds.Dispose()
        ds = New System.Data.DataSet
        ds.ReadXml(Direccion)

        ' i starts at zero, so the loop runs exactly once: the pass with i = 0 adds the single
        ' header row, i becomes 1 and the test fails.
        Dim i As Int64
        Dim vDr As DataRow

        Do While i <= 0
            vDr = ds.Tables("Cabecera").NewRow()
            vDr("EmpCodigo") = EmpCodigo
            vDr("EmpDescripcion") = EmpDescripcion
            vDr("SucCodigo") = SucCodigo
            vDr("SucDescripcion") = SucDescripcion

            ' Any Criterio other than 1, 2 or 3 leaves the Criterio column unset, while Desde and
            ' Hasta are still written.
            Select Case Criterio
                Case 1
                    vDr("Criterio") = "Nro. de Asiento"
                Case 2
                    vDr("Criterio") = "Fecha de Asiento"
                Case 3
                    vDr("Criterio") = "Fecha de Grabación"
            End Select


            vDr("Desde") = Desde
            vDr("Hasta") = Hasta
            ds.Tables("Cabecera").Rows.Add(vDr)
            i = i + 1
        Loop



        Dim c As Int64 = 0


        ' The connection is opened before the Try, so if Abrir throws there is nothing for the
        ' Finally to close.
        cnn = ser.Abrir()

        sql = ""

        ' Joins each detail line to its chart-of-accounts row and entry header; rtrim strips
        ' trailing padding from the account description and comment. The company code is written
        ' into the text as a number, while the range bounds go through parameters.
        sql = "select " & _
                    "asie.fechaasiento, d.codasiento, asie.numasiento, d.coddetasiento" & _
                    ", p.numplancuenta, rtrim(p.desplancuenta) as desplancuenta, rtrim(d.comentario) as comentario" & _
                    ", d.imported, d.importeh " & _
                    "from detasiento d, plancuentas p, asientos asie " & _
                    "where p.codplancuenta = d.codplancuenta and d.codasiento = asie.codasiento " & _
                        " and asie.codempresa = " & EmpCodigo & " "

        Select Case Criterio
            Case 1
                sql = sql & _
                        "  and asie.numasiento >= @Desde and asie.numasiento <= @Hasta "
                ' Criterio 1 narrows by entry number and entry date at once, both ranges
                ' inclusive.
                sql = sql & _
                        "  and asie.fechaasiento >= @DesdeFecha and asie.fechaasiento <= @HastaFecha "
            Case 2
                sql = sql & _
                        "  and asie.fechaasiento >= @Desde and asie.fechaasiento <= @Hasta "
            Case 3
                sql = sql & _
                        "  and asie.fecgra >= @Desde and asie.fecgra <= @Hasta "
        End Select

        ' Ordering by date, entry number and detail line keeps each entry's lines together and in
        ' posting order.
        sql = sql & _
                    "  order by " & _
                    " asie.fechaasiento, asie.numasiento, d.coddetasiento "

        Try


            cmd = New SqlCommand(sql, cnn)
            ' All four parameters are added whichever criterion was chosen. If(x, "") swaps a
            ' Nothing argument for an empty string so each parameter carries a value.
            cmd.Parameters.AddWithValue("@Desde", If(Desde, ""))
            cmd.Parameters.AddWithValue("@Hasta", If(Hasta, ""))
            cmd.Parameters.AddWithValue("@DesdeFecha", If(Desde_Fecha, ""))
            cmd.Parameters.AddWithValue("@HastaFecha", If(Hasta_Fecha, ""))
            dar = cmd.ExecuteReader()

            ' Only the read loop sits in this inner Try; if ExecuteReader throws, dar is not
            ' closed here, but the outer Finally still releases the connection.
            Try

                c = 0
                While (dar.Read())

                    vDr = ds.Tables("Detalle").NewRow()
                    ' One Detalle row per reader row: imported goes to Debito and importeh to
                    ' Haber.
                    vDr("Fecha") = dar("fechaasiento")
                    vDr("NroAsiento") = dar("numasiento")
                    vDr("Linea") = dar("coddetasiento")
                    vDr("Codigo") = dar("numplancuenta")
                    vDr("Descripcion") = dar("desplancuenta")
                    vDr("DetalleAsiento") = dar("comentario")
                    vDr("Debito") = dar("imported")
                    vDr("Haber") = dar("importeh")
                    ds.Tables("Detalle").Rows.Add(vDr)

                    c = c + 1

                End While

            Catch
                ' Rethrows the same exception to the caller; the Finally below still closes the
                ' reader first.
                Throw
            Finally
                ' The reader is closed even when reading stops early.
                dar.Close()
            End Try

        Finally
            ser.Cerrar(cnn)
        End Try

        ' The returned DataSet is the class's ds, which the next call to any of these methods
        ' disposes.
        Return ds

    End Function

    ''' <summary>
    ''' Produces the same Detalle rows as InfControlDeAsientos but compares ranges differently.
    ''' Criterio 1 filters by entry number and uses BETWEEN on Desde_Fecha..Hasta_Fecha as passed.
    ''' Criteria 2 and 3 turn Desde and Hasta into whole-day bounds before binding them.
    ''' </summary>
    Public Function InfLibroDiario( _
                                        ByVal Direccion As String _
                                        , ByVal EmpCodigo As Int64 _
                                        , ByVal EmpDescripcion As String _
                                        , ByVal SucCodigo As Int64 _
                                        , ByVal SucDescripcion As String _
                                        , ByVal Criterio As Int16 _
                                        , ByVal Desde As String _
                                        , ByVal Hasta As String _
                                        , Optional ByVal Desde_Fecha As String = "" _
                                        , Optional ByVal Hasta_Fecha As String = "" _
                                    ) As System.Data.DataSet

        ds.Dispose()
        ds = New System.Data.DataSet
        ds.ReadXml(Direccion)

        Dim i As Int64
        Dim vDr As DataRow

        ' Runs once (i goes from 0 to 1) to add the one header row. The header keeps Desde and
        ' Hasta without time suffixes because it is written before the Select below changes them.
        Do While i <= 0
            vDr = ds.Tables("Cabecera").NewRow()
            vDr("EmpCodigo") = EmpCodigo
            vDr("EmpDescripcion") = EmpDescripcion
            vDr("SucCodigo") = SucCodigo
            vDr("SucDescripcion") = SucDescripcion

            Select Case Criterio
                Case 1
                    vDr("Criterio") = "Nro. de Asiento"
                Case 2
                    vDr("Criterio") = "Fecha de Asiento"
                Case 3
                    vDr("Criterio") = "Fecha de Grabación"
            End Select


            vDr("Desde") = Desde
            vDr("Hasta") = Hasta
            ds.Tables("Cabecera").Rows.Add(vDr)
            i = i + 1
        Loop



        Dim c As Int64 = 0


        cnn = ser.Abrir()

        sql = ""

        sql = "select " & _
                    "asie.fechaasiento, d.codasiento, asie.numasiento, d.coddetasiento" & _
                    ", p.numplancuenta, rtrim(p.desplancuenta) as desplancuenta, rtrim(d.comentario) as comentario" & _
                    ", d.imported, d.importeh " & _
                    "from detasiento d, plancuentas p, asientos asie " & _
                    "where p.codplancuenta = d.codplancuenta and d.codasiento = asie.codasiento " & _
                        " and asie.codempresa = " & EmpCodigo & " "

        Select Case Criterio
            Case 1
                sql = sql & _
                        "  and asie.numasiento >= @Desde and asie.numasiento <= @Hasta "
                sql = sql & _
                        "  and asie.fechaasiento BETWEEN @DesdeFecha and  @HastaFecha "
            Case 2
                ' Day strings are widened to full-day bounds: a value d becomes "d 00:00:00.000"
                ' and h becomes "h 23:59:59.000", so BETWEEN takes in entries timed anywhere on
                ' both end days up to that last second.
                Desde = Desde & " 00:00:00.000"
                Hasta = Hasta & " 23:59:59.000"
                sql = sql & _
                        "  and asie.fechaasiento BETWEEN @Desde and  @Hasta "
            Case 3
                ' Same widening, applied to the recording date fecgra instead of the entry date.
                Desde = Desde & " 00:00:00.000"
                Hasta = Hasta & " 23:59:59.000"
                sql = sql & _
                        "  and asie.fecgra BETWEEN @Desde and  @Hasta "
        End Select

        sql = sql & _
                    "  order by " & _
                    " asie.fechaasiento, asie.numasiento, d.coddetasiento "

        Try


            cmd = New SqlCommand(sql, cnn)
            ' Desde and Hasta here are the widened strings from the Select above, which is why the
            ' padding must happen before these parameters are added.
            cmd.Parameters.AddWithValue("@Desde", If(Desde, ""))
            cmd.Parameters.AddWithValue("@Hasta", If(Hasta, ""))
            cmd.Parameters.AddWithValue("@DesdeFecha", If(Desde_Fecha, ""))
            cmd.Parameters.AddWithValue("@HastaFecha", If(Hasta_Fecha, ""))
            dar = cmd.ExecuteReader()

            Try

                c = 0
                While (dar.Read())

                    vDr = ds.Tables("Detalle").NewRow()
                    vDr("Fecha") = dar("fechaasiento")
                    vDr("NroAsiento") = dar("numasiento")
                    vDr("Linea") = dar("coddetasiento")
                    vDr("Codigo") = dar("numplancuenta")
                    vDr("Descripcion") = dar("desplancuenta")
                    vDr("DetalleAsiento") = dar("comentario")
                    vDr("Debito") = dar("imported")
                    vDr("Haber") = dar("importeh")
                    ds.Tables("Detalle").Rows.Add(vDr)

                    c = c + 1

                End While

            Catch
                Throw
            Finally
                ' Closes the reader whether the loop finished or threw, before the connection is
                ' handed back in the outer Finally.
                dar.Close()
            End Try

        Finally
            ' Returns the connection to ser whatever happened in the query or the read loop.
            ser.Cerrar(cnn)
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Lists purchases from CONCOMPRAS for company EmpCodigo as journal-style lines, three Detalle
    ''' rows per purchase. Criterio 1 filters by the NUMCOMPRA range plus the voucher-date range, 2
    ''' by voucher date, 3 by recording date FECGRA and 4 by supplier. Nulo and Ordenar add an
    ''' optional filter and sort order.
    ''' </summary>
    Public Function InfSubDiarioCompra( _
                                        ByVal Direccion As String _
                                        , ByVal EmpCodigo As Int64 _
                                        , ByVal EmpDescripcion As String _
                                        , ByVal SucCodigo As Int64 _
                                        , ByVal SucDescripcion As String _
                                        , ByVal Criterio As Int16 _
                                        , ByVal Desde_Numero As Int64 _
                                        , ByVal Hasta_Numero As Int64 _
                                        , ByVal Desde_Fecha_Grabacion As String _
                                        , ByVal Hasta_Fecha_Grabacion As String _
                                        , ByVal Desde_Fecha_Comprobante As String _
                                        , ByVal Hasta_Fecha_Comprobante As String _
                                        , ByVal Codigo_De_Proveedor As Int64 _
                                        , ByVal Nulo As Int32 _
                                        , ByVal Ordenar As Int32 _
                                    ) As System.Data.DataSet

        ds.Dispose()
        ds = New System.Data.DataSet
        ds.ReadXml(Direccion)

        Dim i As Int64
        Dim vDr As DataRow

        Do While i <= 0
            vDr = ds.Tables("Cabecera").NewRow()
            vDr("EmpCodigo") = EmpCodigo
            vDr("EmpDescripcion") = EmpDescripcion
            vDr("SucCodigo") = SucCodigo
            vDr("SucDescripcion") = SucDescripcion

            ' Criterio 4 has no case here, so its header row leaves Criterio, Desde and Hasta
            ' unset. The header shows the raw date strings because the time suffixes are added
            ' after this row is written.
            Select Case Criterio
                Case 1 'Nro. de Compra
                    vDr("Criterio") = "Nro. de Compra"
                    vDr("Desde") = Desde_Numero
                    vDr("Hasta") = Hasta_Numero
                Case 2 'Fecha de Compra
                    vDr("Criterio") = "Fecha de Compra"
                    vDr("Desde") = Desde_Fecha_Comprobante
                    vDr("Hasta") = Hasta_Fecha_Comprobante
                Case 3 'Fecha de Grabación
                    vDr("Criterio") = "Fecha de Grabación"
                    vDr("Desde") = Desde_Fecha_Grabacion
                    vDr("Hasta") = Hasta_Fecha_Grabacion
            End Select



            ds.Tables("Cabecera").Rows.Add(vDr)
            i = i + 1
        Loop



        Dim c As Int64 = 0


        cnn = ser.Abrir()

        sql = ""

        sql = " SELECT COM.NUMCOMPROBANTE, COM.FECCOMPROBANTE, COM.CODCONCOMPRA, COM.NUMCOMPRA, " & _
   "   COM.CUENTAD, RTRIM((SELECT PLA.NUMPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAD)) AS NUMPLANCUENTAD," & _
   " RTRIM((SELECT PLA.DESPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAD)) AS DESPLANCUENTAD," & _
   "   (COM.IMPORTEEXENTA  + COM.IMPORTEBASEIMPO) AS IMPORTED," & _
   "  RTRIM(COM.COMENTARIOD) AS COMENTARIOD, " & _
   "  COM.CUENTAI, RTRIM((SELECT PLA.NUMPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAI)) AS NUMPLANCUENTAI," & _
   " RTRIM((SELECT PLA.DESPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAI)) AS DESPLANCUENTAI, " & _
   "  COM.IMPORTEIVA, " & _
   "  COM.CUENTAH, RTRIM((SELECT PLA.NUMPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAH)) AS NUMPLANCUENTAH," & _
   " RTRIM((SELECT PLA.DESPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAH)) AS DESPLANCUENTAH, " & _
   "  (COM.IMPORTEEXENTA + COM.IMPORTEBASEIMPO + COM.IMPORTEIVA) AS IMPORTEH," & _
   " RTRIM(COM.COMENTARIOH) AS COMENTARIOH  " & _
   " FROM CONCOMPRAS COM  " & _
   " WHERE COM.CODEMPRESA = " & EmpCodigo & "   "


        Select Case Criterio
            Case 1 'Nro. de Compra
                ' The number bounds are Int64 values written into the text. In this case the
                ' voucher-date range is also required, widened to whole days as in case 2.
                sql = sql & _
                        "  AND COM.NUMCOMPRA BETWEEN " & Desde_Numero & " AND " & Hasta_Numero & " "
                Desde_Fecha_Comprobante = Desde_Fecha_Comprobante & " 00:00:00.000"
                Hasta_Fecha_Comprobante = Hasta_Fecha_Comprobante & " 23:59:59.000"
                sql = sql & _
                        " AND COM.FECCOMPROBANTE BETWEEN @DesdeFechaComprobante AND @HastaFechaComprobante  "
            Case 2 'Fecha de Compra
                Desde_Fecha_Comprobante = Desde_Fecha_Comprobante & " 00:00:00.000"
                Hasta_Fecha_Comprobante = Hasta_Fecha_Comprobante & " 23:59:59.000"
                sql = sql & _
                        " AND COM.FECCOMPROBANTE BETWEEN @DesdeFechaComprobante AND @HastaFechaComprobante  "
            Case 3 'Fecha de Grabación
                Desde_Fecha_Grabacion = Desde_Fecha_Grabacion & " 00:00:00.000"
                Hasta_Fecha_Grabacion = Hasta_Fecha_Grabacion & " 23:59:59.000"
                sql = sql & _
                        "  and COM.FECGRA between @DesdeFechaGrabacion and @HastaFechaGrabacion "
            Case 4 'Proveedor
                ' The supplier code goes into the text; the date parameters are still added below,
                ' but this SQL does not use them.
                sql = sql & "  AND COM.CODPROVEEDOR =  " & Codigo_De_Proveedor & ""
        End Select

        ' Nulo 1 keeps only purchases already linked to an entry (CODASIENTO set) and 2 only those
        ' not yet linked; any other value applies no such filter.
        Select Case Nulo
            Case 1
                sql = sql & " AND COM.CODASIENTO IS NOT NULL "
            Case 2
                sql = sql & " AND COM.CODASIENTO IS NULL "
        End Select

        ' Ordenar 0 sorts by voucher date then purchase number and 1 the reverse; any other value
        ' adds no ORDER BY, leaving row order to the server.
        Select Case Ordenar
            Case 0
                sql = sql & " ORDER BY COM.FECCOMPROBANTE, COM.NUMCOMPRA "
            Case 1
                sql = sql & " ORDER BY COM.NUMCOMPRA, COM.FECCOMPROBANTE "
        End Select


        Try


            cmd = New SqlCommand(sql, cnn)
            ' The Comprobante and Grabacion pairs are bound on every call, and whichever pair the
            ' chosen criterion does not name in the SQL is ignored. In cases 1 to 3 the bound
            ' values are the widened strings.
            cmd.Parameters.AddWithValue("@DesdeFechaComprobante", If(Desde_Fecha_Comprobante, ""))
            cmd.Parameters.AddWithValue("@HastaFechaComprobante", If(Hasta_Fecha_Comprobante, ""))
            cmd.Parameters.AddWithValue("@DesdeFechaGrabacion", If(Desde_Fecha_Grabacion, ""))
            cmd.Parameters.AddWithValue("@HastaFechaGrabacion", If(Hasta_Fecha_Grabacion, ""))
            dar = cmd.ExecuteReader()

            Try


                c = 0
                While (dar.Read())

                    c = c + 1

                    'Debe
                    vDr = ds.Tables("Detalle").NewRow()
                    vDr("Fecha") = dar("FECCOMPROBANTE")
                    vDr("NroAsiento") = dar("NUMCOMPRA")
                    vDr("Linea") = c
                    vDr("Codigo") = dar("numplancuentad")
                    vDr("Descripcion") = dar("desplancuentad")
                    vDr("DetalleAsiento") = dar("comentariod")
                    vDr("Debito") = dar("imported")
                    vDr("Haber") = 0
                    ds.Tables("Detalle").Rows.Add(vDr)
                    c = c + 1

                    ' IVA line: the IVA account with importeiva on the debit side, reusing
                    ' comentariod because the query selects only a debit and a credit comment.
                    vDr = ds.Tables("Detalle").NewRow()
                    vDr("Fecha") = dar("FECCOMPROBANTE")
                    vDr("NroAsiento") = dar("NUMCOMPRA")
                    vDr("Linea") = c
                    vDr("Codigo") = dar("numplancuentai")
                    vDr("Descripcion") = dar("desplancuentai")
                    vDr("DetalleAsiento") = dar("comentariod")
                    vDr("Debito") = dar("importeiva")
                    vDr("Haber") = 0
                    ds.Tables("Detalle").Rows.Add(vDr)
                    c = c + 1

                    'Haber
                    vDr = ds.Tables("Detalle").NewRow()
                    ' Credit line: the total IMPORTEH on CUENTAH with Debito zero, balancing the
                    ' two debit lines above.
                    vDr("Fecha") = dar("FECCOMPROBANTE")
                    vDr("NroAsiento") = dar("NUMCOMPRA")
                    vDr("Linea") = c
                    vDr("Codigo") = dar("numplancuentah")
                    vDr("Descripcion") = dar("desplancuentah")
                    vDr("DetalleAsiento") = dar("comentarioh")
                    vDr("Debito") = 0
                    vDr("Haber") = dar("importeh")
                    ds.Tables("Detalle").Rows.Add(vDr)

                End While

            Catch
                Throw
            Finally
                ' The reader is closed in every case once reading ends.
                dar.Close()
            End Try

        Finally
            ' The connection is returned to ser even if the query or the row loop throws.
            ser.Cerrar(cnn)
        End Try

        ' Callers get the shared ds, which the next report call disposes and replaces.
        Return ds

    End Function
    ''' <summary>
    ''' Same layout and flow as InfSubDiarioCompra, reading CONVENTAS instead: NUMVENTA is the
    ''' number and entry key, and Criterio 4 filters by CODCLIENTE. Each sale still yields a debit
    ''' line for exempt plus base, an IVA debit line and a credit line for the total.
    ''' </summary>
    Public Function InfSubDiarioVenta( _
                                        ByVal Direccion As String _
                                        , ByVal EmpCodigo As Int64 _
                                        , ByVal EmpDescripcion As String _
                                        , ByVal SucCodigo As Int64 _
                                        , ByVal SucDescripcion As String _
                                        , ByVal Criterio As Int16 _
                                        , ByVal Desde_Numero As Int64 _
                                        , ByVal Hasta_Numero As Int64 _
                                        , ByVal Desde_Fecha_Grabacion As String _
                                        , ByVal Hasta_Fecha_Grabacion As String _
                                        , ByVal Desde_Fecha_Comprobante As String _
                                        , ByVal Hasta_Fecha_Comprobante As String _
                                        , ByVal Codigo_De_Cliente As Int64 _
                                        , ByVal Nulo As Int32 _
                                        , ByVal Ordenar As Int32 _
                                    ) As System.Data.DataSet

        ds.Dispose()
        ds = New System.Data.DataSet
        ds.ReadXml(Direccion)

        Dim i As Int64
        Dim vDr As DataRow

        Do While i <= 0
            vDr = ds.Tables("Cabecera").NewRow()
            vDr("EmpCodigo") = EmpCodigo
            vDr("EmpDescripcion") = EmpDescripcion
            vDr("SucCodigo") = SucCodigo
            vDr("SucDescripcion") = SucDescripcion

            ' As in the purchase report, Criterio 4 writes no Criterio, Desde or Hasta into the
            ' header, and the date strings are shown before padding.
            Select Case Criterio
                Case 1 'Nro. de Venta
                    vDr("Criterio") = "Nro. de Venta"
                    vDr("Desde") = Desde_Numero
                    vDr("Hasta") = Hasta_Numero
                Case 2 'Fecha de Venta
                    vDr("Criterio") = "Fecha de Venta"
                    vDr("Desde") = Desde_Fecha_Comprobante
                    vDr("Hasta") = Hasta_Fecha_Comprobante
                Case 3 'Fecha de Grabación
                    vDr("Criterio") = "Fecha de Grabación"
                    vDr("Desde") = Desde_Fecha_Grabacion
                    vDr("Hasta") = Hasta_Fecha_Grabacion
            End Select



            ds.Tables("Cabecera").Rows.Add(vDr)
            i = i + 1
        Loop



        Dim c As Int64 = 0


        cnn = ser.Abrir()

        sql = ""

        ' Amounts are computed in the query as in the purchase report: IMPORTED is exempt plus
        ' taxable base, and IMPORTEH is that sum plus IMPORTEIVA.
        sql = " SELECT COM.NUMCOMPROBANTE, COM.FECCOMPROBANTE, COM.CODCONVENTAS, COM.NUMVENTA, " & _
   "   COM.CUENTAD, RTRIM((SELECT PLA.NUMPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAD)) AS NUMPLANCUENTAD," & _
   " RTRIM((SELECT PLA.DESPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAD)) AS DESPLANCUENTAD," & _
   "   (COM.IMPORTEEXENTA  + COM.IMPORTEBASEIMPO) AS IMPORTED," & _
   "  RTRIM(COM.COMENTARIOD) AS COMENTARIOD, " & _
   "  COM.CUENTAI, RTRIM((SELECT PLA.NUMPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAI)) AS NUMPLANCUENTAI," & _
   " RTRIM((SELECT PLA.DESPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAI)) AS DESPLANCUENTAI, " & _
   "  COM.IMPORTEIVA, " & _
   "  COM.CUENTAH, RTRIM((SELECT PLA.NUMPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAH)) AS NUMPLANCUENTAH," & _
   " RTRIM((SELECT PLA.DESPLANCUENTA FROM PLANCUENTAS PLA WHERE PLA.CODPLANCUENTA = COM.CUENTAH)) AS DESPLANCUENTAH, " & _
   "  (COM.IMPORTEEXENTA + COM.IMPORTEBASEIMPO + COM.IMPORTEIVA) AS IMPORTEH," & _
   " RTRIM(COM.COMENTARIOH) AS COMENTARIOH  " & _
   " FROM CONVENTAS COM  " & _
   " WHERE COM.CODEMPRESA = " & EmpCodigo & "   "


        Select Case Criterio
            Case 1 'Nro. de Venta
                sql = sql & _
                        "  AND COM.NUMVENTA BETWEEN " & Desde_Numero & " AND " & Hasta_Numero & " "
                ' Criterio 1 also requires the voucher-date range, widened to cover both end days
                ' fully.
                Desde_Fecha_Comprobante = Desde_Fecha_Comprobante & " 00:00:00.000"
                Hasta_Fecha_Comprobante = Hasta_Fecha_Comprobante & " 23:59:59.000"
                sql = sql & _
                        " AND COM.FECCOMPROBANTE BETWEEN @DesdeFechaComprobante AND @HastaFechaComprobante  "
            Case 2 'Fecha de Venta
                Desde_Fecha_Comprobante = Desde_Fecha_Comprobante & " 00:00:00.000"
                Hasta_Fecha_Comprobante = Hasta_Fecha_Comprobante & " 23:59:59.000"
                sql = sql & _
                        " AND COM.FECCOMPROBANTE BETWEEN @DesdeFechaComprobante AND @HastaFechaComprobante  "
            Case 3 'Fecha de Grabación
                Desde_Fecha_Grabacion = Desde_Fecha_Grabacion & " 00:00:00.000"
                Hasta_Fecha_Grabacion = Hasta_Fecha_Grabacion & " 23:59:59.000"
                sql = sql & _
                        "  and COM.FECGRA between @DesdeFechaGrabacion and @HastaFechaGrabacion "
            Case 4 'Cliente
                sql = sql & "  AND COM.CODCLIENTE =  " & Codigo_De_Cliente & ""
        End Select

        ' Nulo 1 keeps sales already linked to an accounting entry and 2 those not linked; other
        ' values skip the filter.
        Select Case Nulo
            Case 1
                sql = sql & " AND COM.CODASIENTO IS NOT NULL "
            Case 2
                sql = sql & " AND COM.CODASIENTO IS NULL "
        End Select

        ' Only Ordenar 0 and 1 add an ORDER BY; other values leave the order to the server.
        Select Case Ordenar
            Case 0
                sql = sql & " ORDER BY COM.FECCOMPROBANTE, COM.NUMVENTA "
            Case 1
                sql = sql & " ORDER BY COM.NUMVENTA, COM.FECCOMPROBANTE "
        End Select


        Try

            cmd = New SqlCommand(sql, cnn)
            ' The four date parameters are bound on every call, holding either the values padded
            ' in the Select above or the strings passed in.
            cmd.Parameters.AddWithValue("@DesdeFechaComprobante", If(Desde_Fecha_Comprobante, ""))
            cmd.Parameters.AddWithValue("@HastaFechaComprobante", If(Hasta_Fecha_Comprobante, ""))
            cmd.Parameters.AddWithValue("@DesdeFechaGrabacion", If(Desde_Fecha_Grabacion, ""))
            cmd.Parameters.AddWithValue("@HastaFechaGrabacion", If(Hasta_Fecha_Grabacion, ""))
            dar = cmd.ExecuteReader()

            Try


                ' c keeps counting across sales, so Linea runs 1, 2, 3 for the first sale and 4,
                ' 5, 6 for the second.
                c = 0
                While (dar.Read())

                    c = c + 1

                    'Debe
                    vDr = ds.Tables("Detalle").NewRow()
                    vDr("Fecha") = dar("FECCOMPROBANTE")
                    vDr("NroAsiento") = dar("NUMVENTA")
                    vDr("Linea") = c
                    vDr("Codigo") = dar("numplancuentad")
                    vDr("Descripcion") = dar("desplancuentad")
                    vDr("DetalleAsiento") = dar("comentariod")
                    vDr("Debito") = dar("imported")
                    vDr("Haber") = 0
                    ds.Tables("Detalle").Rows.Add(vDr)
                    c = c + 1

                    ' Second line: the IVA amount debited to CUENTAI, with the debit comment
                    ' reused.
                    vDr = ds.Tables("Detalle").NewRow()
                    vDr("Fecha") = dar("FECCOMPROBANTE")
                    vDr("NroAsiento") = dar("NUMVENTA")
                    vDr("Linea") = c
                    vDr("Codigo") = dar("numplancuentai")
                    vDr("Descripcion") = dar("desplancuentai")
                    vDr("DetalleAsiento") = dar("comentariod")
                    vDr("Debito") = dar("importeiva")
                    vDr("Haber") = 0
                    ds.Tables("Detalle").Rows.Add(vDr)
                    c = c + 1

                    'Haber
                    vDr = ds.Tables("Detalle").NewRow()
                    ' Third line credits CUENTAH with the sale total, with Debito set to zero.
                    vDr("Fecha") = dar("FECCOMPROBANTE")
                    vDr("NroAsiento") = dar("NUMVENTA")
                    vDr("Linea") = c
                    vDr("Codigo") = dar("numplancuentah")
                    vDr("Descripcion") = dar("desplancuentah")
                    vDr("DetalleAsiento") = dar("comentarioh")
                    vDr("Debito") = 0
                    vDr("Haber") = dar("importeh")
                    ds.Tables("Detalle").Rows.Add(vDr)

                End While

            Catch
                Throw
            Finally
                ' The reader is closed even if filling the rows stops partway.
                dar.Close()
            End Try

        Finally
            ' The connection goes back to ser whether or not anything above threw.
            ser.Cerrar(cnn)
        End Try

        ' Returns the shared ds, which the next call to any report method here disposes.
        Return ds

    End Function

End Class
