' Inserts, updates, deletes and looks up TipoDebito rows, each scoped by a company code. Insertar,
' Eliminar and Modificar follow the same path: they open a connection through BD.ABD and start a
' named ReadCommitted transaction. They then run their statement and an audit row on the same
' command and commit. On any exception they roll back, and the Finally block closes the
' connection. When the incoming priority is 1 and ExistePrioridad reports an existing one,
' EstablerPrioridad runs on that command before the write. Modificarpriori performs a similar
' priority reset on its own, without a transaction.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Globalization

Public Class SentTipoDebito
    '***************************************************************
    'Instanciamos los objetos de la capa SAD de acceso a datos
    '***************************************************************
#Region "Variables"
    Private sql As String
    ''' <summary>
    ''' Shared helper whose Maximo, ExistePrioridad and EstablerPrioridad calls supply the next code
    ''' and the single-priority handling for the write methods.
    ''' </summary>
    Private sentFuncion As New Funcion.Funcion
    Private auditoria As New VelneLin.Auditoria
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    ''' <summary>
    ''' Every method assigns a new connection here, and this field, like sql, da and ds, is
    ''' overwritten on each call.
    ''' </summary>
    Private cnn As SqlConnection
    Private myTrans As SqlTransaction
    Private strFecha As String
    ''' <summary>
    ''' Used only to format and re-parse the current time into b.
    ''' </summary>
    Private formato As New CultureInfo("es-PY", True)
    Private fecha As Date, b As Date
#End Region
    Public Function Insertar(ByVal numTipoDebito As String, _
                             ByVal desTipoDebito As String, _
                             ByVal CodPlanCuenta As String, _
                             ByVal prioridad As String, _
                             ByVal imprimecheque As String, _
                             ByVal plancuenta As String, _
                             ByVal usugra As Integer, _
                             ByVal codempresa As Integer) As Integer

        Dim ABD As New BD.ABD
        Dim cmd As SqlCommand
        cnn = New SqlConnection
        cnn = ABD.Abrir
        cmd = cnn.CreateCommand()
        Dim ID_valor_generado_automaticamente As Long

        ' The new key is the current maximum plus one; for example, a Maximo result of 7 gives
        ' code 8.
        ID_valor_generado_automaticamente = sentFuncion.Maximo("codTipoDebito", "TipoDebito") + 1
        ' Only reached when Maximo returned -1, which would otherwise produce a key of 0.
        If ID_valor_generado_automaticamente = 0 Then ID_valor_generado_automaticamente = 1
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b
        ' The name given here must match the one passed to Rollback in the Catch block.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoDebitoInsertar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        ' CDbl means "1" or "1.0" both count as priority 1; any other numeric value skips the
        ' reset.
        If CDbl(prioridad) = 1 Then
            ' The reset runs on cmd, inside myTrans, so a rollback of the insert below undoes it.
            If sentFuncion.ExistePrioridad("TipoDebito", "CODTipoDebito", codempresa, "codempresa", "prioridad") = True Then
                sentFuncion.EstablerPrioridad("TipoDebito", usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", cmd)
            End If
        End If
        ' "0" means no plan account, and the "NULL" marker is turned into DBNull at the parameter.
        ' Only "0" is mapped here, whereas Modificar also maps an empty string.
        If CodPlanCuenta = "0" Then
            CodPlanCuenta = "NULL"
        End If
        Try
            sql = ""
            ' The generated code, user and company are concatenated as numbers. The text values
            ' travel as parameters, and FECGRA comes from the server clock.
            sql = "INSERT INTO TipoDebito " & _
                "(codTipoDebito, numTipoDebito, codplancuenta, desTipoDebito, CODUSUARIO, CODEMPRESA, PRIORIDAD, IMPRIMECHEQUE, FECGRA) " & _
                " " & _
                "VALUES (" & ID_valor_generado_automaticamente & ", " & _
                "@numTipoDebito, " & _
                "@CodPlanCuenta, " & _
                "@desTipoDebito, " & _
                usugra & "," & _
                codempresa & ",@prioridad, @imprimecheque, getdate ())"
            cmd.CommandText = sql
            ' If(x, "") stores a Nothing argument as an empty string rather than leaving the
            ' parameter without a value.
            cmd.Parameters.AddWithValue("@numTipoDebito", If(numTipoDebito, ""))
            cmd.Parameters.AddWithValue("@CodPlanCuenta", IIf(CodPlanCuenta = "NULL", DBNull.Value, CodPlanCuenta))
            cmd.Parameters.AddWithValue("@desTipoDebito", If(desTipoDebito, ""))
            cmd.Parameters.AddWithValue("@prioridad", prioridad)
            cmd.Parameters.AddWithValue("@imprimecheque", imprimecheque)
            cmd.ExecuteNonQuery()
            ' Clearing leaves cmd without these parameters before it is handed to the audit call
            ' within the same transaction.
            cmd.Parameters.Clear()
            'Seteamos para que inserte en la tabla auditoria
            auditoria.InsertarTabla("Tipo de Débito", numTipoDebito, desTipoDebito & " Plan de Cuenta = " & plancuenta, 1, 0, 0, usugra, codempresa, cmd)
            '****************************************************************************************************************
            myTrans.Commit()
            ' Generated codes are at least 1, so a nonzero result means success and 0 means
            ' failure.
            Return ID_valor_generado_automaticamente
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                ' Rolls back the statement above, the audit row and any priority reset made on
                ' cmd.
                myTrans.Rollback("TipoDebitoInsertar")
            Catch ex2 As SqlException
                ' Whether or not the rollback itself fails, the caller receives 0.
                If Not myTrans.Connection Is Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ' Runs on every path, including after a Return inside Try.
            ABD.Cerrar(cnn)
        End Try

    End Function
    ''' <summary>
    ''' Returns True after the delete and its audit row commit, and False after rolling back on any
    ''' exception.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Long, _
                              ByVal numtipodebito As String, _
                              ByVal destipodebito As String, _
                              ByVal plancuenta As String, _
                              ByVal usugra As Long, _
                              ByVal codempresa As Long) As Boolean

        Dim ABD As New BD.ABD
        Dim cmd As SqlCommand
        cnn = New SqlConnection
        cnn = ABD.Abrir()
        cmd = cnn.CreateCommand()

        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoDebitoEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Filters on the code alone, whereas Modificar also filters on the company.
            sql = "DELETE FROM TipoDebito WHERE codTipoDebito = " & valor_de_la_clave_primaria & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            '***************************************************************************************************
            'Seteamos para que inserte en la tabla auditoria
            auditoria.InsertarTabla("Tipo de Débito", numtipodebito, destipodebito & " Plan de Cuenta = " & plancuenta, 0, 0, 1, usugra, codempresa, cmd)
            '***************************************************************************************************
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("TipoDebitoEliminar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ABD.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Returns -1 on success and 0 on failure, so the result reads as True or False when converted
    ''' to Boolean.
    ''' </summary>
    Public Function Modificar(ByVal CodTipoDebito As Long, _
                             ByVal desTipoDebito As String, _
                              ByVal CodPlanCuenta As String, _
                             ByVal prioridad As String, _
                             ByVal imprimecheque As String, _
                              ByVal numtipodebito As String, _
                             ByVal plancuenta As String, _
                             ByVal usugra As Integer, _
                             ByVal codempresa As Integer) As Integer

        Dim ABD As New BD.ABD
        Dim cmd As SqlCommand
        cnn = New SqlConnection
        cnn = ABD.Abrir
        cmd = cnn.CreateCommand()
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoDebitoModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        ' Same rule as in Insertar: only a numeric value of 1 triggers the existing-priority
        ' check.
        If CDbl(prioridad) = 1 Then
            ' As in Insertar, the priority reset runs inside this transaction.
            If sentFuncion.ExistePrioridad("TipoDebito", "CODTipoDebito", codempresa, "codempresa", "prioridad") = True Then
                sentFuncion.EstablerPrioridad("TipoDebito", usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", cmd)
            End If
        End If
        Try
            ' Both "0" and an empty string clear the plan account to NULL.
            If CodPlanCuenta = "0" Or CodPlanCuenta = "" Then
                CodPlanCuenta = "NULL"
            End If
            sql = ""
            ' The WHERE clause requires both the code and the company to match. A code belonging
            ' to another company updates nothing, yet the audit row is still written and -1 is
            ' returned.
            sql = "UPDATE TipoDebito SET desTipoDebito=@desTipoDebito, CODUSUARIO=" & usugra & ", CODEMPRESA=" & codempresa & _
                  ", PRIORIDAD = @prioridad, IMPRIMECHEQUE = @imprimecheque,  FECGRA = GETDATE (), CODPLANCUENTA = @CodPlanCuenta WHERE codTipoDebito=" & CodTipoDebito & _
                   " AND CODEMPRESA = " & codempresa & ""
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@desTipoDebito", If(desTipoDebito, ""))
            cmd.Parameters.AddWithValue("@prioridad", prioridad)
            cmd.Parameters.AddWithValue("@imprimecheque", imprimecheque)
            ' IIf evaluates both branches, but both are plain values here.
            cmd.Parameters.AddWithValue("@CodPlanCuenta", IIf(CodPlanCuenta = "NULL", DBNull.Value, CodPlanCuenta))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            '***************************************************************************************************
            'Seteamos para que inserte en la tabla auditoria
            auditoria.InsertarTabla("Tipo de Débito", numtipodebito, desTipoDebito & " Plan de Cuenta = " & plancuenta, 0, 1, 0, usugra, codempresa, cmd)
            '***************************************************************************************************
            myTrans.Commit()
            Return -1
        Catch ex As Exception
            Try
                myTrans.Rollback("TipoDebitoModificar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ABD.Cerrar(cnn)
        End Try

    End Function
    ''' <summary>
    ''' Returns one table holding only the codes for the company, which is empty when the company
    ''' has none.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet

        Dim ABD As New BD.ABD
        cnn = New SqlConnection
        cnn = ABD.Abrir
        da = New SqlDataAdapter
        ' No ORDER BY is given, so row order is whatever the server returns.
        da = New SqlDataAdapter("SELECT codTipoDebito " & _
        "FROM TipoDebito WHERE CODEMPRESA = " & cod_empresa & "", cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ABD.Cerrar(cnn)
        End Try
        Return ds

    End Function
    ''' <summary>
    ''' Returns at most one row for the code within the company, with the plan account fields
    ''' resolved from PLANCUENTAS.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Long) As DataSet

        Dim ABD As New BD.ABD
        cnn = New SqlConnection
        cnn = ABD.Abrir
        da = New SqlDataAdapter

        '******************************************************************************************************
        sql = ""
        ' Each correlated subquery looks up one plan account column. A null codplancuenta, or no
        ' matching account for the company, yields '' through ISNULL, and values longer than 40
        ' characters are cut by the varchar(40) cast.
        sql = "SELECT " & _
              "rtrim(T.numTipoDebito) as numTipoDebito, " & _
              "rtrim(T.desTipoDebito) as desTipoDebito, " & _
              "isnull(rtrim(cast((SELECT RTRIM(PLA.CODPLANCUENTA) AS CodPlanCuenta FROM PLANCUENTAS PLA WHERE T.Codplancuenta = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS CODPLANCUENTA, " & _
              "isnull(rtrim(cast((SELECT RTRIM(PLA.NUMPLANCUENTA) AS NumPlanCuenta FROM PLANCUENTAS PLA WHERE T.Codplancuenta = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS NUMPLANCUENTA, " & _
              "isnull(rtrim(cast((SELECT RTRIM(PLA.DESPLANCUENTA) AS DesPlanCuenta FROM PLANCUENTAS PLA WHERE T.Codplancuenta = PLA.CODPLANCUENTA AND PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS DESPLANCUENTA, " & _
              "T.PRIORIDAD, " & _
              "isnull(T.IMPRIMECHEQUE,0)AS IMPRIMECHEQUE " & _
              "FROM TipoDebito T" & _
              " WHERE T.codTipoDebito = " & codigo_de_busqueda & " AND T.CODEMPRESA = " & codigo_empresa & ""
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        Try
            ' The connection is closed even when Fill throws, and the exception still reaches the
            ' caller.
            da.Fill(ds)
        Finally
            ABD.Cerrar(cnn)
        End Try
        Return ds
    End Function
    'para modifiar la prioidad
    Public Function Modificarpriori(ByVal cod_Usuario As Integer, ByVal cod_empresa As Integer) As Boolean

        Dim ABD As New BD.ABD
        cnn = New SqlConnection
        cnn = ABD.Abrir

        b = Now
        strFecha = b
        Dim valor As String = "0"
        Dim valor2 As String = "1"
        Try
            sql = ""
            ' FECGRA is set with GETDATE(), as in the other methods.
            sql = "UPDATE TipoDebito SET CODUSUARIO = '" & cod_Usuario & "', FECGRA = GETDATE ()" & _
            ", PRIORIDAD = '" & valor & "' WHERE PRIORIDAD = '" & valor2 & "' AND CODEMPRESA = " & cod_empresa & " "
            cmd = New SqlCommand(sql, cnn)
            cmd.ExecuteNonQuery()
        Catch
            ' Any failure yields False. Otherwise the result is True, even when no row had
            ' priority 1.
            Return False
        Finally
            ABD.Cerrar(cnn)
        End Try
        Return True
    End Function
End Class
