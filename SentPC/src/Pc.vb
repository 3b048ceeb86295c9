' Keeps the PC table, whose rows are keyed by IP and company. Insertar, Modificar and Eliminar
' each get an open connection from ser.Abrir. Each runs one statement inside a named ReadCommitted
' transaction and hands the same command to auditoria.InsertarTabla before committing. The two
' DsRecorrer methods fill a DataSet with either every IP of a company or a single PC joined to its
' branch. Every method stores its connection, SQL text, transaction or DataSet in the class
' fields, so each call overwrites what the previous call left there.
Imports System.Data.SqlClient
Imports System.Globalization
Public Class PC
    Private sql As String
    Private cmd As SqlCommand
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    Private ser As New BD.ABD
    Private max As New Funcion.Funcion
    Private sentFuncion As New Funcion.Funcion
    Private sentFuncion2 As New Funcion.Cadenas
    Private auditoria As New VelneLin.Auditoria
    Private codA As Long
    Private ds As DataSet
    Private myTrans As SqlClient.SqlTransaction
    Private strFecha As String
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha As Date
    Private b As Date
    '*************** INSERTAR ******************

    Public Function Insertar(ByVal Codigo_Ip As String, ByVal Descripcion_Pc As String, ByVal Nombre_Pc As String, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long, ByVal Codigo_Sucursal As Long) As Boolean
        cnn = New SqlConnection
        ' The new SqlConnection is discarded and replaced by the one ser.Abrir returns. That
        ' connection must already be open, because BeginTransaction is called on it right away.
        cnn = ser.Abrir
        Dim com As SqlCommand = cnn.CreateCommand

        ' The name given here is the same one Rollback uses below, so the rollback targets this
        ' transaction.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarPc")

        com.Connection = cnn
        com.Transaction = myTrans
        Try
            sql = ""
            ' The numeric codes are Long values, so they are concatenated into the SQL as plain
            ' digits. The text values go in as parameters. FECGRA takes the server clock through
            ' GETDATE().
            sql = "INSERT INTO PC(CODUSUARIO, CODEMPRESA,CODSUCURSAL, IP, NOMBRE, DESCRIPCION, FECGRA) VALUES (" & _
