' Reads, deletes, updates and inserts rows of the BILLETES table for one company. Each public
' method opens its own connection through BD.ABD and closes it with abd.Cerrar. The two read
' methods fill a DataSet with a plain select: one lists codes, the other joins a note to its
' currency row. The three write methods run their statement and then an audit row through
' VelneLin.Auditoria on the same SqlCommand, inside a named ReadCommitted transaction, so the
' change and its audit record commit or roll back together. The connection, adapter, dataset and
' transaction live in fields that every call overwrites, so calls on one instance should not
' overlap.
Option Strict Off
Option Explicit On 
Imports System.Data.SqlClient

Public Class SentDesglose
    Private sql As String
    Private sentFuncion As New Funcion.Funcion
    Private auditoria As New VelneLin.Auditoria
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    Private myTrans As SqlTransaction
    Private strFecha As String
    ''' <summary>
    ''' The es-PY culture, with user overrides allowed, is used by the write methods to format Now
    ''' into a string and parse it back into b and strFecha.
    ''' </summary>
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha As Date
    Private b As DateTime

    ''' <summary>
    ''' Returns every codbillete of the company. If the fill fails, the message is shown and the
    ''' dataset is returned anyway, possibly empty. The Finally closes the connection on both paths.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal cod_empresa As Int64) As DataSet
        cnn = New SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        da = New SqlDataAdapter
        da = New SqlDataAdapter("SELECT codbillete FROM BILLETES WHERE CODEMPRESA = " & cod_empresa & "", cnn)
        ds = New DataSet

        Try

            da.Fill(ds)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            abd.Cerrar(cnn)
        End Try
        Return ds
    End Function


    ''' <summary>
    ''' Fetches the note matching both code and company. The LEFT OUTER JOIN keeps a note whose
    ''' CODMONEDA has no MONEDA row, and its DESMONEDA and NUMMONEDA then come back null. ISNULL
    ''' turns a null CODMONEDA into 0. With no Try here, an exception from Fill reaches the caller
    ''' before abd.Cerrar runs.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Int64, ByVal codigo_empresa As Int64) As DataSet
        cnn = New SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir

        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT RTRIM(M.DESMONEDA) AS DESMONEDA, " & _
              "RTRIM(B.NUMBILLETE) AS NUMBILLETE, " & _
              "RTRIM(M.NUMMONEDA) AS NUMMONEDA, " & _
              "RTRIM(B.DESBILLETE) AS DESBILLETE, " & _
              "RTRIM(B.IMPORTE) AS IMPORTE, " & _
              "ISNULL(B.CODMONEDA, 0) AS MONEDA " & _
              "FROM BILLETES B LEFT OUTER JOIN MONEDA M " & _
              "ON B.CODMONEDA = M.CODMONEDA " & _
              "WHERE B.CODBILLETE = " & codigo_de_busqueda & "  AND B.CODEMPRESA = " & codigo_empresa & ""
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        abd.Cerrar(cnn)
        Return ds
    End Function

#Region "ELIMINAR"

    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Int64, ByVal numbillete As String, ByVal desbillete As String, ByVal codusuario As Int64, ByVal codempresa As Int64) As Boolean
        cnn = New SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b

        ' The name given to the transaction here is the one passed to Rollback below.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoBilleteEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' The row is matched by CODBILLETE only. numbillete and desbillete are used just for
            ' the audit record.
            sql = "DELETE FROM BILLETES WHERE CODBILLETE = " & valor_de_la_clave_primaria & ""
            cmd.CommandText = sql
            'ejecuta
            cmd.ExecuteNonQuery()
            'audita
            auditoria.InsertarTabla("Denominación de Billetes", numbillete, desbillete, 0, 0, 1, codusuario, codempresa, cmd)
            ' Commit happens only after the audit insert has also succeeded. Of the three flag
            ' arguments, Insertar sets the first to 1, Modificar the second and this method the
            ' third.
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' Any failure, including one in the audit insert, rolls back the delete. A
            ' SqlException from Rollback itself is swallowed, and False is returned on every
            ' failure path.
            Try
                myTrans.Rollback("TipoBilleteEliminar")
            Catch ex1 As SqlException
                If Not myTrans.Connection Is Nothing Then

                    Return False
                End If
            End Try
            Return False
        Finally
            abd.Cerrar(cnn)
        End Try
    End Function

#End Region

