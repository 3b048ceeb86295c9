Imports System.Data.SqlClient

Partial Public Class Informes

    ''' <summary>
    ''' Builds the debits report. It loads the report's table layout from the XML file at Direccion
    ''' and lists every debit of the company, each joined to its debit type and its user. The joins
    ''' are inner, so a debit whose type or user code has no match is left out. It then adds one
    ''' Cabecera row with the company description and the number of rows listed. An error while
    ''' reading is rethrown after the reader and connection are closed.
    ''' </summary>
    Public Function InfDebitos(ByVal Direccion As String, _
                               ByVal EmpCodigo As Long, _
                               ByVal EmpDescripcion As String, _
                               ByVal SucCodigo As Long, _
                               ByVal SucDescripcion As String, _
                               Optional ByVal desdecodigo As String = "", _
                               Optional ByVal hastacodigo As String = "", _
                  Optional ByVal menu As Long = 0) As DataSet


        Dim ds As New DataSet
        Dim dr As DataRow

        ' The XML must define "Detalle" with Campo1 to Campo15 and "Cabecera" with Campo1 and
        ' Numero1, or the row assignments below fail by column name.
        ds.ReadXml(Direccion)

        ' cnn, cmd, dar and sql are shared members of the class, not locals. Each report method
        ' overwrites them, and the inner Finally releases the connection opened here.
        cnn = ser.Abrir()

        sql = ""

        ' RTRIM on non-character columns such as IMPORTE, FECHA and FECGRA makes the server
        ' convert them to text first. Detalle therefore gets strings in the server's default
        ' conversion format, not numbers or dates. The only filter is the company code; the
        ' comma-separated tables act as inner joins through the WHERE predicates.
        sql = " SELECT " & _
                    "RTRIM(D.NUMCUENTA) AS NUMCUENTA, " & _
                    "RTRIM(TD.DESTIPODEBITO) AS DESTIPODEBITO, " & _
                    "RTRIM(D.NUMBOLETA) AS NUMBOLETA, " & _
                    "RTRIM(D.FECHA) AS FECHA, " & _
                    "RTRIM(D.IMPORTE) AS IMPORTE," & _
                    "RTRIM(D.NUMCEDULA) AS NUMCEDULA, " & _
                    "RTRIM(D.NOMBRE) AS NOMBRE, " & _
                     " RTRIM(D.APELLIDO) AS APELLIDO, " & _
                     "RTRIM(D.AUTORIZADO) AS AUTORIZADO, " & _
                     "RTRIM(D.CIAUTORIZADO) AS CIAUTORIZADO, " & _
                     "RTRIM(D.NOMBREBENE) AS NOMBREBENE, " & _
                     "RTRIM(D.COTIZACION1) AS COTIZACION1, " & _
                     "RTRIM(D.COTIZACION2) AS COTIZACION2, " & _
                     "RTRIM(D.FECGRA) AS FECGRA, " & _
                     " RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
              " FROM DEBITOS D, TIPODEBITO TD, USUARIO U" & _
              " WHERE " & _
                    "D.CODEMPRESA = " & EmpCodigo & " AND " & _
                    "D.CODUSUARIO = U.CODUSUARIO AND" & _
                    " D.CODTIPODEBITO = TD.CODTIPODEBITO"

        Try
            ' Counts the rows copied into Detalle. The header shows it as the record total.
            Dim contador As Long = 0
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                ' Each reader row becomes exactly one Detalle row, with the query's columns mapped
                ' in order to Campo1 through Campo15.
                While dar.Read

                    dr = ds.Tables("Detalle").NewRow()

                    ' A NULL from the query is stored as DBNull. The assignment would throw if the
                    ' XML schema marks the target column as not nullable.
                    dr("Campo1") = dar("NUMCUENTA")
                    dr("Campo2") = dar("DESTIPODEBITO")
                    dr("Campo3") = dar("NUMBOLETA")
                    dr("Campo4") = dar("FECHA")
                    dr("Campo5") = dar("IMPORTE")
                    dr("Campo6") = dar("NUMCEDULA")
                    dr("Campo7") = dar("NOMBRE")
                    dr("Campo8") = dar("APELLIDO")
                    dr("Campo9") = dar("AUTORIZADO")
                    dr("Campo10") = dar("CIAUTORIZADO")
                    dr("Campo11") = dar("NOMBREBENE")
                    dr("Campo12") = dar("COTIZACION1")
                    dr("Campo13") = dar("COTIZACION2")
                    dr("Campo14") = dar("FECGRA")
                    dr("Campo15") = dar("DESUSUARIO")
                    ds.Tables("Detalle").Rows.Add(dr)
                    contador = contador + 1
                End While

                ' The header is built after the loop so contador is final. With no matching debits
                ' it is still added, with Numero1 = 0.
                dr = ds.Tables("Cabecera").NewRow()
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = contador
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                ' Rethrows the original exception. The Finally below still runs first, so the
                ' reader and connection are released before the caller sees the error.
                Throw
            Finally
                ' The reader is closed before the connection, because an open reader keeps the
                ' connection busy.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try



        Finally


        End Try

        ' Only reached when no exception escaped, so the caller gets either a filled DataSet or an
        ' exception.
        Return ds
    End Function


    ''' <summary>
    ''' Builds the credits report with the same flow as the debits report. Each credit is joined to
    ''' its currency, credit type and user. It gives one Detalle row per credit and a Cabecera row
    ''' holding the company description and the row count.
    ''' </summary>
    Public Function InfCreditos(ByVal Direccion As String, _
                             ByVal EmpCodigo As Long, _
                             ByVal EmpDescripcion As String, _
                             ByVal SucCodigo As Long, _
                             ByVal SucDescripcion As String, _
                    Optional ByVal desdecodigo As String = "", _
                             Optional ByVal hastacodigo As String = "", _
                  Optional ByVal menu As Long = 0) As DataSet


        Dim ds As New DataSet
        Dim dr As DataRow

        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""

        ' IMPORTE and EFECTIVO are kept as separate text columns, not summed. The MONEDA join
        ' means a credit whose currency code has no match is not listed.
        sql = "SELECT " & _
                    "RTRIM(C.NUMCUENTA) AS NUMCUENTA, " & _
                    "RTRIM(M.DESMONEDA) AS DESMONEDA, " & _
                     "RTRIM(TC.DESTIPOCREDITO) AS DESTIPOCREDITO, " & _
                      "RTRIM(C.NUMDEPOSITO) AS NUMDEPOSITO, " & _
                      "RTRIM(C.FECHA) AS FECHA, " & _
                      "RTRIM(C.NUMCEDULA) AS NUMCEDULA, " & _
                      "RTRIM(C.IMPORTE) AS IMPORTE, " & _
                      "RTRIM(C.EFECTIVO) AS EFECTIVO, " & _
                      "RTRIM(C.COTIZACION1) AS COTIZACION1, " & _
                      "RTRIM(C.COTIZACION2) AS COTIZACION2, " & _
                      "RTRIM(C.FECGRA) AS FECGRA, " & _
                      "RTRIM(U.DESUSUARIO) AS DESUSUARIO" & _
              " FROM CREDITOS C, MONEDA M, TIPOCREDITO TC, USUARIO U" & _
              " WHERE " & _
                    "C.CODEMPRESA = " & EmpCodigo & " AND " & _
                    "C.CODUSUARIO = U.CODUSUARIO AND " & _
                    "C.CODTIPOCREDITO = TC.CODTIPOCREDITO AND " & _
                    "C.CODMONEDA = M.CODMONEDA"

        Try
            Dim contador As Long = 0
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                While dar.Read

                    dr = ds.Tables("Detalle").NewRow()
                    ' Campo1 to Campo12 follow the query's column order one to one.
                    dr("Campo1") = dar("NUMCUENTA")
                    dr("Campo2") = dar("DESMONEDA")
                    dr("Campo3") = dar("DESTIPOCREDITO")
                    dr("Campo4") = dar("NUMDEPOSITO")
                    dr("Campo5") = dar("FECHA")
                    dr("Campo6") = dar("NUMCEDULA")
                    dr("Campo7") = dar("IMPORTE")
                    dr("Campo8") = dar("EFECTIVO")
                    dr("Campo9") = dar("COTIZACION1")
                    dr("Campo10") = dar("COTIZACION2")
                    dr("Campo11") = dar("FECGRA")
                    dr("Campo12") = dar("DESUSUARIO")
                    ds.Tables("Detalle").Rows.Add(dr)
                    contador = contador + 1
                End While

                ' The header row is added even when no credits were read; its count is then 0.
                dr = ds.Tables("Cabecera").NewRow()
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = contador
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try



        Finally


        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Builds the concepts report for the company, listing each concept with its user and a yes/no
    ''' text derived from its PRIORIDAD value. Otherwise it uses the same open, read, header and
    ''' close sequence as the other catalog reports.
    ''' </summary>
    Public Function InfConcepto(ByVal Direccion As String, _
                            ByVal EmpCodigo As Long, _
                            ByVal EmpDescripcion As String, _
                            ByVal SucCodigo As Long, _
                            ByVal SucDescripcion As String, _
                   Optional ByVal desdecodigo As String = "", _
                            Optional ByVal hastacodigo As String = "", _
                  Optional ByVal menu As Long = 0) As DataSet


        Dim ds As New DataSet
        Dim dr As DataRow

        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""

        ' The CASE re-reads the same concept's PRIORIDAD through a correlated subquery. 0 gives
        ' 'NO', 1 gives 'SI', and any other value or NULL gives NULL. The unqualified CODEMPRESA
        ' inside the subquery resolves to the inner CONCEPTO alias CS. If that subquery matched
        ' more than one row, the server would raise an error.
        sql = "  SELECT " & _
                    "C.CODCONCEPTO AS CODCONCEPTO, " & _
                    "RTRIM(C.NUMCONCEPTO) AS NUMCONCEPTO, " & _
                     "RTRIM(C.DESCONCEPTO) AS DESCONCEPTO," & _
                     "RTRIM(C.PRIORIDAD) AS PRIORIDAD," & _
                     "RTRIM(C.FECGRA) AS FECGRA, " & _
                    "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
                    " (SELECT CASE " & _
                " WHEN(SELECT (CS.PRIORIDAD) FROM CONCEPTO CS WHERE C.CODCONCEPTO = CS.CODCONCEPTO AND CODEMPRESA = " & EmpCodigo & ") = 0 THEN 'NO' " & _
                " WHEN(SELECT (CS.PRIORIDAD) FROM CONCEPTO CS WHERE C.CODCONCEPTO = CS.CODCONCEPTO AND CODEMPRESA = " & EmpCodigo & ") = 1 THEN 'SI' END AS PREDETERMINADO) AS PREDETERMINADO " & _
              " FROM CONCEPTO C, USUARIO U" & _
              " WHERE " & _
                   "C.CODEMPRESA = " & EmpCodigo & " AND " & _
                   "C.CODUSUARIO = U.CODUSUARIO"

        Try
            Dim contador As Long = 0
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                While dar.Read

                    dr = ds.Tables("Detalle").NewRow()


                    ' Campo5 receives the SI/NO text, not the raw PRIORIDAD number.
                    dr("Campo1") = dar("NUMCONCEPTO")
                    dr("Campo2") = dar("DESCONCEPTO")
                    dr("Campo3") = dar("FECGRA")
                    dr("Campo4") = dar("DESUSUARIO")
                    dr("Campo5") = dar("PREDETERMINADO")
                    ds.Tables("Detalle").Rows.Add(dr)
                    contador = contador + 1
                End While

                ' One header row per call, holding the number of concepts read.
                dr = ds.Tables("Cabecera").NewRow()
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = contador
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try



        Finally


        End Try

        Return ds
    End Function
    ''' <summary>
    ''' Builds the sales-settings report for the company. It turns the three numeric flags of each
    ''' configuration row into SI/NO text and copies them with the due-date and discount settings
    ''' into Detalle. The flow is the same as the other catalog reports.
    ''' </summary>
    Public Function InfVentasConfig(ByVal Direccion As String, _
                      ByVal EmpCodigo As Long, _
                      ByVal EmpDescripcion As String, _
                      ByVal SucCodigo As Long, _
                      ByVal SucDescripcion As String, _
             Optional ByVal desdecodigo As String = "", _
                      Optional ByVal hastacodigo As String = "", _
            Optional ByVal menu As Long = 0) As DataSet


        Dim ds As New DataSet
        Dim dr As DataRow

        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""

        ' MODIFICAPRECIO maps both 1 and 2 to 'SI' and 0 to 'NO'. CONTROLLIMITE and STOCKNEGATIVO
        ' map only 0 and 1. Any other flag value, or NULL, leaves the text column NULL. For
        ' example, MODIFICAPRECIO = 2 and STOCKNEGATIVO = 3 give 'SI' and NULL.
        sql = " SELECT " & _
                    "V.CODCONFIG AS CODCONFIG, " & _
                    "RTRIM(V.VENCIMIENTOFACTURA) AS VENCIMIENTOFACTURA, " & _
                     "RTRIM(V.PORCIENTODESCUENTO) AS PORCIENTODESCUENTO, " & _
                     "RTRIM(V.CONTROLLIMITE) AS CONTROLLIMITE, " & _
                      "RTRIM(V.FECGRA) AS FECGRA, " & _
                  "RTRIM(MODIFICAPRECIO) AS MODIFICAPRECIO, " & _
                  "RTRIM(STOCKNEGATIVO) AS STOCKNEGATIVO, " & _
                   "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
                    "(SELECT CASE " & _
                "WHEN(SELECT (VS.CONTROLLIMITE) FROM VENTASCONFIG VS WHERE V.CODCONFIG = VS.CODCONFIG AND CODEMPRESA = " & EmpCodigo & ") = 0 THEN 'NO' " & _
                "WHEN(SELECT (VS.CONTROLLIMITE) FROM VENTASCONFIG VS WHERE V.CODCONFIG = VS.CODCONFIG AND CODEMPRESA = " & EmpCodigo & ") = 1 THEN 'SI' END AS CONTROLDELIMITE) AS CONTROLDELIMITE, " & _
                     "(SELECT CASE " & _
                "WHEN(SELECT (VS.MODIFICAPRECIO) FROM VENTASCONFIG VS WHERE V.CODCONFIG = VS.CODCONFIG AND CODEMPRESA = " & EmpCodigo & ") = 0 THEN 'NO' " & _
                "WHEN(SELECT (VS.MODIFICAPRECIO) FROM VENTASCONFIG VS WHERE V.CODCONFIG = VS.CODCONFIG AND CODEMPRESA = " & EmpCodigo & ") = 2 THEN 'SI' " & _
                "WHEN(SELECT (VS.MODIFICAPRECIO) FROM VENTASCONFIG VS WHERE V.CODCONFIG = VS.CODCONFIG AND CODEMPRESA = " & EmpCodigo & ") = 1 THEN 'SI' END AS MODIFICAELPRECIO) AS MODIFICAELPRECIO, " & _
                     "(SELECT CASE " & _
                "WHEN(SELECT (VS.STOCKNEGATIVO) FROM VENTASCONFIG VS WHERE V.CODCONFIG = VS.CODCONFIG AND CODEMPRESA = " & EmpCodigo & ") = 0 THEN 'NO' " & _
                "WHEN(SELECT (VS.STOCKNEGATIVO) FROM VENTASCONFIG VS WHERE V.CODCONFIG = VS.CODCONFIG AND CODEMPRESA = " & EmpCodigo & ") = 1 THEN 'SI' END AS STOCKNEGATIVOS) AS STOCKNEGATIVOS" & _
              " FROM VENTASCONFIG V, USUARIO U" & _
              " WHERE " & _
                   "V.CODEMPRESA = " & EmpCodigo & " AND " & _
                   "V.CODUSUARIO = U.CODUSUARIO "
        Try
            Dim contador As Long = 0
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                While dar.Read

                    dr = ds.Tables("Detalle").NewRow()


                    ' Targets are matched by name, not position. The three flag texts go to Campo5
                    ' to Campo7, and the date and user go to Campo3 and Campo4.
                    dr("Campo1") = dar("VENCIMIENTOFACTURA")
                    dr("Campo2") = dar("PORCIENTODESCUENTO")
                    dr("Campo5") = dar("CONTROLDELIMITE")
                    dr("Campo6") = dar("MODIFICAELPRECIO")
                    dr("Campo7") = dar("STOCKNEGATIVOS")
                    dr("Campo3") = dar("FECGRA")
                    dr("Campo4") = dar("DESUSUARIO")
                    ds.Tables("Detalle").Rows.Add(dr)
                    contador = contador + 1
                End While

                ' The header count equals the number of configuration rows for the company. It is
                ' usually small, but not limited to one by this code.
                dr = ds.Tables("Cabecera").NewRow()
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = contador
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try



        Finally


        End Try

        Return ds
    End Function
    ''' <summary>
    ''' Builds the marital-status catalog report for the company: code, description, date and user,
    ''' plus a header with the row count. Unlike the other reports it takes no optional parameters.
    ''' </summary>
    Public Function InfEstadoCivil(ByVal Direccion As String, _
                        ByVal EmpCodigo As Long, _
                        ByVal EmpDescripcion As String, _
                        ByVal SucCodigo As Long, _
                        ByVal SucDescripcion As String) As DataSet

        Dim ds As New DataSet
        Dim dr As DataRow

        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""

        ' Only statuses whose CODUSUARIO matches a user row are listed, because of the inner join
        ' to USUARIO.
        sql = " SELECT " & _
                    "RTRIM(E.NUMCivil) AS NUMCIVIL, " & _
                     "RTRIM(E.DESCIVIL) AS DESCIVIL, " & _
                      "RTRIM(E.FECGRA) AS FECGRA, " & _
                       "RTRIM(U.DESUSUARIO) AS DESUSUARIO " & _
              " FROM ESTADOCIVIL E, USUARIO U" & _
              " WHERE " & _
                   "E.CODEMPRESA = " & EmpCodigo & " AND " & _
                   "E.CODUSUARIO = U.CODUSUARIO "

        Try
            Dim contador As Long = 0
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                While dar.Read

                    dr = ds.Tables("Detalle").NewRow()

                    dr("Campo1") = dar("NUMCIVIL")
                    dr("Campo2") = dar("DESCIVIL")
                    dr("Campo3") = dar("FECGRA")
                    dr("Campo4") = dar("DESUSUARIO")
                    ds.Tables("Detalle").Rows.Add(dr)
                    contador = contador + 1
                End While

                ' The header row is added even when the catalog is empty, with Numero1 = 0.
                dr = ds.Tables("Cabecera").NewRow()
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = contador
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try



        Finally


        End Try

        Return ds
    End Function
    ''' <summary>
    ''' Builds the bank-accounts report. Each account of the company is listed with its account
    ''' type, currency, bank and user, plus the number and description of the linked
    ''' chart-of-accounts entry when there is one. A header row carries the company description and
    ''' the account count.
    ''' </summary>
    Public Function InfCuentaBancaria(ByVal Direccion As String, _
                       ByVal EmpCodigo As Long, _
                       ByVal EmpDescripcion As String, _
                       ByVal SucCodigo As Long, _
                       ByVal SucDescripcion As String, _
            Optional ByVal desdecodigo As String = "", _
            Optional ByVal hastacodigo As String = "", _
                  Optional ByVal menu As Long = 0) As DataSet


        Dim ds As New DataSet
        Dim dr As DataRow

        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""

        ' The chart-of-accounts fields come from scalar subqueries wrapped in ISNULL(..., ''), not
        ' joins. An account with no linked or no matching plan entry is still listed with empty
        ' text instead of being dropped. CAST to varchar(40) cuts longer values at 40 characters.
        ' CODEMPRESA is compared with a quoted literal such as '5', which the server converts
        ' implicitly. SALDOMINIMO is left unwrapped, so it stays numeric.
        sql = " SELECT RTRIM(CB.NUMCUENTA) AS NUMCUENTA, " & _
                        "rtrim(TC.DESTIPOCUENTA) AS DESTIPOCUENTA, " & _
                        "isnull(rtrim(cast((SELECT RTRIM(PLA.NUMPLANCUENTA) AS NumPlanCuenta FROM PLANCUENTAS PLA WHERE cb.Codplancuenta = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = " & EmpCodigo & ") as varchar(40))),'') AS NUMPLANCUENTA, " & _
                        "isnull(rtrim(cast((SELECT RTRIM(PLA.DESPLANCUENTA) AS DesPlanCuenta FROM PLANCUENTAS PLA WHERE cb.Codplancuenta = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = " & EmpCodigo & ") as varchar(40))),'') AS DESPLANCUENTA, " & _
                        "rtrim(M.DESMONEDA) AS DESMONEDA, " & _
                        "rtrim(B.DESBANCO) AS DESBANCO, " & _
                        "rtrim(U.DESUSUARIO) AS DESUSUARIO, " & _
                        "rtrim(CB.DESCRIPCION) AS DESCRIPCION, " & _
                        "RTRIM(CB.FECHAAPERTURA) AS FECHAAPERTURA, " & _
                        "(CB.SALDOMINIMO) AS SALDOMINIMO, " & _
                        "RTRIM(CB.FECGRA) AS FECGRA " & _
                "FROM TipoCuenta TC, CuentaBancaria CB, Moneda M, Banco B, Usuario U " & _
                "WHERE(CB.CODUSUARIO = U.CODUSUARIO " & _
                "And CB.CODEMPRESA = '" & EmpCodigo & "') AND TC.CODTIPOCUENTA = CB.CODTIPOCUENTA AND CB.CODMONEDA = M.CODMONEDA AND B.CODBANCO = CB.CODBANCO "

        Try
            Dim contador As Long = 0
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                While dar.Read

                    dr = ds.Tables("Detalle").NewRow()


                    dr("Campo1") = dar("NUMCUENTA")
                    ' Campo13 holds the plan number and Campo3 its description, so the two plan
                    ' fields do not sit in adjacent columns.
                    dr("Campo13") = dar("NUMPLANCUENTA")
                    dr("Campo2") = dar("DESTIPOCUENTA")
                    dr("Campo3") = dar("DESPLANCUENTA")
                    dr("Campo4") = dar("DESMONEDA")
                    dr("Campo5") = dar("DESBANCO")
                    dr("Campo6") = dar("DESCRIPCION")
                    dr("Campo7") = dar("FECHAAPERTURA")
                    dr("Campo8") = dar("SALDOMINIMO")
                    dr("Campo11") = dar("FECGRA")
                    dr("Campo12") = dar("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(dr)
                    contador = contador + 1
                End While

                ' Numero1 counts the accounts that passed all four inner joins.
                dr = ds.Tables("Cabecera").NewRow()
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = contador
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try



        Finally


        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Builds the product movement report: one Detalle row per sale line, with branch, voucher,
    ''' customer, product, prices and line total. The caller can narrow the rows with an extra SQL
    ''' condition and add sort keys. Results always group by branch, then product, before any caller
    ''' ordering. A header row carries the company description and the line count.
    ''' </summary>
    Public Function InfMovimientoProducto(ByVal Direccion As String, _
                                   ByVal EmpCodigo As Long, _
                                   ByVal EmpDescripcion As String, _
                                   ByVal SucCodigo As Long, _
                                   ByVal SucDescripcion As String, _
                          Optional ByVal condiciones As String = "", _
                                    Optional ByVal orden As String = "") As DataSet

        Dim ds As New DataSet
        Dim dr As DataRow

        ds.ReadXml(Direccion)

        cnn = ser.Abrir()

        sql = ""

        ' TOTALNETO is quantity times net unit price, so 3 units at 12.50 give 37.50.
        ' MONTODESCUENTO is the whole sale's TOTALDESCUENTO, so a sale with several lines repeats
        ' the same discount on each line. The company filter applies only to PRODUCTOS; the other
        ' tables are linked only through the join predicates.
        sql = "SELECT RTRIM(S.DESSUCURSAL) AS SUCURSAL, " & _
                "V.FECHAVENTA AS FECHAVENTA, " & _
                "RTRIM(T.DESCOMPROBANTE) AS TIPOCOMPROBANTE, " & _
                "RTRIM (T.NUMTIPOCOMPRO) AS NROCOMPROBANTE, " & _
                "(RTRIM(CL.APELLIDO)+', '+RTRIM(CL.NOMBRE))AS CLIENTE, " & _
                "RTRIM(P.CODIGOBARRA) AS CODIGO, " & _
                "RTRIM(P.DESPRODUCTO) AS DESCRIPCION, " & _
                "VD.CANTIDADVENTA AS CANTIDAD, " & _
                "VD.PRECIOVENTABRUTO AS PRECIOVENTABRUTO, " & _
                "VD.PRECIOVENTANETO AS PRECIOVENTANETO, " & _
                "VD.CANTIDADVENTA*VD.PRECIOVENTANETO AS TOTALNETO, " & _
                "V.TOTALDESCUENTO AS MONTODESCUENTO " & _
                "FROM PRODUCTOS P, SUCURSAL S, TIPOCOMPROBANTE T, CLIENTES CL, VENTAS V, VENTASDETALLE VD " & _
                "WHERE P.CODEMPRESA = " & EmpCodigo & " AND " & _
                "V.CODSUCURSAL = S.CODSUCURSAL AND " & _
                "V.CODCOMPROBANTE = T.CODCOMPROBANTE AND " & _
                "V.CODCLIENTE = CL.CODCLIENTE AND " & _
                "V.CODVENTA = VD.CODVENTA AND " & _
                "VD.CODPRODUCTO = P.CODPRODUCTO "

        ' condiciones is appended directly after the last join predicate with no separator. It
        ' must be empty or start with its own leading space and AND, e.g. " AND V.FECHAVENTA >=
        ' '...'". orden only adds tie-breakers after branch and product. With orden =
        ' "V.FECHAVENTA", each product's sales within a branch come out by date.
        If Not orden.Trim = "" Then
            sql = sql & condiciones & " ORDER BY S.CODSUCURSAL, P.CODPRODUCTO, " & orden
        Else
            sql = sql & condiciones & " ORDER BY S.CODSUCURSAL, P.CODPRODUCTO "
        End If

        ' Declared outside the Try and set to zero inside it, right before the reading loop.
        Dim contador As Long
        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                contador = 0
                While dar.Read

                    dr = ds.Tables("Detalle").NewRow()

                    dr("Campo1") = dar("SUCURSAL")
                    dr("Campo2") = dar("FECHAVENTA")
                    dr("Campo3") = dar("TIPOCOMPROBANTE")
                    dr("Campo4") = dar("NROCOMPROBANTE")
                    dr("Campo5") = dar("CLIENTE")
                    ' The barcode text goes into Numero11, so the type the XML schema gives that
                    ' column decides how the value is converted on assignment.
                    dr("Numero11") = dar("CODIGO")
                    dr("Campo6") = dar("DESCRIPCION")
                    dr("Campo7") = dar("CANTIDAD")
                    dr("Numero1") = dar("PRECIOVENTABRUTO")
                    dr("Campo8") = dar("PRECIOVENTANETO")
                    dr("Campo9") = dar("TOTALNETO")
                    dr("Numero2") = dar("MONTODESCUENTO")

                    ds.Tables("Detalle").Rows.Add(dr)
                    contador = contador + 1
                End While

                ' The header count is the number of sale lines, not the number of sales or
                ' products.
                dr = ds.Tables("Cabecera").NewRow()
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = contador
                ds.Tables("Cabecera").Rows.Add(dr)
            Catch ex As Exception
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try



        Catch ex As Exception
            ' The outer handler only rethrows, so errors from building or executing the command
            ' reach the caller unchanged.
            Throw
        Finally


        End Try

        Return ds
    End Function
End Class
