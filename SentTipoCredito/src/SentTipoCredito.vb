' Runs create, update, delete and query operations on the TipoCredito table through ADO.NET,
' opening each connection with ABD.Abrir and closing it with ABD.Cerrar in a Finally block.
' Insertar, Modificar and Eliminar each use one named ReadCommitted transaction that covers the
' data change and its Auditoria.InsertarTabla record, and commit only after both. A priority value
' of 1 first clears any existing priority-1 row of the same company, so a company keeps at most
' one such row. Modificarpriori does the same reset on its own, outside any transaction.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports BD
Imports VelneLin
Imports Funcion

Public Class SentTipoCredito
    Dim sql As String
    Dim sentFuncion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria

    'Conexiones....
    Dim cmd As SqlCommand
    ''' <summary>
    ''' ds, da and cnn are class-level and reassigned on every call, so they only hold the objects
    ''' from the most recent call.
    ''' </summary>
    Dim ds As DataSet
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim cnn As SqlConnection
    Dim myTrans As SqlTransaction

    Dim strFecha As String
    Dim formato As New System.Globalization.CultureInfo("es-PY", True)
    Dim fecha As Date
    Dim fechaActual As Date

#Region "Metodos Generados"

#Region "Insertar"

    Function Insertar(ByVal numTipoCredito As String, _
    ByVal desTipoCredito As String, ByVal CodPlanCuenta As String, ByVal prioridad As String, ByVal plancuenta As String, _
    ByVal usugra As Integer, ByVal codempresa As Integer) As Integer

        cnn = New SqlConnection
        Dim obj As New ABD

        cnn = obj.Abrir()

        Dim comando As SqlCommand = cnn.CreateCommand()
        ' The new key is the value Maximo returns for codTipoCredito plus one; for example, "5"
        ' gives 6.
        Dim codigo As Long = CLng(sentFuncion.Maximo("codTipoCredito", "TipoCredito")) + 1

        ' This is only reached when Maximo returns -1, and it keeps the first key at 1.
        If codigo = 0 Then codigo = 1
        fechaActual = Now
        strFecha = fechaActual
        ' The rollback in the Catch uses this same transaction name.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoCreditoInsertar")

        comando.Connection = cnn
        comando.Transaction = myTrans

        Try
        ' Only one type per company may carry priority 1. The reset runs before the insert, on
        ' comando and inside myTrans.
        If CDbl(prioridad) = 1 Then
            If sentFuncion.ExistePrioridad("TipoCredito", "CODTipoCredito", codempresa, "codempresa", "prioridad") = True Then
                sentFuncion.EstablerPrioridad("TipoCredito", usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", comando)
            End If
        End If

        ' "0" marks a missing plan account, and parameter @codPlanCuenta turns it into DBNull. For
        ' example, "0" is stored as NULL and "12" is stored as "12".
        If CodPlanCuenta = "0" Then
            CodPlanCuenta = "NULL"
        End If

            sql = ""
            ' codigo, usugra and codempresa are typed numbers and are concatenated directly. The
            ' text fields go in as parameters, and FECGRA comes from the server clock.
            sql = "INSERT INTO TipoCredito (codTipoCredito, numTipoCredito, codplancuenta, desTipoCredito, CODUSUARIO, CODEMPRESA, PRIORIDAD, FECGRA) " & _
                   " VALUES (" & codigo & ", @numTipoCredito, @codPlanCuenta, @desTipoCredito, " & usugra & "," & codempresa & ", @prioridad, getdate ())"

            comando.CommandText = sql
            ' A Nothing description or number is stored as an empty string rather than NULL.
            comando.Parameters.AddWithValue("@numTipoCredito", If(numTipoCredito, ""))
            comando.Parameters.AddWithValue("@codPlanCuenta", If(CodPlanCuenta = "NULL", CObj(DBNull.Value), CObj(CodPlanCuenta)))
            comando.Parameters.AddWithValue("@desTipoCredito", If(desTipoCredito, ""))
            comando.Parameters.AddWithValue("@prioridad", prioridad)
            comando.ExecuteNonQuery()
            ' The parameters are cleared so that the audit call gets comando back with no leftover
            ' parameters.
            comando.Parameters.Clear()

            ' The audit runs on comando, which carries myTrans, before Commit, so a failing audit
            ' also undoes the insert. Its three flags are 1,0,0 here, 0,1,0 in Modificar and 0,0,1
            ' in Eliminar.
            auditoria.InsertarTabla("Tipo de Crédito", numTipoCredito, desTipoCredito & " Plan de Cuenta = " & plancuenta, 1, 0, 0, usugra, codempresa, comando)
            myTrans.Commit()
            ' On success the caller gets the new key. On any failure the caller gets 0.
            Insertar = CInt(codigo)

        Catch ex As Exception
            Try
                ' A failed rollback is swallowed, and the result is still 0.
                myTrans.Rollback("TipoCreditoInsertar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Insertar = 0
                End If
            End Try
            Insertar = 0
        Finally
            obj.Cerrar(cnn)
        End Try

    End Function

#End Region

#Region "Eliminar"
    ''' <summary>
    ''' Returns True on success and False on any failure, including a failed audit.
    ''' </summary>
    Function Eliminar(ByVal valor_de_la_clave_primaria As Long, ByVal numtipocredito As String, ByVal destipocredito As String, _
    ByVal plancuenta As String, ByVal codusuario As Long, ByVal codempresa As Long) As Boolean

        cnn = New SqlConnection
        Dim obj As New ABD
        cnn = obj.Abrir()

        Dim comando As SqlCommand = cnn.CreateCommand()
        fechaActual = Now
        strFecha = fechaActual
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoCreditoEliminar")

        comando.Connection = cnn
        comando.Transaction = myTrans

        Try
            sql = ""
            ' Rows are matched by key only, with no company filter. The other arguments serve only
            ' the audit record.
            sql = "DELETE FROM TIPOCREDITO " & _
                  "WHERE codtipocredito = " & valor_de_la_clave_primaria & ""
            comando.CommandText = sql
            comando.ExecuteNonQuery()

            auditoria.InsertarTabla("Tipo de Crédito", numtipocredito, destipocredito & " Plan de Cuenta = " & plancuenta, 0, 0, 1, codusuario, codempresa, comando)
            myTrans.Commit()
            Eliminar = True

        Catch ex As Exception
            Try
                myTrans.Rollback("TipoCreditoEliminar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Eliminar = False
                End If
            End Try
            Eliminar = False
        Finally
            obj.Cerrar(cnn)
        End Try

    End Function
#End Region

#Region "Modificar"
    ''' <summary>
    ''' Returns -1 on success and 0 on failure, and the new key is never returned.
    ''' </summary>
    Function Modificar(ByVal numtipocredito As String, ByVal destipocredito As String, ByVal CodPlanCuenta As String, ByVal prioridad As String, ByVal plancuenta As String, ByVal usugra As Integer, ByVal codempresa As Integer) As Integer
        cnn = New SqlConnection
        Dim obj As New ABD
        cnn = obj.Abrir()

        Dim comando As SqlCommand = cnn.CreateCommand()
        fechaActual = Now
        strFecha = fechaActual
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoCreditoModificar")

        comando.Connection = cnn
        comando.Transaction = myTrans

        Try
        ' This clears the company's current priority before the update, inside myTrans, exactly
        ' as in Insertar.
        If CDbl(prioridad) = 1 Then
            If sentFuncion.ExistePrioridad("TIPOCREDITO", "CODTIPOCREDITO", codempresa, "codempresa", "prioridad") = True Then
                sentFuncion.EstablerPrioridad("TipoCredito", usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", comando)
            End If
        End If


            If CodPlanCuenta = "0" Then
                CodPlanCuenta = "NULL"
            End If

            sql = ""
            ' Rows are found by numtipocredito within the company rather than by key. CODEMPRESA
            ' is rewritten with the value it already has, and if nothing matches, the audit still
            ' runs and -1 is returned.
            sql = "UPDATE TIPOCREDITO SET " & _
                  "destipocredito=@desTipoCredito, " & _
                  "CODUSUARIO=" & usugra & ", " & _
                  "CODEMPRESA=" & codempresa & ", " & _
                  "PRIORIDAD = @prioridad" & _
                  ", FECGRA = GETDATE (), " & _
                  "CODPLANCUENTA = @codPlanCuenta" & _
                  " WHERE numtipocredito=@numTipoCredito " & _
                  "AND CODEMPRESA = " & codempresa & ""
            comando.CommandText = sql
            comando.Parameters.AddWithValue("@desTipoCredito", If(destipocredito, ""))
            comando.Parameters.AddWithValue("@prioridad", prioridad)
            comando.Parameters.AddWithValue("@codPlanCuenta", If(CodPlanCuenta = "NULL", CObj(DBNull.Value), CObj(CodPlanCuenta)))
            comando.Parameters.AddWithValue("@numTipoCredito", If(numtipocredito, ""))
            comando.ExecuteNonQuery()
            comando.Parameters.Clear()

            auditoria.InsertarTabla("Tipo de Crédito", numtipocredito, destipocredito & " Plan de Cuenta = " & plancuenta, 0, 1, 0, usugra, codempresa, comando)
            myTrans.Commit()
            ' -1 is the Integer value of True in VB.
            Modificar = -1

        Catch ex As Exception
            Try
                myTrans.Rollback("TipoCreditoModificar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Modificar = 0
                End If
            End Try
            Modificar = 0
        Finally
            obj.Cerrar(cnn)
        End Try
    End Function
#End Region

#Region "DsRecorrer"
    ''' <summary>
    ''' Returns every codtipocredito of the company in one table. There is no Catch, so query errors
    ''' reach the caller after the connection closes.
    ''' </summary>
    Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim obj As New ABD
        cnn = obj.Abrir()
        da = New SqlDataAdapter
        Try
            da = New SqlDataAdapter("SELECT codtipocredito FROM TIPOCREDITO WHERE CODEMPRESA = " & cod_empresa & "", cnn)
            ds = New DataSet
            da.Fill(ds)
            DsRecorrerCodigo = ds
        Finally
            obj.Cerrar(cnn)
        End Try
    End Function
#End Region

#Region "DsRecorrerDescripcion"
    Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim obj As New ABD
        cnn = obj.Abrir()
        da = New SqlDataAdapter
        sql = ""
        ' Each plan-account column is a correlated subquery on PLANCUENTAS limited to the same
        ' company and cast to varchar(40). If there is no matching account, ISNULL makes all three
        ' columns '' instead of NULL.
        sql = "SELECT rtrim(T.numtipocredito) as numtipocredito, " & _
                "rtrim(T.destipocredito) as destipocredito, " & _
                "isnull(rtrim(cast((SELECT RTRIM(PLA.CODPLANCUENTA) AS CodPlanCuenta " & _
                              "FROM PLANCUENTAS PLA " & _
                              "WHERE T.Codplancuenta = PLA.CODPLANCUENTA AND " & _
                              "PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS CODPLANCUENTA, " & _
                "isnull(rtrim(cast((SELECT RTRIM(PLA.NUMPLANCUENTA) AS NumPlanCuenta " & _
                              "FROM PLANCUENTAS PLA " & _
                              "WHERE T.Codplancuenta = PLA.CODPLANCUENTA AND " & _
                              "PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS NUMPLANCUENTA, " & _
                "isnull(rtrim(cast((SELECT RTRIM(PLA.DESPLANCUENTA) AS DesPlanCuenta " & _
                              "FROM PLANCUENTAS PLA " & _
                              "WHERE T.Codplancuenta = PLA.CODPLANCUENTA AND " & _
                              "PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS DESPLANCUENTA, " & _
                "T.PRIORIDAD " & _
                "FROM TIPOCREDITO T " & _
                "WHERE T.codtipocredito = " & codigo_de_busqueda & " AND T.CODEMPRESA = " & codigo_empresa & ""
        ' If the key does not exist for the company, the DataSet holds an empty table.
        Try
            da = New SqlDataAdapter(sql, cnn)
            ds = New DataSet
            da.Fill(ds)
            DsRecorrerDescripcion = ds
        Finally
            obj.Cerrar(cnn)
        End Try
    End Function
#End Region

#Region "Modificar Prioridad"

    ''' <summary>
    ''' Returns True whenever the update runs, even when no row had priority 1. It returns False
    ''' only when an exception is thrown.
    ''' </summary>
    Function Modificarpriori(ByVal cod_Usuario As Integer, ByVal cod_empresa As Integer) As Boolean
        cnn = New SqlConnection
        Dim obj As New ABD
        cnn = obj.Abrir()
        fechaActual = Now
        strFecha = fechaActual

        Dim prioriinsertar As String = "0"
        Dim beforeprio As String = "1"
        Try
            sql = ""
            ' This uses the current user and GETDATE(), as the other methods do.
            sql = "UPDATE TIPOCREDITO SET " & _
                    "CODUSUARIO = '" & cod_Usuario & "', " & _
                    "FECGRA = GETDATE (), " & _
                    "PRIORIDAD = '" & prioriinsertar & "' " & _
                    "WHERE PRIORIDAD = '" & beforeprio & "' AND " & _
                    "CODEMPRESA = " & cod_empresa & " "
            ' The command runs without a transaction, so the reset commits on its own.
            cmd = New SqlCommand(sql, cnn)
            cmd.ExecuteNonQuery()
        Catch
            Return False
        Finally
            obj.Cerrar(cnn)
        End Try

        Return True

    End Function
#End Region

#End Region

End Class
