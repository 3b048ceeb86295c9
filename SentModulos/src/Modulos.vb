' Reads and writes rows of the MODULOS table in SQL Server through ADO.NET. Insertar, Eliminar and
' Modificar each take a connection from ABD.Abrir, run one statement inside a named ReadCommitted
' transaction, and report success as a Boolean. The two DsRecorrer functions fill a DataSet
' instead. Every method closes its connection with ser.Cerrar. The fields cnn, myTrans, sql, da
' and ds are shared by all methods, and each call overwrites them.
Imports System.Data
Imports System.Data.SqlClient
Imports BD


Public Class Modulos

    Private sql As String
    Private ser As New ABD
    Private sentFuncion As New Funcion.Funcion
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    Private myTrans As SqlTransaction
    Private CodModulo As Long
    Private strFecha As String
    Dim formato As New System.Globalization.CultureInfo("es-PY", True)
    Dim fecha As DateTime
    Dim b As DateTime

    Public Function Insertar(ByVal DESMODULO As String, ByVal CodSistemas As String, ByVal USUARIO As Long, ByVal Codigo_De_Empresa As Long) As Boolean
        Dim ok As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim cmd As SqlCommand = cnn.CreateCommand()
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarSistemas")


        cmd.Connection = cnn
        cmd.Transaction = myTrans

        ' The new code is the current highest CODMODULO plus one, so a maximum of 41 gives 42.
        ' This runs before the Try, so an exception here reaches the caller instead of producing
        ' False.
        CodModulo = sentFuncion.Maximo("CODMODULO", "MODULOS") + 1

        Try
            sql = ""
            sql = "INSERT INTO MODULOS(CODMODULO, DESMODULO, USUARIO, CODSISTEMAS, FecGra, CODEMPRESA) VALUES ( " & _
            CodModulo & ", @DESMODULO, " & USUARIO & _
             ", @CODSISTEMAS, GETDATE(), " & Codigo_De_Empresa & ")"
            cmd.CommandText = sql
            ' If(x, y) yields y only when x is Nothing, so a missing description or system code is
            ' stored as SQL NULL.
            cmd.Parameters.AddWithValue("@DESMODULO", If(DESMODULO, CObj(DBNull.Value)))
            cmd.Parameters.AddWithValue("@CODSISTEMAS", If(CodSistemas, CObj(DBNull.Value)))
            cmd.ExecuteNonQuery()
            ' ok becomes True only after the commit succeeds. Any exception shows its details in a
            ' message box, and the function returns the default False.
            myTrans.Commit()
            ok = True
        Catch ex As Exception

            MsgBox(ex.ToString)

        Finally
            ser.Cerrar(cnn)
        End Try
            Return ok

    End Function
    Public Function Eliminar(ByVal codModulos As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim cmd As SqlCommand = cnn.CreateCommand()
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarModulos")

        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "DELETE FROM Modulos WHERE codModulo = " & codModulos & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            ' True means the statement ran, not that a row was removed, because the
            ' ExecuteNonQuery row count is ignored. The Finally block still closes the connection
            ' after this Return.
            Return True
        Catch ex As Exception
            ' Rolls back by the name given to BeginTransaction. If the rollback itself raises a
            ' SqlException, the result is still False on every path.
            Try
                myTrans.Rollback("EliminarModulos")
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
    ''' Replaces the description, user and system code, and sets FECGRA to the server's current
    ''' time. A code that matches no row still returns True.
    ''' </summary>
    Public Function Modificar(ByVal CodModulos As Long, ByVal DESMODULOS As String, ByVal CODSISTEMAS As Long, ByVal USUARIO As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim cmd As SqlCommand = cnn.CreateCommand()
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarModulos")


        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "UPDATE MODULOS SET DESMODULO = @DESMODULO, USUARIO = " & USUARIO & _
                ", CODSISTEMAS = " & CODSISTEMAS & ", FECGRA = GETDATE () WHERE CODMODULO = " & CodModulos & " "
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@DESMODULO", If(DESMODULOS, CObj(DBNull.Value)))
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarModulos")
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
    ''' Returns one table with every module code for the company. The local ser hides the field of
    ''' the same name.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim ser As New ABD
        cnn = ser.Abrir

        da = New SqlDataAdapter
        da = New SqlDataAdapter("SELECT CODMODULO As CODMODULO FROM MODULOS WHERE CODEMPRESA = " & Codigo_De_Empresa & "", cnn)

        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function
    Public Function DsRecorrerDescripcion(ByVal Codigo_De_Modulos As Long, ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' The join is written in the WHERE clause, so a module whose CODSISTEMAS has no SISTEMAS
        ' row returns no rows. RTRIM strips trailing spaces and turns numeric columns into text.
        sql = "SELECT RTRIM(M.CODMODULO)AS CODMODULO, " & _
              "RTRIM(M.DESMODULO) AS DESMODULO, " & _
              "RTRIM(S.DESSISTEMAS)AS DESSISTEMAS, " & _
              "RTRIM(M.CODSISTEMAS)AS CODSISTEMAS, " & _
              "RTRIM(S.NUMSISTEMAS) AS NUMSISTEMAS, " & _
              "RTRIM(M.USUARIO)AS USUARIO " & _
              "FROM MODULOS M, SISTEMAS S " & _
              " WHERE  M.CODMODULO = " & Codigo_De_Modulos & " AND M.CODSISTEMAS = S.CODSISTEMAS AND M.CodEmpresa = " & Codigo_De_Empresa & " "
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function


End Class
