Imports System.Data.SqlClient


''' <summary>
''' Works on three tables keyed by CodAdecuacion: Adecuacion holds one row per column
''' (ColAdecuacion), DetAdecuacion one row per line and column, and Det2Adecuacion one row per
''' subline under a line and column. Each write method opens its own connection and transaction and
''' ends it before returning. The reader methods instead hand the open connection to the caller
''' inside a SqlDataReader.
''' </summary>
Public Class Adecuacion

#Region " Propiedades "
    Private sql As String
    Private ser As New BD.ABD
    Private sentFuncion As New Funcion.Funcion
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    ''' <summary>
    ''' Each call replaces cnn and myTrans, and the Catch blocks roll back whatever transaction the
    ''' current call stored here. Two overlapping calls on one instance would therefore overwrite
    ''' each other's values.
    ''' </summary>
    Private cnn As SqlConnection
    Private myTrans As SqlTransaction
    Private Sentfuncion2 As New Funcion.Cadenas
    ''' <summary>
    ''' Set by Insertar and returned from it as the new header code; no other method here reads it.
    ''' </summary>
    Private CodAdecuacion As Integer
    Private CodDetAdecuacion As Integer
    Private strFecha As String
    ''' <summary>
    ''' The es-PY culture, used only to format and reparse the current time in the write methods.
    ''' </summary>
    Private formato As New Globalization.CultureInfo("es-PY", True)
    Private fecha As Date
    Private b As Date
#End Region

