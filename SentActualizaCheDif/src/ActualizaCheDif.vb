' Runs parameterized SQL Server queries and commands against the DEBITOS and BANCO tables. Each
' method opens its own connection through BD.ABD.Abrir and releases it with Cerrar in a Finally
' block. Actualiza lists debited, non-annulled debits for a company within a due-date range.
' DsRecorrerCodigo and DsRecorrerDescripcion read BANCO rows, while Eliminar and Modificar change
' BANCO inside a named ReadCommitted transaction. Every method overwrites the shared fields cnn,
' da, ds, sql and myTrans, so one instance must not serve overlapping calls.
Imports System.Data.SqlClient

Imports BD.ABD
Imports Funcion.Funcion

Public Class ActualizaCheDif
    Private sql As String
    Private sql1 As String
    Private sentFuncion As New Funcion.Funcion()

    Private cmd As SqlClient.SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlClient.SqlDataAdapter
    Private cnn As SqlClient.SqlConnection
    Private myTrans As SqlTransaction
    Private strFecha As String
    ''' <summary>
    ''' Eliminar and Modificar use this culture to format Now as text and parse it back into b, then
    ''' store the result as text in strFecha.
    ''' </summary>
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha, b As DateTime

    ''' <summary>
    ''' Returns a DataSet with one table of trimmed CODDEBITO and CODBANCO values.
    ''' </summary>
    Public Function Actualiza(ByVal NUMBANCO As String, ByVal NUMCUENTA As String, ByVal DFECHAVENC As String, ByVal HFECHAVENC As String, ByVal CODUSUARIO As Integer, ByVal CODEMPRESA As Integer) As DataSet

        cnn = New SqlClient.SqlConnection
        Dim a As New BD.ABD
        cnn = a.Abrir
        da = New SqlClient.SqlDataAdapter

        ' "999" means every bank: the bank and account filters are left out of the query. For
        ' example, NUMBANCO "999" returns debits from all accounts of CODEMPRESA that fall in the
        ' date range.
        If Not NUMBANCO = "999" Then
            sql = ""
            sql = "SELECT RTRIM(B.CODDEBITO) AS CODDEBITO, RTRIM(B.CODBANCO) as CODBANCO " & _
                    " FROM DEBITOS B WHERE ISNULL(B.ANULADO,0 ) = 0 " & _
                  " AND CODBANCO = @NUMBANCO" & _
                  " AND NUMCUENTA = @NUMCUENTA" & _
                  " AND CAST(B.FECHAVENCIMIENTO AS DATETIME) >= CAST(@DFECHAVENC AS DATETIME)" & _
                  " AND CAST(B.FECHAVENCIMIENTO AS DATETIME) <= CAST(@HFECHAVENC AS DATETIME)" & _
                  " AND CODEMPRESA = @CODEMPRESA AND DEBITADO = 1"


        Else
            ' Both date bounds are inclusive. The server casts the string parameters to DATETIME,
            ' so they must be in a form the session's date settings accept.
            sql = "SELECT RTRIM(B.CODDEBITO) AS CODDEBITO, RTRIM(B.CODBANCO) as CODBANCO " & _
                    " FROM DEBITOS B WHERE ISNULL(B.ANULADO,0 ) = 0 " & _
                  " AND CAST(B.FECHAVENCIMIENTO AS DATETIME) >= CAST(@DFECHAVENC AS DATETIME)" & _
                  " AND CAST(B.FECHAVENCIMIENTO AS DATETIME) <= CAST(@HFECHAVENC AS DATETIME)" & _
                  " AND CODEMPRESA = @CODEMPRESA AND DEBITADO = 1"

        End If
        da = New SqlClient.SqlDataAdapter(sql, cnn)
        ' This check must match the one that chose the query text, since @NUMBANCO and @NUMCUENTA
        ' exist only in the filtered query.
        If Not NUMBANCO = "999" Then
            ' If(...,"") turns Nothing into an empty string, so the parameter always has a value.
            da.SelectCommand.Parameters.AddWithValue("@NUMBANCO", If(NUMBANCO, ""))
            da.SelectCommand.Parameters.AddWithValue("@NUMCUENTA", If(NUMCUENTA, ""))
        End If
        da.SelectCommand.Parameters.AddWithValue("@DFECHAVENC", If(DFECHAVENC, ""))
        da.SelectCommand.Parameters.AddWithValue("@HFECHAVENC", If(HFECHAVENC, ""))
        da.SelectCommand.Parameters.AddWithValue("@CODEMPRESA", CODEMPRESA)
        ds = New DataSet
        ' If Fill throws, the exception reaches the caller, but the connection is still closed
        ' first.
        Try
            da.Fill(ds)
        Finally
            a.Cerrar(cnn)
        End Try
        Actualiza = ds
    End Function

    ''' <summary>
    ''' Returns True once the commit succeeds, even when no row matched, because the affected-row
    ''' count is not checked.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As String, ByVal CODEMPRESA As Integer) As Boolean
        cnn = New SqlClient.SqlConnection
        Dim a As New BD.ABD
        cnn = a.Abrir
        Dim cmd As SqlClient.SqlCommand
        cmd = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = CDate(b)
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "BANCOEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "DELETE FROM BANCO " & _
                 "WHERE NUMBANCO = @NUMBANCO AND CODEMPRESA = @CODEMPRESA"
            cmd.CommandText = sql
            ' A Nothing key makes Trim throw inside the Try, so the call rolls back and returns
            ' False.
            cmd.Parameters.AddWithValue("@NUMBANCO", valor_de_la_clave_primaria.Trim)
            cmd.Parameters.AddWithValue("@CODEMPRESA", CODEMPRESA)
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Eliminar = True
        Catch ex As Exception
            Try
                myTrans.Rollback("BancoEliminar")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Eliminar = False
                End If
            End Try
            Eliminar = False
        Finally
            a.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Updates the descriptive columns of one bank and stamps FECGRA with the server time.
    ''' CODEMPRESA appears in both SET and WHERE, so it keeps its value.
    ''' </summary>
    Public Function Modificar(ByVal NUMBANCO As String, ByVal DESBANCO As String, ByVal DIRECCION As String, ByVal TELEFONO As String, ByVal WEB As String, ByVal EMAIL As String, ByVal CODUSUARIO As Integer, ByVal codempresa As Integer) As Boolean
        cnn = New SqlClient.SqlConnection
        Dim a As New BD.ABD
        cnn = a.Abrir
        Dim cmd As SqlClient.SqlCommand
        cmd = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = CDate(b)
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "BancoModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            sql = "UPDATE Banco" & _
                " SET DESBANCO = @DESBANCO," & _
                " DIRECCION = @DIRECCION," & _
                " TELEFONO = @TELEFONO," & _
                " WEB = @WEB," & _
                " EMAIL = @EMAIL" & _
                ", FECGRA = GETDATE(), CODUSUARIO = @CODUSUARIO, CODEMPRESA = @CODEMPRESA" & _
                " WHERE NUMBANCO = @NUMBANCO AND CODEMPRESA = @CODEMPRESA"
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@DESBANCO", If(DESBANCO, ""))
            cmd.Parameters.AddWithValue("@DIRECCION", If(DIRECCION, ""))
            cmd.Parameters.AddWithValue("@TELEFONO", If(TELEFONO, ""))
            cmd.Parameters.AddWithValue("@WEB", If(WEB, ""))
            cmd.Parameters.AddWithValue("@EMAIL", If(EMAIL, ""))
            ' CStr sends the user code as a string parameter, and the server converts it to the
            ' column's type.
            cmd.Parameters.AddWithValue("@CODUSUARIO", CStr(CODUSUARIO))
            cmd.Parameters.AddWithValue("@CODEMPRESA", codempresa)
            cmd.Parameters.AddWithValue("@NUMBANCO", If(NUMBANCO, ""))
            cmd.ExecuteNonQuery()
            ' Returns True after the commit even if no row matched NUMBANCO and company.
            myTrans.Commit()
            Modificar = True
        Catch ex As Exception
            Try
                myTrans.Rollback("BancoModificar")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Modificar = False
                End If
            End Try
            Modificar = False
        Finally
            a.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Lists the CODBANCO of every bank for the company. The Long argument goes to the server as a
    ''' bigint parameter.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlClient.SqlConnection
        Dim a As New BD.ABD
        cnn = a.Abrir
        da = New SqlClient.SqlDataAdapter
        ' This local variable hides the sql field, so the field keeps its previous text.
        Dim sql As String
        sql = "SELECT CODBANCO AS CODBANCO FROM BANCO WHERE CODEMPRESA = @CODEMPRESA"
        da = New SqlClient.SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@CODEMPRESA", cod_empresa)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            a.Cerrar(cnn)
        End Try
        DsRecorrerCodigo = ds
    End Function
    ''' <summary>
    ''' Looks banks up by CODBANCO and returns trimmed detail columns. When nothing matches, the
    ''' DataSet holds an empty table rather than Nothing.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlClient.SqlConnection
        Dim a As New BD.ABD
        cnn = a.Abrir
        da = New SqlClient.SqlDataAdapter
        sql = ""
        sql = "SELECT RTRIM(B.NUMBANCO) as NUMBANCO, rtrim(B.DESBANCO) as DESBANCO, rtrim(B.DIRECCION) as DIRECCION, " & _
                " RTRIM(B.TELEFONO) AS TELEFONO, RTRIM(B.WEB) AS WEB, RTRIM(B.EMAIL)AS EMAIL" & _
                " FROM BANCO B WHERE CODBANCO = @CODBANCO AND CODEMPRESA = @CODEMPRESA "
        da = New SqlClient.SqlDataAdapter(sql, cnn)
        ' A Nothing search code is sent as an empty string.
        da.SelectCommand.Parameters.AddWithValue("@CODBANCO", If(codigo_de_busqueda, ""))
        da.SelectCommand.Parameters.AddWithValue("@CODEMPRESA", codigo_empresa)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            a.Cerrar(cnn)
        End Try
        DsRecorrerDescripcion = ds
    End Function
End Class