Codigo_De_Usuario & ", " & _
Codigo_De_Empresa & ", " & _
Codigo_Sucursal & ", " & _
"@IP, " & _
"@NOMBRE, " & _
"@DESCRIPCION, " & _
"GETDATE())"

            com.CommandText = sql
            ' If(x, String.Empty) turns Nothing into an empty string. A missing IP, name or
            ' description is therefore stored as "" rather than left as a null parameter value.
            com.Parameters.AddWithValue("@IP", If(Codigo_Ip, String.Empty))
            com.Parameters.AddWithValue("@NOMBRE", If(Nombre_Pc, String.Empty))
            com.Parameters.AddWithValue("@DESCRIPCION", If(Descripcion_Pc, String.Empty))
            com.ExecuteNonQuery()
            ' The audit call receives com, which is bound to myTrans, before the commit. Its three
            ' numeric flags are 1,0,0 here, 0,1,0 in Modificar and 0,0,1 in Eliminar.
            auditoria.InsertarTabla("Pc", "Ip/Nro." & "Máquina = " & Codigo_Ip & " Nombre = " & Nombre_Pc, " Descripcion = " & Descripcion_Pc, 1, 0, 0, Codigo_De_Usuario, Codigo_De_Empresa, com)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' Any failure ends in False. A SqlException thrown by Rollback is caught and also
            ' yields False, while any other exception type from Rollback would propagate to the
            ' caller.
            Try
                myTrans.Rollback("InsertarPc")
            Catch SERerror As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Finally runs after either Return, so the connection is handed to ser.Cerrar on both
            ' success and failure.
            ser.Cerrar(cnn)
        End Try
    End Function

    '*************** ELIMINAR ******************

    Public Function Eliminar(ByVal Codigo_De_Pc As String, ByVal Codigo_de_Empresa As Long, ByVal codigo_ip As String, ByVal nombre_pc As String, ByVal descripcion_pc As String, ByVal codigo_de_usuario As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim com As SqlCommand = cnn.CreateCommand

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarPc")

        com.Connection = cnn
        com.Transaction = myTrans
        Try
            sql = ""
            ' The row to delete is chosen by Codigo_De_Pc, while the audit text is built from the
            ' separate codigo_ip, nombre_pc and descripcion_pc arguments. The row count from
            ' ExecuteNonQuery is ignored, so deleting nothing still commits and returns True.
            sql = "DELETE FROM PC WHERE IP = @IP AND CODEMPRESA = " & Codigo_de_Empresa & ""
            com.CommandText = sql
            com.Parameters.AddWithValue("@IP", If(Codigo_De_Pc, String.Empty))
            com.ExecuteNonQuery()
            auditoria.InsertarTabla("Pc", "Ip/Nro." & "Máquina = " & codigo_ip & " Nombre = " & nombre_pc, " Descripcion = " & descripcion_pc, 0, 0, 1, codigo_de_usuario, Codigo_de_Empresa, com)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("EliminarPc")
            Catch SERerror As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    '*************** MODIFICAR ******************

    Public Function Modificar(ByVal Codigo_De_Pc As String, ByVal Nombre_De_Pc As String, ByVal Descripcion_De_Pc As String, ByVal Codigo_De_Usuario As Long, ByVal Codigo_De_Empresa As Long, ByVal Codigo_Sucursal As Long) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir
        Dim com As SqlCommand = cnn.CreateCommand

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarPc")

        com.Connection = cnn
        com.Transaction = myTrans
        Try
            sql = ""
            ' The row is found by IP and company, and neither of those columns is changed. Only
            ' the description, name, user, branch and FECGRA are rewritten.
            sql = "UPDATE PC SET " & _
 "DESCRIPCION = @DESCRIPCION, " & _
 "NOMBRE = @NOMBRE, " & _
 "CODUSUARIO = " & Codigo_De_Usuario & ", " & _
 "CODSUCURSAL = " & Codigo_Sucursal & ", " & _
 "FECGRA = GETDATE () " & _
 "WHERE IP = @IP and CodEmpresa = " & Codigo_De_Empresa & " "
            com.CommandText = sql
            com.Parameters.AddWithValue("@DESCRIPCION", If(Descripcion_De_Pc, String.Empty))
            com.Parameters.AddWithValue("@NOMBRE", If(Nombre_De_Pc, String.Empty))
            com.Parameters.AddWithValue("@IP", If(Codigo_De_Pc, String.Empty))
            com.ExecuteNonQuery()
            auditoria.InsertarTabla("Pc", "Ip/Nro." & "Máquina = " & Codigo_De_Pc & " Nombre = " & Nombre_De_Pc, " Descripcion = " & Descripcion_De_Pc, 0, 1, 0, Codigo_De_Usuario, Codigo_De_Empresa, com)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ModificarPc")
            Catch SERerror As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    '*************** RECORRER POR CODIGO ****************

    Public Function DsRecorrerCodigo(ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""

        ' RTRIM strips trailing blanks, so a stored 'PC01   ' comes back as 'PC01'. ORDER BY sorts
        ' the IPs as text.
        sql = "SELECT RTRIM(IP) as IP " & _
        "FROM PC" & _
        " WHERE CODEMPRESA = " & Codigo_De_Empresa & _
        " ORDER BY IP"
        da = New SqlDataAdapter(sql, cnn)
        ' There is no Catch here, so a failed Fill reaches the caller, though Finally still closes
        ' the connection. The returned ds is the class field, which the next query call replaces.
        Try
            ds = New DataSet
            da.Fill(ds)
            Return ds
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    '*************** RECORRER POR DESCRIPCION ****************

    Public Function DsRecorrerDescripcion(ByVal Codigo_De_Pc As String, ByVal Codigo_De_Empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""

        ' The WHERE clause works as an inner join. A row is returned only when P.CODSUCURSAL
        ' matches a SUCURSAL row, so a PC with a null or unmatched branch gives an empty table.
        sql = "SELECT RTRIM(P.IP) as IP, RTRIM(P.NOMBRE) as NOMBRE, RTRIM(P.DESCRIPCION) as DESCRIPCION, isnull(P.CODSUCURSAL,0) as codsucursal, RTRIM(S.DESSUCURSAL) AS DESSUCURSAL, RTRIM(S.NUMSUCURSAL) AS NUMSUCURSAL " & _
        "FROM PC P, SUCURSAL S" & _
        " WHERE P.IP = @IP AND P.CodEmpresa = " & Codigo_De_Empresa & " AND P.CODSUCURSAL = S.CODSUCURSAL"
        da = New SqlDataAdapter(sql, cnn)
        ' The IP is bound on the adapter's SelectCommand so Fill sends it with the query.
        da.SelectCommand.Parameters.AddWithValue("@IP", If(Codigo_De_Pc, String.Empty))
        Try
            ds = New DataSet
            da.Fill(ds)
            Return ds
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

End Class