#Region "Transaccion"
    ''' <summary>
    ''' Rebuilds all lines and sublines of one Adecuacion from two tables in a single transaction.
    ''' Existing detail rows are deleted first, then every TablaDetalle row is written once per
    ''' column, with the matching TablaDetalle2 rows below it. Returns True on commit. On any
    ''' failure it returns False, and the delete is rolled back as well.
    ''' </summary>
    Public Function Grabar(ByVal Codigo_De_Adecuacion As Long, ByVal Columnas As Integer, ByVal TablaDetalle As DataTable, ByVal TablaDetalle2 As DataTable) As Boolean
        ' Esta funcion se agrego para evitar problemas de consistencia de base de datos
        ' en el caso que se dañe el disco o se apague el pc, pudiendo quedar la aplicacion
        ' usuaria en un estado inestable

        'Aquí se crea la variable donde se manejan los datos
        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim cmdTrans As SqlCommand = cnn.CreateCommand
        ' Formatting Now with es-PY and parsing it back with the same culture gives the current
        ' time without fractions of a second, because the general format carries none; strFecha
        ' receives that value as text.
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        ' The name given here is the one passed to Rollback in the Catch block.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarTablas")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans

        Try
            sql = ""
            ' Sublines are deleted before lines, the reverse of the insert order below; both
            ' deletes run as one batch in a single ExecuteNonQuery.
            sql = "delete from det2adecuacion " & _
            vbTab & "    " & vbTab & "where CodAdecuacion = " & Codigo_De_Adecuacion & " " & vbCrLf
            sql &= " delete from detadecuacion " & _
            vbTab & "where CodAdecuacion = " & Codigo_De_Adecuacion & " "

            cmdTrans.CommandText = sql
            cmdTrans.ExecuteNonQuery()


            Dim j As Long
            Dim k As Long
            Dim x As Integer
            Dim y, z As Long
            x = 0
            ' The outer loop runs over columns and the inner loop over lines. With Columnas = 2
            ' and 3 rows in TablaDetalle, six DetAdecuacion rows are written: Linea 1 to 3 for
            ' ColAdecuacion 1, then again for ColAdecuacion 2, with the same Descripcion and
            ' Simbolo for each line.
            For x = 1 To Columnas
                For j = 0 To TablaDetalle.Rows.Count - 1
                    sql = ""
                    ' Linea is the row's zero-based index plus one, so line numbers follow the row
                    ' order of TablaDetalle, not its Codigo column.
                    sql = "INSERT INTO DetAdecuacion(Linea, CodAdecuacion, ColAdecuacion, Descripcion, Simbolo)" & _
                            " VALUES (" & (j + 1) & ", " & Codigo_De_Adecuacion & ", " & x & ", @Descripcion, @Simbolo)"
                    cmdTrans.CommandText = sql
                    ' The same command is reused for every statement, so its parameters are
                    ' cleared before each new set is added.
                    cmdTrans.Parameters.Clear()
                    ' Concatenating "" makes the cell value a String. An empty Simbolo is stored
                    ' here as an empty string, whereas DetAdecuacionInsertar stores NULL; the
                    ' reader queries turn both into '' through isnull.
                    cmdTrans.Parameters.AddWithValue("@Descripcion", TablaDetalle.Rows(j).Item("Descripcion") & "")
                    cmdTrans.Parameters.AddWithValue("@Simbolo", TablaDetalle.Rows(j).Item("Simbolo") & "")
                    cmdTrans.ExecuteNonQuery()

                    ' Every TablaDetalle2 row is scanned for every line and column, and a row is
                    ' attached where its Codigo equals the line's Codigo and its Columna equals
                    ' the current column. Example: TablaDetalle2 row index 4, whose Codigo matches
                    ' TablaDetalle row 1 and whose Columna is 2, is written with SubLinea 5, Linea
                    ' 2, ColAdecuacion 2.
                    For k = 0 To TablaDetalle2.Rows.Count - 1
                        y = TablaDetalle2.Rows(k).Item("Codigo")
                        z = TablaDetalle2.Rows(k).Item("Columna")
                        If y = TablaDetalle.Rows(j).Item("Codigo") And z = x Then
                            sql = ""
                            ' SubLinea is k + 1, the row's position in the whole of TablaDetalle2
                            ' rather than a count within its line, so the sublines of one line can
                            ' have gaps such as 2 and 5.
                            sql = "INSERT INTO Det2Adecuacion(SubLinea, Linea, CodAdecuacion, ColAdecuacion, Cuenta, Accion, Descripcion, Simbolo) " & _
                            " VALUES (" & (k + 1) & ", " & (j + 1) & ", " & Codigo_De_Adecuacion & ", " & x & ", @Cuenta, " & _
                             " @Accion, @Descripcion, @Simbolo)"
                            cmdTrans.CommandText = sql
                            cmdTrans.Parameters.Clear()
                            cmdTrans.Parameters.AddWithValue("@Cuenta", TablaDetalle2.Rows(k).Item("Cuenta") & "")
                            ' The Saldo column of the table goes into the Accion field;
                            ' DetAdecuacion2 reads Accion back under the alias Saldo.
                            cmdTrans.Parameters.AddWithValue("@Accion", TablaDetalle2.Rows(k).Item("Saldo") & "")
                            cmdTrans.Parameters.AddWithValue("@Descripcion", TablaDetalle2.Rows(k).Item("Descripcion") & "")
                            cmdTrans.Parameters.AddWithValue("@Simbolo", TablaDetalle2.Rows(k).Item("Simbolo") & "")
                            cmdTrans.ExecuteNonQuery()
                        End If
                    Next
                Next
            Next
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' Only a SqlException from Rollback is caught, and both branches return False. Any
            ' other exception thrown by Rollback leaves the method, though Finally still runs.
            Try
                myTrans.Rollback("InsertarTablas")
            Catch exe As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs after commit, after rollback and on an escaping exception alike, handing the
            ' connection to ser.Cerrar.
            ser.Cerrar(cnn)
        End Try
    End Function
#End Region

