Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports BD
Imports Funcion


''' <summary>
''' Performs data access for users, their module permissions, modules and systems against a SQL
''' Server database. Each public function builds one SQL statement, runs it, and reports the outcome
''' as a Boolean, a DataTable or a number. Every call passes the shared SqlConnection to ser.Abrir,
''' runs its statement through the shared SqlCommand, and hands the connection to ser.Cerrar in a
''' Finally block. Write methods wrap their single statement in a named ReadCommitted transaction,
''' commit on success, and on an exception try a rollback by the same name and return False. Because
''' the connection, command, transaction, SQL text and result tables are instance fields reused by
''' every method, one instance must serve one call at a time.
''' </summary>
Public Class sentUsuarios
    Dim funcion As New Funcion.Funcion
    ''' <summary>
    ''' Helper whose Abrir and Cerrar receive sqlc at the start and end of every method; the
    ''' BeginTransaction and ExecuteReader calls that follow need the connection to be open by then.
    ''' </summary>
    Dim ser As New BD.ABD
    Dim sqlc As SqlConnection
    Dim cmd As SqlCommand
    ''' <summary>
    ''' Set by each write method before its Try and read in its Catch; each call replaces the
    ''' previous transaction object.
    ''' </summary>
    Dim myTrans As SqlTransaction
    Dim sql As String
    ''' <summary>
    ''' Returned by DsRecorrerCodigo and refilled in place on every call, so a caller that keeps the
    ''' reference sees its rows replaced by the next call.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    ''' <summary>
    ''' Same reuse rule for DsRecorrerDescripcion: the one table instance is cleared and refilled on
    ''' each call.
    ''' </summary>
    Dim dtDescripcion As New DataTable("DESCRIPCION")

    Dim dr As SqlClient.SqlDataReader
    ''' <summary>
    ''' Replaced by a new adapter on every read that fills a DataTable.
    ''' </summary>
    Dim da As SqlDataAdapter

    Sub New()
        MyBase.New()

        ' One command and one connection object are created per instance and reused by every
        ' method; no connection string is set here, and the object is only ever passed to ser.
        cmd = New SqlCommand
        sqlc = New SqlConnection()

    End Sub

    '//********************************************************************************
    '//INSERTAR UN NUEVO USUARIO
    '//********************************************************************************

    Public Function Insertar(ByVal DescripcionUsuario As String, ByVal Contraseña As String, ByVal Nivel As Integer, ByVal UsuarioGra As String, ByVal CodEmpresa As Long) As Boolean

        ser.Abrir(sqlc)
        ' The name given here must match the one passed to Rollback in the Catch below.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarUsuario")
        cmd.Connection = sqlc
        ' A command on a connection with a pending local transaction must carry that transaction,
        ' otherwise ExecuteNonQuery throws.
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The new CODUSUARIO is computed in the same batch as one more than the highest
            ' existing code. With codes 1, 2 and 7 present it becomes 8; on an empty table ISNULL
            ' turns the NULL maximum into 0, so the first user gets 1. Nivel and CodEmpresa are
            ' numbers concatenated into the text, while the three strings travel as parameters.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODUSUARIO), 0) + 1 FROM USUARIO) " & _
                  "INSERT INTO USUARIO(CODUSUARIO, DESUSUARIO, PASSUSUARIO, NIVELCUENTA, USUGRA,  CODEMPRESA, FECGRA) " & _
                  " VALUES (@CODIGO, @DESUSUARIO, @PASSUSUARIO, " & Nivel & ", @USUGRA, " & CodEmpresa & ", GETDATE())"

            ' The command is shared, so parameters from an earlier call are removed first; adding
            ' @DESUSUARIO a second time would make the server reject the batch for a duplicate
            ' variable name.
            cmd.Parameters.Clear()
            ' Concatenating with an empty string turns Nothing into an empty string, so each
            ' parameter always carries a value and the row stores '' instead of the call failing
            ' for an unsupplied parameter.
            cmd.Parameters.Add("@DESUSUARIO", SqlDbType.VarChar).Value = "" & DescripcionUsuario
            cmd.Parameters.Add("@PASSUSUARIO", SqlDbType.VarChar).Value = "" & Contraseña
            cmd.Parameters.Add("@USUGRA", SqlDbType.VarChar).Value = "" & UsuarioGra
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()


            Return True
        Catch e As Exception
            Try
                ' Rolls back the named transaction so a failed insert leaves no row behind.
                myTrans.Rollback("InsertarUsuario")
            Catch ex As SqlException
                ' Only a SqlException from Rollback is caught here; whether or not the transaction
                ' still has a connection, the method reports False.
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs on every exit, including the Return statements above, so the connection goes
            ' back to ser after either a commit or a rollback.
            ser.Cerrar(sqlc)
        End Try


    End Function


    '//********************************************************************************
    '//MODIFICAR USUARIO
    '//********************************************************************************

    Public Function Modificar(ByVal CodigoUsuario As Long, ByVal DescripcionUsuario As String, ByVal Contrasena As String, ByVal Nivel As Integer, ByVal UsuarioGra As Long, ByVal CodEmpresa As Long) As Boolean

        'Inicio la transaccion

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarUsuario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        '// Codigo de las ordenes SQL.

        Try
            sql = ""
            ' Only DESUSUARIO and PASSUSUARIO are parameters; Nivel, UsuarioGra, CodEmpresa and
            ' CodigoUsuario are numeric values written into the text. A key pair that matches no
            ' row updates nothing, and the method still commits and returns True.
            sql = "UPDATE USUARIO SET DESUSUARIO = @DESUSUARIO, " & _
                         " PASSUSUARIO = @PASSUSUARIO, NIVELCUENTA = " & Nivel & ", " & _
                         " USUGRA = " & UsuarioGra & ", FECGRA = GETDATE() " & _
                         " WHERE CODEMPRESA  = " & CodEmpresa & " AND CODUSUARIO = " & CodigoUsuario & " "
            cmd.Parameters.Clear()
            cmd.Parameters.Add("@DESUSUARIO", SqlDbType.VarChar).Value = "" & DescripcionUsuario
            cmd.Parameters.Add("@PASSUSUARIO", SqlDbType.VarChar).Value = "" & Contrasena
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Return True

        Catch e As Exception
            Try
                myTrans.Rollback("ModificarUsuario")
            Catch ex As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            ' Reached after a successful rollback, or when the rollback failed and the transaction
            ' had already lost its connection. When the rollback fails with the connection still
            ' attached, the Return above skips this message box and the caller gets False
            ' silently.
            MsgBox(e.ToString)

            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function

    '//********************************************************************************
    '//ELIMINAR USUARIO
    '//********************************************************************************
    Public Function Eliminar(ByVal codigoUsuario As Long, ByVal codEmpresa As Long) As Boolean

        'Inicio la transaccion

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarUsuario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        '// Codigo de las ordenes SQL.
        Try
            sql = ""
            ' Deletes the user by company and code; zero matched rows is not an error, so deleting
            ' a user that does not exist still yields True.
            sql = "DELETE FROM USUARIO WHERE CODEMPRESA = " & codEmpresa & " AND CODUSUARIO = " & codigoUsuario & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch e As Exception
            Try
                myTrans.Rollback("EliminarUsuario")
            Catch ex As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)

        End Try

    End Function

    '//********************************************************************************
    '//OBTENER DATASET DE LOS CODIGOS DE USUARIO
    '//********************************************************************************
    Public Function DsRecorrerCodigo(ByVal codigo As Long) As DataTable

        ' Clearing rows keeps the columns created by an earlier Fill, so the next Fill reuses that
        ' schema instead of appending to old rows.
        dtCodigo.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""

        sql = "SELECT CODUSUARIO FROM USUARIO WHERE CODEMPRESA = " & codigo & ""

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            ' Fill leaves the connection in the state it found it, so the closing is still left to
            ' ser.Cerrar below.
            da.Fill(dtCodigo)

        Catch ex As Exception

        Finally
            ser.Cerrar(sqlc)
        End Try

        ' Errors are swallowed above, so a failed query and a company without users both return a
        ' table with no rows.
        Return dtCodigo
    End Function

    '//********************************************************************************
    '//OBTENER DATASET DE LA DESCRIPCION DE UN USUARIO
    '//********************************************************************************
    Public Function DsRecorrerDescripcion(ByVal codigoUsuario As Long) As DataTable

        dtDescripcion.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""
        ' RTRIM strips trailing blanks and returns text, so NIVELCUENTA comes back as a string
        ' column whatever its stored type. The filter uses CODUSUARIO only, without a company
        ' condition.
        sql = "SELECT RTRIM(U.DESUSUARIO) AS DESUSUARIO, RTRIM(U.PASSUSUARIO) AS PASSUSUARIO, RTRIM(U.NIVELCUENTA)AS NIVELCUENTA FROM USUARIO U " & _
              "WHERE U.CODUSUARIO = " & codigoUsuario & " ORDER BY DESUSUARIO"

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDescripcion)

        Catch ex As Exception

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtDescripcion
    End Function

    '//********************************************************************************
    '//INSERTAR MODULOS
    '//********************************************************************************

    Public Function InsertarModulos(ByVal codEmpresa As Long, ByVal codUsuario As Long, ByVal sistema As Long, ByVal modulo As String) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarModulo")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Module codes follow the same highest-plus-one rule as users, computed over the whole
            ' MODULOS table. The insert runs only when no module with the same description exists
            ' for this system and company, so a repeated call inserts nothing, still commits, and
            ' returns True. The vbCrLf breaks only lay out the batch text.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODMODULO), 0) + 1 FROM MODULOS) " & _
                  "IF NOT EXISTS(SELECT DESMODULO FROM MODULOS WHERE CODSISTEMAS = " & sistema & " " & _
                  "AND DESMODULO = @DESMODULO AND CODEMPRESA = " & codEmpresa & ") " & _
                  vbCrLf & "BEGIN " & _
                  vbCrLf & "   INSERT INTO MODULOS(CODMODULO, CODSISTEMAS, CODEMPRESA, DESMODULO, USUARIO, FECGRA) " & _
                  "   VALUES (@CODIGO, " & sistema & ", " & codEmpresa & ", @DESMODULO, " & _
                  "   " & codUsuario & ", GETDATE()) END"

            cmd.Parameters.Clear()
            ' @DESMODULO appears twice in the batch, in the existence check and in the VALUES
            ' list, but it is bound once.
            cmd.Parameters.Add("@DESMODULO", SqlDbType.VarChar).Value = "" & modulo
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Return True
        Catch e As Exception
            Try
                myTrans.Rollback("InsertarModulo")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)

        End Try

    End Function

    '//********************************************************************************
    '//INSERTAR SISTEMAS
    '//********************************************************************************

    Public Function InsertarSistemas(ByVal codEmpresa As Long, ByVal codUsuario As Long, ByVal numSistema As String, ByVal desSistema As String) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarSistema")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Uniqueness here is by NUMSISTEMAS within the company, not by description. For
            ' example, with system number '01' already present for company 3, a second call for
            ' '01' and company 3 inserts nothing even if desSistema differs, and it still returns
            ' True.
            sql = "DECLARE @CODIGO AS NUMERIC(18) " & _
                  "SET @CODIGO = (SELECT ISNULL(MAX(CODSISTEMAS), 0) + 1 FROM SISTEMAS) " & _
                  "IF NOT EXISTS(SELECT DESSISTEMAS FROM SISTEMAS WHERE NUMSISTEMAS = @NUMSISTEMAS" & _
                  " AND CODEMPRESA = " & codEmpresa & ") " & _
                  vbCrLf & "BEGIN " & _
                  vbCrLf & "   INSERT INTO SISTEMAS(CODSISTEMAS, NUMSISTEMAS, CODEMPRESA, DESSISTEMAS, CODUSUARIO, FECGRA) " & _
                  "   VALUES (@CODIGO, @NUMSISTEMAS, " & codEmpresa & ", @DESSISTEMAS, " & _
                  "   " & codUsuario & ", GETDATE()) END"

            cmd.Parameters.Clear()
            cmd.Parameters.Add("@NUMSISTEMAS", SqlDbType.VarChar).Value = "" & numSistema
            cmd.Parameters.Add("@DESSISTEMAS", SqlDbType.VarChar).Value = "" & desSistema
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Return True
        Catch e As Exception
            Try
                myTrans.Rollback("InsertarSistema")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(sqlc)

        End Try

    End Function

    '//********************************************************************************
    '//Verificar si exist el usuario en la tabla moduloUsuario
    '//********************************************************************************
    Public Function ExisteModuloUsuario(ByVal CodSistema As Long, ByVal CodUsuario As Long, ByVal CodModulo As Long, ByVal CodEmpresa As Long) As Long
        ser.Abrir(sqlc)
        sql = ""
        ' Because the WHERE clause fixes CODMODULO, MAX(CODMODULO) can only be CodModulo itself or
        ' NULL. The aggregate always yields exactly one row, and that row holds NULL when the user
        ' has no such module in the company.
        sql = "SELECT MAX(CODMODULO) as CODIGO FROM MODULOUSUARIO " & _
              "WHERE CODMODULO = " & CodModulo & " AND CODUSUARIO = " & CodUsuario & " AND CODEMPRESA = " & CodEmpresa & " "
        Try
            cmd.CommandText = sql
            cmd.Connection = sqlc

            dr = cmd.ExecuteReader
            Try
                ' Read positions the reader on that single row before the column can be read.
                dr.Read()

                ' Returning the object forces a conversion to Long: a stored code such as 12 comes
                ' back as 12, while DBNull cannot be converted and throws, which the Catch below
                ' turns into 0.
                Return dr("CODIGO")
            Catch ex As Exception
                Return 0

            Finally
                ' This Finally runs after either Return. It closes the reader before the
                ' connection is handed to ser, because a connection with an open reader cannot run
                ' other commands.
                dr.Close()
                ser.Cerrar(sqlc)
            End Try
        Finally

        End Try

    End Function

    '//********************************************************************************
    '//Modificar los modulos asignados a un usuario
    '//********************************************************************************
    Public Function ModificarModuloUsuario(ByVal CodModulo As Long, ByVal CodUsuario As Long, ByVal ModSelect As Integer, _
                                            ByVal ModInsert As Integer, ByVal ModUpdate As Integer, ByVal ModDelete As Integer, _
                                            ByVal ModPrint As Integer, ByVal ModVencidas As Integer, ByVal ModLimiteCredito As Integer, _
                                            ByVal ModDescuentos As Integer, ByVal ModAnular As Integer, ByVal CodEmpresa As Long) As Boolean

        'Inicio la transaccion
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarModuloUsuario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        '// Codigo de las ordenes SQL.


        Try
            sql = ""
            ' SELECT, INSERT, UPDATE, DELETE, PRINT and DESC are T-SQL keywords, so those column
            ' names must stay bracketed. Each flag is concatenated as an integer; for example,
            ' ModSelect = 1 writes [SELECT] = 1.
            sql = "UPDATE MODULOUSUARIO SET [SELECT] = " & ModSelect & ",  [INSERT] = " & ModInsert & "," & _
                  " [UPDATE] = " & ModUpdate & ",  [DELETE] = " & ModDelete & ", [PRINT] = " & ModPrint & ", " & _
                  " VENCIDAS = " & ModVencidas & ", LIMITECREDITO = " & ModLimiteCredito & ",   [DESC] = " & ModDescuentos & "," & _
                  " ANULAR = " & ModAnular & " " & _
                  "WHERE CODMODULO = " & CodModulo & " AND CODUSUARIO = " & CodUsuario & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()


            Return True

        Catch e As Exception
            Try
                myTrans.Rollback("ModificarModuloUsuario")
            Catch ex As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            MsgBox(e.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function

    '//********************************************************************************
    '//INSERTAR MODULOS DE UN USUARIO
    '//********************************************************************************

    Public Function InsertarModuloUsuario(ByVal CodModulo As Long, ByVal CodUsuario As Long, ByVal ModSelect As Integer, _
                                          ByVal ModInsert As Integer, ByVal ModUpdate As Integer, ByVal ModDelete As Integer, _
                                          ByVal ModPrint As Integer, ByVal ModVencidas As Integer, ByVal ModLimiteCredito As Integer, _
                                          ByVal ModDescuentos As Integer, ByVal ModAnular As Integer, ByVal CodEmpresa As Long) As Boolean

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarModuloUsuario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Writes one row per user, company and module with all nine permission flags. Unlike
            ' InsertarModulos, this batch does not check for an existing row; ExisteModuloUsuario
            ' is the method in this class that reports whether one exists.
            sql = "INSERT INTO MODULOUSUARIO(CODUSUARIO, CODEMPRESA, CODMODULO, [SELECT], [INSERT], [UPDATE], [DELETE], [PRINT], VENCIDAS, LIMITECREDITO, [DESC], ANULAR, FECGRA) " & _
                    "VALUES (" & CodUsuario & ", " & CodEmpresa & ", " & CodModulo & ", " & ModSelect & ", " & ModInsert & ", " & ModUpdate & ", " & ModDelete & ", " & ModPrint & ", " & _
                    ModVencidas & ", " & ModLimiteCredito & ", " & ModDescuentos & ", " & ModAnular & ",GETDATE()) "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Return True
        Catch e As Exception
            Try
                myTrans.Rollback("InsertarModuloUsuario")
            Catch ex As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False

        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function


    '//********************************************************************************
    '//ELIMINAR MODULO DE UN USUARIO
    '//********************************************************************************
    Public Function EliminarModuloUsuario(ByVal codigoUsuario As Long, ByVal codModulo As Long, ByVal codEmpresa As Long) As Boolean

        'Inicio la transaccion

        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarModuloUsuario")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        '// Codigo de las ordenes SQL.
        Try
            sql = ""
            ' Removes the user's assignment for one module within one company; the same user's
            ' other modules are untouched.
            sql = "DELETE FROM MODULOUSUARIO WHERE CODMODULO = " & codModulo & " AND  " & _
                    "CODUSUARIO = " & codigoUsuario & " AND CODEMPRESA = " & codEmpresa & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch e As Exception
            Try
                myTrans.Rollback("EliminarModuloUsuario")
            Catch ex As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            ' As in Modificar, this message box appears only if the rollback succeeded or the
            ' transaction had already lost its connection.
            MsgBox(e.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try

    End Function
    '//********************************************************************************
    '//Modificar los permisos de cada modulo
    '//********************************************************************************
    Public Function ModificarModuloPermiso(ByVal CodModulo As Long, ByVal CodUsuario As Long, ByVal columna As String, ByVal permiso As Integer, ByVal CodEmpresa As Long) As Boolean

        'Inicio la transaccion
        ser.Abrir(sqlc)
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarModuloPermiso")
        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        '// Codigo de las ordenes SQL.


        Try
            sql = ""
            ' A column name cannot be passed as a parameter, so it is placed into the text.
            ' Removing every bracket keeps the name inside the one pair added here; for example,
            ' columna '[PRINT]' or 'PRINT' with permiso 1 both produce SET [PRINT] = 1.
            sql = "UPDATE MODULOUSUARIO SET [" & Replace(Replace(columna, "[", ""), "]", "") & "] = " & permiso & " " & _
                  " WHERE CODMODULO = " & CodModulo & " AND CODUSUARIO = " & CodUsuario & " AND CODEMPRESA = " & CodEmpresa & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()


            Return True

        Catch e As Exception
            Try
                myTrans.Rollback("ModificarModuloPermiso")
            Catch ex As Exception
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            MsgBox(e.ToString)
            Return False
        Finally
            ser.Cerrar(sqlc)
        End Try
    End Function


End Class
