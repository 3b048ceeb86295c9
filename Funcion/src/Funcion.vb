Imports System.Data.SqlClient

''' <summary>
''' Shared data and form helpers: most methods open a connection with BD.ABD's Abrir, build SQL by
''' joining the column, table and filter text they receive, read one value or fill a DataSet or
''' DataTable, and hand the connection back with Cerrar. Methods returning a SqlDataReader open it
''' with CommandBehavior.CloseConnection and leave closing to the caller, which also releases the
''' connection. The fields below are working state that each call overwrites, so two calls on one
''' instance running at once would share the same command, reader and SQL text.
''' </summary>
Public Class Funcion
    ''' <summary>
    ''' Several methods replace ser with a new BD.ABD before opening; Insertar, Sucursal,
    ''' Predeterminado, DsRecorrerTabla, Moneda_Predeterminada, Moneda_Cotizacion, InsertarModulo,
    ''' ModificarModulos and the Otorgarpermisos methods reuse whichever instance is current.
    ''' </summary>
    Dim ser As New BD.ABD
    Dim sql As String
    ''' <summary>
    ''' cmd, ds, dr and da hold the last command, DataSet, reader and adapter built by any method; a
    ''' reader returned to a caller is this same dr, so a later call reassigns the field but does
    ''' not close the reader the caller already holds.
    ''' </summary>
    Dim cmd As System.Data.SqlClient.SqlCommand
    Dim ds As System.Data.DataSet
    Dim dr As System.Data.SqlClient.SqlDataReader
    Dim da As System.Data.SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Reassigned to the connection Abrir returns on each call; the New here and the New at the
    ''' start of several methods are replaced before any use.
    ''' </summary>
    Dim cnn As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Scratch text: fechahora builds its parts in a, b and c, and the stamping methods put the
    ''' parsed current date into b and then strFecha.
    ''' </summary>
    Dim a As String
    Dim b As String
    Dim c As String
    Dim strFecha As String
    ''' <summary>
    ''' Used to turn Now into text and parse it back, producing the stamp kept in b and strFecha;
    ''' True lets the user's overrides of that culture apply.
    ''' </summary>
    Dim formato As New System.Globalization.CultureInfo("es-PY", True)
    Dim fecha, bb As Date
    ''' <summary>
    ''' Working state of the colour parser shared by ColorRed, ColorGreen and ColorBlue: temp is the
    ''' loop index, cual the part being read, cargando the characters gathered so far and A1 to A3
    ''' the three parsed parts.
    ''' </summary>
    Dim temp, cual, A1, A2, A3 As Integer, cargando As String
    Dim TextoCuenta1 As String
    Dim TextoCuenta2 As String
    ''' <summary>
    ''' The one table CargarBuscadorGrilla fills and returns; each call clears its rows and refills
    ''' it, so all callers of that method on one instance hold the same object.
    ''' </summary>
    Dim dt As New DataTable("dtResultado")

    ''' <summary>
    ''' Runs any SQL text the caller builds inside a transaction on a fresh connection: True once it
    ''' commits, False after any failure, with a rollback tried first. The connection is handed back
    ''' in Finally on every path, including the early Returns.
    ''' </summary>
    Function Insertar(ByVal String_Global As String) As Boolean
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        ' Now is rendered with the es-PY pattern and parsed back with it; assigning the Date to
        ' the String field b converts it again with the current culture.
        b = Date.Parse(DateAndTime.Now.ToString(formato), formato)
        strFecha = b

        ' ReadUncommitted applies to reads made inside this transaction; the name given here is
        ' the one Rollback passes below.
        Dim T As SqlTransaction = cnn.BeginTransaction(IsolationLevel.ReadUncommitted, "InsertarGlobal")
        cmd.Connection = cnn
        cmd.Transaction = T

        Try
            sql = ""
            sql = String_Global
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            T.Commit()
            Return True
        Catch ex As Exception
            ' A failing rollback is caught and the method still reports False; the Return inside
            ' the Catch and the one after it give the same result.
            Try
                T.Rollback("InsertarGlobal")
            Catch exRollback As SqlException
                If T.Connection IsNot Nothing Then
                    Return False
                Else
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Reorders a date text to month/day/year with two-digit month and day and a four-digit year.
    ''' CDate reads the input with the current culture, so the same text can give different results
    ''' under different regional settings, and text that is not a date throws.
    ''' </summary>
    Function MMddyyyy(ByVal fecha_como_string As String) As String
        Dim Valor As String
        Valor = Format(CDate(fecha_como_string), "MM")
        Valor = Valor & "/" & Format(CDate(fecha_como_string), "dd")
        Valor = Valor & "/" & Format(CDate(fecha_como_string), "yyyy")
        Return Valor
    End Function
    ''' <summary>
    ''' Same as MMddyyyy but day first, normalising any form CDate accepts into day/month/year.
    ''' </summary>
    Function ddMMyyyy(ByVal fecha_como_string As String) As String
        Dim Valor As String
        Valor = Format(CDate(fecha_como_string), "dd")
        Valor = Valor & "/" & Format(CDate(fecha_como_string), "MM")
        Valor = Valor & "/" & Format(CDate(fecha_como_string), "yyyy")
        Return Valor
    End Function
    ''' <summary>
    ''' Current date and time as text built from unpadded numbers, day first, so 9 hours 5 minutes 7
    ''' seconds appear as "9:5:7"; the parts pass through the shared fields a and b, and the result
    ''' through c.
    ''' </summary>
    Function fechahora() As String
        b = DateAndTime.Now.Hour & ":" & DateAndTime.Now.Minute & ":" & DateAndTime.Now.Second
        a = DateAndTime.Now.Day & "/" & DateAndTime.Now.Month & "/" & DateAndTime.Now.Year
        c = a & " " & b
        Return c
    End Function
    ''' <summary>
    ''' Largest value of a column across the whole table, with no company filter. An empty table
    ''' makes MAX return NULL; converting DBNull to Long throws, and the inner Catch turns that into
    ''' 0. A value too large for a Long ends the same way.
    ''' </summary>
    Public Function Maximo(ByVal nombre_campo As String, ByVal nombre_tabla As String) As Long
        Dim maxi As Long
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & ""
        Try
            'Busca el Maximo
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("maximo")
            Catch
                maxi = 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' Like Maximo but restricted to one company through nombre_campo_empresa, and returned as
    ''' text. When the company has no rows the 0 set in the Catch becomes "0"; codigo_empresa is
    ''' placed into the SQL as it is, so it must be text the server can compare with the company
    ''' column.
    ''' </summary>
    Public Function UltimoAsiento(ByVal nombre_campo_a_buscar_maximo As String, ByVal nombre_tabla As String, ByVal codigo_empresa As String, Optional ByVal nombre_campo_empresa As String = "CODEMPRESA") As String
        Dim maxi As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & nombre_campo_a_buscar_maximo & ") AS maximo FROM " & nombre_tabla & " WHERE  " & nombre_campo_empresa & " = " & codigo_empresa & ""
        Try
            'Busca el Maximo
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("maximo")
            Catch
                maxi = 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' True when the date falls inside the company's period in CONPARAMETRO, both ends included:
    ''' with INICIO on the first day of a month and FIN on its last, any day of that month passes.
    ''' The period ends come back as text from the two lookups and, like Fecha_A_Analizar, are
    ''' converted to Date with the current culture.
    ''' </summary>
    Public Function FechaEnPeriodo(ByVal Fecha_A_Analizar As String, ByVal Codgio_Empresa As Long) As Boolean
        Dim Inicio, Fin As Date

        ' Each lookup opens and closes its own connection, so this check makes two round trips to
        ' the server.
        Inicio = Periodo_Fecha_Inicio(Codgio_Empresa)
        Fin = Periodo_Fecha_Fin(Codgio_Empresa)

        Dim Fecha_Analizar As Date
        Fecha_Analizar = Fecha_A_Analizar

        If Fecha_Analizar >= Inicio And Fecha_Analizar <= Fin Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Next free value for a column: MAX plus one, computed on the caller's connection, which is
    ''' left open for the caller. On an empty table MAX is NULL, adding 1 to DBNull throws, and the
    ''' Catch keeps the starting value 1; a table whose maximum is 41 gives 42.
    ''' </summary>
    Public Function MaximoMas1(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal numcnn As System.Data.SqlClient.SqlConnection) As Long
        Dim maxi As Long
        Dim maxi_1 As Long = 1
        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & ""
        Try
            'Busca el Maximo
            cmd = New SqlClient.SqlCommand(sql, numcnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi_1 = dr("maximo") + 1
                maxi = maxi_1
            Catch
                maxi = maxi_1
            Finally
                dr.Close()
            End Try

        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' Tells whether an accounting entry comes from purchases or sales: it looks the entry up in
    ''' CONCOMPRAS and returns " Compras" (leading space kept) when it has a row there, otherwise it
    ''' tries CONVENTAS and returns " Ventas". A missing row makes the read of Resultado throw, and
    ''' the inner Catch closes that reader.
    ''' </summary>
    Public Function AsientoDeDonde(ByVal Codigo_De_Empresa As Long, ByVal Codigo_De_Asiento As Long) As String
        ser = New BD.ABD
        cnn = ser.Abrir
        Try
            Dim Resultado As String
            sql = ""
            sql = "select isnull(COM.CODconCOMPRA, 0) AS Resultado from concompras com where  com.codempresa = " & Codigo_De_Empresa & " AND com.CODASIENTO = " & Codigo_De_Asiento & ""
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader

            Try
                dr.Read()
                Resultado = dr("Resultado")
                If Resultado <> "" Or Resultado <> 0 Then
                    Return " Compras"
                End If
            Catch
                ' Closing here lets the same connection open the second reader; a connection holds
                ' one open reader at a time by default.
                dr.Close()
            Finally

            End Try
            sql = ""
            sql = "select isnull(CON.CODCONVENTA, 0) AS Resultado from CONVENTAS CON where  CON.CODEMPRESA = " & Codigo_De_Empresa & " AND CON.CODASIENTO = " & Codigo_De_Asiento & ""
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                Resultado = dr("Resultado")
                If Resultado <> "" Or Resultado <> 0 Then
                    Return " Ventas"
                End If
            Catch
                ' If neither table holds the entry, no Return is reached and the caller gets
                ' Nothing; an error outside the inner blocks returns " " instead.
                dr.Close()
            Finally

            End Try
        Catch
            Return " "
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Login lookup: the user name and password go in as parameters and the company code is written
    ''' into the text. The reader is returned open with CloseConnection, so the caller reads the row
    ''' and closes the reader to free the connection; no row means the credentials do not match for
    ''' that company. rtrim strips trailing blanks from the stored name and password.
    ''' </summary>
    Public Function usuario(ByVal nombre_usuario As String, ByVal password As String, ByVal codigo_empresa As Long) As System.Data.SqlClient.SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT CODUSUARIO AS codigo, CODEMPRESA AS empresa, rtrim(DESUSUARIO) AS usuario, rtrim(PASSUSUARIO) as password, NIVELCUENTA as nivel FROM USUARIO WHERE DESUSUARIO = @usuario" & " AND PASSUSUARIO = @password" & " AND CODEMPRESA = '" & codigo_empresa & "'"

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@usuario", If(nombre_usuario, ""))
            cmd.Parameters.AddWithValue("@password", If(password, ""))
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr

        Finally
        End Try
    End Function
    ''' <summary>
    ''' Largest value of nombre_campo among rows where campo_buscado equals the typed value, across
    ''' all companies; 0 when nothing matches, since MAX over no rows is NULL and the failed cast
    ''' lands in the Catch. The value is a parameter, while column and table names are written into
    ''' the text.
    ''' </summary>
    Public Function Validar_Tabla_Sin_Empresa(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String) As Long
        Dim maxi As Long
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & " where " & campo_buscado & " = @valor"
        Try
            'Busca el Maximo
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("maximo")
            Catch
                maxi = 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' Start of the company's period from CONPARAMETRO, as text. If the company has no row, the
    ''' read of valor throws and the result is "0", which FechaEnPeriodo then converts to a Date.
    ''' </summary>
    Public Function Periodo_Fecha_Inicio(ByVal Codigo_de_Empresa As Long) As String
        Dim maxi As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""

        sql = "SELECT INICIO AS valor FROM CONPARAMETRO WHERE CODEMPRESA = " & Codigo_de_Empresa & ""

        Try

            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("valor")
            Catch
                maxi = 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' End of the company's period, read the same way as Periodo_Fecha_Inicio, with the same "0"
    ''' result when no row exists.
    ''' </summary>
    Public Function Periodo_Fecha_Fin(ByVal Codigo_de_Empresa As Long) As String
        Dim maxi As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""

        sql = "SELECT Fin AS valor FROM CONPARAMETRO WHERE CODEMPRESA = " & Codigo_de_Empresa & ""

        Try

            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("valor")
            Catch
                maxi = 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' Counts the non-null values of the given column in SISTEMAS, as text. COUNT returns a row
    ''' even for an empty table, so that case gives "0" from the query itself; the Catch only covers
    ''' a failing read.
    ''' </summary>
    Public Function Cantidad_De_Registros_Sin_Empresa(ByVal Campo_a_Buscar_Cantidad As String) As String
        Dim maxi As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""

        sql = "SELECT COUNT(" & Campo_a_Buscar_Cantidad & ") as CANTIDAD FROM SISTEMAS"

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("CANTIDAD")
            Catch
                maxi = 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try

        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' Parses a colour written as "R,G,B" and returns the red part. Each comma stores the
    ''' characters gathered so far and moves the index past the comma; the last character closes the
    ''' final part. For "12,34,56": "12" goes to A1 at the first comma, "34" to A2 at the second,
    ''' and "56" to A3 at the end. A part that cannot convert to Integer throws, and the empty Catch
    ''' keeps the parts already set.
    ''' </summary>
    Public Function ColorRed(ByVal objeto As String) As Integer
        Try
            A1 = 0
            A2 = 0
            A3 = 0
            cual = 1
            cargando = ""
            ' Changing temp inside the loop means the character after a comma is appended in the
            ' same pass, so a space after the comma is simply collected with the digits.
            For temp = 0 To Len(objeto) - 1
                If objeto.Substring(temp, 1) = "," Then
                    Select Case cual
                        Case 2
                            A2 = cargando
                            cargando = ""
                            cual = 3
                            temp = temp + 1
                        Case 1
                            A1 = cargando
                            cargando = ""
                            cual = 2
                            temp = temp + 1
                    End Select
                End If
                cargando = cargando & objeto.Substring(temp, 1)
                ' With only two parts the last one lands in A3, not A2: "1,2" leaves A1 = 1, A2 =
                ' 0 and A3 = 2, so ColorGreen returns 0 and ColorBlue returns 2.
                If temp = Len(objeto) - 1 Then
                    A3 = cargando
                    cargando = ""
                    cual = 0
                    temp = temp + 1
                End If
            Next
        Catch
        Finally
        End Try
        Return A1
    End Function
    ''' <summary>
    ''' Runs the same full parse as ColorRed on its own and returns the green part; calling the
    ''' three functions in turn parses the string three times.
    ''' </summary>
    Public Function ColorGreen(ByVal objeto As String) As Integer
        Try
            A1 = 0
            A2 = 0
            A3 = 0
            cual = 1
            cargando = ""
            For temp = 0 To Len(objeto) - 1
                If objeto.Substring(temp, 1) = "," Then
                    Select Case cual
                        Case 2
                            A2 = cargando
                            cargando = ""
                            cual = 3
                            temp = temp + 1
                        Case 1
                            A1 = cargando
                            cargando = ""
                            cual = 2
                            temp = temp + 1
                    End Select
                End If
                cargando = cargando & objeto.Substring(temp, 1)
                If temp = Len(objeto) - 1 Then
                    A3 = cargando
                    cargando = ""
                    cual = 0
                    temp = temp + 1
                End If
            Next
        Catch
        Finally
        End Try
        Return A2
    End Function
    ''' <summary>
    ''' Same parse again, returning the third part, which is whatever follows the last comma
    ''' handled.
    ''' </summary>
    Public Function ColorBlue(ByVal objeto As String) As Integer
        Try
            A1 = 0
            A2 = 0
            A3 = 0
            cual = 1
            cargando = ""
            For temp = 0 To Len(objeto) - 1
                If objeto.Substring(temp, 1) = "," Then
                    Select Case cual
                        Case 2
                            A2 = cargando
                            cargando = ""
                            cual = 3
                            temp = temp + 1
                        Case 1
                            A1 = cargando
                            cargando = ""
                            cual = 2
                            temp = temp + 1
                    End Select
                End If
                cargando = cargando & objeto.Substring(temp, 1)
                If temp = Len(objeto) - 1 Then
                    A3 = cargando
                    cargando = ""
                    cual = 0
                    temp = temp + 1
                End If
            Next
        Catch
        Finally
        End Try
        Return A3
    End Function
    ''' <summary>
    ''' Returns an open reader, closed with its connection when the caller closes it, for one of
    ''' three lookups chosen by orden: 1 lists suppliers that have purchases for the company, by
    ''' surname and name; 2 reads code, number, description and order columns from any table the
    ''' caller names, filtered by its company column and sorted by number; 3 lists the distinct
    ''' voucher dates of the company's purchases. Any other orden leaves the SQL empty and the
    ''' command fails.
    ''' </summary>
    Public Function BuscarMovimiento(ByVal codigo_empresa As Long, ByVal orden As Integer, Optional ByVal nombre_campo_Codigo As String = "", Optional ByVal nombre_campo_NumCodigo As String = "", Optional ByVal nombre_campo_Descripcion As String = "", Optional ByVal nombre_campo_Order As String = "", Optional ByVal nombre_tabla As String = "", Optional ByVal nombre_campo_empresa As String = "") As System.Data.SqlClient.SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case orden
            Case 1
                ' EXISTS keeps only suppliers with at least one purchase in the same company, and
                ' GROUP BY lists each of them once.
                sql = "SELECT CODPROVEEDOR AS Codigo, RTRIM(APELLIDO)+', '+ RTRIM(NOMBRE) AS Descripcion FROM PROVEEDOR WHERE EXISTS(SELECT * FROM CONCOMPRAS WHERE CONCOMPRAS.CODPROVEEDOR = PROVEEDOR.CODPROVEEDOR AND CONCOMPRAS.CODEMPRESA = '" & codigo_empresa & "') AND CODEMPRESA = '" & codigo_empresa & "' GROUP BY CODPROVEEDOR, APELLIDO, NOMBRE ORDER BY APELLIDO, NOMBRE"
            Case 2
                sql = "SELECT " & nombre_campo_Codigo & " AS Codigo, " & nombre_campo_NumCodigo & " AS NumCodigo," & nombre_campo_Descripcion & " as Descripcion, " & nombre_campo_Order & " AS Orden " & " FROM " & nombre_tabla & " WHERE " & nombre_campo_empresa & "= '" & codigo_empresa & "' ORDER BY " & nombre_campo_NumCodigo & ""
            Case 3
                sql = "SELECT FECCOMPROBANTE  FROM CONCOMPRAS WHERE codempresa = '" & codigo_empresa & "' GROUP BY FECCOMPROBANTE ORDER BY FECCOMPROBANTE"
        End Select
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Code and description list from any table, with no company filter; Orden 0 sorts by code and
    ''' 1 by description, and the reader comes back open with CloseConnection.
    ''' </summary>
    Public Function ConBuscar(ByVal nombre_campo_codigo As String, ByVal nombre_campo_descripcion As String, ByVal nombre_tabla As String, Optional ByVal Orden As Integer = 0) As System.Data.SqlClient.SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & "   ORDER BY  " & nombre_campo_codigo & ""
            Case 1
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " ORDER BY " & nombre_campo_descripcion & ""
        End Select

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Code, number and description of one company's rows, sorted by code (Orden 0) or description
    ''' (Orden 1); cod_empresa is written into the text, so a numeric code compares directly with
    ''' CODEMPRESA.
    ''' </summary>
    Public Function Buscar(ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String, ByVal nombre_campo_descripcion As String, ByVal nombre_tabla As String, ByVal cod_empresa As String, Optional ByVal Orden As Integer = 0) As System.Data.SqlClient.SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_numcodigo & " as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & "  WHERE CODEMPRESA = " & cod_empresa & " ORDER BY  " & nombre_campo_codigo & ""
            Case 1
                sql = "SELECT " & nombre_campo_codigo & " as Codigo, " & nombre_campo_numcodigo & " as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " WHERE CODEMPRESA = " & cod_empresa & "ORDER BY " & nombre_campo_descripcion & ""
        End Select

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function
    ''' <summary>
    ''' The defaults point at PLANCUENTAS and its columns; orden picks the sort: 1 by description, 2
    ''' by account number, 3 by the SUBCUENTA column. Any other value leaves the SQL empty.
    ''' </summary>
    Public Function BuscarCuenta(ByVal codigo_empresa As String, ByVal orden As Integer, Optional ByVal nombre_campo_CodCuenta As String = "CODPLANCUENTA", Optional ByVal nombre_campo_NumCuenta As String = "NUMPLANCUENTA", Optional ByVal nombre_campo_DesCuenta As String = "DESPLANCUENTA", Optional ByVal nombre_campo_SubCuenta As String = "SUBCUENTA", Optional ByVal nombre_tabla As String = "PLANCUENTAS", Optional ByVal nombre_campo_empresa As String = "CODEMPRESA") As System.Data.SqlClient.SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case orden
            Case 1
                sql = "SELECT " & nombre_campo_CodCuenta & " as CodCuenta, " & nombre_campo_NumCuenta & " AS NumCuenta," & nombre_campo_DesCuenta & " as DesCuenta, " & nombre_campo_SubCuenta & " AS SubCuenta " & " FROM " & nombre_tabla & " WHERE " & nombre_campo_empresa & "= " & codigo_empresa & " ORDER BY " & nombre_campo_DesCuenta & ""
            Case 2
                sql = "SELECT " & nombre_campo_CodCuenta & " as CodCuenta, " & nombre_campo_NumCuenta & " AS NumCuenta," & nombre_campo_DesCuenta & " as DesCuenta, " & nombre_campo_SubCuenta & " AS SubCuenta " & " FROM " & nombre_tabla & " WHERE " & nombre_campo_empresa & "= " & codigo_empresa & " ORDER BY " & nombre_campo_NumCuenta & ""
            Case 3
                sql = "SELECT " & nombre_campo_CodCuenta & " as CodCuenta, " & nombre_campo_NumCuenta & " AS NumCuenta," & nombre_campo_DesCuenta & " as DesCuenta, " & nombre_campo_SubCuenta & " AS SubCuenta " & " FROM " & nombre_tabla & " WHERE " & nombre_campo_empresa & "= " & codigo_empresa & " ORDER BY " & nombre_campo_SubCuenta & ""
        End Select
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr

        Finally
        End Try
    End Function
    ''' <summary>
    ''' Company list for a picker, CODIGO and NOMBRE sorted by name. When opening or filling fails,
    ''' a message asks to check the server and the returned value is whatever the ds field held,
    ''' Nothing on a fresh instance.
    ''' </summary>
    Public Function Empresa() As System.Data.DataSet
        ser = New BD.ABD
        cnn = New System.Data.SqlClient.SqlConnection
        Try
            cnn = ser.Abrir
            sql = ""
            sql = "SELECT CODEMPRESA AS CODIGO, RTRIM(NOMFANTASIA) AS NOMBRE FROM EMPRESA ORDER BY NOMFANTASIA"
            da = New System.Data.SqlClient.SqlDataAdapter(sql, cnn)
            '   Obtenemos un informe del contenido del objeto sqlcommand
            ds = New System.Data.DataSet
            da.Fill(ds)


        Catch ex As Exception
            MsgBox("No se pudo realizar la Conexión." & vbCrLf & "Verifique el Servidor.", MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, "Acceso")
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Top-level branches of a company, those with no parent in codsucursalpertenece, each shown as
    ''' number, space and description: number 2 with description Centro gives "2 Centro".
    ''' </summary>
    Public Function Sucursal(ByVal empresa As Long) As System.Data.DataSet
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir

        sql = ""
        sql = "select rtrim(numsucursal) + ' ' + rtrim(dessucursal) as Nombre, codsucursal as Codigo from sucursal where codsucursalpertenece is null and codempresa = '" & empresa & "' ORDER BY Nombre"
        da = New System.Data.SqlClient.SqlDataAdapter(sql, cnn)
        '   Obtenemos un informe del contenido del objeto sqlcommand
        ds = New System.Data.DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function
    ''' <summary>
    ''' Default row of a table for a company, the one with PRIORIDAD = 1. Number and description are
    ''' trimmed and aliased back to their own names, so the caller reads them by the same names it
    ''' passed.
    ''' </summary>
    Public Function Predeterminado(ByVal campo_Cod As String, ByVal campo_Num As String, ByVal campo_Des As String, ByVal nombre_tabla As String, ByVal valor_empresa As Long) As System.Data.DataSet
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir
        da = New System.Data.SqlClient.SqlDataAdapter
        sql = ""
        sql = "SELECT  " & campo_Cod & " , rtrim(" & campo_Num & ") as " & campo_Num & " , rtrim(" & campo_Des & ") as  " & campo_Des & "  FROM " & nombre_tabla & "  WHERE CODEMPRESA = " & valor_empresa & "  AND PRIORIDAD = 1"
        da = New System.Data.SqlClient.SqlDataAdapter(sql, cnn)
        '   Obtenemos un informe del contenido del objeto sqlcommand
        ds = New System.Data.DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function
    ''' <summary>
    ''' True when the company has at least one row whose priority column is 1. The SQL counts twice
    ''' and answers the text 'True' or 'False', which is compared here. If the read fails, the empty
    ''' Catch is left and the function ends without a Return, giving False.
    ''' </summary>
    Public Function ExistePrioridad(ByVal nombre_tabla As String, ByVal nombre_campo As String, ByVal codigo_empresa As Long, Optional ByVal nombre_campo_empresa As String = "codempresa", Optional ByVal campo_prioridad As String = "prioridad") As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""

        sql = "select case when (select count(*) from " & nombre_tabla & " where " & nombre_campo_empresa & " = " & codigo_empresa & " and " & campo_prioridad & " = 1) <= 0  then 'False' when (select count(*) from " & nombre_tabla & " where " & nombre_campo_empresa & " = " & codigo_empresa & " and " & campo_prioridad & " = 1) > 0  then 'True' end as Existe "
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                If dr("Existe") = "True" Then
                    Return True
                Else
                    Return False
                End If
            Catch

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Sets the priority column to 0 on every row of the company, stamping the user and the server
    ''' time from GETDATE(). True on success, False when the UPDATE throws.
    ''' </summary>
    Public Function EstablerPrioridad(ByVal nombre_tabla As String, ByVal codigo_usuario As Long, ByVal codigo_empresa As Integer, Optional ByVal nombre_campo_usuario As String = "CODUSUARIO", Optional ByVal nombre_campo_fecha_de_grabacion As String = "FECGRA", Optional ByVal nombre_campo_empresa As String = "codempresa", Optional ByVal nombre_campo_prioridad As String = "prioridad", Optional ByVal comando As SqlClient.SqlCommand = Nothing) As Boolean
        ' Given the caller's command, the reset runs on its connection and transaction, so the
        ' caller's rollback undoes it too.
        If comando Is Nothing Then
            ser = New BD.ABD
            cnn = ser.Abrir
        End If
        b = Date.Parse(DateAndTime.Now.ToString(formato), formato)
        strFecha = b
        Try
            sql = ""
            sql = "UPDATE " & nombre_tabla & " SET " & nombre_campo_usuario & " = " & codigo_usuario & ", " & nombre_campo_fecha_de_grabacion & " = GETDATE(), " & nombre_campo_prioridad & " = 0 WHERE " & nombre_campo_empresa & " = " & codigo_empresa & " "
            If comando Is Nothing Then
                cmd = New SqlClient.SqlCommand(sql, cnn)
            Else
                ' With a caller's command its CommandText is replaced by this UPDATE, so the
                ' caller sets its own text again before reusing it; that connection is also left
                ' open.
                cmd = comando
                cmd.CommandText = sql
            End If
            cmd.ExecuteNonQuery()
        Catch
            EstablerPrioridad = False
            Exit Function
        Finally
            If comando Is Nothing Then ser.Cerrar(cnn)
        End Try
        EstablerPrioridad = True
    End Function
    ''' <summary>
    ''' Trimmed values of one column for the company's rows where campo_buscado equals the given
    ''' value, in a DataSet whose column is named NUMCODIGO. The value is a parameter; the company
    ''' code is quoted into the text.
    ''' </summary>
    Public Function DsRecorrerTabla(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_buscada As String, ByVal codigo_empresa As Long) As System.Data.DataSet
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir
        da = New System.Data.SqlClient.SqlDataAdapter
        sql = ""
        sql = "SELECT RTRIM(" & nombre_campo & ")AS NUMCODIGO FROM " & nombre_tabla & " where " & campo_buscado & " = @valor and codempresa = '" & codigo_empresa & "' "
        da = New System.Data.SqlClient.SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@valor", If(variable_buscada, ""))
        '   Obtenemos un informe del contenido del objeto sqlcommand
        ds = New System.Data.DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function
    ''' <summary>
    ''' True when the table has any row for the company: MAX of the company column is then that
    ''' code, while no rows give NULL, whose cast to Long throws and sends the Catch to False.
    ''' </summary>
    Public Function ExisteResgistroParaMiEmpresa(ByVal nombre_tabla As String, ByVal codigo_empresa As Long, Optional ByVal campo_de_empresa As String = "CODEMPRESA") As Boolean
        Dim maxi As Long = -1
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & campo_de_empresa & ") AS maximo FROM " & nombre_tabla & " where " & campo_de_empresa & " = " & codigo_empresa & " "
        Try
            'Busca el Maximo
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("maximo")
                Return True
            Catch
                Return False
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try


        Finally
        End Try
    End Function
    ''' <summary>
    ''' Internal code of the row matching a typed value: MAX of nombre_campo where campo_buscado
    ''' equals the value for the company. 0 means not found, which is how the validation helpers
    ''' below read it; with no match MAX is NULL, the inner Catch swallows the failed cast and maxi
    ''' keeps its initial 0.
    ''' </summary>
    Public Function Validar_Tabla(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As String) As Long
        Dim maxi As Long
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & " where " & campo_buscado & " = @valor and codempresa = " & codigo_empresa & " "
        Try
            'Busca el Maximo
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("maximo")
            Catch
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try


        Catch ex As Exception
            ' Errors before the read, such as a wrong column name, show the full exception and
            ' return 0 just as a missing code does.
            MsgBox(ex.ToString)
            maxi = 0
        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' Same lookup as Validar_Tabla returned as text, for code columns that are not numeric; "0"
    ''' when nothing matches.
    ''' </summary>
    Public Function Validar_Tabla1(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As String) As String
        Dim maxi As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT MAX(" & nombre_campo & ") AS maximo FROM " & nombre_tabla & " where " & campo_buscado & " = @valor and codempresa = " & codigo_empresa & " "
        Try
            'Busca el Maximo
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("maximo")
            Catch
                maxi = 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try


        Finally
        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' The company's default currency row, prioridad = 1, with number, description and symbol
    ''' trimmed.
    ''' </summary>
    Public Function Moneda_Predeterminada(ByVal codigo_empresa As Long) As System.Data.DataSet
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir

        sql = ""
        sql = "SELECT  CODMONEDA, CODUSUARIO, CODEMPRESA, rtrim(NUMMONEDA) as NUMMONEDA, rtrim(DESMONEDA) as DESMONEDA, FECGRA, PRIORIDAD, rtrim(SIMBOLO) as SIMBOLO FROM MONEDA WHERE codempresa = " & codigo_empresa & " AND prioridad = 1"
        da = New System.Data.SqlClient.SqlDataAdapter(sql, cnn)
        '   Obtenemos un informe del contenido del objeto sqlcommand
        ds = New System.Data.DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function
    Public Function Moneda_Cotizacion(ByVal codigo_empresa As Long, ByVal codigo_moneda As Long, Optional ByVal fecha As String = "no hay") As System.Data.DataSet
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir
        ' "no hay" marks an omitted date; the current date is then formatted through the es-PY
        ' round trip into strFecha and passed as @pFecha text.
        If fecha = "no hay" Then
            b = Date.Parse(DateAndTime.Now.ToString(formato), formato)
            strFecha = b
            fecha = strFecha
        End If
        sql = ""
        ' @fecha is char(30), so the date travels as text and SQL Server converts it when
        ' comparing with fechamovimiento.
        sql = "DECLARE @mone numeric(9), @mone2 numeric(9), @empre numeric(9), @fecha char(30) " _
        & "set @empre = " & codigo_empresa & " " _
        & "set @mone =  " & codigo_moneda & " /*(select codmoneda from moneda WHERE CODEMPRESA = @empre AND PRIORIDAD = 1)*/ " _
        & "set @mone2 = (SELECT moneda2 FROM CONFIGURACION WHERE CODEMPRESA = @empre) " _
        & "set @fecha = @pFecha " _
        & "select C.Moneda1, (SELECT rtrim(M.DESMONEDA) FROM MONEDA M WHERE C.Moneda1 = M.CODMONEDA) AS DesMoneda1, " _
        & " (SELECT rtrim(M.NUMMONEDA) FROM MONEDA M WHERE C.Moneda1 = M.CODMONEDA) AS NumMoneda1," _
        & " (SELECT rtrim(M.SIMBOLO) FROM MONEDA M WHERE C.Moneda1 = M.CODMONEDA) AS SimMoneda1," _
        & " C.Moneda2, (SELECT rtrim(M.DESMONEDA) FROM MONEDA M WHERE C.Moneda2 = M.CODMONEDA) as Desmoneda2," _
        & " (SELECT rtrim(M.NUMMONEDA) FROM MONEDA M WHERE C.Moneda2 = M.CODMONEDA) AS NumMoneda2," _
        & " (SELECT rtrim(M.SIMBOLO) FROM MONEDA M WHERE C.Moneda2 = M.CODMONEDA) AS SimMoneda2," _
        & " ISNULL((select factorventa from cotizacion where " _
        & "fechamovimiento = (select max(fechamovimiento) as Maximo from cotizacion where codempresa = @empre and codmoneda = @mone and fechamovimiento <= @fecha)" _
        & "AND CODEMPRESA = @empre and codmoneda = @mone), 0) as Cotizacion1Venta," _
        & " ISNULL((select factorCobro from cotizacion where " _
        & "fechamovimiento = (select max(fechamovimiento) as Maximo from cotizacion where codempresa = @empre and codmoneda = @mone and fechamovimiento <= @fecha)" _
        & "AND CODEMPRESA = @empre and codmoneda = @mone), 0) as Cotizacion1Compra," _
        & " ISNULL((select factorventa from cotizacion where " _
        & "fechamovimiento = (select max(fechamovimiento) as Maximo from cotizacion where codempresa = @empre and codmoneda = @mone2 and fechamovimiento <= @fecha)" _
        & "AND CODEMPRESA = @empre and codmoneda = @mone2), 0) as Cotizacion2Venta," _
        & " ISNULL((select factorCobro from cotizacion where " _
        & "fechamovimiento = (select max(fechamovimiento) as Maximo from cotizacion where codempresa = @empre and codmoneda = @mone2 and fechamovimiento <= @fecha)" _
        & " AND CODEMPRESA = @empre and codmoneda = @mone2), 0) as Cotizacion2Compra" _
        & " FROM Configuracion C WHERE C.CODEMPRESA = @empre "
        da = New System.Data.SqlClient.SqlDataAdapter(sql, cnn)
        ' @pFecha is the only parameter; the company and currency codes are written into the
        ' script text.
        da.SelectCommand.Parameters.AddWithValue("@pFecha", If(fecha, ""))
        '   Obtenemos un informe del contenido del objeto sqlcommand
        ds = New System.Data.DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function
    ''' <summary>
    ''' Trimmed description of the row whose campo_buscado equals the value for the company. When no
    ''' row matches, the failed read is swallowed and maxi is still Nothing, which is what the
    ''' caller receives.
    ''' </summary>
    Public Function Descripcion_Tabla(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As String) As String
        Dim maxi As String
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT rtrim(" & nombre_campo & ") AS descripcion FROM " & nombre_tabla & " where " & campo_buscado & " = @valor and codempresa = " & codigo_empresa & " "
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                maxi = dr("descripcion")
            Catch

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try


        Finally


        End Try
        Return maxi
    End Function
    ''' <summary>
    ''' Reader over code, trimmed number and description. With a blank sentencia_where the filter is
    ''' CODEMPRESA = code; otherwise the text must end in a comparison the code completes, so
    ''' "ACTIVO = 1 AND CODEMPRESA =" with code 3 becomes "where ACTIVO = 1 AND CODEMPRESA = 3".
    ''' Orden 0 sorts by the trimmed number, 1 by description. A SqlException shows its message and
    ''' returns Nothing.
    ''' </summary>
    Public Function Buscar_Where(ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String, ByVal nombre_campo_descripcion As String, ByVal nombre_tabla As String, ByVal sentencia_where As String, ByVal codigo_empresa As Long, Optional ByVal Orden As Integer = 0) As System.Data.SqlClient.SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                If sentencia_where.Trim = "" Then
                    sql = "SELECT " & nombre_campo_codigo & " as Codigo, rtrim(" & nombre_campo_numcodigo & ") as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " where CODEMPRESA = " & codigo_empresa & " " & sentencia_where & " ORDER BY NUMCODIGO "
                Else
                    sql = "SELECT " & nombre_campo_codigo & " as Codigo, rtrim(" & nombre_campo_numcodigo & ") as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " where " & sentencia_where & " " & codigo_empresa & " ORDER BY NUMCODIGO "
                End If

            Case 1
                If sentencia_where.Trim = "" Then
                    sql = "SELECT " & nombre_campo_codigo & " as Codigo, rtrim(" & nombre_campo_numcodigo & ") as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " where CODEMPRESA = " & codigo_empresa & " " & sentencia_where & " ORDER BY DESCRIPCION "
                Else
                    sql = "SELECT " & nombre_campo_codigo & " as Codigo, rtrim(" & nombre_campo_numcodigo & ") as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " where " & sentencia_where & " " & codigo_empresa & " ORDER BY DESCRIPCION "
                End If

        End Select
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Catch ex As SqlException

            MsgBox(ex.Message)

        Finally
        End Try


    End Function
    ''' <summary>
    ''' Like Buscar_Where without the blank-filter branch: sentencia_where is followed by the
    ''' company code in both orders, so it must end in a comparison; code and number are both
    ''' trimmed and the sort uses the real column names.
    ''' </summary>
    Public Function Buscar_Tabla(ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String, ByVal nombre_campo_descripcion As String, ByVal nombre_tabla As String, ByVal sentencia_where As String, ByVal codigo_empresa As Long, Optional ByVal Orden As Integer = 0) As System.Data.SqlClient.SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                sql = "SELECT RTRIM(" & nombre_campo_codigo & ") as Codigo, RTRIM(" & nombre_campo_numcodigo & ") as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " where " & sentencia_where & " " & codigo_empresa & " ORDER BY " & nombre_campo_numcodigo & " "
            Case 1
                sql = "SELECT RTRIM(" & nombre_campo_codigo & ") as Codigo, RTRIM (" & nombre_campo_numcodigo & ") as NumCodigo, " & nombre_campo_descripcion & " AS Descripcion FROM " & nombre_tabla & " where " & sentencia_where & " " & codigo_empresa & " ORDER BY " & nombre_campo_descripcion & " "
        End Select

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr

        Finally
        End Try
    End Function
    ''' <summary>
    ''' True when SISTEMAS has a row for the company whose description matches the pattern; the
    ''' match uses LIKE, so the caller may pass % and _ wildcards. With no match the read throws,
    ''' the empty Catch is left, and the function ends returning False.
    ''' </summary>
    Public Function SistemasExiste(ByVal Nombre_Del_Sistema_A_Buscar As String, ByVal Codigo_De_Empresa As Long) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir

        sql = "SELECT CODSISTEMAS AS CODIGO FROM SISTEMAS WHERE Dessistemas Like(@nombre) AND CODEMPRESA = " & Codigo_De_Empresa & " "

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@nombre", If(Nombre_Del_Sistema_A_Buscar, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()

                If dr("Codigo") > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try


        Finally

        End Try
    End Function
    ''' <summary>
    ''' Adds a SISTEMAS row with the next free code, taken by MaximoMas1 on this connection before
    ''' the transaction starts. Number and description are parameters; the insert commits or rolls
    ''' back in its own named transaction, and an error is shown before False is returned.
    ''' </summary>
    Public Function InsertarSistemas(ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long, ByVal Num_Sistemas As String, ByVal Descripcion_De_Sistemas As String) As Boolean
        ser = New BD.ABD
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir
        Dim Codigo_De_Sistemas As Long = MaximoMas1("CODSISTEMAS", "SISTEMAS", cnn)
        ' MaximoMas1 gives 1 for an empty table, so this applies only when the highest stored code
        ' is -1.
        If Codigo_De_Sistemas = 0 Then Codigo_De_Sistemas = 1
        Dim cmd As New SqlClient.SqlCommand
        cmd.Connection = cnn
        Dim T As SqlTransaction
        T = cnn.BeginTransaction(IsolationLevel.ReadUncommitted, "Sistemas")
        cmd.Transaction = T
        Try
            sql = ""
            sql = "INSERT INTO SISTEMAS(CODSISTEMAS, CODUSUARIO, CODEMPRESA, NUMSISTEMAS, DESSISTEMAS, FECGRA)  VALUES (" & Codigo_De_Sistemas & ", " & Codigo_De_Usuario & ", " & Codigo_De_Empresa & ", @num,  @descripcion, GETDATE())"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@num", If(Num_Sistemas, ""))
            cmd.Parameters.AddWithValue("@descripcion", If(Descripcion_De_Sistemas, ""))
            cmd.ExecuteNonQuery()
            'finaliza transaccion
            T.Commit()
            InsertarSistemas = True
        Catch ex As Exception
            Try

                T.Rollback("Sistemas")

            Catch exSQL As SqlException
                If T.Connection IsNot Nothing Then

                    Return False

                Else
                    MsgBox(exSQL.ToString)
                End If
            End Try
            MsgBox(ex.ToString)
            InsertarSistemas = False

        Finally
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try

    End Function
    ''' <summary>
    ''' True when the user already has a MODULOS row for this module and system; no row makes the
    ''' read throw and the function end with False.
    ''' </summary>
    Public Function ModulosExiste(ByVal Codigo_De_Modulo As Long, ByVal Codigo_De_Sistemas As Long, ByVal Codigo_De_Usuario As Long) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir

        sql = "SELECT CODMODULO AS CODIGO FROM MODULOS WHERE CODMODULO = " & Codigo_De_Modulo & " AND CODSISTEMAS = " & Codigo_De_Sistemas & " AND USUARIO = " & Codigo_De_Usuario & ""

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()

                If dr("Codigo") > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try


        Finally

        End Try
    End Function
    ''' <summary>
    ''' Inserts a MODULOS row with a code the caller chooses, in its own transaction; True on
    ''' commit, False on any failure after a rollback attempt.
    ''' </summary>
    Public Function InsertarModulo(ByVal Codigo_De_Modulo As Long, ByVal Codigo_De_Sistemas As Long, ByVal Descripcion_De_Modulo As String, ByVal Codigo_De_Usuario As Long) As Boolean
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir

        Dim cmd As SqlCommand = cnn.CreateCommand
        Dim T As SqlTransaction = cnn.BeginTransaction(IsolationLevel.ReadUncommitted, "InsertarModulos")
        cmd.Connection = cnn
        cmd.Transaction = T
        Try
            sql = ""
            sql = "INSERT INTO MODULOS(CODMODULO, CODSISTEMAS, DESMODULO, USUARIO, FECGRA)  VALUES (" & Codigo_De_Modulo & ", " & Codigo_De_Sistemas & ", @descripcion, " & Codigo_De_Usuario & ", GETDATE())"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@descripcion", If(Descripcion_De_Modulo, ""))
            cmd.ExecuteNonQuery()
            'finaliza transaccion
            T.Commit()
            Return True
        Catch ex As Exception
            Try
                T.Rollback("InsertarModulos")
            Catch exRollback As SqlException
                If T.Connection IsNot Nothing Then
                    Return False
                Else
                End If
            End Try

            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Stores the nine permission flags of one user on one module of one system. The column names
    ''' are bracketed because SELECT, INSERT, UPDATE, DELETE, PRINT and DESC are SQL keywords.
    ''' FECGRA receives the client stamp in strFecha as a quoted literal rather than GETDATE().
    ''' </summary>
    Public Function ModificarModulos(ByVal Codigo_De_Modulo As Long, ByVal Codigo_De_Sistemas As Long, ByVal Codigo_De_Usuario As Long, ByVal ModSelect As Integer, ByVal ModInsert As Integer, ByVal ModUpdate As Integer, ByVal ModDelete As Integer, ByVal ModPrint As Integer, ByVal ModVencidas As Integer, ByVal ModLimiteCredito As Integer, ByVal ModDesc As Integer, ByVal ModAnular As Integer, ByVal Codigo_De_Empresa As Long) As Boolean
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        b = Date.Parse(DateAndTime.Now.ToString(formato), formato)
        strFecha = b
        Dim T As SqlTransaction = cnn.BeginTransaction(IsolationLevel.ReadUncommitted, "UpdateModulo")
        cmd.Connection = cnn
        cmd.Transaction = T
        Try
            sql = "UPDATE MODULOS SET [SELECT] = " & ModSelect & ", [INSERT] = " & ModInsert & ", [UPDATE] = " & ModUpdate & ", [DELETE] = " & ModDelete & ", [PRINT] = " & ModPrint & ", VENCIDAS = " & ModVencidas & ", LIMITECREDITO = " & ModLimiteCredito & ", [DESC] = " & ModDesc & ", ANULAR = " & ModAnular & ", FECGRA = '" & strFecha & "' WHERE CODMODULO = " & Codigo_De_Modulo & " AND CODSISTEMAS = " & Codigo_De_Sistemas & " AND USUARIO = " & Codigo_De_Usuario & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            'finaliza transaccion
            T.Commit()
            Return True
        Catch ex As Exception
            Try
                T.Rollback("UpdateModulo")
            Catch exRollback As SqlException
                If T.Connection IsNot Nothing Then
                    Return False
                Else
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' True when a row with the typed value exists for the company, for code columns held as text;
    ''' the SQL answers 'True' or 'False', and a failed read ends the function with False.
    ''' </summary>
    Public Function Validar_Tabla_cod_string(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal campo_buscado As String, ByVal variable_ingresada As String, ByVal codigo_empresa As String) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "select " _
            & "case when " _
                    & "(select count(*) from " & nombre_tabla & " where " & campo_buscado & " = @valor AND codempresa = " & codigo_empresa & " ) <= 0  " _
                & "then 'False' " _
                & "when " _
                    & "(select count(*) from " & nombre_tabla & " where " & campo_buscado & " = @valor AND codempresa = " & codigo_empresa & " ) > 0  " _
                & "then 'True' end as Existe"
        Try
            'Busca 
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@valor", If(variable_ingresada, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                If dr("Existe") = "True" Then
                    Return True
                Else
                    Return False
                End If
            Catch

            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
    End Function
    ''' <summary>
    ''' True when the first row the filter selects has a trimmed code above zero; sentencia_where is
    ''' completed by the company code, as in Buscar_Where. A code that is not numeric makes the
    ''' comparison throw and, as with no row at all, the function ends with False.
    ''' </summary>
    Public Function Validar_NumCodigo(ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal sentencia_where As String, ByVal codigo_empresa As Long) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = "SELECT rtrim(" & nombre_campo_codigo & ") as Codigo  FROM " & nombre_tabla & " where " & sentencia_where & " " & codigo_empresa & ""
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            Try
                dr.Read()
                If dr("Codigo") > 0 Then
                    Return True
                Else
                    Return False
                End If
            Catch
            Finally
                dr.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Checks a new code while a record is being added: only when the save button is enabled, the
    ''' box is not blank and its caption is "&amp;Grabar" (the ampersand marks the access key).
    ''' Returns "0" when nothing was checked, "Código Nuevo!!!" when no row has that code, or
    ''' "Código Existe..!!!" after clearing the box.
    ''' </summary>
    Public Function crear_validated_codigo(ByRef BotonGrabar As System.Windows.Forms.Button, ByRef textbox_codigo As System.Windows.Forms.TextBox, ByRef textbox_siguiente As System.Windows.Forms.TextBox, ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_numcodigo As String, ByVal codigo_empresa As String) As String
        Dim valor As String
        ' A separate Funcion runs the lookup, leaving this instance's shared fields as they were.
        Dim Funcion As New Funcion
        valor = "0"
        If BotonGrabar.Enabled = True And textbox_codigo.Text.Trim <> "" Then
            If BotonGrabar.Text = "&Grabar" Then
                ' nombre_campo_codigo is the column whose maximum is returned and
                ' nombre_campo_numcodigo the column compared with the typed text.
                If Funcion.Validar_Tabla(nombre_campo_codigo, nombre_tabla, nombre_campo_numcodigo, textbox_codigo.Text, codigo_empresa) = 0 Then
                    valor = "Código Nuevo!!!"



                Else
                    valor = "Código Existe..!!!"
                    textbox_codigo.Text = ""
                End If
            End If

        End If
        Return valor
    End Function
    ''' <summary>
    ''' Validates a code typed for a related table: the internal code found is stored in the text
    ''' box's Tag, 0 when none, and the label shows the matching description; an unknown code clears
    ''' the box and the label. Returns "0" unless the code is unknown, and with the button disabled
    ''' or the box blank only the label is cleared.
    ''' </summary>
    Public Function validacion_codigo_tabla_dependiente(ByRef BotonGrabar As System.Windows.Forms.Button, ByRef textbox_codigo As System.Windows.Forms.TextBox, ByRef label_descripcion As System.Windows.Forms.Control, ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_descripcion As String, ByVal nombre_campo_numcodigo As String, ByVal codigo_empresa As String) As String
        Dim valor As String
        Dim Funcion As New Funcion
        valor = "0"
        If BotonGrabar.Enabled = True And textbox_codigo.Text.Trim <> "" Then
            textbox_codigo.Tag = Funcion.Validar_Tabla(nombre_campo_codigo, nombre_tabla, nombre_campo_numcodigo, textbox_codigo.Text, codigo_empresa)
            If textbox_codigo.Tag = 0 Then
                valor = "Codigo No Existe!!!"
                textbox_codigo.Text = ""
                label_descripcion.Text = ""
            Else
                label_descripcion.Text = Funcion.Descripcion_Tabla(nombre_campo_descripcion, nombre_tabla, nombre_campo_numcodigo, textbox_codigo.Text, codigo_empresa)
            End If
        Else
            label_descripcion.Text = ""
        End If
        Return valor
    End Function
    ''' <summary>
    ''' Variant that keeps the typed code and returns focus to the box. The first check sets "Código
    ''' Existe..!!!" for a found code and the second then fills the label, so the result is that
    ''' text for a found code, "Codigo No Existe!!!" for an unknown one, and "0" only when the
    ''' button is disabled or the box blank.
    ''' </summary>
    Public Function validacion_codigo_tabla_dependiente1(ByRef BotonGrabar As System.Windows.Forms.Button, ByRef textbox_codigo As System.Windows.Forms.TextBox, ByRef textbox_siguiente As System.Windows.Forms.TextBox, ByRef label_descripcion As System.Windows.Forms.Label, ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_descripcion As String, ByVal campo_buscado As String, ByVal codigo_empresa As String) As String
        Dim valor As String
        Dim Funcion As New Funcion
        valor = "0"
        If BotonGrabar.Enabled = True And textbox_codigo.Text.Trim <> "" Then
            textbox_codigo.Tag = Funcion.Validar_Tabla(nombre_campo_codigo, nombre_tabla, campo_buscado, textbox_codigo.Text, codigo_empresa)
            If textbox_codigo.Tag <> 0 Then
                valor = "Código Existe..!!!"
                textbox_codigo.Focus()
            End If
            If textbox_codigo.Tag = 0 Then
                valor = "Codigo No Existe!!!"
                label_descripcion.Text = ""
                textbox_codigo.Focus()
            Else
                label_descripcion.Text = Funcion.Descripcion_Tabla(nombre_campo_descripcion, nombre_tabla, campo_buscado, textbox_codigo.Text, codigo_empresa)
            End If
            If valor.Trim.Length = 0 Then
                valor = "0"
            End If
        End If
        Return valor
    End Function
    ''' <summary>
    ''' Fills a report-range label with the description of the typed code, or blanks it when the box
    ''' is empty or the description is "0"; the return value is "0" in every case.
    ''' </summary>
    Public Function descripcion_rango(ByRef textbox_rango As System.Windows.Forms.TextBox, ByRef label_descripcion As System.Windows.Forms.Label, ByVal nombre_campo_numcodigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_descripcion As String, ByVal codigo_empresa As String) As String
        Dim valor As String
        Dim Funcion As New Funcion
        valor = "0"
        If textbox_rango.Text.Trim.Length > 0 Then
            label_descripcion.Text = Funcion.Descripcion_Tabla(nombre_campo_descripcion, nombre_tabla, nombre_campo_numcodigo, textbox_rango.Text, codigo_empresa)
            If label_descripcion.Text = "0" Then
                label_descripcion.Text = ""
            End If
        Else
            label_descripcion.Text = ""
        End If
        Return valor
    End Function
    ''' <summary>
    ''' Rejects a range whose end is below its start, clearing and focusing the end box. When both
    ''' values are numeric they are compared with Val, so 9 to 10 passes; otherwise they are
    ''' compared as text, so "B9" to "B10" fails because "B10" sorts before "B9". Returns "0" or the
    ''' message.
    ''' </summary>
    Public Function validacion_rango_informe(ByRef textbox_rango_desde As System.Windows.Forms.TextBox, ByRef textbox_rango_hasta As System.Windows.Forms.TextBox) As String
        Dim valor As String
        Dim Funcion As New Funcion
        valor = "0"
        If textbox_rango_desde.Text.Trim.Length <> 0 And textbox_rango_hasta.Text.Trim.Length <> 0 Then
            If Not (IsNumeric(textbox_rango_desde.Text) And IsNumeric(textbox_rango_hasta.Text)) Then
                If textbox_rango_desde.Text > textbox_rango_hasta.Text Then
                    valor = "El Hasta no puede ser menor al desde. Favor Verifique...."
                    textbox_rango_hasta.Text = ""
                    textbox_rango_hasta.Focus()
                End If
            Else
                If Val(textbox_rango_desde.Text) > Val(textbox_rango_hasta.Text) Then
                    valor = "El Hasta no puede ser menor al desde. Favor Verifique...."
                    textbox_rango_hasta.Text = ""
                    textbox_rango_hasta.Focus()
                End If
            End If
        End If
        Return valor
    End Function
    ''' <summary>
    ''' Same check as validacion_codigo_tabla_dependiente but the description goes to a TextBox, the
    ''' code is kept, and a disabled button or blank box returns "Debe cargar un codigo" with focus
    ''' on the box.
    ''' </summary>
    Public Function validacion_codigo_dgtabla_dependiente(ByRef BotonGrabar As System.Windows.Forms.Button, ByRef textbox_codigo As System.Windows.Forms.TextBox, ByRef Text_descripcion As System.Windows.Forms.TextBox, ByVal nombre_campo_codigo As String, ByVal nombre_tabla As String, ByVal nombre_campo_descripcion As String, ByVal campo_buscado As String, ByVal codigo_empresa As String) As String
        Dim valor As String
        Dim Funcion As New Funcion
        valor = "0"
        If BotonGrabar.Enabled = True And textbox_codigo.Text.Trim <> "" Then
            textbox_codigo.Tag = Funcion.Validar_Tabla(nombre_campo_codigo, nombre_tabla, campo_buscado, textbox_codigo.Text, codigo_empresa)
            If textbox_codigo.Tag = 0 Then
                valor = "Codigo No Existe!!!"
                Text_descripcion.Text = ""
                textbox_codigo.Focus()
            Else
                Text_descripcion.Text = Funcion.Descripcion_Tabla(nombre_campo_descripcion, nombre_tabla, campo_buscado, textbox_codigo.Text, codigo_empresa)
            End If
        Else
            valor = "Debe cargar un codigo"
            textbox_codigo.Focus()
        End If
        If valor.Trim.Length = 0 Then
            valor = "0"
        End If
        Return valor
    End Function
    ''' <summary>
    ''' Joins two tables on their number columns and lists both sides' code, number and description,
    ''' filtering only the second table B by company. Orden 0 removes duplicate rows with DISTINCT
    ''' and sorts by the first table's number; 1 keeps duplicates and sorts by its description.
    ''' Errors show a message and return Nothing.
    ''' </summary>
    Public Function Buscar_varias_tablas(ByVal nombre_campo_codigo1 As String, ByVal nombre_campo_numcodigo1 As String, ByVal nombre_campo_descripcion1 As String, ByVal nombre_tabla1 As String, ByVal nombre_campo_codigo2 As String, ByVal nombre_campo_numcodigo2 As String, ByVal nombre_campo_descripcion2 As String, ByVal nombre_tabla2 As String, ByVal cod_empresa As String, Optional ByVal Orden As Integer = 0) As System.Data.SqlClient.SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                sql = "SELECT DISTINCT A." & nombre_campo_codigo1 & " as Codigo1, A." & nombre_campo_numcodigo1 & " as NumCodigo1, A." & nombre_campo_descripcion1 & " AS Descripcion1, B." & nombre_campo_codigo2 & " as Codigo2, B." & nombre_campo_numcodigo2 & " as NumCodigo2, B." & nombre_campo_descripcion2 & " as Descripcion2 FROM " & nombre_tabla1 & " A, " & nombre_tabla2 & " B  WHERE B.CODEMPRESA = " & cod_empresa & " AND A." & nombre_campo_numcodigo1 & " = B." & nombre_campo_numcodigo2 & " ORDER BY  A." & nombre_campo_numcodigo1 & ""
            Case 1
                sql = "SELECT A." & nombre_campo_codigo1 & " as Codigo1, A." & nombre_campo_numcodigo1 & " as NumCodigo1, A." & nombre_campo_descripcion1 & " AS Descripcion1, B." & nombre_campo_codigo2 & " as Codigo2, B." & nombre_campo_numcodigo2 & " as NumCodigo2, B." & nombre_campo_descripcion2 & " as Descripcion2 FROM " & nombre_tabla1 & " A, " & nombre_tabla2 & " B  WHERE B.CODEMPRESA = " & cod_empresa & " AND A." & nombre_campo_numcodigo1 & " = B." & nombre_campo_numcodigo2 & " ORDER BY  A." & nombre_campo_descripcion1 & ""
        End Select


        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "VISUAL")
        Finally
        End Try
    End Function
    ''' <summary>
    ''' True when the company's first currency, CONFIGURACION.MONEDA1 joined to MONEDA, has a
    ''' non-zero DECIMALES value. If no row comes back the read throws, the message is shown and the
    ''' function ends with False.
    ''' </summary>
    Public Function DecimalPrincipal(ByVal Codigo_Empresa As Long) As Boolean
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT DECIMALES AS DECIMALES FROM CONFIGURACION C INNER JOIN MONEDA M ON C.MONEDA1 = M.CODMONEDA WHERE C.CODEMPRESA = " & Codigo_Empresa & ""
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader
            dr.Read()
            If dr("DECIMALES") = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Shows or hides a maintenance form's buttons from the user's MODULOUSUARIO flags for the
    ''' module named by description in the system named by number. The query first runs through
    ''' ExecuteNonQuery, whose errors are shown, and then through ExecuteReader, which supplies the
    ''' flags. SELECT drives the navigation and search buttons, INSERT Nuevo, UPDATE Modificar and
    ''' DELETE Borrar.
    ''' </summary>
    Public Function Otorgarpermisos_sin_reporte(ByVal Descripcion_De_Modulo As String, ByVal Num_De_Sistemas As String, ByVal Codigo_De_Usuario As Long, ByVal nombre_tabla1 As String, ByVal nombre_tabla2 As String, ByVal nombre_tabla3 As String, ByVal nombre_tabla4 As String, ByRef BotonAnterior As System.Windows.Forms.Button, ByRef BotonPrimero As System.Windows.Forms.Button, ByRef BotonSiguiente As System.Windows.Forms.Button, ByRef BotonUltimo As System.Windows.Forms.Button, ByRef BotonBorrar As System.Windows.Forms.Button, ByRef BotonBuscar As System.Windows.Forms.Button, ByRef BotonNuevo As System.Windows.Forms.Button, ByRef BotonModificar As System.Windows.Forms.Button, ByVal Codigo_De_Empresa As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        cmd.Connection = cnn
        Dim Sistema As Integer
        Dim Insert As Integer
        Dim Update As Integer
        Dim Delete As Integer
        Dim Print As Integer
        Dim Vencidas As Integer
        Dim LimiteDeCredito As Integer
        Dim DescCredito As Integer
        Dim Anular As Integer
        Try

            sql = "SELECT M.CODMODULO, S.CODSISTEMAS, MU.CODUSUARIO, (MU.[SELECT])AS S, (MU.[INSERT])AS I , (MU.[UPDATE])AS U, (MU.[DELETE]) AS D, (MU.[PRINT])AS P, (MU.VENCIDAS)AS V, (MU.LIMITECREDITO)AS L, (MU.[DESC])AS D,(MU.ANULAR)AS A FROM MODULOS M, SISTEMAS S, MODULOUSUARIO MU WHERE S.NUMSISTEMAS = @numsistemas AND MU.CODUSUARIO = " & Codigo_De_Usuario & " AND M.DESMODULO = @desmodulo AND M.CODMODULO = MU.CODMODULO AND M.CODSISTEMAS = S.CODSISTEMAS AND MU.CODEMPRESA = @codempresa "
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numsistemas", If(Num_De_Sistemas, ""))
            cmd.Parameters.AddWithValue("@desmodulo", If(Descripcion_De_Modulo, ""))
            cmd.Parameters.AddWithValue("@codempresa", Codigo_De_Empresa)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Error" & vbCrLf & ex.Message)
        End Try
        ' With several matching rows each pass overwrites the flags, so the last row read decides;
        ' no row leaves them all at 0 and every button handled here is hidden.
        dr = cmd.ExecuteReader
        Sistema = 0
        Insert = 0
        Update = 0
        Delete = 0
        Print = 0
        Vencidas = 0
        LimiteDeCredito = 0
        DescCredito = 0
        Anular = 0
        Do While dr.Read
            Sistema = dr("S")
            Insert = dr("I")
            Update = dr("U")
            Delete = dr("D")
            Print = dr("P")
            Vencidas = dr("V")
            LimiteDeCredito = dr("L")
            DescCredito = dr("D")
            Anular = dr("A")
        Loop
        Try
            If Sistema = 0 Then
                BotonPrimero.Visible = False
                BotonAnterior.Visible = False
                BotonSiguiente.Visible = False
                BotonUltimo.Visible = False
                BotonBuscar.Visible = False
            Else
                BotonPrimero.Visible = True
                BotonAnterior.Visible = True
                BotonSiguiente.Visible = True
                BotonUltimo.Visible = True
                BotonBuscar.Visible = True
            End If

            If Insert = 0 Then
                BotonNuevo.Visible = False
            Else
                BotonNuevo.Visible = True
            End If

            If Update = 0 Then
                BotonModificar.Visible = False
            Else
                BotonModificar.Visible = True
            End If

            If Delete = 0 Then
                BotonBorrar.Visible = False
            Else
                BotonBorrar.Visible = True
            End If

            ' Only these four flags decide the result; PRINT and the remaining flags alone leave
            ' it False.
            If Sistema = 0 And Insert = 0 And Update = 0 And Delete = 0 Then
                Return False
            Else
                Return True
            End If
        Finally
            dr.Close()
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Report-form version: only the PRINT flag is used, showing or hiding the Mostrar button and
    ''' giving the result.
    ''' </summary>
    Public Function Otorgarpermisos_reportes(ByVal Descripcion_De_Modulo As String, ByVal Num_De_Sistemas As String, ByVal Codigo_De_Usuario As Long, ByVal nombre_tabla1 As String, ByVal nombre_tabla2 As String, ByVal nombre_tabla3 As String, ByVal nombre_tabla4 As String, ByRef BotonMostrar As System.Windows.Forms.Button, ByVal Codigo_De_Empresa As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        cmd.Connection = cnn
        Dim Sistema As Integer
        Dim Insert As Integer
        Dim Update As Integer
        Dim Delete As Integer
        Dim Print As Integer
        Dim Vencidas As Integer
        Dim LimiteDeCredito As Integer
        Dim DescCredito As Integer
        Dim Anular As Integer
        Try
            sql = "SELECT M.CODMODULO, S.CODSISTEMAS, MU.CODUSUARIO, (MU.[SELECT])AS S, (MU.[INSERT])AS I , (MU.[UPDATE])AS U, (MU.[DELETE]) AS D, (MU.[PRINT])AS P, (MU.VENCIDAS)AS V, (MU.LIMITECREDITO)AS L, (MU.[DESC])AS D,(MU.ANULAR)AS A FROM MODULOS M, SISTEMAS S, MODULOUSUARIO MU WHERE S.NUMSISTEMAS = @numsistemas AND MU.CODUSUARIO = " & Codigo_De_Usuario & " AND M.DESMODULO = @desmodulo AND M.CODMODULO = MU.CODMODULO AND M.CODSISTEMAS = S.CODSISTEMAS AND MU.CODEMPRESA = @codempresa "
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numsistemas", If(Num_De_Sistemas, ""))
            cmd.Parameters.AddWithValue("@desmodulo", If(Descripcion_De_Modulo, ""))
            cmd.Parameters.AddWithValue("@codempresa", Codigo_De_Empresa)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Error" & vbCrLf & ex.Message)
        End Try
        dr = cmd.ExecuteReader
        Sistema = 0
        Insert = 0
        Update = 0
        Delete = 0
        Print = 0
        Vencidas = 0
        LimiteDeCredito = 0
        DescCredito = 0
        Anular = 0
        Do While dr.Read

            Sistema = dr("S")
            Insert = dr("I")
            Update = dr("U")
            Delete = dr("D")
            Print = dr("P")
            Vencidas = dr("V")
            LimiteDeCredito = dr("L")
            DescCredito = dr("D")
            Anular = dr("A")
        Loop
        Try
            If Print = 0 Then
                BotonMostrar.Visible = False
            Else
                BotonMostrar.Visible = True
            End If

            If Print = 0 Then
                Return False
            Else
                Return True
            End If
        Finally
            dr.Close()
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Same as Otorgarpermisos_sin_reporte for forms with no Modificar button; the UPDATE flag is
    ''' still read and still counts toward a True result.
    ''' </summary>
    Public Function Otorgarpermisos_sin_AlgunBoton(ByVal Descripcion_De_Modulo As String, ByVal Num_De_Sistemas As String, ByVal Codigo_De_Usuario As Long, ByVal nombre_tabla1 As String, ByVal nombre_tabla2 As String, ByVal nombre_tabla3 As String, ByVal nombre_tabla4 As String, ByRef BotonAnterior As System.Windows.Forms.Button, ByRef BotonPrimero As System.Windows.Forms.Button, ByRef BotonSiguiente As System.Windows.Forms.Button, ByRef BotonUltimo As System.Windows.Forms.Button, ByRef BotonBorrar As System.Windows.Forms.Button, ByRef BotonBuscar As System.Windows.Forms.Button, ByRef BotonNuevo As System.Windows.Forms.Button, ByVal Codigo_De_Empresa As Long) As Boolean
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        cmd.Connection = cnn
        Dim Sistema As Integer
        Dim Insert As Integer
        Dim Update As Integer
        Dim Delete As Integer
        Dim Print As Integer
        Dim Vencidas As Integer
        Dim LimiteDeCredito As Integer
        Dim DescCredito As Integer
        Dim Anular As Integer

        Try
            sql = "SELECT M.CODMODULO, S.CODSISTEMAS, MU.CODUSUARIO, (MU.[SELECT])AS S, (MU.[INSERT])AS I , (MU.[UPDATE])AS U, (MU.[DELETE]) AS D, (MU.[PRINT])AS P, (MU.VENCIDAS)AS V, (MU.LIMITECREDITO)AS L, (MU.[DESC])AS D,(MU.ANULAR)AS A FROM MODULOS M, SISTEMAS S, MODULOUSUARIO MU WHERE S.NUMSISTEMAS = @numsistemas AND MU.CODUSUARIO = " & Codigo_De_Usuario & " AND M.DESMODULO = @desmodulo AND M.CODMODULO = MU.CODMODULO AND M.CODSISTEMAS = S.CODSISTEMAS AND MU.CODEMPRESA = @codempresa "
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numsistemas", If(Num_De_Sistemas, ""))
            cmd.Parameters.AddWithValue("@desmodulo", If(Descripcion_De_Modulo, ""))
            cmd.Parameters.AddWithValue("@codempresa", Codigo_De_Empresa)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Error" & vbCrLf & ex.Message)
        End Try
        dr = cmd.ExecuteReader
        Sistema = 0
        Insert = 0
        Update = 0
        Delete = 0
        Print = 0
        Vencidas = 0
        LimiteDeCredito = 0
        DescCredito = 0
        Anular = 0
        Do While dr.Read
            Sistema = dr("S")
            Insert = dr("I")
            Update = dr("U")
            Delete = dr("D")
            Print = dr("P")
            Vencidas = dr("V")
            LimiteDeCredito = dr("L")
            DescCredito = dr("D")
            Anular = dr("A")
        Loop

        Try

            If Sistema = 0 Then
                BotonPrimero.Visible = False
                BotonAnterior.Visible = False
                BotonSiguiente.Visible = False
                BotonUltimo.Visible = False
                BotonBuscar.Visible = False
            Else
                BotonPrimero.Visible = True
                BotonAnterior.Visible = True
                BotonSiguiente.Visible = True
                BotonUltimo.Visible = True
                BotonBuscar.Visible = True
            End If

            If Insert = 0 Then
                BotonNuevo.Visible = False
            Else
                BotonNuevo.Visible = True
            End If

            If Delete = 0 Then
                BotonBorrar.Visible = False
            Else
                BotonBorrar.Visible = True
            End If

            If Sistema = 0 And Insert = 0 And Update = 0 And Delete = 0 Then
                Return False
            Else
                Return True
            End If
        Finally
            dr.Close()
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Module code the user may open from a menu, or 0 when the user has no row for that module or
    ''' all nine flags are 0. Here the [DESC] flag is aliased DE, apart from D. A missing row makes
    ''' the read throw and the Catch returns 0.
    ''' </summary>
    Public Function Entrar_OpciondeMenu(ByVal CodUsuario As Long, ByVal CodModulo As String, ByVal CodEmpresa As Long, ByVal NumSistema As String) As Long
        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        sql = "declare @CodUsuario as numeric(18), @CodEmpresa as numeric(18), @CodModulo as CHAR(40) set @CodUsuario = " & CodUsuario & " set @codempresa = " & CodEmpresa & " set @codmodulo  = @pCodModulo select isnull(MU.codmodulo,0) as modulo, (MU.[SELECT]) AS S, (MU.[INSERT]) AS I ," & " (MU.[UPDATE]) AS U, (MU.[DELETE]) AS D, (MU.[PRINT]) AS P, (MU.VENCIDAS) AS V, (MU.LIMITECREDITO) AS L," & " (MU.[DESC]) AS DE,(MU.ANULAR) AS A from MODULOUSUARIO MU, MODULOS M, SISTEMAS S WHERE MU.CODUSUARIO = @CODUSUARIO" & " AND MU.CODMODULO = M.CODMODULO AND S.NUMSISTEMAS = @pNumSistema AND M.CODSISTEMAS = S.CODSISTEMAS AND MU.CODEMPRESA = @CODEMPRESA AND M.DESMODULO = @CODMODULO "
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@pCodModulo", If(CodModulo, ""))
            cmd.Parameters.AddWithValue("@pNumSistema", If(NumSistema, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()

                ' Any single non-zero flag is enough for the module code to be returned.
                If (dr("S") = 0 And dr("I") = 0 And dr("U") = 0 And dr("D") = 0 And dr("P") = 0 And dr("V") = 0 _
                     And dr("L") = 0 And dr("DE") = 0 And dr("A") = 0) Then
                    Return 0
                Else
                    Return dr("modulo")
                End If

            Catch
                Return 0
            Finally
                dr.Close()
                ser.Cerrar(cnn)
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Same as Otorgarpermisos_sin_reporte plus the Anular button, driven by the ANULAR flag, which
    ''' also counts toward a True result.
    ''' </summary>
    Public Function Otorgarpermisos_sin_reporte_anular(ByVal Descripcion_De_Modulo As String, ByVal Num_De_Sistemas As String, ByVal Codigo_De_Usuario As Long, ByVal nombre_tabla1 As String, ByVal nombre_tabla2 As String, ByVal nombre_tabla3 As String, ByVal nombre_tabla4 As String, ByRef BotonAnterior As System.Windows.Forms.Button, ByRef BotonPrimero As System.Windows.Forms.Button, ByRef BotonSiguiente As System.Windows.Forms.Button, ByRef BotonUltimo As System.Windows.Forms.Button, ByRef BotonBorrar As System.Windows.Forms.Button, ByRef BotonBuscar As System.Windows.Forms.Button, ByRef BotonNuevo As System.Windows.Forms.Button, ByRef BotonModificar As System.Windows.Forms.Button, ByRef BotonAnular As System.Windows.Forms.Button, ByVal Codigo_De_Empresa As Long) As Boolean
        cnn = New System.Data.SqlClient.SqlConnection
        cnn = ser.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        cmd.Connection = cnn
        Dim Sistema As Integer
        Dim Insert As Integer
        Dim Update As Integer
        Dim Delete As Integer
        Dim Print As Integer
        Dim Vencidas As Integer
        Dim LimiteDeCredito As Integer
        Dim DescCredito As Integer
        Dim Anular As Integer
        Try

            sql = "SELECT M.CODMODULO, S.CODSISTEMAS, MU.CODUSUARIO, (MU.[SELECT])AS S, (MU.[INSERT])AS I , (MU.[UPDATE])AS U, (MU.[DELETE]) AS D, (MU.[PRINT])AS P, (MU.VENCIDAS)AS V, (MU.LIMITECREDITO)AS L, (MU.[DESC])AS D,(MU.ANULAR)AS A FROM MODULOS M, SISTEMAS S, MODULOUSUARIO MU WHERE S.NUMSISTEMAS = @numsistemas AND MU.CODUSUARIO = " & Codigo_De_Usuario & "" _
            & " AND M.DESMODULO = @desmodulo AND M.CODMODULO = MU.CODMODULO AND M.CODSISTEMAS = S.CODSISTEMAS AND MU.CODEMPRESA = @codempresa "
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numsistemas", If(Num_De_Sistemas, ""))
            cmd.Parameters.AddWithValue("@desmodulo", If(Descripcion_De_Modulo, ""))
            cmd.Parameters.AddWithValue("@codempresa", Codigo_De_Empresa)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Error" & vbCrLf & ex.Message)
        End Try
        dr = cmd.ExecuteReader

        Sistema = 0
        Insert = 0
        Update = 0
        Delete = 0
        Print = 0
        Vencidas = 0
        LimiteDeCredito = 0
        DescCredito = 0
        Anular = 0
        Do While dr.Read
            Sistema = dr("S")
            Insert = dr("I")
            Update = dr("U")
            Delete = dr("D")
            Print = dr("P")
            Vencidas = dr("V")
            LimiteDeCredito = dr("L")
            DescCredito = dr("D")
            Anular = dr("A")
        Loop

        Try

            If Sistema = 0 Then
                BotonPrimero.Visible = False
                BotonAnterior.Visible = False
                BotonSiguiente.Visible = False
                BotonUltimo.Visible = False
                BotonBuscar.Visible = False
            Else
                BotonPrimero.Visible = True
                BotonAnterior.Visible = True
                BotonSiguiente.Visible = True
                BotonUltimo.Visible = True
                BotonBuscar.Visible = True
            End If

            If Insert = 0 Then
                BotonNuevo.Visible = False
            Else
                BotonNuevo.Visible = True
            End If

            If Update = 0 Then
                BotonModificar.Visible = False
            Else
                BotonModificar.Visible = True
            End If

            If Delete = 0 Then
                BotonBorrar.Visible = False
            Else
                BotonBorrar.Visible = True
            End If

            If Anular = 0 Then
                BotonAnular.Visible = False
            Else
                BotonAnular.Visible = True
            End If

            If Sistema = 0 And Insert = 0 And Update = 0 And Delete = 0 And Anular = 0 Then
                Return False
            Else
                Return True
            End If
        Finally
            dr.Close()
            ser.Cerrar(cnn)
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Like Buscar_Where but fills and returns a DataTable named DATOS. Orden 0 sorts by
    ''' NUMCODIGOORDEN, the code left-padded with zeros to ten characters so numeric codes sort as
    ''' numbers: "7" becomes "0000000007" and comes before "12" as "0000000012". Orden 1 sorts by
    ''' the description column. Errors show the full exception and return Nothing.
    ''' </summary>
    Public Function Buscar_Datos(ByVal nombre_campo_codigo As String, ByVal nombre_campo_numcodigo As String, ByVal nombre_campo_descripcion As String, ByVal nombre_tabla As String, ByVal sentencia_where As String, ByVal codigo_empresa As Long, Optional ByVal Orden As Integer = 0) As DataTable
        Dim dta As New DataTable("DATOS")
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        Select Case Orden
            Case 0
                If sentencia_where.Trim = "" Then
                    sql = "SELECT " & nombre_campo_codigo & " AS CODIGO, RTRIM(" & nombre_campo_numcodigo & ") AS NUMCODIGO, RTRIM(" & nombre_campo_descripcion & ") AS DESCRIPCION, /*PARA ORDENE CORRECTAMENTE BY RENVOTOR 16/03/2006*/REPLICATE('0',10-LEN(" & nombre_campo_numcodigo & "))+LTRIM(RTRIM(" & nombre_campo_numcodigo & ")) AS NUMCODIGOORDEN FROM " & nombre_tabla & " WHERE CODEMPRESA = " & codigo_empresa & " " & sentencia_where & " ORDER BY NUMCODIGOORDEN /*END ORDEN*/"
                Else
                    sql = "SELECT " & nombre_campo_codigo & " AS CODIGO, RTRIM(" & nombre_campo_numcodigo & ") AS NUMCODIGO, RTRIM(" & nombre_campo_descripcion & ") AS DESCRIPCION, /*PARA ORDENE CORRECTAMENTE BY RENVOTOR 16/03/2006*/REPLICATE('0',10-LEN(" & nombre_campo_numcodigo & "))+LTRIM(RTRIM(" & nombre_campo_numcodigo & ")) AS NUMCODIGOORDEN FROM " & nombre_tabla & " WHERE " & sentencia_where & " " & codigo_empresa & "  ORDER BY NUMCODIGOORDEN /*END ORDEN*/"
                End If
            Case 1
                If sentencia_where.Trim = "" Then
                    sql = "SELECT " & nombre_campo_codigo & " AS CODIGO, RTRIM(" & nombre_campo_numcodigo & ") AS NUMCODIGO, RTRIM(" & nombre_campo_descripcion & ") AS DESCRIPCION FROM " & nombre_tabla & " WHERE CODEMPRESA = " & codigo_empresa & " " & sentencia_where & " ORDER BY " & nombre_campo_descripcion & " "
                Else
                    sql = "SELECT " & nombre_campo_codigo & " AS CODIGO, RTRIM(" & nombre_campo_numcodigo & ") AS NUMCODIGO, RTRIM(" & nombre_campo_descripcion & ") AS DESCRIPCION FROM " & nombre_tabla & " WHERE " & sentencia_where & " " & codigo_empresa & " ORDER BY " & nombre_campo_descripcion & " "
                End If
        End Select
        Try
            da = New SqlClient.SqlDataAdapter(sql, cnn)
            da.Fill(dta)

            Return dta
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Builds the grid lookup query from parts: code, number and trimmed description, up to four
    ''' extra columns exposed as CAMPO1 to CAMPO4, the company filter (completed by EmpCodigo when
    ''' sentencia_where is given), optional GROUP BY and HAVING, and a sort picked by Orden 0 to 5.
    ''' Orden 2 to 5 sort by an extra column, so the matching Campo must be set. Errors show the
    ''' exception and return Nothing.
    ''' </summary>
    Public Function CargarBuscadorGrilla(ByVal nombre_tabla As String, ByVal nombre_codigo As String, ByVal nombre_numcodigo As String, ByVal nombre_descripcion As String, ByVal EmpCodigo As String, ByVal Orden As Integer, Optional ByVal sentencia_where As String = "", Optional ByVal groupby As String = "", Optional ByVal having As String = "", Optional ByVal ordenby As String = "", Optional ByVal Campo1 As String = "", Optional ByVal Campo2 As String = "", Optional ByVal Campo3 As String = "", Optional ByVal Campo4 As String = "") As DataTable
        Dim dtaps As DataTable
        Try


            ' Only the rows are cleared: columns added by an earlier Fill stay in dt, and because
            ' dt is the object returned before, a grid bound to an earlier result shows these new
            ' rows.
            dt.Rows.Clear()
            ser = New BD.ABD
            cnn = ser.Abrir
            sql = ""
            sql = "SELECT " & nombre_codigo & " AS CODIGO, " & nombre_numcodigo & " AS NUMCODIGO,  RTRIM(" & nombre_descripcion & ") AS DESCRIPCION"

            If Campo1.Trim <> "" Then
                sql = sql & ", " & Campo1.Trim & " AS CAMPO1 "
            End If
            If Campo2.Trim <> "" Then
                sql = sql & ", " & Campo2.Trim & " AS CAMPO2 "
            End If
            If Campo3.Trim <> "" Then
                sql = sql & ", " & Campo3.Trim & " AS CAMPO3 "
            End If
            If Campo4.Trim <> "" Then
                sql = sql & ", " & Campo4.Trim & " AS CAMPO4 "
            End If
            sql = sql & " FROM " & nombre_tabla & " "

            If sentencia_where.Trim = "" Then
                sql = sql & " WHERE CODEMPRESA =" & EmpCodigo & " "
            Else
                sql = sql & " WHERE " & sentencia_where & " " & EmpCodigo & " "
            End If
            If groupby.Trim <> "" Then
                sql = sql & " GROUP BY " & groupby
            End If
            If having.Trim <> "" Then
                sql = sql & " HAVING " & having
            End If
            Select Case Orden
                Case 0
                    sql = sql & " ORDER BY NUMCODIGO "
                Case 1
                    sql = sql & " ORDER BY DESCRIPCION "
                Case 2
                    sql = sql & " ORDER BY CAMPO1 "
                Case 3
                    sql = sql & " ORDER BY CAMPO2 "
                Case 4
                    sql = sql & " ORDER BY CAMPO3 "
                Case 5
                    sql = sql & " ORDER BY CAMPO4 "
            End Select
            da = New SqlClient.SqlDataAdapter(sql, cnn)
            ' Fill adds any column it does not find in dt and then appends the rows.
            da.Fill(dt)
            dtaps = dt

            Return dtaps

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' First column of the first row as text; "" when the query returns no row or a NULL. The
    ''' connection is handed back in Finally, and errors reach the caller.
    ''' </summary>
    Public Function ExecuteScalar(ByVal sql As String) As String
        Dim valor As Object
        ser = New BD.ABD
        cnn = ser.Abrir
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            valor = cmd.ExecuteScalar
            If valor Is Nothing OrElse IsDBNull(valor) Then
                Return ""
            End If
            Return CStr(valor)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    Public Function CONTADOR(ByVal nombre_campo As String, ByVal nombre_tabla As String, ByVal condicion As String) As String
        ' Number of non-null values of the column among rows meeting condition, as text, for
        ' example "0" when none match; condition is written into the SQL as given.
        Return ExecuteScalar("SELECT COUNT(" & nombre_campo & ") AS CANTIDAD FROM " & nombre_tabla & " WHERE " & condicion)
    End Function

End Class