#Region " Funciones "

    ''' <summary>
    ''' Creates an Adecuacion header as one row per column; all rows share one new code and the same
    ''' description, user and company. Example: Columnas = 3 writes rows with ColAdecuacion 1, 2 and
    ''' 3 and returns their shared code. With Columnas = 0 nothing is written, the empty transaction
    ''' commits, and the code is still returned.
    ''' </summary>
    Public Function Insertar(ByVal Descripcion_De_Adecuacion As String, ByVal Columnas As Integer, ByVal Codigo_De_Usuario As Long, _
    ByVal Codigo_De_Empresa As Long) As Integer
        '-----------------------------------------------------------------------------------------------------------
        ' Funcion que permite insertar datos a la tabla Adecuacion[ ].
        '-----------------------------------------------------------------------------------------------------------
        ' RETORNA :  un valor integer que representa el codigo insertado, 0 si hubo problemas al insertar.
        '-----------------------------------------------------------------------------------------------------------
        'Aquí se crea la variable donde se manejan los datos
        cnn = New SqlConnection
        cnn = ser.Abrir()

        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "AdecuacionInsertar")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans

        'Calculamos cual es el siguiente valor de la clave primaria autoincrementable
        CodAdecuacion = sentFuncion.Maximo("CodAdecuacion", "Adecuacion") + 1

        Try
            Dim i As Integer
            ' i becomes ColAdecuacion, so columns are numbered from 1 without gaps;
            ' DsRecorrerDescripcion and ComBoBoxAdecuacion take MAX of this number as the column
            ' count.
            For i = 1 To Columnas

                'Preparacion dle setencia SQl
                sql = ""
                sql = "insert into Adecuacion(CodAdecuacion, DesAdecuacion, ColAdecuacion, CodUsuario, CodEmpresa) VALUES (" & CodAdecuacion & ", " & _
                "@DesAdecuacion, " & i & "," & Codigo_De_Usuario & "," & Codigo_De_Empresa & ")"

                cmdTrans.CommandText = sql
                cmdTrans.Parameters.Clear()
                cmdTrans.Parameters.AddWithValue("@DesAdecuacion", Descripcion_De_Adecuacion & "")
                cmdTrans.ExecuteNonQuery()
            Next

            ' The rows for all columns commit together, or none do.
            myTrans.Commit()

            Return CodAdecuacion
        Catch ex As Exception
            Try
                myTrans.Rollback("AdecuacionInsertar")
            Catch exe As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Removes an Adecuacion completely in one transaction: first its sublines, then its lines,
    ''' then its header rows for every column. Returns True on commit, even when no row matched the
    ''' code.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Integer) As Boolean
        '-----------------------------------------------------------------------------------------------------------
        ' Funcion que permite eliminar datos de la tabla Adecuacion[ ].
        '-----------------------------------------------------------------------------------------------------------
        ' RETORNA : un valor boolean, False si hubo problemas al borrar o True si fue borrado correctamente.
        '-----------------------------------------------------------------------------------------------------------

        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "AdecuacionEliminar")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans

        Try
            sql = ""
            ' Deletes run from Det2Adecuacion up to Adecuacion, the reverse of the order in which
            ' Insertar and Grabar create the rows.
            sql = "DELETE FROM Det2Adecuacion WHERE CodAdecuacion = " & valor_de_la_clave_primaria & ""

            cmdTrans.CommandText = sql
            cmdTrans.ExecuteNonQuery()

            sql = ""
            sql = "DELETE FROM DetAdecuacion WHERE CodAdecuacion = " & valor_de_la_clave_primaria & ""

            cmdTrans.CommandText = sql
            cmdTrans.ExecuteNonQuery()

            sql = ""
            sql = "DELETE FROM Adecuacion WHERE CodAdecuacion = " & valor_de_la_clave_primaria & ""

            cmdTrans.CommandText = sql
            ' Removes the header rows of all columns at once, since they share the code.
            cmdTrans.ExecuteNonQuery()

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("AdecuacionEliminar")
            Catch exe As SqlException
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
    ''' Replaces a header by deleting it and inserting a new one, using separate transactions for
    ''' the two steps. If Insertar fails, the deletion made by Eliminar stays committed. Eliminar
    ''' also removes every DetAdecuacion and Det2Adecuacion row of the code. The new header takes
    ''' the code Insertar computes rather than Codigo_De_Adecuacion, and only whether that code was
    ''' nonzero is returned.
    ''' </summary>
    Public Function Modificar(ByVal Codigo_De_Adecuacion As Integer, ByVal Descripcion_De_Adecuacion As String, ByVal Columnas As Integer, _
    ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long) As Boolean
        '-----------------------------------------------------------------------------------------------------------
        ' Esta funcion elimina y crea un nuevo registro, de la tabla Adecuacion[ ].
        '-----------------------------------------------------------------------------------------------------------

        If Eliminar(Codigo_De_Adecuacion) = True Then
            Return Insertar(Descripcion_De_Adecuacion, Columnas, Codigo_De_Usuario, Codigo_De_Empresa) <> 0
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Lists the codes of one company's headers. Adecuacion holds one row per column, so DISTINCT
    ''' and GROUP BY reduce those rows to one per code.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir()
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT distinct(CodAdecuacion) FROM Adecuacion WHERE CODEMPRESA = " & Codigo_De_Empresa & " group by CodAdecuacion"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Returns one row per distinct description of a header, with the largest ColAdecuacion as its
    ''' column count. Example: a header inserted with Columnas = 3 yields one row with ColAdecuacion
    ''' 3.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal Codigo_De_Adecuacion As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir()
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT RTRIM(DesAdecuacion) as DesAdecuacion, max(ColAdecuacion) as ColAdecuacion FROM Adecuacion WHERE CodAdecuacion = " & Codigo_De_Adecuacion & " group by DesAdecuacion"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Returns the DESCOLUMNA of each column, with NULL returned as ''. The query has no ORDER BY,
    ''' so the rows need not come back in ColAdecuacion order.
    ''' </summary>
    Public Function DesColumnas(ByVal Codigo_De_Adecuacion As Integer) As SqlDataReader
        ' Replaces the shared ser field with a new instance before opening; later write calls on
        ' this object then use the new instance.
        ser = New BD.ABD
        cnn = ser.Abrir()
        sql = ""
        sql = "SELECT ISNULL(RTRIM(DESCOLUMNA),'') AS DESCRIPCION FROM Adecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            ' CloseConnection ties the connection to the reader. The caller must close the reader
            ' to release the connection, since this method does not.
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Sets the column captions of one header in one transaction. Detalle row i updates the
    ''' Adecuacion row whose ColAdecuacion is i + 1, so row 0 names column 1. Rows beyond the
    ''' header's columns match nothing and pass without error.
    ''' </summary>
    Public Function ModificarColumnas(ByVal Codigo_De_Adecuacion As Integer, ByVal Codigo_De_Usuario As Long, _
    ByVal Codigo_De_Empresa As Long, ByVal Detalle As DataTable) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()

        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarColumnas")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans

        Try
            Dim i As Integer
            For i = 0 To Detalle.Rows.Count - 1

                'Preparacion dle setencia SQL
                sql = ""

                sql = "UPDATE ADECUACION SET DESCOLUMNA = " & "@DesColumna" & _
                        " WHERE CodAdecuacion = " & Codigo_De_Adecuacion & _
                        " AND COLADECUACION = " & i + 1 & " "

                cmdTrans.CommandText = sql
                cmdTrans.Parameters.Clear()
                cmdTrans.Parameters.AddWithValue("@DesColumna", Detalle.Rows(i).Item("Descripcion") & "")
                cmdTrans.ExecuteNonQuery()
            Next

            myTrans.Commit()

            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarColumnas")
            Catch exe As SqlException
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
    ''' Fills a list of a company's headers: one row per code and description, with
    ''' MAX(COLADECUACION) as the number of columns. This is the same count DsRecorrerDescripcion
    ''' gives for a single code.
    ''' </summary>
    Public Function ComBoBoxAdecuacion(ByVal Codigo_De_Empresa As Integer) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir()
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT distinct(CodAdecuacion) as CodAdecuacion, RTRIM(DesAdecuacion) AS DesAdecuacion, MAX(COLADECUACION) AS COLADECUACION FROM Adecuacion WHERE " & _
        "CodEmpresa = " & Codigo_De_Empresa & " GROUP BY CodAdecuacion, DESAdecuacion"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Inserts a single line for one column in its own transaction and returns Linea, or 0 on
    ''' failure.
    ''' </summary>
    Public Function DetAdecuacionInsertar(ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, _
    ByVal Columnas As Integer, ByVal Descripcion_De_DetAdecuacion As String, ByVal Simbolo As String) As Long

        cnn = New SqlConnection
        cnn = ser.Abrir()

        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DetAdecuacionInsertar")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans

        Try

            ' In Visual Basic, Nothing compares equal to "", so both an empty Simbolo and a
            ' missing one are stored as NULL.
            If Simbolo = "" Then
                ' Parameters are matched by name when the command runs, so adding them before
                ' CommandText is set works.
                cmdTrans.Parameters.AddWithValue("@Simbolo", DBNull.Value)
            Else
                cmdTrans.Parameters.AddWithValue("@Simbolo", Simbolo)
            End If

            'Preparacion dle setencia SQL
            sql = ""

            sql = "INSERT INTO DetAdecuacion(Linea, CodAdecuacion, ColAdecuacion, Descripcion, Simbolo) VALUES (" & Linea & ", " & Codigo_De_Adecuacion & ", " & _
            Columnas & ", @Descripcion, @Simbolo)"

            cmdTrans.CommandText = sql
            cmdTrans.Parameters.AddWithValue("@Descripcion", Descripcion_De_DetAdecuacion & "")
            cmdTrans.ExecuteNonQuery()

            myTrans.Commit()

            Return Linea
        Catch ex As Exception
            Try
                myTrans.Rollback("DetAdecuacionInsertar")
            Catch exe As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Deletes one line of one column together with its sublines, sublines first, in a single
    ''' transaction. Returns True on commit, even if nothing matched.
    ''' </summary>
    Public Function DetAdecuacionEliminar(ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, _
    ByVal Columnas As Integer) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DetAdecuacionEliminar")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans
        Try

            'Preparacion dle setencia SQL
            sql = ""

            sql = "DELETE FROM Det2Adecuacion WHERE Linea = " & Linea & " AND CodAdecuacion = " & Codigo_De_Adecuacion & _
            " AND ColAdecuacion = " & Columnas & ""

            cmdTrans.CommandText = sql
            cmdTrans.ExecuteNonQuery()

            sql = ""

            sql = "DELETE FROM DetAdecuacion WHERE Linea = " & Linea & " AND CodAdecuacion = " & Codigo_De_Adecuacion & _
            " AND ColAdecuacion = " & Columnas & ""

            cmdTrans.CommandText = sql
            cmdTrans.ExecuteNonQuery()

            myTrans.Commit()

            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("DetAdecuacionEliminar")
            Catch exe As SqlException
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
    ''' Linea and ColAdecuacion are set to the same values the WHERE clause matches on, so only
    ''' Descripcion and Simbolo actually change; this method cannot move a line to another line or
    ''' column.
    ''' </summary>
    Public Function DetAdecuacionModificar(ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, _
    ByVal Columnas As Integer, ByVal Descripcion_De_DetAdecuacion As String, ByVal Simbolo As String) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()

        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DetAdecuacionModificar")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans

        Try
            If Simbolo = "" Then
                cmdTrans.Parameters.AddWithValue("@Simbolo", DBNull.Value)
            Else
                cmdTrans.Parameters.AddWithValue("@Simbolo", Simbolo)
            End If

            'Preparacion dle setencia SQL
            sql = ""

            sql = "UPDATE DetAdecuacion SET Linea = " & Linea & ", ColAdecuacion = " & Columnas & ", " & _
            "Descripcion = @Descripcion, Simbolo = @Simbolo" & _
            "  WHERE CodAdecuacion = " & Codigo_De_Adecuacion & " and Linea = " & Linea & _
            " AND ColAdecuacion = " & Columnas & " "

            cmdTrans.CommandText = sql
            cmdTrans.Parameters.AddWithValue("@Descripcion", Descripcion_De_DetAdecuacion & "")
            cmdTrans.ExecuteNonQuery()

            myTrans.Commit()

            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("DetAdecuacionModificar")
            Catch exe As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    Public Function DetAdecuacion(ByVal Codigo_De_Adecuacion As Integer, Optional ByVal Caolumna_a_devolver As Integer = 0) As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir()
        sql = ""

        If Caolumna_a_devolver = 0 Then
            ' DISTINCT(Linea) applies DISTINCT to the whole select list; the parentheses do not
            ' limit it to Linea.
            sql = "SELECT DISTINCT(Linea) AS LINEA, MAX(COLADECUACION) AS COLADECUACION,RTRIM(Descripcion) AS Descripcion, CodAdecuacion, isnull(RTRIM(Simbolo), '') AS Simbolo " & _
            " FROM DetAdecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & " GROUP BY Linea, Descripcion, CodAdecuacion, simbolo "
        Else
            sql = "SELECT DISTINCT(Linea) AS LINEA, COLADECUACION, RTRIM(Descripcion) AS Descripcion, CodAdecuacion, isnull(RTRIM(Simbolo), '') AS Simbolo " & _
           " FROM DetAdecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & " AND COLADECUACION = " & Caolumna_a_devolver & " GROUP BY Linea, Descripcion, CodAdecuacion, simbolo, COLADECUACION "
        End If

        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Inserts one subline in its own transaction. Returns 1 on success and 0 on failure, not the
    ''' SubLinea.
    ''' </summary>
    Public Function DetAdecuacion2Insertar(ByVal SubLinea As Long, ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, _
    ByVal Columnas As Integer, ByVal Cuenta As String, ByVal Accion As String, ByVal Descripcion As String, ByVal Simbolo As String) As Long

        cnn = New SqlConnection
        cnn = ser.Abrir()

        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DetAdecuacion2Insertar")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans

        Try
            If Simbolo = "" Then
                cmdTrans.Parameters.AddWithValue("@Simbolo", DBNull.Value)
            Else
                cmdTrans.Parameters.AddWithValue("@Simbolo", Simbolo)
            End If

            'Preparacion dle setencia SQL
            sql = ""
            sql = "INSERT INTO Det2Adecuacion(SubLinea, Linea, CodAdecuacion, ColAdecuacion, Cuenta, Accion, Descripcion, Simbolo) VALUES (" & _
            SubLinea & ", " & Linea & ", " & Codigo_De_Adecuacion & ", " & Columnas & ", @Cuenta, @Accion, " & _
            "@Descripcion, @Simbolo)"

            cmdTrans.CommandText = sql
            cmdTrans.Parameters.AddWithValue("@Cuenta", Cuenta & "")
            cmdTrans.Parameters.AddWithValue("@Accion", Accion & "")
            cmdTrans.Parameters.AddWithValue("@Descripcion", Descripcion & "")
            cmdTrans.ExecuteNonQuery()

            myTrans.Commit()

            Return 1
        Catch ex As Exception
            Try
                myTrans.Rollback("DetAdecuacion2Insertar")
            Catch exe As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Deletes exactly one subline, identified by all four key values. Returns True on commit, even
    ''' if none matched.
    ''' </summary>
    Public Function DetAdecuacion2Eliminar(ByVal SubLinea As Long, ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, _
    ByVal Columnas As Integer) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()
        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DetAdecuacion2Eliminar")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans
        Try

            'Preparacion dle setencia SQL
            sql = ""

            sql = "DELETE FROM Det2Adecuacion WHERE SubLinea = " & SubLinea & _
            " AND  Linea = " & Linea & " AND CodAdecuacion = " & Codigo_De_Adecuacion & _
            " AND ColAdecuacion = " & Columnas & ""

            cmdTrans.CommandText = sql
            cmdTrans.ExecuteNonQuery()

            myTrans.Commit()

            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("DetAdecuacion2Eliminar")
            Catch exe As SqlException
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
    ''' As in DetAdecuacionModificar, Linea and ColAdecuacion are reset to the values in the WHERE
    ''' clause, so only Cuenta, Accion, Descripcion and Simbolo change.
    ''' </summary>
    Public Function DetAdecuacion2Modificar(ByVal SubLinea As Long, ByVal Linea As Long, ByVal Codigo_De_Adecuacion As Long, _
    ByVal Columnas As Integer, ByVal Cuenta As String, ByVal Accion As String, ByVal Descripcion As String, ByVal Simbolo As String) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()

        Dim cmdTrans As SqlCommand = cnn.CreateCommand()
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DetAdecuacion2Modificar")
        cmdTrans.Connection = cnn
        cmdTrans.Transaction = myTrans

        Try
            If Simbolo = "" Then
                cmdTrans.Parameters.AddWithValue("@Simbolo", DBNull.Value)
            Else
                cmdTrans.Parameters.AddWithValue("@Simbolo", Simbolo)
            End If

            'Preparacion dle setencia SQL
            sql = ""
            sql = "UPDATE Det2Adecuacion SET Linea = " & Linea & ", ColAdecuacion = " & Columnas & _
            ", Cuenta = @Cuenta, Accion = @Accion, Descripcion = @Descripcion, Simbolo = @Simbolo" & _
            "  WHERE CodAdecuacion = " & Codigo_De_Adecuacion & " and Linea = " & Linea & _
            " AND ColAdecuacion = " & Columnas & " AND SubLinea = " & SubLinea & " "

            cmdTrans.CommandText = sql
            cmdTrans.Parameters.AddWithValue("@Cuenta", Cuenta & "")
            cmdTrans.Parameters.AddWithValue("@Accion", Accion & "")
            cmdTrans.Parameters.AddWithValue("@Descripcion", Descripcion & "")
            cmdTrans.ExecuteNonQuery()

            myTrans.Commit()

            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("DetAdecuacion2Modificar")
            Catch exe As SqlException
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
    ''' Reads the sublines of one line and column, returning NULL texts as ''. Accion comes back as
    ''' Saldo, the name Grabar reads from TablaDetalle2. Grabar also needs Codigo and Columna, which
    ''' this query does not return.
    ''' </summary>
    Public Function DetAdecuacion2(ByVal Codigo_De_Adecuacion As Integer, ByVal Linea As Long, ByVal Columna_a_devolver As Integer) As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir()
        sql = ""
        sql = "SELECT SubLinea, Linea, CodAdecuacion, ColAdecuacion, isnull(rtrim(cuenta), '') as Cuenta, isnull(rtrim(Accion), '') as Saldo, " & _
        " isnull(RTRIM(Descripcion), '') AS Descripcion, isnull(RTRIM(Simbolo), '') AS Simbolo " & _
        "FROM Det2Adecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & " AND Linea = " & Linea & " AND ColAdecuacion = " & Columna_a_devolver & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Returns the same columns as DetAdecuacion2, but for every line and column of the header,
    ''' with ColAdecuacion in each row to tell them apart. The connection stays open until the
    ''' caller closes the reader.
    ''' </summary>
    Public Function DetAdecuacion2DescripcionTotal(ByVal Codigo_De_Adecuacion As Integer) As SqlDataReader
        ser = New BD.ABD
        cnn = ser.Abrir()
        sql = ""
        sql = "SELECT SubLinea, Linea, CodAdecuacion, ColAdecuacion AS ColAdecuacion, isnull(rtrim(cuenta), '') as Cuenta, isnull(rtrim(Accion), '') as Saldo, " & _
        " isnull(RTRIM(Descripcion), '') AS Descripcion, isnull(RTRIM(Simbolo), '') AS Simbolo " & _
         "FROM Det2Adecuacion WHERE CodAdecuacion  = " & Codigo_De_Adecuacion & ""
        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try
    End Function


#End Region

End Class
