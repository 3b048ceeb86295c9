' Writes and reads rows of the CuentaBancaria table for one company. Insertar, Modificar and
' Eliminar follow the same steps. Each opens a connection through BD.ABD, starts a named
' ReadCommitted transaction and runs one statement. It then hands that same command to the audit
' call and commits. Any exception leads to a rollback and False, and Finally closes the
' connection. The two DsRecorrer functions fill a DataSet without a transaction: one lists account
' number and bank code for a company, the other loads one account with its type, currency, bank
' and optional ledger account.
Imports System.Data.SqlClient
Imports System.Globalization


Public Class SentCuentaBancaria
  
    Private sql As String
    Private sentfuncion As New Funcion.Funcion
    Private auditoria As New VelneLin.Auditoria
    Private cmd As System.Data.SqlClient.SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    ''' <summary>
    ''' cnn and myTrans are replaced on every call, and the write methods read myTrans again in
    ''' their Catch blocks. They therefore rely on no other call on this instance replacing it in
    ''' between.
    ''' </summary>
    Private myTrans As SqlTransaction
    Private strFecha As String
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha, b As Date

    Public Function Insertar(ByVal numcuenta As String, ByVal CodTipoCuenta As Long, ByVal CodPlanCuenta As String, ByVal CodMoneda As Long, ByVal CodBanco As Long, ByVal descripcion As String, ByVal FECHAAPERTURA As Date, ByVal SaldoMinimo As Long, ByVal tipocuenta As String, ByVal plancuenta As String, ByVal codusuario As Integer, ByVal codempresa As Integer) As Boolean
        ' Zero means no ledger account. The string "NULL" is then spliced unquoted into the SQL,
        ' so the column gets SQL NULL, while "15" would be spliced as 15. CDbl runs before the
        ' Try, so a non-numeric or empty value throws to the caller before any connection is
        ' opened.
        If CDbl(CodPlanCuenta) = 0 Then
            CodPlanCuenta = "NULL"
        End If
        cnn = New SqlConnection
        Dim conexionBD As New BD.ABD
        cnn = conexionBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = CStr(b)
        
        ' Rollback in the Catch below uses this transaction name. The command is bound to the
        ' transaction, so every statement run through cmd belongs to it.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CuentaBancariaInsertar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "INSERT INTO CuentaBancaria " _
                & "(numcuenta, codtipocuenta, codplancuenta, codmoneda, codbanco, descripcion, fechaapertura, saldominimo, codusuario, codempresa,  fecgra) " _
                & " VALUES ( @numcuenta , " & CodTipoCuenta & ", " & CodPlanCuenta & ", " & CodMoneda & " , " & CodBanco & ", @descripcion, @fechaapertura, " & SaldoMinimo _
                & ",  " & codusuario & " , " & codempresa & ", GETDATE ())"
            cmd.CommandText = sql
            ' If() turns Nothing into an empty string, because AddWithValue with Nothing leaves
            ' the parameter without a value and the statement would fail.
            cmd.Parameters.AddWithValue("@numcuenta", If(numcuenta, ""))
            cmd.Parameters.AddWithValue("@descripcion", If(descripcion, ""))
            cmd.Parameters.AddWithValue("@fechaapertura", FECHAAPERTURA)
            cmd.ExecuteNonQuery()
            ' Empties the collection so the command reaches the audit call without the insert's
            ' parameters.
            cmd.Parameters.Clear()

            ' The audit call receives the transactional command. The arguments 1, 0, 0 here differ
            ' from Modificar (0, 1, 0) and Eliminar (0, 0, 1). If the call throws, the Catch also
            ' rolls back the insert.
            auditoria.InsertarTabla("Cuenta Bancaria", numcuenta, descripcion & " Tipo de Cuenta = " & tipocuenta & " Plan de Cuenta = " & plancuenta, 1, 0, 0, codusuario, codempresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' If the rollback itself fails while the transaction still has a connection, the
            ' function returns False quietly. Only when Connection is Nothing is the rollback
            ' error shown in a message box before falling through to False.
            Try
                myTrans.Rollback("CuentaBancariaInsertar")
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If

                MsgBox(ex2.Message, MsgBoxStyle.Critical, "Error en SQL")

            End Try
            Return False
        Finally
            ' Runs on every exit, including the early Return False inside the Catch.
            conexionBD.Cerrar(cnn)
        End Try
    End Function

    Public Function Eliminar(ByVal valor_del_nro_de_cuenta As String, ByVal valor_codigo_banco As Long, ByVal numcuenta As String, ByVal descripcion As String, ByVal tipocuenta As String, ByVal plancuenta As String, ByVal codusuario As Long, ByVal CODEMPRESA As Integer) As Boolean
        cnn = New SqlConnection
        Dim conexionBD As New BD.ABD
        cnn = conexionBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = CStr(b)
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CuentaBancariaEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' Rows are matched on account number, bank and company, while the audit below records
            ' numcuenta rather than this key. The row count is not checked, so a delete that
            ' matches no row still commits, audits and returns True.
            sql = "DELETE FROM CuentaBancaria WHERE NUMCUENTA = @numcuenta AND CODBANCO = " & valor_codigo_banco & " AND CODEMPRESA = " & CODEMPRESA & ""
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numcuenta", If(valor_del_nro_de_cuenta, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Cuenta Bancaria", numcuenta, descripcion & " Tipo de Cuenta = " & tipocuenta & " Plan de Cuenta = " & plancuenta, 0, 0, 1, codusuario, CODEMPRESA, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("CuentaBancariaEliminar")
            Catch ex2 As System.Data.SqlClient.SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            conexionBD.Cerrar(cnn)
        End Try
    End Function

    Public Function Modificar(ByVal numcuenta As String, ByVal codtipocuenta As Long, ByVal codplancuenta As String, ByVal codmoneda As Long, ByVal codbanco1 As Long, ByVal Descripcion As String, ByVal Fechaapertura As Date, ByVal saldominimo As Long, ByVal tipocuenta As String, ByVal plancuenta As String, ByVal codusuario As Long, ByVal codempresa As Long) As Boolean
        ' Uses the same zero-to-NULL mapping as Insertar, and likewise a non-numeric value throws
        ' to the caller before any connection is opened.
        If CDbl(codplancuenta) = 0 Then
            codplancuenta = "NULL"
        End If
        cnn = New SqlConnection
        Dim conexionBD As New BD.ABD
        cnn = conexionBD.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = CStr(b)
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CuentaBancariaModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        
        Try
            sql = ""
            ' codbanco is set to the same value the WHERE matches on, so this update never moves
            ' an account to another bank, and only rows of the given company match.
            sql = "UPDATE CuentaBancaria " _
                & "SET CODUSUARIO = " & codusuario & ", " _
                & "CODEMPRESA = " & codempresa & ", " _
                & "codtipocuenta = " & codtipocuenta & ", " _
                & "codplancuenta = " & codplancuenta & ", " _
                & "codmoneda = " & codmoneda & ", " _
                & "codbanco = " & codbanco1 & ", " _
                & " descripcion = @descripcion , fechaapertura = @fechaapertura, saldominimo = " & saldominimo & ",  FECGRA = GETDATE ()  WHERE numcuenta = @numcuenta AND Codbanco = " & codbanco1 & " AND CODEMPRESA = " & codempresa & " "
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@descripcion", If(Descripcion, ""))
            cmd.Parameters.AddWithValue("@numcuenta", If(numcuenta, ""))
            cmd.Parameters.AddWithValue("@fechaapertura", Fechaapertura)
            ' As in Eliminar, an update that matches no row still leads to the audit, the commit
            ' and True.
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Cuenta Bancaria", numcuenta, Descripcion & " Tipo de Cuenta = " & tipocuenta & " Plan de Cuenta = " & plancuenta, 0, 1, 0, codusuario, codempresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("CuentaBancariaModificar")
            Catch ex2 As System.Data.SqlClient.SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            conexionBD.Cerrar(cnn)
        End Try
    End Function

    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim conexionBD As New BD.ABD
        cnn = conexionBD.Abrir
        da = New SqlDataAdapter
        ' Returns every account of the company as a trimmed account number plus bank code. This
        ' pair, within a company, is the key Modificar, Eliminar and DsRecorrerDescripcion match
        ' on.
        da = New SqlDataAdapter("SELECT RTRIM(NUMCUENTA) As NUMCUENTA, codbanco FROM CUENTABANCARIA WHERE CODEMPRESA = " & cod_empresa & "", cnn)
        ds = New DataSet
        Try
            ' Cerrar runs even if Fill throws; the exception then propagates and no DataSet is
            ' returned.
            da.Fill(ds)
        Finally
            conexionBD.Cerrar(cnn)
        End Try
        Return ds

    End Function
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_busqueda2 As Long, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim conexionBD As New BD.ABD
        cnn = conexionBD.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' The comma joins act as inner joins, so an account whose type, currency or bank row is
        ' missing yields no row. The three ledger subqueries give NULL when codplancuenta is NULL,
        ' as Insertar stores for 0, and isnull turns that into an empty string. The cast cuts each
        ' ledger value to 40 characters. FECHAAPERTURA comes back as text in style 103,
        ' dd/mm/yyyy.
        sql = " SELECT RTRIM(CB.NUMCUENTA) AS NUMCUENTA, rtrim(TC.CODTIPOCUENTA) AS CODTIPOCUENTA," _
            & " rtrim(TC.DESTIPOCUENTA) AS DESTIPOCUENTA," _
            & " rtrim(TC.NUMTIPOCUENTA) AS NUMTIPOCUENTA," _
            & " isnull(rtrim(cast((SELECT RTRIM(PLA.CODPLANCUENTA) AS CodPlanCuenta" _
            & " FROM PLANCUENTAS PLA WHERE cb.Codplancuenta = PLA.CODPLANCUENTA" _
            & " AND PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS CODPLANCUENTA, isnull(rtrim(cast((SELECT RTRIM(PLA.NUMPLANCUENTA) AS NumPlanCuenta" _
            & " FROM PLANCUENTAS PLA WHERE cb.Codplancuenta = PLA.CODPLANCUENTA" _
            & " AND PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS NUMPLANCUENTA, isnull(rtrim(cast((SELECT RTRIM(PLA.DESPLANCUENTA) AS DesPlanCuenta" _
            & " FROM PLANCUENTAS PLA WHERE cb.Codplancuenta = PLA.CODPLANCUENTA" _
            & " AND PLA.CODEMPRESA = " & codigo_empresa & ") as varchar(40))),'') AS DESPLANCUENTA, " _
            & "rtrim(M.CODMONEDA) AS CODMONEDA, rtrim(M.DESMONEDA) AS DESMONEDA, rtrim(M.NUMMONEDA) AS NUMMONEDA, " _
            & "rtrim(B.CODBANCO) AS CODBANCO, rtrim(B.DESBANCO) AS DESBANCO, rtrim(B.NUMBANCO) AS NUMBANCO, " _
            & "rtrim(CB.DESCRIPCION) AS DESCRIPCION, CONVERT(VARCHAR(10),CB.FECHAAPERTURA,103) AS FECHAAPERTURA,(CB.SALDOMINIMO)" _
            & " AS SALDOMINIMO FROM TipoCuenta TC, CuentaBancaria CB, Moneda M, Banco B WHERE(CB.NUMCUENTA= @numcuenta And CB.CODBANCO = " & codigo_busqueda2 & " AND " _
            & " CB.CODEMPRESA = '" & codigo_empresa & "') AND TC.CODTIPOCUENTA = CB.CODTIPOCUENTA AND CB.CODMONEDA = M.CODMONEDA AND B.CODBANCO = CB.CODBANCO "
        da = New SqlDataAdapter(sql, cnn)
        ' Nothing is coalesced to an empty string here, as in the write methods, so the parameter
        ' always has a value.
        da.SelectCommand.Parameters.AddWithValue("@numcuenta", If(codigo_de_busqueda, ""))
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            conexionBD.Cerrar(cnn)
        End Try
        Return ds

    End Function


End Class
