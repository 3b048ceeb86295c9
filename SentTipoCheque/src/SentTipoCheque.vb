' Keeps the TIPOCHEQUE table of cheque types for one company. Insertar, Modificar and Eliminar
' each open their own connection through ABD, start a named ReadCommitted transaction, and run the
' data change and the audit row on one command, so both commit or roll back together. Insertar and
' Modificar first clear any existing priority for the company when the new row asks for priority
' 1. The two DsRecorrer functions are read-only queries that return a DataSet and close the
' connection right after Fill.
Imports System.Globalization
Imports BD
Imports System.Data.SqlClient
Imports VelneLin.Auditoria
Imports Funcion
Public Class SentTipoCheque
    'Declaramos las VARIABLES !!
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
    Private formato As CultureInfo = New CultureInfo("es-PY", True)
    ''' <summary>
    ''' Each method reassigns these fields when it starts, so they only hold the connection,
    ''' transaction or adapter of the most recent call on this instance.
    ''' </summary>
    Private fecha, b As Date

    Public Function Insertar(ByVal numtipocheque As String, ByVal destipocheque As String, ByVal prioridad As String, ByVal usugra As Integer, ByVal codempresa As Integer) As Integer

        cnn = New SqlConnection
        Dim ABD As New BD.ABD 'establece conexion sql
        cnn = ABD.Abrir  'invoca a funcion Abrir en la clase ABD
        Dim cmd As SqlCommand = cnn.CreateCommand
        'Fin de conexion con sql


        Dim valor_maximo_codigo_tabla As Long

        ' Maximo is called through sentFuncion and not through this command, so the next code
        ' (current maximum plus one) is read before the transaction exists.
        valor_maximo_codigo_tabla = sentFuncion.Maximo("codtipocheque", "tipocheque") + 1 'averigua codigo maximo en la tabla
        ' Formatting Now with the es-PY general pattern and parsing it back gives a date with
        ' whole seconds only.
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "TipoChequeInsertar")

        cmd.Connection = cnn
        cmd.Transaction = myTrans

        ' CDbl accepts text such as "1" or "1.0" in the current culture. A non-numeric prioridad
        ' throws here, before the Try, so the exception reaches the caller instead of returning 0.
        If CDbl(prioridad) = 1 Then 'SI PRIORIDAD = 1 CAMBIA A CERO
            If sentFuncion.ExistePrioridad("TIPOCHEQUE", "CODTIPOCHEQUE", codempresa, "codempresa", "prioridad") Then
                ' Gets the transactional command, so the priority reset commits or rolls back with
                ' the insert.
                sentFuncion.EstablerPrioridad("TIPOCHEQUE", usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", cmd)
            End If
        End If

        Try
            sql = ""
            sql = "INSERT INTO TIPOCHEQUE (codtipocheque, numtipocheque, destipocheque, CODUSUARIO, CODEMPRESA, PRIORIDAD, FECGRA)  VALUES (" & CStr(valor_maximo_codigo_tabla) & ", @numtipocheque, @destipocheque, " & usugra & "," & codempresa & ", @prioridad, getdate ())"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numtipocheque", If(numtipocheque, ""))
            cmd.Parameters.AddWithValue("@destipocheque", If(destipocheque, ""))
            cmd.Parameters.AddWithValue("@prioridad", If(prioridad, ""))
            cmd.ExecuteNonQuery()
            ' Clearing the parameters leaves the shared command empty for the audit call, which
            ' reuses it inside the same transaction. The flag triple 1,0,0 is what Insertar
            ' passes, while Modificar passes 0,1,0 and Eliminar passes 0,0,1.
            cmd.Parameters.Clear()

            'Auditoria
            auditoria.InsertarTabla("Tipo de Cheque", numtipocheque, destipocheque, 1, 0, 0, usugra, codempresa, cmd)
            'Fin Auditoria

            myTrans.Commit()
            ' The caller gets the new codtipocheque. A return value of 0 means the insert or the
            ' audit failed.
            Return CInt(valor_maximo_codigo_tabla)
        Catch ex As Exception
            Try
                myTrans.Rollback("TipoChequeInsertar")
            Catch ex2 As SqlException
                ' Both branches return 0, so a failed rollback gives the same result as a
                ' successful one.
                If Not myTrans.Connection Is Nothing Then Return 0
            End Try
            Return 0
        Finally
            ABD.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' The row is deleted by its numeric key. numtipocheque and destipocheque are used only for the
    ''' audit entry.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Long, ByVal numtipocheque As String, ByVal destipocheque As String, ByVal codusuario As Long, ByVal codempresa As String) As Boolean

        cnn = New SqlConnection
        Dim ABD As New BD.ABD 'establece conexion sql
        cnn = ABD.Abrir  'invoca a funcion Abrir en la clase ABD
        Dim cmd As SqlCommand = cnn.CreateCommand
        'Fin de conexion con sql

        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "TipoChequeEliminar")

        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "DELETE FROM TIPOCHEQUE WHERE codtipocheque = " & CStr(valor_de_la_clave_primaria) & ""


            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            'Auditoria
            auditoria.InsertarTabla("Tipo de Cheque", numtipocheque, destipocheque, 0, 0, 1, codusuario, codempresa, cmd)
            'Fin Auditoria

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("TipoChequeEliminar")
            Catch ex2 As SqlException
                ' Both paths return False, whether or not the rollback itself succeeded.
                If Not myTrans.Connection Is Nothing Then Return False
            End Try
            Return False
        Finally
            ABD.Cerrar(cnn)
        End Try
    End Function

   ''' <summary>
   ''' This method finds the row by numtipocheque and company, not by codtipocheque, so the type
   ''' number cannot be changed here.
   ''' </summary>
   Public Function Modificar(ByVal numtipocheque As String, ByVal destipocheque As String, ByVal prioridad As String, ByVal usugra As Integer, ByVal codempresa As Integer) As Boolean

        cnn = New SqlConnection
        Dim ABD As New BD.ABD 'establece conexion sql
        cnn = ABD.Abrir  'invoca a funcion Abrir en la clase ABD
        Dim cmd As SqlCommand = cnn.CreateCommand
        'Fin de conexion con sql

        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "TipoChequeModificar")

        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            ' Unlike Insertar, the priority check is inside the Try, so a non-numeric prioridad is
            ' shown in a message box instead of being thrown to the caller.
            If CDbl(prioridad) = 1 Then 'SI PRIORIDAD = 1 CAMBIA A CERO
                If sentFuncion.ExistePrioridad("TIPOCHEQUE", "CODTIPOCHEQUE", codempresa, "codempresa", "prioridad") Then
                    sentFuncion.EstablerPrioridad("TIPOCHEQUE", usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", cmd)
                End If
            End If

            sql = ""
            sql = "UPDATE TIPOCHEQUE " & _
                    "SET destipocheque=@destipocheque, CODUSUARIO=" & usugra & ", CODEMPRESA=" & codempresa & _
                    ", PRIORIDAD = @prioridad, " & _
                    "FECGRA = GETDATE () " & _
                    "WHERE numtipocheque=@numtipocheque AND CODEMPRESA = " & codempresa & ""

            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@destipocheque", If(destipocheque, ""))
            cmd.Parameters.AddWithValue("@prioridad", If(prioridad, ""))
            cmd.Parameters.AddWithValue("@numtipocheque", If(numtipocheque, ""))
            cmd.ExecuteNonQuery()
            ' Same cleanup as in Insertar, so the audit call starts with an empty parameter list.
            cmd.Parameters.Clear()

            'Auditoria
            auditoria.InsertarTabla("Tipo de Cheque", numtipocheque, destipocheque, 0, 1, 0, usugra, codempresa, cmd)
            'Fin Auditoria

            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' After the message box, control reaches End Function without a Return, so the Boolean
            ' result is False. No explicit rollback runs.
            MsgBox(ex.ToString())
        Finally
            ABD.Cerrar(cnn)
        End Try
    End Function

    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet

        cnn = New SqlConnection
        Dim ABD As New BD.ABD 'establece conexion sql
        cnn = ABD.Abrir  'invoca a funcion Abrir en la clase ABD


        da = New SqlDataAdapter
        ' Gives one table with a single column holding every codtipocheque of the company. A
        ' company with no rows yields an empty table, not Nothing.
        da = New SqlDataAdapter("SELECT codtipocheque FROM TIPOCHEQUE WHERE CODEMPRESA = " & cod_empresa & "", cnn)

        ds = New DataSet
        da.Fill(ds)

        ABD.Cerrar(cnn)

        Return ds

    End Function

    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim ABD As New BD.ABD 'establece conexion sql
        cnn = ABD.Abrir  'invoca a funcion Abrir en la clase ABD


        da = New SqlDataAdapter

        sql = ""
        ' rtrim removes trailing padding, and the aliases keep the original column names. For
        ' example, "CH  " comes back as "CH". If no row matches both the code and the company, the
        ' table has zero rows.
        sql = "SELECT rtrim(numtipocheque) as numtipocheque, rtrim(destipocheque) as destipocheque, PRIORIDAD FROM TIPOCHEQUE WHERE codtipocheque = " & codigo_de_busqueda & " AND CODEMPRESA = " & codigo_empresa & ""
        da = New SqlDataAdapter(sql, cnn)

        ds = New DataSet
        da.Fill(ds)

        ABD.Cerrar(cnn)
        Return ds

    End Function

End Class