#Region "MODIFICAR"

    ''' <summary>
    ''' Updates the row found by NUMBILLETE and company. desbillete is written into both DESBILLETE
    ''' and DESCRIPCION, and monto into both IMPORTE and MONTO. The affected-row count is not
    ''' checked, so True comes back even when no row matched.
    ''' </summary>
    Public Function Modificar( _
                              ByVal numbillete As String, _
                              ByVal desbillete As String, _
                              ByVal monto As String, _
                              ByVal moneda As String, _
                              ByVal usugra As Integer, _
                              ByVal codempresa As Integer) As Boolean
        cnn = New SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoBilleteModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "UPDATE BILLETES SET DESBILLETE = @desbillete, DESCRIPCION = @desbillete" & _
                  ", CODUSUARIO= " & usugra & _
                  ", CODEMPRESA=" & codempresa & _
                  ", CODMONEDA = @moneda" & _
                  ", IMPORTE = @monto, MONTO = @monto" & _
                  ", FECGRA = GETDATE () " & _
                  "WHERE NUMBILLETE = @numbillete AND CODEMPRESA = " & codempresa & ""
            cmd.CommandText = sql
            ' A null desbillete or numbillete is sent as an empty string through If(value, "").
            cmd.Parameters.AddWithValue("@desbillete", If(desbillete, ""))
            cmd.Parameters.AddWithValue("@moneda", moneda)
            cmd.Parameters.AddWithValue("@monto", monto)
            cmd.Parameters.AddWithValue("@numbillete", If(numbillete, ""))
            'ejecuta
            cmd.ExecuteNonQuery()
            ' Clearing the parameters hands cmd, still bound to the transaction, to the audit call
            ' with an empty parameter collection.
            cmd.Parameters.Clear()
            'Audita
            auditoria.InsertarTabla("Denominación de Billetes", numbillete, desbillete, 0, 1, 0, usugra, codempresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("TipoBilleteModificar")
            Catch ex1 As SqlException
                If Not myTrans.Connection Is Nothing Then

                    Return False
                End If
            End Try
            Return False
        Finally
            abd.Cerrar(cnn)
        End Try
    End Function

#End Region

#Region "INSERTAR"

    ''' <summary>
    ''' Returns the new CODBILLETE on success and 0 on any failure.
    ''' </summary>
    Public Function Insertar( _
                            ByVal numbillete As String, _
                            ByVal desbillete As String, _
                            ByVal monto As String, _
                            ByVal moneda As String, _
                            ByVal usugra As Integer, _
                            ByVal codempresa As Integer) As Integer
        cnn = New SqlConnection
        Dim abd As New BD.ABD
        Dim x As Long
        cnn = abd.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        ' The key is the current maximum codbillete plus one, read before the transaction begins.
        ' For example, a maximum of 41 gives the new row 42.
        x = sentFuncion.Maximo("codbillete", "billetes") + 1
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoBilleteInsertar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "INSERT INTO BILLETES (CODBILLETE, NUMBILLETE, DESBILLETE, IMPORTE, DESCRIPCION, MONTO, CODMONEDA, " & _
                  "CODUSUARIO, CODEMPRESA, FECGRA) " & _
                  " VALUES (" & x & ", @numbillete, @desbillete, @monto, @desbillete, @monto" & _
                  ",  @moneda," & usugra & "," & codempresa & _
                  ", getdate ())"

            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numbillete", If(numbillete, ""))
            cmd.Parameters.AddWithValue("@desbillete", If(desbillete, ""))
            cmd.Parameters.AddWithValue("@monto", monto)
            cmd.Parameters.AddWithValue("@moneda", moneda)
            cmd.ExecuteNonQuery()
            ' The four insert parameters are removed before cmd is reused for the audit row in the
            ' same transaction.
            cmd.Parameters.Clear()

            auditoria.InsertarTabla("Denominación de Billetes", numbillete, desbillete, 1, 0, 0, usugra, codempresa, cmd)
            myTrans.Commit()

            Return x
        Catch ex As Exception
            Try
                ' Unlike Modificar and Eliminar, the error text is shown to the user before the
                ' rollback. A SqlException raised by Rollback is swallowed and 0 is returned.
                MsgBox(ex.ToString)
                myTrans.Rollback("TipoBilleteInsertar")
            Catch ex1 As SqlException
                If Not myTrans.Connection Is Nothing Then

                    Return 0
                End If
            End Try
            Return 0
        Finally
            abd.Cerrar(cnn)
        End Try
    End Function

#End Region

End Class
