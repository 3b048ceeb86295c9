' Reads and writes three related SQL Server tables: header rows in Adecuacion (one row per column
' number, all sharing a code, description, user and company), lines in DetAdecuacion keyed by
' code, line and column, and sub-lines in Det2Adecuacion that add a sub-line number, account,
' action, description and symbol. Each write method gets a connection from BD.ABD, runs its
' statements inside one named ReadCommitted transaction, commits, and reports failure as False or
' 0 after rolling back, closing the connection in Finally. Read methods either return a filled
' DataSet with the connection already closed, or return an open SqlDataReader whose closing also
' closes its connection. Connection, transaction, command text and reader live in instance fields
' that every call overwrites, so calls on one instance must not overlap.
Imports System.Data.SqlClient
Imports Funcion.Funcion

Public Class Adecuacion

    Dim sql As String
    ''' <summary>
    ''' Supplies connections through Abrir; the reader methods replace it with a fresh instance
    ''' before opening.
    ''' </summary>
    Dim ser As New BD.ABD
    Dim sentFuncion As New Funcion.Funcion
    Dim cmd As SqlCommand  'SqlCommand sirve para ejecutar instrucciones SQL
    Dim ds As DataSet
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim cnn As SqlClient.SqlConnection
    ''' <summary>
    ''' Holds the transaction of whichever write method ran last; each write method begins a new one
    ''' and ends it with Commit or Rollback.
    ''' </summary>
    Dim myTrans As SqlClient.SqlTransaction
    Dim Sentfuncion2 As New Funcion.Cadenas

    ''' <summary>
    ''' Set by Insertar to the code it assigns, which is also the value Insertar returns.
    ''' </summary>
    Dim CodAdecuacion As Integer
    Dim CodDetAdecuacion As Integer

    Dim strFecha As String
    ''' <summary>
    ''' Paraguayan Spanish culture used to format and parse the current time in the write methods.
    ''' </summary>
    Dim formato As New Globalization.CultureInfo("es-PY", True)
    Dim fecha As Date
    Dim b As Date

    ''' <summary>
    ''' Rewrites all lines and sub-lines of one template from two tables in a single transaction.
    ''' TablaDetalle must have Descripcion, Simbolo and Codigo columns; TablaDetalle2 must have
    ''' Codigo, Columna, Cuenta, Saldo, Descripcion and Simbolo. Returns True only after commit.
    ''' </summary>
    Public Function Grabar(ByVal Codigo_De_Adecuacion As Long, ByVal Columnas As Integer, ByVal TablaDetalle As DataTable, ByVal TablaDetalle2 As DataTable) As Boolean

        cnn = New SqlConnection
        ' Abrir must return an open connection, because BeginTransaction fails on a closed one.
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        ' Formatting Now with the general pattern and parsing it back drops the fractional
        ' seconds.
        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        ' The name given here is passed again to Rollback, which undoes the whole transaction.
        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "InsertarTablas")
        com.Connection = Me.cnn
        ' SqlClient refuses to run a command on a connection with a pending transaction unless the
        ' command carries that transaction.
        com.Transaction = Me.myTrans

        Try
            Me.sql = ""
            ' Sub-lines are deleted before lines (the same order Eliminar uses), so the rebuild
            ' below starts from an empty detail for this code while the header rows stay.
            Me.sql = "delete from det2adecuacion " & _
                    "	    	where CodAdecuacion = " & Codigo_De_Adecuacion & " " & vbCrLf & _
                    " delete from detadecuacion " & _
                    "	where CodAdecuacion = " & Codigo_De_Adecuacion & " "
            com.CommandText = Me.sql
            com.ExecuteNonQuery()

            Dim Fila, i2 As Long
            Dim Columna As Integer = 0

            ' Every line of TablaDetalle is written once per column. Example: Columnas = 2 and 3
            ' detail rows give 6 DetAdecuacion rows, Linea 1 to 3 for ColAdecuacion 1 and again
            ' for ColAdecuacion 2. With Columnas below 1 nothing is inserted, but the delete above
            ' still commits.
            For Columna = 1 To Columnas

                For Fila = 0 To TablaDetalle.Rows.Count - 1
                    Me.sql = ""
                    Me.sql = "INSERT INTO DetAdecuacion(Linea, CodAdecuacion, ColAdecuacion, Descripcion, Simbolo) " & _
                    "VALUES (" & Fila + 1 & ", " & Codigo_De_Adecuacion & ", " & Columna & ", @Descripcion, @Simbolo)"
                    com.CommandText = Me.sql
                    ' The same command object is reused on every pass, so old parameters must be
                    ' cleared or AddWithValue would add a second @Descripcion and the command
                    ' would fail.
                    com.Parameters.Clear()
                    ' Concatenating with an empty string turns a DBNull or Nothing cell into an
                    ' empty string, so these columns receive '' rather than NULL.
                    com.Parameters.AddWithValue("@Descripcion", "" & TablaDetalle.Rows(Fila)("Descripcion"))
                    com.Parameters.AddWithValue("@Simbolo", "" & TablaDetalle.Rows(Fila)("Simbolo"))
                    com.ExecuteNonQuery()

                    Dim RegAdecua, RegColumna As Long
                    ' Scans the whole second table for each line and column, keeping only rows
                    ' whose Codigo equals this line's Codigo and whose Columna equals the current
                    ' column. Work grows as Columnas × lines × sub-rows.
                    For i2 = 0 To TablaDetalle2.Rows.Count - 1

                        RegAdecua = CLng(TablaDetalle2.Rows(i2)("Codigo"))
                        RegColumna = CLng(TablaDetalle2.Rows(i2)("Columna"))

                        If RegAdecua = TablaDetalle.Rows(Fila)("Codigo") And RegColumna = Columna Then
                            Me.sql = ""
                            ' SubLinea is the row's position in the whole of TablaDetalle2 plus
                            ' one, not a count that restarts per line. Example: a match at index 4
                            ' for detail row 1 in column 2 is stored as SubLinea 5, Linea 2,
                            ' ColAdecuacion 2.
                            Me.sql = "INSERT INTO Det2Adecuacion(SubLinea, Linea, CodAdecuacion, ColAdecuacion, Cuenta, Accion, Descripcion, Simbolo) " & _
                                        " VALUES (" & i2 + 1 & ", " & Fila + 1 & ", " & Codigo_De_Adecuacion & ", " & Columna & ", @Cuenta, " & _
                                        " @Accion, @Descripcion," & _
                                        " @Simbolo)"
                            com.CommandText = Me.sql
                            com.Parameters.Clear()
                            com.Parameters.AddWithValue("@Cuenta", "" & TablaDetalle2.Rows(i2)("Cuenta"))
                            ' The Saldo column of the input is stored in Accion, matching the
                            ' Saldo alias that DetAdecuacion2 and DetAdecuacion2DescripcionTotal
                            ' give Accion when reading.
                            com.Parameters.AddWithValue("@Accion", "" & TablaDetalle2.Rows(i2)("Saldo"))
                            com.Parameters.AddWithValue("@Descripcion", "" & TablaDetalle2.Rows(i2)("Descripcion"))
                            com.Parameters.AddWithValue("@Simbolo", "" & TablaDetalle2.Rows(i2)("Simbolo"))
                            com.ExecuteNonQuery()
                        End If

                    Next
                Next
            Next

            Me.myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                ' Only a SqlException from Rollback is caught here; any other exception type
                ' thrown by Rollback leaves the method.
                Me.myTrans.Rollback("InsertarTablas")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs on every path, including after the Return statements above.
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Creates a new header with one Adecuacion row per column and returns its code, or 0 if
    ''' anything failed.
    ''' </summary>
    Public Function Insertar(ByVal Descripcion_De_Adecuacion As String, ByVal Columnas As Integer, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long) As Integer

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "AdecuacionInsertar")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        ' The new code is one more than the value Maximo returns for CodAdecuacion in Adecuacion,
        ' and is taken before the inserts run.
        CodAdecuacion = sentFuncion.Maximo("CodAdecuacion", "Adecuacion") + 1

        Try

            ' All rows share the code and description and differ only in ColAdecuacion. Example:
            ' Columnas = 3 inserts columns 1, 2 and 3. With Columnas below 1 the loop is skipped
            ' and the code is still committed and returned without any rows.
            For Columna As Integer = 1 To Columnas
                Me.sql = ""
                Me.sql = "insert into Adecuacion(CodAdecuacion, DesAdecuacion, ColAdecuacion, CodUsuario, CodEmpresa) VALUES (" & _
                CodAdecuacion & ", @DesAdecuacion, " & Columna & "," & Codigo_De_Usuario & "," & Codigo_De_Empresa & ")"

                com.CommandText = Me.sql
                com.Parameters.Clear()
                com.Parameters.AddWithValue("@DesAdecuacion", "" & Descripcion_De_Adecuacion)
                com.ExecuteNonQuery()
            Next Columna
            Me.myTrans.Commit()
            Return CodAdecuacion

        Catch ex As Exception
            Try
                Me.myTrans.Rollback("AdecuacionInsertar")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Deletes one template completely: sub-lines, then lines, then header rows, all inside one
    ''' transaction so a failure leaves all three tables as they were.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Integer) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "AdecuacionEliminar")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        Try

            Me.sql = ""
            Me.sql = "DELETE FROM Det2Adecuacion WHERE CodAdecuacion = " & valor_de_la_clave_primaria & ""
            com.CommandText = Me.sql
            com.ExecuteNonQuery()

            Me.sql = ""
            Me.sql = "DELETE FROM DetAdecuacion WHERE CodAdecuacion = " & valor_de_la_clave_primaria & ""
            com.CommandText = Me.sql
            com.ExecuteNonQuery()

            Me.sql = ""
            Me.sql = "DELETE FROM Adecuacion WHERE CodAdecuacion = " & valor_de_la_clave_primaria & ""
            com.CommandText = Me.sql
            com.ExecuteNonQuery()

            Me.myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                Me.myTrans.Rollback("AdecuacionEliminar")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Eliminar also drops every line and sub-line of the template. Insertar then assigns a fresh
    ''' code, which is not returned, and runs in its own transaction. True means both committed.
    ''' </summary>
    Public Function Modificar(ByVal Codigo_De_Adecuacion As Integer, ByVal Descripcion_De_Adecuacion As String, ByVal Columnas As Integer, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long) As Boolean
        ' Insertar signals failure with 0, hence the comparison; if Insertar fails, the deletion
        ' made by Eliminar has already been committed.
        If Me.Eliminar(Codigo_De_Adecuacion) Then
            Return Me.Insertar(Descripcion_De_Adecuacion, Columnas, Codigo_De_Usuario, Codigo_De_Empresa) <> 0
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns one row per template code of the given company, even though each template has one
    ''' header row per column.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet

        cnn = New SqlConnection
        cnn = ser.Abrir

        da = New SqlDataAdapter

        sql = ""
        sql = "SELECT distinct(CodAdecuacion) FROM Adecuacion WHERE CODEMPRESA = " & Codigo_De_Empresa & " group by CodAdecuacion"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        cnn.Close()

        Return ds

    End Function

    ''' <summary>
    ''' Returns the trimmed description and the highest column number for a code. Since Insertar
    ''' numbers columns 1 to Columnas, that maximum equals the column count, e.g. 3 for a template
    ''' created with Columnas = 3. Header rows with differing descriptions yield one row each.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal Codigo_De_Adecuacion As Long) As DataSet

        cnn = New SqlConnection
        cnn = ser.Abrir

        da = New SqlDataAdapter

        sql = ""
        sql = "SELECT RTRIM(DesAdecuacion) as DesAdecuacion, " & _
                "  max(ColAdecuacion) as ColAdecuacion " & _
                "  FROM Adecuacion " & _
                "WHERE CodAdecuacion = " & Codigo_De_Adecuacion & " group by DesAdecuacion"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        cnn.Close()

        Return ds

    End Function

    ''' <summary>
    ''' Returns one DESCRIPCION per header row of the code, with NULL column names read as empty
    ''' strings. The caller must close the reader, which also closes the connection because of
    ''' CloseConnection.
    ''' </summary>
    Public Function DesColumnas(ByVal Codigo_De_Adecuacion As Integer) As SqlDataReader

        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        sql = "SELECT ISNULL(RTRIM(DESCOLUMNA),'') AS DESCRIPCION FROM Adecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & ""

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Stores column names: row at index fila of Detalle updates the header row whose column is
    ''' fila + 1, so 3 rows rename columns 1 to 3. Rows with no matching column update nothing and
    ''' raise no error.
    ''' </summary>
    Public Function ModificarColumnas(ByVal Codigo_De_Adecuacion As Integer, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long, ByVal Detalle As DataTable) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "ModificarColumnas")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        Try

            Dim fila As Integer

            For fila = 0 To Detalle.Rows.Count - 1

                Me.sql = ""
                Me.sql = "UPDATE ADECUACION " & _
                            "SET DESCOLUMNA = @DesColumna " & _
                            "WHERE CodAdecuacion = " & Codigo_De_Adecuacion & " AND " & _
                            "COLADECUACION = " & fila + 1 & " "

                com.CommandText = Me.sql
                com.Parameters.Clear()
                ' A missing Descripcion cell is stored as an empty string.
                com.Parameters.AddWithValue("@DesColumna", "" & Detalle.Rows(fila)("Descripcion"))
                com.ExecuteNonQuery()

            Next

            Me.myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                Me.myTrans.Rollback("ModificarColumnas")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            Me.cnn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Lists each template of a company with its code, trimmed description and column count,
    ''' grouped so the several header rows of one template collapse into a single row.
    ''' </summary>
    Public Function ComBoBoxAdecuacion(ByVal Codigo_De_Empresa As Integer) As DataSet

        cnn = New SqlConnection
        cnn = ser.Abrir

        da = New SqlDataAdapter

        sql = ""
        sql = "SELECT distinct(CodAdecuacion) as CodAdecuacion, " & _
                "RTRIM(DesAdecuacion) AS DesAdecuacion, " & _
                "MAX(COLADECUACION) AS COLADECUACION " & _
                "  FROM Adecuacion" & _
             " WHERE CodEmpresa = " & Codigo_De_Empresa & " " & _
             "GROUP BY CodAdecuacion, DESAdecuacion"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        cnn.Close()

        Return ds

    End Function

    ''' <summary>
    ''' Inserts one line for a single column; despite its name, Columnas is that column's number.
    ''' Returns Linea on success and 0 on failure, so a Linea of 0 gives the same result either way.
    ''' </summary>
    Public Function DetAdecuacionInsertar(ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, ByVal Columnas As Integer, _
    ByVal Descripcion_De_DetAdecuacion As String, ByVal Simbolo As String) As Long

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "DetAdecuacionInsertar")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        Try
            Dim ValorSimbolo As Object
            ' An empty symbol is stored as NULL, while an empty description is stored as an empty
            ' string.
            If Simbolo = "" Then
                ValorSimbolo = DBNull.Value
            Else
                ValorSimbolo = Simbolo
            End If

            Me.sql = ""
            Me.sql = "INSERT INTO DetAdecuacion(Linea, CodAdecuacion, ColAdecuacion, Descripcion, Simbolo) VALUES (" & _
            Linea & ", " & Codigo_De_Adecuacion & ", " & Columnas & ", @Descripcion, @Simbolo)"

            com.CommandText = Me.sql
            ' This command is used only once, so no Parameters.Clear is needed before adding.
            com.Parameters.AddWithValue("@Descripcion", "" & Descripcion_De_DetAdecuacion)
            com.Parameters.AddWithValue("@Simbolo", ValorSimbolo)
            com.ExecuteNonQuery()

            Me.myTrans.Commit()

            Return Linea


        Catch ex As Exception
            Try
                Me.myTrans.Rollback("DetAdecuacionInsertar")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Removes one line of one column together with its sub-lines, sub-lines first, in one
    ''' transaction.
    ''' </summary>
    Public Function DetAdecuacionEliminar(ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, ByVal Columnas As Integer) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "DetAdecuacionEliminar")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        Try

            Me.sql = ""
            Me.sql = "DELETE FROM Det2Adecuacion WHERE Linea = " & Linea & " AND CodAdecuacion = " & Codigo_De_Adecuacion & " AND ColAdecuacion = " & Columnas & ""
            com.CommandText = Me.sql
            com.ExecuteNonQuery()

            Me.sql = ""
            Me.sql = "DELETE FROM DetAdecuacion WHERE Linea = " & Linea & " AND CodAdecuacion = " & Codigo_De_Adecuacion & " AND ColAdecuacion = " & Columnas & ""
            com.CommandText = Me.sql
            com.ExecuteNonQuery()

            Me.myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                Me.myTrans.Rollback("DetAdecuacionEliminar")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Changes only Descripcion and Simbolo of one line: Linea and ColAdecuacion are set to the
    ''' same values the WHERE clause matches, so a line cannot be moved to another number or column
    ''' here.
    ''' </summary>
    Public Function DetAdecuacionModificar(ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, ByVal Columnas As Integer, _
    ByVal Descripcion_De_DetAdecuacion As String, ByVal Simbolo As String) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "DetAdecuacionModificar")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        Try

            Dim ValorSimbolo As Object
            ' Same rule as in DetAdecuacionInsertar: an empty symbol becomes NULL.
            If Simbolo = "" Then
                ValorSimbolo = DBNull.Value
            Else
                ValorSimbolo = Simbolo
            End If

            Me.sql = ""
            Me.sql = "UPDATE DetAdecuacion SET Linea = " & Linea & ", ColAdecuacion = " & Columnas & ", Descripcion = " & _
            "@Descripcion, Simbolo = @Simbolo  WHERE CodAdecuacion = " & Codigo_De_Adecuacion & " and Linea = " & Linea & " AND ColAdecuacion = " & Columnas & " "
            com.CommandText = Me.sql
            com.Parameters.AddWithValue("@Descripcion", "" & Descripcion_De_DetAdecuacion)
            com.Parameters.AddWithValue("@Simbolo", ValorSimbolo)
            com.ExecuteNonQuery()

            Me.myTrans.Commit()
            Return True


        Catch ex As Exception
            Try
                Me.myTrans.Rollback("DetAdecuacionModificar")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads lines of a code. With Caolumna_a_devolver at 0, lines are grouped across columns by
    ''' number, description and symbol, and COLADECUACION holds the highest column among them; a
    ''' line whose description or symbol differs between columns comes back once per variant. Any
    ''' other value returns only that column's lines. Empty symbols read as ''.
    ''' </summary>
    Public Function DetAdecuacion(ByVal Codigo_De_Adecuacion As Integer, Optional ByVal Caolumna_a_devolver As Integer = 0) As SqlDataReader


        ser = New BD.ABD
        cnn = ser.Abrir

        sql = ""
        If Caolumna_a_devolver = 0 Then
            sql = "SELECT DISTINCT(Linea) AS LINEA, " & _
                    "MAX(COLADECUACION) AS COLADECUACION,RTRIM(Descripcion) AS Descripcion, CodAdecuacion, " & _
                    "isnull(RTRIM(Simbolo), '') AS Simbolo  FROM DetAdecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & " " & _
                  "GROUP BY Linea, Descripcion, CodAdecuacion, simbolo "
        Else
            sql = "SELECT DISTINCT(Linea) AS LINEA, " & _
                       "COLADECUACION, RTRIM(Descripcion) AS Descripcion, CodAdecuacion, " & _
                       "isnull(RTRIM(Simbolo), '') AS Simbolo  FROM DetAdecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & " " & _
                     "AND COLADECUACION = " & Caolumna_a_devolver & " GROUP BY Linea, Descripcion, CodAdecuacion, simbolo, COLADECUACION "
        End If

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            ' The returned reader owns the connection; closing it closes the connection.
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Inserts one sub-line and returns 1 on success or 0 on failure; Columnas is the single column
    ''' number. Cuenta, Accion and Descripcion are stored as strings, with Nothing becoming empty,
    ''' while an empty Simbolo is stored as NULL.
    ''' </summary>
    Public Function DetAdecuacion2Insertar(ByVal SubLinea As Long, ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, ByVal Columnas As Integer, _
    ByVal Cuenta As String, ByVal Accion As String, ByVal Descripcion As String, ByVal Simbolo As String) As Long

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "DetAdecuacion2Insertar")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        Try

            Dim ValorSimbolo As Object
            If Simbolo = "" Then
                ValorSimbolo = DBNull.Value
            Else
                ValorSimbolo = Simbolo
            End If

            Me.sql = ""
            Me.sql = "INSERT INTO Det2Adecuacion(SubLinea, Linea, CodAdecuacion, ColAdecuacion, Cuenta, Accion, Descripcion, Simbolo) VALUES (" & _
            SubLinea & ", " & Linea & ", " & Codigo_De_Adecuacion & ", " & Columnas & ", " & _
            "@Cuenta, @Accion, @Descripcion, @Simbolo)"

            com.CommandText = Me.sql
            com.Parameters.AddWithValue("@Cuenta", "" & Cuenta)
            com.Parameters.AddWithValue("@Accion", "" & Accion)
            com.Parameters.AddWithValue("@Descripcion", "" & Descripcion)
            com.Parameters.AddWithValue("@Simbolo", ValorSimbolo)
            com.ExecuteNonQuery()

            Me.myTrans.Commit()

            Return 1

        Catch ex As Exception
            Try
                Me.myTrans.Rollback("DetAdecuacion2Insertar")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Deletes exactly one sub-line, identified by all four key values.
    ''' </summary>
    Public Function DetAdecuacion2Eliminar(ByVal SubLinea As Long, ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, ByVal Columnas As Integer) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "DetAdecuacion2Eliminar")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        Try

            Me.sql = ""
            Me.sql = "DELETE FROM Det2Adecuacion WHERE SubLinea = " & SubLinea & " AND  Linea = " & Linea & " AND CodAdecuacion = " & Codigo_De_Adecuacion & " AND ColAdecuacion = " & Columnas & ""
            com.CommandText = Me.sql
            com.ExecuteNonQuery()

            Me.myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                Me.myTrans.Rollback("DetAdecuacion2Eliminar")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Changes account, action, description and symbol of one sub-line; Linea and ColAdecuacion are
    ''' set to the values already matched, so the sub-line keeps its place.
    ''' </summary>
    Public Function DetAdecuacion2Modificar(ByVal SubLinea As Long, ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, ByVal Columnas As Integer, _
    ByVal Cuenta As String, ByVal Accion As String, ByVal Descripcion As String, ByVal Simbolo As String) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim com As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(Me.formato), Me.formato)
        strFecha = b

        Me.myTrans = Me.cnn.BeginTransaction(Data.IsolationLevel.ReadCommitted, "DetAdecuacion2Modificar")
        com.Connection = Me.cnn
        com.Transaction = Me.myTrans

        Try

            Dim ValorSimbolo As Object
            If Simbolo = "" Then
                ValorSimbolo = DBNull.Value
            Else
                ValorSimbolo = Simbolo
            End If

            Me.sql = ""
            Me.sql = "UPDATE Det2Adecuacion SET Linea = " & Linea & ", ColAdecuacion = " & Columnas & ", Cuenta = " & _
            "@Cuenta, Accion = @Accion, Descripcion = " & _
            "@Descripcion, Simbolo = @Simbolo  WHERE CodAdecuacion = " & Codigo_De_Adecuacion & " and Linea = " & Linea & " AND ColAdecuacion = " & Columnas & " AND SubLinea = " & SubLinea & " "
            com.CommandText = Me.sql
            com.Parameters.AddWithValue("@Cuenta", "" & Cuenta)
            com.Parameters.AddWithValue("@Accion", "" & Accion)
            com.Parameters.AddWithValue("@Descripcion", "" & Descripcion)
            com.Parameters.AddWithValue("@Simbolo", ValorSimbolo)
            com.ExecuteNonQuery()

            Me.myTrans.Commit()
            Return True


        Catch ex As Exception
            Try
                Me.myTrans.Rollback("DetAdecuacion2Modificar")
            Catch ex2 As SqlException
                If Not Me.myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            Me.cnn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Reads the sub-lines of one line in one column, with Accion exposed as Saldo and NULL text
    ''' columns as ''. The caller must close the reader to release the connection.
    ''' </summary>
    Public Function DetAdecuacion2(ByVal Codigo_De_Adecuacion As Integer, ByVal Linea As Long, ByVal Columna_a_devolver As Integer) As SqlDataReader

        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT SubLinea, Linea, CodAdecuacion, ColAdecuacion, isnull(rtrim(cuenta), '') as Cuenta, " & _
                "isnull(rtrim(Accion), '') as Saldo,  isnull(RTRIM(Descripcion), '') AS Descripcion, isnull(RTRIM(Simbolo), '') AS Simbolo" & _
                " FROM Det2Adecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & " AND " & _
                    "Linea = " & Linea & " AND ColAdecuacion = " & Columna_a_devolver & ""

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Reads every sub-line of a code across all lines and columns, in the same shape as
    ''' DetAdecuacion2, so callers can group them by Linea and ColAdecuacion themselves.
    ''' </summary>
    Public Function DetAdecuacion2DescripcionTotal(ByVal Codigo_De_Adecuacion As Integer) As SqlDataReader

        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        sql = "SELECT SubLinea, Linea, CodAdecuacion, ColAdecuacion AS ColAdecuacion, isnull(rtrim(cuenta), '') as Cuenta, " & _
                "isnull(rtrim(Accion), '') as Saldo,  isnull(RTRIM(Descripcion), '') AS Descripcion, isnull(RTRIM(Simbolo), '') AS Simbolo" & _
                " FROM Det2Adecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & ""

        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try
    End Function
End Class
