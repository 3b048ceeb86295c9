' Stores, changes, deletes and reads marital-status rows in the EstadoCivil table. Each write
' method gets a connection from ser.Abrir, starts a named ReadCommitted transaction, runs one
' command, then commits and returns True, or rolls back and returns False. Both read methods fill
' a new DataSet through a SqlDataAdapter. Every public method passes its connection to ser.Cerrar
' in a Finally block. The connection, transaction, adapter, DataSet and SQL text live in instance
' fields, so each call replaces whatever the previous call left in them.
Imports BD.ABD
Imports Funcion.Funcion
Imports System.Data.SqlClient
Imports System.Data

Public Class EstadoCivil
    Private sql As String
    Private ser As New BD.ABD
    Private sentFuncion As New Funcion.Funcion
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    Private myTrans As SqlTransaction

    Private CodEstadoCivil As Long

    Public Function Insertar(ByVal NUMCivil As String, ByVal DESCivil As String, _
                             ByVal CodUSU As Long, ByVal CodEmpresa As Long) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim sqlComando As SqlCommand = cnn.CreateCommand
        Dim numEstadoCivilMaximo As Long

        ' The transaction name given here must match the name passed to Rollback in the Catch
        ' block.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarEstadoCivil")
        sqlComando.Connection = cnn
        sqlComando.Transaction = myTrans
        ' The new code is whatever sentFuncion.Maximo returns for codCivil in EstadoCivil, plus
        ' one, so a result of 7 stores the row as 8. This runs before the Try, so an exception
        ' here reaches the caller instead of producing False.
        numEstadoCivilMaximo = sentFuncion.Maximo("codCivil", "EstadoCivil")
        numEstadoCivilMaximo = numEstadoCivilMaximo + 1

        Try
            sql = ""
            sql = "INSERT INTO EstadoCivil (CODCivil, NumCivil, DesCivil, CodUsuario, " & _
                  "CodEmpresa, FecGra) VALUES ( " & numEstadoCivilMaximo.ToString() & ", " & _
                   "@NumCivil, @DesCivil, " & CodUSU.ToString & _
                  ", " & CodEmpresa.ToString & ", GETDATE()) "
            sqlComando.CommandText = sql
            ' Nothing arguments are sent as empty strings, so both parameters always carry a
            ' value.
            sqlComando.Parameters.AddWithValue("@NumCivil", If(NUMCivil, ""))
            sqlComando.Parameters.AddWithValue("@DesCivil", If(DESCivil, ""))
            sqlComando.ExecuteNonQuery()

            myTrans.Commit()
            Return (True)
        Catch ex As Exception
            Try
                ' If the rollback itself throws a SqlException, both branches still return False.
                ' Other exception types from the rollback propagate.
                myTrans.Rollback("InsertarEstadoCivil")
            Catch excepcionRollback As SqlException
                If (myTrans.Connection IsNot Nothing) Then
                    Return (False)
                End If
            End Try
            Return (False)
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    Public Function Eliminar(ByVal codEstadoCivil As Long) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim sqlComando As SqlCommand = cnn.CreateCommand

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarEstadoCivil")

        sqlComando.Connection = cnn
        sqlComando.Transaction = myTrans

        Try
            sql = ""
            ' Only codCivil filters the delete. A code that matches no row still commits and
            ' returns True.
            sql = "DELETE FROM EstadoCivil WHERE codCivil = " & codEstadoCivil & ""
            sqlComando.CommandText = sql
            sqlComando.ExecuteNonQuery()

            myTrans.Commit()
            Return (True)
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarEstadoCivil")
            Catch excepcionRollback As SqlException
                If (myTrans.Connection IsNot Nothing) Then
                    Return (False)
                End If
            End Try
            Return (False)
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    Public Function Modificar(ByVal NUMCivil As String, ByVal DESCivil As String, ByVal CodUSU As Long, _
                        ByVal Codigo_De_Empresa As Long) As Boolean

        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim sqlComando As SqlCommand = cnn.CreateCommand

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarEstadoCivil")

        sqlComando.Connection = cnn
        sqlComando.Transaction = myTrans

        Try
            sql = ""

            ' The row is found by NumCivil and company, not by codCivil. Zero or several matching
            ' rows still count as success.
            sql = "UPDATE EstadoCivil " & _
                  "SET DesCivil = @DesCivil, CODUSUARIO = " & CodUSU.ToString & ", " & _
                  "FECGRA = GETDATE ()  WHERE NumCivil = @NumCivil and CodEmpresa = " & Codigo_De_Empresa.ToString & " "

            sqlComando.CommandText = sql
            sqlComando.Parameters.AddWithValue("@DesCivil", If(DESCivil, ""))
            sqlComando.Parameters.AddWithValue("@NumCivil", If(NUMCivil, ""))
            sqlComando.ExecuteNonQuery()

            myTrans.Commit()
            Return (True)
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarEstadoCivil")
            Catch excepcionRollback As SqlException
                If (myTrans.Connection IsNot Nothing) Then
                    Return (False)
                End If

            End Try
            Return (False)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""

        ' Returns only the codes for one company, ordered by NumCivil. A caller can step through
        ' these codes and pass each one to DsRecorrerDescripcion.
        sql = "SELECT codCivil FROM EstadoCivil WHERE CodEmpresa = " & Codigo_De_Empresa.ToString & " ORDER BY NumCivil"
        Try
            da = New SqlDataAdapter(sql, cnn)
            ds = New DataSet
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        ' If Fill throws, the exception propagates after Cerrar runs, and nothing is returned.
        Return (ds)
    End Function

    Public Function DsRecorrerDescripcion(ByVal Codigo_De_EstadoCivil As Long, ByVal CODEMPRESA As Long) As DataSet

        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""

        ' Both columns are right-trimmed, so padding from fixed-width storage doesn't reach the
        ' caller. The row is selected by code alone.
        sql = "SELECT RTRIM(E.NUMCivil) AS NUMCivil, RTRIM(E.DESCivil) AS DESCivil " & _
               " FROM EstadoCivil E WHERE  E.CODCivil = " & Codigo_De_EstadoCivil.ToString & " "

        Try
            da = New SqlDataAdapter(sql, cnn)
            ds = New DataSet
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return (ds)
    End Function
End Class
