' Records stock adjustments in SQL Server. insertar, Modificar and eliminar each write to the
' Ajuste header table, the AjusteDETALLE line table and the CANTIDAD column of PRODUCTOSUCURSAL,
' all inside one transaction per call. That transaction is committed at the end or rolled back
' when any exception occurs. A tipoAJUSTE of 1 adds the line quantities to branch stock and any
' other value subtracts them. eliminar, and the first half of Modificar, apply the opposite sign
' to undo an adjustment already applied. The other methods read headers, lines and product data,
' and every method keeps its connection, SQL text, reader and adapter in shared fields, so calls
' on one instance must not overlap.
Imports System.Data.SqlClient
Imports Funcion

Public Class Ajustes
    'private
    Private sql As String
    Private cmd As SqlClient.SqlCommand
    Private dr As SqlClient.SqlDataReader
    Private da As SqlClient.SqlDataAdapter
    Private cnn As SqlClient.SqlConnection
    ''' <summary>
    ''' Source of every connection through Abrir and Cerrar; drDetalle swaps in a fresh instance,
    ''' and later calls then use that one.
    ''' </summary>
    Private ser As New BD.ABD
    Private max As New Funcion.Funcion
    Private sentFuncion As New Funcion.Funcion
    Private sentFuncion2 As New Funcion.Cadenas
    Private codA As Long
    Private costo_promedio As Decimal
    Private ds As DataSet
    Private myTrans As SqlTransaction
    ''' <summary>
    ''' Set by insertar and Modificar from the current time and written into FECGRA as text.
    ''' </summary>
    Private strFecha As String
    ''' <summary>
    ''' Used only to format and reparse Now; the True argument lets user overrides of the es-PY
    ''' settings apply.
    ''' </summary>
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha As Date
    Private b As Date
    Private cantidad As Decimal
    Private costo As Decimal
    Private costopromedio As Decimal

    'Public
    Public Function insertar(ByVal codAjuste As Long, ByVal codigo_moneda As Long, ByVal codigo_usuario As Long, ByVal codigo_empresa As Long, ByVal codigo_sucursal As Integer, ByVal codigo_comprobante As Integer, ByVal numero_AJUSTE As String, ByVal fecha_AJUSTE As Date, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codconcepto As Integer, ByVal tipoAJUSTE As Integer, ByVal totalcosto As String, ByVal detalles As DataTable) As Long

        cnn = New SqlConnection
        ' The connection from ser.Abrir goes straight to CreateCommand and BeginTransaction
        ' without an Open call here, so Abrir must hand it back already open.
        cnn = ser.Abrir
        Dim Command As SqlCommand = cnn.CreateCommand()
        ' The caller's codAjuste is overwritten here, so the value passed in has no effect.
        ' MaximoMas1 runs on cnn before the transaction starts below.
        codAjuste = max.MaximoMas1("CODAJUSTE", "Ajuste", cnn)
        costo_promedio = 0

        ' A 0 result becomes key 1, so a successful insert never returns 0 and callers can treat 0
        ' as failure. For example, if MaximoMas1 gives 0, the header is stored with CODAJUSTE 1.
        If codAjuste = 0 Then
            codAjuste = 1
        End If

        ' The current time is turned into text and parsed back with es-PY. strFecha then holds
        ' its text form and goes into FECGRA as a literal.
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        Dim myTrans As SqlTransaction
        ' The name given here is the one Rollback uses in the Catch block; both must match.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ComprobanteAjuste")
        Command.Connection = cnn
        ' One command object carries every statement of the method, so attaching the transaction
        ' once puts the header, the lines and the stock changes in the same unit of work.
        Command.Transaction = myTrans

        Try

            'Insertando el cabezual
            sql = ""
            ' Numeric codes and both dates are concatenated into the text, while the number and
            ' the three amount strings go in as parameters. fecha_AJUSTE becomes text through the
            ' current culture's date format.
            sql = "INSERT INTO Ajuste(" & _
                    "CODAJUSTE, " & _
                    "CODMONEDA, " & _
                    "CODUSUARIO, " & _
                    "CODEMPRESA, " & _
                    "CODSUCURSAL, " & _
                    "CODCOMPROBANTE, " & _
                    "NUMAJUSTE, " & _
                    "FECHAAJUSTE, " & _
                    "CODCONCEPTO, " & _
                    "TIPOAJUSTE, " & _
                    "COTIZACION1, " & _
                    "COTIZACION2, " & _
                    "TOTALCOSTOAJUSTE, " & _
                    "FECGRA" & _
                    ")  " & _
                    "VALUES (" & codAjuste & ", " & codigo_moneda & ", " & codigo_usuario & ", " & codigo_empresa & ", " & codigo_sucursal & ", " & codigo_comprobante & ", @numajuste, '" & fecha_AJUSTE & "', " & codconcepto & ", " & tipoAJUSTE & ", @cotizacion1, @cotizacion2, @totalcosto, '" & strFecha & "')"

            Command.CommandText = sql
            ' Nothing is sent as an empty string. The three amounts are passed through
            ' Cadenas.Reemplazar with "," and "." before binding.
            Command.Parameters.AddWithValue("@numajuste", If(numero_AJUSTE, ""))
            Command.Parameters.AddWithValue("@cotizacion1", If(Cadenas.Reemplazar(cotizacion1, ",", "."), ""))
            Command.Parameters.AddWithValue("@cotizacion2", If(Cadenas.Reemplazar(cotizacion2, ",", "."), ""))
            Command.Parameters.AddWithValue("@totalcosto", If(Cadenas.Reemplazar(totalcosto, ",", "."), ""))
            Command.ExecuteNonQuery()
            ' Parameters are cleared so the loops below can add @codproducto again without
            ' clashing with a name already on the command.
            Command.Parameters.Clear()


            'insertando detalle de ajuste
            For i As Integer = 0 To detalles.Rows.Count - 1

                ' Each row of detalles must carry Cantidad, costopromedio, Costo and Codproducto.
                ' A DBNull or non-numeric value throws here, which rolls everything back and
                ' returns 0.
                cantidad = detalles.Rows(i).Item("Cantidad")
                costopromedio = detalles.Rows(i).Item("costopromedio")
                costo = detalles.Rows(i).Item("Costo")

                sql = ""
                ' Only the product code is a parameter; the three decimals are quoted into the
                ' text after passing through Cadenas.Reemplazar.
                sql = "INSERT INTO AjusteDETALLE(" & _
                            "CODPRODUCTO, " & _
                            "CODAJUSTE, " & _
                            "CANTIDADAJUSTE, " & _
                            "COSTOPROMEDIO, " & _
                            "COSTOULTIMO" & _
                            ") " & _
                            "VALUES (@codproducto, " & codAjuste & ", " & "'" & Cadenas.Reemplazar(cantidad, ",", ".") & "', " & "'" & Cadenas.Reemplazar(costopromedio, ",", ".") & "', " & "'" & Cadenas.Reemplazar(costo, ",", ".") & "') "

                Command.CommandText = sql
                Command.Parameters.AddWithValue("@codproducto", detalles.Rows(i).Item("Codproducto"))
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()
            Next

            'actualizando el stock

            For i As Integer = 0 To detalles.Rows.Count - 1

                sql = ""
                ' Tells an existing branch stock row apart from a missing one. @codproducto stays
                ' on the command after this query, so the INSERT or UPDATE below reuses it.
                sql = "select isnull(codproducto,0) as existe from productosucursal where codsucursal = " & codigo_sucursal & " and codproducto = @codproducto"

                Command.CommandText = sql
                Command.Parameters.AddWithValue("@codproducto", detalles.Rows(i).Item("Codproducto"))
                dr = Command.ExecuteReader
                Dim existe As Integer = 0
                Try
                    ' With no matching row, Read returns False and dr("existe") throws. The empty
                    ' Catch swallows that, and existe stays 0, which leads to an INSERT. A found
                    ' row with a nonzero product code gives existe = 1 and an UPDATE.
                    dr.Read()
                    If dr("existe") = 0 Then
                        existe = 0
                    Else
                        existe = 1
                    End If
                Catch
                Finally
                    ' The reader is closed before the same connection runs the INSERT or UPDATE
                    ' below.
                    dr.Close()
                End Try

                If existe = 0 Then
                    Dim tipo As String
                    ' tipoAJUSTE 1 means add; any other value, such as 2, means subtract.
                    If tipoAJUSTE = 1 Then
                        tipo = "+"
                    Else
                        tipo = "-"
                    End If


                    sql = ""
                    ' A new branch row starts at the signed quantity. The quoted sign is joined to
                    ' @cantidad inside VALUES, so a subtracting adjustment of 5 on a product with
                    ' no row yet is meant to open it at -5.
                    sql = "INSERT INTO PRODUCTOSUCURSAL(CODPRODUCTO, CODSUCURSAL, CANTIDAD, FECGRA) " & _
                            "VALUES (@codproducto, " & _
                                        codigo_sucursal & "," & _
                                        "'" & tipo & "'" & "+ " & "@cantidad, " & _
                                        "'" & strFecha & "')"

                Else
                    sql = ""

                    If tipoAJUSTE = 1 Then
                        ' For an existing row, tipoAJUSTE 1 raises CANTIDAD by the line quantity
                        ' and any other type lowers it. For example, 10 on hand with a subtract of
                        ' 3 leaves 7.
                        sql = "UPDATE PRODUCTOSUCURSAL SET CANTIDAD = CANTIDAD + @cantidad " & _
                               "WHERE CODSUCURSAL = " & codigo_sucursal & " AND CODPRODUCTO = @codproducto"
                    Else
                        sql = "UPDATE PRODUCTOSUCURSAL SET CANTIDAD = CANTIDAD - @cantidad " & _
                               "WHERE CODSUCURSAL = " & codigo_sucursal & " AND CODPRODUCTO = @codproducto"
                    End If

                End If

                Command.CommandText = sql
                ' @cantidad is added last, after the statement text is chosen. Both the INSERT and
                ' the UPDATE read it, along with the @codproducto left from the check.
                Command.Parameters.AddWithValue("@cantidad", If(Cadenas.Reemplazar(CDec(detalles.Rows(i).Item("Cantidad")), ",", "."), ""))
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()

            Next
            myTrans.Commit()

            ' The Finally block still runs after this Return, so the connection is closed on
            ' success too.
            Return codAjuste


        Catch ex As Exception
            Try
                ' Undoes the header, the lines and the stock changes together. A Rollback failure
                ' other than SqlException is not caught here and reaches the caller after Finally
                ' closes the connection.
                myTrans.Rollback("ComprobanteAjuste")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return 0
                End If
            End Try

            ' Every caught failure ends as 0, the same value a real key can never take.
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Undoes an adjustment using the detalles, codigo_sucursal and tipoAJUSTE the caller passes,
    ''' not the rows stored in the database. Stock is moved with the opposite sign, then the lines
    ''' and the header are deleted. It returns True only after commit.
    ''' </summary>
    Public Function eliminar(ByVal cod_AJUSTE As Long, ByVal codigo_sucursal As Long, ByVal detalles As DataTable, ByVal tipoAJUSTE As Integer) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim Command As SqlCommand = cnn.CreateCommand()
        Dim myTrans As SqlTransaction
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ComprobanteAjuste")
        Command.Connection = cnn
        Command.Transaction = myTrans

        Try
            'actualizando stock  de producto sucursal

            Dim i As Integer

            ' Reverses the sign insertar applied. A tipoAJUSTE 1 adjustment of 4 now takes 4 off
            ' branch stock, and any other type puts it back. A product with no PRODUCTOSUCURSAL
            ' row is updated nowhere and gets no new row.
            For i = 0 To detalles.Rows.Count - 1
                sql = ""
                If tipoAJUSTE = 1 Then
                    sql = "UPDATE PRODUCTOSUCURSAL SET CANTIDAD = CANTIDAD - @cantidad " & _
                           "WHERE CODSUCURSAL = " & codigo_sucursal & " AND CODPRODUCTO = @codproducto"
                Else
                    sql = "UPDATE PRODUCTOSUCURSAL SET CANTIDAD = CANTIDAD + @cantidad " & _
                           "WHERE CODSUCURSAL = " & codigo_sucursal & " AND CODPRODUCTO = @codproducto"
                End If

                Command.CommandText = sql
                Command.Parameters.AddWithValue("@cantidad", If(Cadenas.Reemplazar(CDec(detalles.Rows(i).Item("Cantidad")), ",", "."), ""))
                Command.Parameters.AddWithValue("@codproducto", detalles.Rows(i).Item("Codproducto"))
                Command.ExecuteNonQuery()
                ' Cleared each pass so the next row can add @cantidad and @codproducto under the
                ' same names.
                Command.Parameters.Clear()
            Next


            'eliminando detalles

            sql = ""
            ' The lines go before the header they belong to, both inside the same transaction.
            sql = "DELETE FROM Ajustedetalle WHERE CODAJUSTE = " & cod_AJUSTE & ""
            Command.CommandText = sql
            Command.ExecuteNonQuery()

            'eliminando el cabezal
            sql = ""
            sql = "DELETE FROM Ajuste WHERE codAJUSTE = " & cod_AJUSTE & ""
            Command.CommandText = sql
            Command.ExecuteNonQuery()

            myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                ' Same rule as insertar: a caught failure rolls back and returns False, while a
                ' non-SqlException from Rollback reaches the caller.
                myTrans.Rollback("ComprobanteAjuste")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try

            Return False
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Rewrites an adjustment in place. It reads the stored lines, undoes their stock effect at the
    ''' branch saved on the header, deletes them, and updates the header. It then inserts the new
    ''' lines from detalles and applies them at codigo_sucursal. For example, old type 1 with 5
    ''' units at branch 1 and new type 2 with 3 units at branch 2 gives branch 1 minus 5 and branch
    ''' 2 minus 3.
    ''' </summary>
    Public Function Modificar(ByVal cod_Ajuste As Long, ByVal codigo_moneda As Long, ByVal codigo_usuario As Long, ByVal codigo_empresa As Long, ByVal codigo_sucursal As Integer, ByVal codigo_comprobante As Integer, ByVal numero_AJUSTE As String, ByVal fecha_AJUSTE As Date, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codconcepto As Integer, ByVal tipoAJUSTE As Integer, ByVal totalcosto As String, ByVal detalles As DataTable) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim Command As SqlCommand = cnn.CreateCommand()
        Dim myTrans As SqlTransaction
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ComprobanteAjuste")
        Command.Connection = cnn
        Command.Transaction = myTrans

        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        Try
            'obteniendo dedtalle anterior
            sql = ""
            ' The old type comes from the stored header, so the reversal uses the sign that was
            ' really applied, whatever tipoAJUSTE now says.
            sql = "select AD.CODAJUSTE, AD.CODPRODUCTO, AD.CANTIDADAJUSTE, A.TIPOAJUSTE from Ajustedetalle AD, Ajuste A where AD.codAJUSTE = " & cod_Ajuste & " and AD.CODAJUSTE = A.CODAJUSTE"
            Command.CommandText = sql
            dr = Command.ExecuteReader

            ' An in-memory copy of the old lines is needed because the reader must be closed
            ' before the UPDATE statements run on the same connection.
            Dim detanterior As New DataTable("detanterior")
            Dim cLin As New DataColumn("Lin", GetType(Long))
            Dim cProd As New DataColumn("CodProducto", GetType(Long))
            Dim cCant As New DataColumn("Cantidad", GetType(String))
            Dim cTipoAjuste As New DataColumn("TipoAjuste", GetType(Long))

            ' Columns are later read by name, so their order here does not matter. Name lookups in
            ' a DataColumnCollection ignore case, so "Codproducto" finds "CodProducto".
            detanterior.Columns.Add(cLin)
            detanterior.Columns.Add(cCant)
            detanterior.Columns.Add(cProd)
            detanterior.Columns.Add(cTipoAjuste)

            Do While dr.Read()
                'Lin = El número de registros cargados en el DataTable más 1
                Dim Lin As Integer = detanterior.Rows.Count + 1
                'Creamos la fila
                Dim FilaNueva As DataRow = detanterior.NewRow()
                'Agregamos la línea al DataTable
                FilaNueva("Lin") = Lin
                detanterior.Rows.Add(FilaNueva)
                'Líneas fundamentales
                'Añadimos los datos requeridos, que en este caso
                'es la línea y el código del producto
                'Es importante observar el uso de -1 para la línea
                detanterior.Rows(Lin - 1)("Codproducto") = dr("Codproducto")
                detanterior.Rows(Lin - 1)("Cantidad") = dr("CantidadAJUSTE")
                detanterior.Rows(Lin - 1)("TipoAjuste") = dr("TipoAjuste")
            Loop
            ' Closed before the first UPDATE so the connection is free for it.
            dr.Close()

            Dim i As Integer

            'actualizando stock
            Command.Parameters.AddWithValue("@codajuste", cod_Ajuste)
            ' @codajuste is bound once, before this loop, and stays on the command for every
            ' reversal. It is removed only by the Clear after the header update.
            For i = 0 To detanterior.Rows.Count - 1

                ' The stored quantity passes through the String column Cantidad before landing in
                ' the Decimal field, so it is converted to text and back with the current culture.
                cantidad = detanterior.Rows(i).Item("Cantidad")

                'verificando si el ajuste es positivo o negativo para q se actualice el stock

                sql = ""
                If detanterior.Rows(i).Item("TipoAjuste") = 1 Then
                    ' Stock is restored at the branch stored on the header, where it was applied;
                    ' the header takes codigo_sucursal only below.
                    sql = "UPDATE PRODUCTOSUCURSAL SET CANTIDAD = CANTIDAD - " & "'" & Cadenas.Reemplazar(cantidad, ",", ".") & "' " & _
                           "WHERE CODSUCURSAL = (SELECT CODSUCURSAL FROM AJUSTE WHERE CODAJUSTE = @codajuste) AND CODPRODUCTO = " & detanterior.Rows(i).Item("Codproducto") & ""
                Else
                    sql = "UPDATE PRODUCTOSUCURSAL SET CANTIDAD = CANTIDAD + " & "'" & Cadenas.Reemplazar(cantidad, ",", ".") & "' " & _
                           "WHERE CODSUCURSAL = (SELECT CODSUCURSAL FROM AJUSTE WHERE CODAJUSTE = @codajuste) AND CODPRODUCTO = " & detanterior.Rows(i).Item("Codproducto") & ""
                End If


                Command.CommandText = sql
                Command.ExecuteNonQuery()
            Next

            'eliminando los detalles del producto

            sql = ""
            ' The old lines are replaced wholesale: deleted here, then inserted again from
            ' detalles below under the same cod_Ajuste.
            sql = "DELETE FROM Ajustedetalle WHERE codAJUSTE = " & cod_Ajuste & ""
            Command.CommandText = sql
            Command.ExecuteNonQuery()


            'Modificando el cabezal y detalle de la ajuste
            sql = ""
            ' CODSUCURSAL changes here. From this point the stock step uses codigo_sucursal, while
            ' the reversal above already read the old branch.
            sql = "UPDATE Ajuste SET " & _
                  "CODMONEDA = " & codigo_moneda & ", " & _
                  "CODUSUARIO = " & codigo_usuario & ", " & _
                  "CODSUCURSAL = " & codigo_sucursal & ", " & _
                  "CODCONCEPTO = " & codconcepto & ", " & _
                  "CODCOMPROBANTE = " & codigo_comprobante & ", " & _
                  "NUMAJUSTE = @numajuste, " & _
                  "FECHAAJUSTE = '" & fecha_AJUSTE & "', " & _
                  "TIPOAJUSTE = " & tipoAJUSTE & ", " & _
                  "COTIZACION1 = @cotizacion1, " & _
                  "COTIZACION2 = @cotizacion2, " & _
                  "TOTALCOSTOAJUSTE = @totalcosto, " & _
                  "FECGRA = '" & strFecha & "' " & _
                  "WHERE CODAJUSTE = " & cod_Ajuste & ""

            Command.CommandText = sql
            Command.Parameters.AddWithValue("@numajuste", If(numero_AJUSTE, ""))
            Command.Parameters.AddWithValue("@cotizacion1", If(Cadenas.Reemplazar(cotizacion1, ",", "."), ""))
            Command.Parameters.AddWithValue("@cotizacion2", If(Cadenas.Reemplazar(cotizacion2, ",", "."), ""))
            Command.Parameters.AddWithValue("@totalcosto", If(Cadenas.Reemplazar(totalcosto, ",", "."), ""))
            Command.ExecuteNonQuery()
            Command.Parameters.Clear()

            'insertamos nuevamente el detalle de ajuste
            For i = 0 To detalles.Rows.Count - 1
                cantidad = detalles.Rows(i).Item("Cantidad")
                costopromedio = detalles.Rows(i).Item("costopromedio")
                costo = detalles.Rows(i).Item("Costo")

                sql = ""
                sql = "INSERT INTO AjusteDETALLE(" & _
                            "CODPRODUCTO, " & _
                            "CODAJUSTE, " & _
                            "CANTIDADAJUSTE, " & _
                            "COSTOPROMEDIO, " & _
                            "COSTOULTIMO" & _
                            ") " & _
                            "VALUES (@codproducto, " & cod_Ajuste & ", " & "'" & Cadenas.Reemplazar(cantidad, ",", ".") & "', " & "'" & Cadenas.Reemplazar(costopromedio, ",", ".") & "', " & "'" & Cadenas.Reemplazar(costo, ",", ".") & "') "


                Command.CommandText = sql
                Command.Parameters.AddWithValue("@codproducto", detalles.Rows(i).Item("Codproducto"))
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()

            Next

            'actualizando el stock

            For i = 0 To detalles.Rows.Count - 1

                sql = ""
                sql = "select isnull(codproducto,0) as existe from productosucursal where codsucursal = " & codigo_sucursal & " and codproducto = @codproducto"

                Command.CommandText = sql
                Command.Parameters.AddWithValue("@codproducto", detalles.Rows(i).Item("Codproducto"))
                dr = Command.ExecuteReader
                Dim existe As Integer = 0
                Try
                    ' A missing row makes dr("existe") throw, and the empty Catch leaves existe at
                    ' 0.
                    dr.Read()
                    If dr("existe") = 0 Then
                        existe = 0
                    Else
                        existe = 1
                    End If
                Catch
                Finally
                    dr.Close()
                End Try

                If existe = 0 Then
                    Dim tipo As String
                    If tipoAJUSTE = 1 Then
                        tipo = "+"
                    Else
                        tipo = "-"
                    End If


                    sql = ""
                    sql = "INSERT INTO PRODUCTOSUCURSAL(CODPRODUCTO, CODSUCURSAL, CANTIDAD, FECGRA) " & _
                            "VALUES (@codproducto, " & _
                                        codigo_sucursal & "," & _
                                        "'" & tipo & "'" & "+ " & "@cantidad, " & _
                                        "'" & strFecha & "')"

                Else
                    sql = ""

                    If tipoAJUSTE = 1 Then
                        sql = "UPDATE PRODUCTOSUCURSAL SET CANTIDAD = CANTIDAD + @cantidad " & _
                               "WHERE CODSUCURSAL = " & codigo_sucursal & " AND CODPRODUCTO = @codproducto"
                    Else
                        sql = "UPDATE PRODUCTOSUCURSAL SET CANTIDAD = CANTIDAD - @cantidad " & _
                               "WHERE CODSUCURSAL = " & codigo_sucursal & " AND CODPRODUCTO = @codproducto"
                    End If
                End If
                Command.CommandText = sql
                Command.Parameters.AddWithValue("@cantidad", If(Cadenas.Reemplazar(CDec(detalles.Rows(i).Item("Cantidad")), ",", "."), ""))
                Command.ExecuteNonQuery()
                Command.Parameters.Clear()

            Next
            myTrans.Commit()

            Return True
        Catch ex As Exception
            Try
                ' Rolls back the reversal, the delete and the reinsert together, so a failure
                ' leaves the old adjustment and its stock effect unchanged.
                myTrans.Rollback("ComprobanteAjuste")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try

            Return False
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Fills one table holding the codAJUSTE of every adjustment in the given company, in no set
    ''' order since the query has no ORDER BY.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""

        ' A company with no adjustments yields a table with no rows, not Nothing.
        sql = "select codAJUSTE from Ajuste where codempresa = " & codigo_empresa & ""

        da = New SqlClient.SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Fills one table with the header of a single adjustment plus the trimmed codes and names of
    ''' its concept, currency, branch and voucher type.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""

        ' The WHERE clause joins all five tables as inner joins. A header whose currency, voucher
        ' type, branch or concept code has no matching row returns no row, just as an unknown
        ' adjustment or company does.
        sql = "select v.codAJUSTE, v.codmoneda, v.codcomprobante, v.codsucursal, v.fechaAJUSTE, v.cotizacion1, v.cotizacion2, v.numAJUSTE, v.fecgra, v.tipoAJUSTE, v.codconcepto, rtrim(c.numconcepto) as numconcepto, rtrim(c.desconcepto) as desconcepto, rtrim(m.nummoneda) as nummoneda, rtrim(m.desmoneda) as desmoneda, rtrim(s.numsucursal) as numsucursal, rtrim(s.dessucursal) as dessucursal, rtrim(tc.numtipocompro) as numtipocompro, rtrim(tc.descomprobante) as descomprobante, v.TOTALCOSTOAJUSTE from Ajuste v, moneda m, sucursal s, tipocomprobante tc, concepto c where(v.codAJUSTE = " & codigo_de_busqueda & " And v.codempresa = " & codigo_empresa & ") and v.codmoneda = m.codmoneda and v.codcomprobante = tc.codcomprobante and v.codsucursal = s.codsucursal and v.codconcepto = c.codconcepto "

        da = New SqlClient.SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Returns an open reader over the lines of one adjustment. The caller owns it. Closing the
    ''' reader closes cnn too. This method also replaces the ser instance.
    ''' </summary>
    Public Function drDetalle(ByVal codigo_AJUSTE As Long) As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""

        ' A missing average cost comes back as 0 and a missing description as an empty string.
        ' Lines whose product has no PRODUCTOS row are left out by the join.
        sql = "select v.codAJUSTE, v.codproducto, v.cantidadAJUSTE, isnull(v.costopromedio,0) as costopromedio, v.costoultimo, rtrim(p.codigobarra) as codigobarra, isnull(rtrim(p.desproducto),'') as desproducto, p.codmoneda, p.codiva from Ajustedetalle v, productos p where v.codAJUSTE = " & codigo_AJUSTE & " and v.codproducto = p.codproducto"
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Returns one table with a single product of the given company. It adds the trimmed code and
    ''' name of each related family, line, category, tax, currency, unit, state, discount and the
    ''' three ledger accounts. It also gives the sale price for the given branch, customer type and
    ''' currency.
    ''' </summary>
    Public Function Productos_Datos(ByVal codigo_de_producto As Long, ByVal codigo_empresa As Long, ByVal codigo_sucursal As Long, ByVal codigo_tipocli As Long, ByVal codigo_moneda As Long) As DataSet

        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""


        ' The four codes are set into T-SQL variables at the top of the batch so every subquery
        ' can filter by company, and the price lookup by branch, customer type and currency. Each
        ' lookup is wrapped in isnull, so a missing related row gives an empty string, or 0 for
        ' tax, coefficient, discount and price, instead of NULL. Each subquery must find at most
        ' one row per product and company, since a scalar subquery returning more raises an error.
        sql = "DECLARE @empre numeric(9), @sucu numeric(9), @tipocli numeric(9), @monedaventa numeric(9) " & _
            "set @empre = " & codigo_empresa & " set @sucu = " & codigo_sucursal & " " & _
            "set @tipocli = " & codigo_tipocli & " set @monedaventa = " & codigo_moneda & " " & _
            "SELECT P.CODPRODUCTO, RTRIM(P.DESPRODUCTO) AS DESPRODUCTO, P.CODFAMILIA, P.CODLINEA, " & _
            "P.CODRUBRO, P.CODIVA, P.CODMEDIDA, P.CODMONEDA, P.CODESTADOPRODUCTO, " & _
            "isnull(P.CUENTAMERCADERIA,0) AS CODCUENTAMERCADERIA , " & _
            "isnull(P.CUENTAVENTA,0) AS CODCUENTAVENTA, " & _
            "isnull(P.CUENTACOSTO,0) as CODCUENTACOSTO, " & _
            "RTRIM(P.CODIGOBARRA) AS CODIGOBARRA, P.COSTOANTERIOR, isnull(P.STOCKMINIMO,0) as STOCKMINIMO, " & _
            "isnull(P.STOCKMAXIMO,0) AS STOCKMAXIMO , P.FECHAINGRESO, ISNULL(RTRIM(P.CODIGOORIGINAL),'') AS CODIGOORIGINAL, " & _
            "isnull(P.PORCENCOMI,0) AS PORCENCOMI,P.ULTIMOCOSTO, " & _
            "isnull(rtrim(cast((SELECT RTRIM(F.NUMFAMILIA) AS NUMFAMILIA FROM FAMILIA F " & _
            "WHERE P.CODFAMILIA = F.CODFAMILIA AND F.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS NUMFAMILIA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(F.DESFAMILIA) AS DESFAMILIA FROM FAMILIA F " & _
            "WHERE P.CODFAMILIA = F.CODFAMILIA AND F.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS DESFAMILIA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(L.NUMLINEA) AS NUMLINEA FROM LINEA L " & _
            "WHERE P.CODLINEA = L.CODLINEA AND L.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS NUMLINEA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(L.DESLINEA) AS DESLINEA FROM LINEA L " & _
            "WHERE P.CODLINEA = L.CODLINEA AND L.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS DESLINEA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(R.NUMRUBRO) AS NUMRUBRO FROM RUBRO R " & _
            "WHERE P.CODRUBRO = R.CODRUBRO AND R.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS NUMRUBRO, " & _
            "isnull(rtrim(cast((SELECT RTRIM(R.DESRUBRO) AS DESRUBRO FROM RUBRO R " & _
            "WHERE P.CODRUBRO = R.CODRUBRO AND R.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS DESRUBRO, " & _
            "isnull(rtrim(cast((SELECT RTRIM(I.NUMIVA) AS NUMIVA FROM IVA I " & _
            "WHERE P.CODIVA = I.CODIVA AND I.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS NUMIVA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(I.DESIVA) AS DESIVA FROM IVA I " & _
            "WHERE P.CODIVA = I.CODIVA AND I.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS DESIVA, " & _
            "isnull((SELECT ISNULL(I.PORCENTAJEIVA,0) AS PORCENTAJEIVA FROM IVA I " & _
            "WHERE P.CODIVA = I.CODIVA AND I.CODEMPRESA = @EMPRE),0) AS PORCENTAJEIVA, " & _
            "isnull((SELECT ISNULL(I.COHEFICIENTE,0) AS COHEFICIENTEIVA FROM IVA I " & _
            "WHERE P.CODIVA = I.CODIVA AND I.CODEMPRESA = @EMPRE),0) AS COHEFICIENTEIVA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(M.NUMMONEDA) AS NUMMONEDA FROM MONEDA M " & _
            "WHERE P.CODMONEDA = M.CODMONEDA AND M.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS NUMMONEDA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(M.DESMONEDA) AS DESMONEDA FROM MONEDA M " & _
            "WHERE P.CODMONEDA = M.CODMONEDA AND M.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS DESMONEDA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(U.NUMMEDIDA) AS NUMMEDIDA FROM UNIDADMEDIDA U " & _
            "WHERE P.CODMEDIDA = U.CODMEDIDA AND U.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS NUMMEDIDA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(U.DESMEDIDA) AS DESMEDIDA FROM UNIDADMEDIDA U " & _
            "WHERE P.CODMEDIDA = U.CODMEDIDA AND U.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS DESMEDIDA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(E.NUMESTADOPRODUCTO) AS NUMESTADPRODUCTO FROM ESTADOPRODUCTO E " & _
            "WHERE P.CODESTADOPRODUCTO = E.CODESTADOPRODUCTO AND E.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS NUMESTADOPRODUCTO, " & _
            "isnull(rtrim(cast((SELECT RTRIM(E.DESESTADOPRODUCTO) AS DESESTADPRODUCTO FROM ESTADOPRODUCTO E " & _
            "WHERE P.CODESTADOPRODUCTO = E.CODESTADOPRODUCTO AND E.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS DESESTADOPRODUCTO, " & _
            "isnull(rtrim(cast((SELECT RTRIM(D.NUMDESCUENTO) AS NUMDESCUENTO FROM DESCUENTOPRODUCTO D " & _
            "WHERE P.CODDESCUENTO = D.CODDESCUENTO AND D.CODEMPRESA = @EMPRE) AS VARCHAR(40))),'') AS NUMDESCUENTO, " & _
            "isnull((SELECT ISNULL(D.PORCENTAJEDESCUENTO,0) AS PORCENTAJEDESCUENTO FROM DESCUENTOPRODUCTO D " & _
            "WHERE P.CODDESCUENTO = D.CODDESCUENTO AND D.CODEMPRESA = @EMPRE),0) AS PORCENTAJEDESCUENTO, " & _
            "isnull(rtrim(cast((SELECT RTRIM(PLA.NUMPLANCUENTA) AS CUENTA1 FROM PLANCUENTAS PLA " & _
            "WHERE P.CUENTAMERCADERIA = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = @EMPRE) as varchar(40))),'') AS NUMCTAMER, " & _
            "isnull(rtrim(cast((SELECT RTRIM(PLA.DESPLANCUENTA) AS DESCUENTA1 FROM PLANCUENTAS PLA " & _
            "WHERE P.CUENTAMERCADERIA = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = @EMPRE) as varchar(40))),'') AS DESCTAMER, " & _
            "isnull(rtrim(cast((SELECT RTRIM(PLA.NUMPLANCUENTA) AS CUENTA2 FROM PLANCUENTAS PLA " & _
            "WHERE P.CUENTAVENTA = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = @EMPRE) as varchar(40))),'') AS NUMCTAVTA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(PLA.DESPLANCUENTA) AS DESCUENTA2 FROM PLANCUENTAS PLA " & _
            "WHERE P.CUENTAVENTA = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = @EMPRE) as varchar(40))),'') AS DESCTAVTA, " & _
            "isnull(rtrim(cast((SELECT RTRIM(PLA.NUMPLANCUENTA) AS CUENTA3 FROM PLANCUENTAS PLA " & _
            "WHERE P.CUENTACOSTO = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = @EMPRE) as varchar(40))),'') AS NUMCTACOSTO, " & _
            "isnull(rtrim(cast((SELECT RTRIM(PLA.DESPLANCUENTA) AS DESCUENTA3 FROM PLANCUENTAS PLA " & _
            "WHERE P.CUENTACOSTO = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = @EMPRE) as varchar(40))),'') AS DESCTACOSTO, " & _
            "isnull((SELECT ISNULL(PR.PRECIOVENTA,0) AS PRECIOVENTA FROM PRECIO PR " & _
            "WHERE P.CODPRODUCTO = PR.CODPRODUCTO AND PR.CODEMPRESA = @EMPRE AND PR.CODSUCURSAL = @SUCU " & _
            "AND PR.CODTIPOCLIENTE = @tipocli AND PR.CODMONEDA = @monedaventa),0) AS PRECIOVENTA " & _
            "FROM PRODUCTOS AS P WHERE P.CODPRODUCTO = " & codigo_de_producto & " AND P.CODEMPRESA = " & codigo_empresa & "" & ""

        ' An unknown product or company gives a table with no rows.
        da = New SqlClient.SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function
End Class
