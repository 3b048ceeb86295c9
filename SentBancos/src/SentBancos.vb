' Inserts, updates, deletes and reads rows of the BANCO table, always within one company code.
' Each write method opens its own connection through BD.ABD and starts a named ReadCommitted
' transaction. It then runs its statement and an audit row through auditoria.InsertarTabla on the
' same command, so both commit or roll back together, and closes the connection in Finally. The
' two read methods fill a new DataSet and close the connection before returning it. Connection,
' transaction, adapter and DataSet sit in instance fields that every call overwrites.
Imports System

Public Class SentBancos
    Private sql As String
    Private sentFuncion As Funcion.Funcion
    Private auditoria As VelneLin.Auditoria
    Private cmd As System.Data.SqlClient.SqlCommand
    Private ds As System.Data.DataSet
    Private dr As System.Data.SqlClient.SqlDataReader
    Private da As System.Data.SqlClient.SqlDataAdapter
    Private cnn As System.Data.SqlClient.SqlConnection
    Private myTrans As System.Data.SqlClient.SqlTransaction
    Private strFecha As String
    Private formato As System.Globalization.CultureInfo
    Private fecha As Date
    Private b As Date

    Public Sub New()
        sentFuncion = New Funcion.Funcion
        auditoria = New VelneLin.Auditoria
        ' The second argument lets user overrides of the es-PY settings apply; the culture is used
        ' only to turn Now into text and back.
        formato = New System.Globalization.CultureInfo("es-PY", True)
    End Sub
    Public Function Insertar(ByVal NUMBANCO As String, ByVal DESBANCO As String, ByVal DIRECCION As String, ByVal TELEFONO As String, ByVal WEB As String, ByVal EMAIL As String, ByVal CODUSUARIO As Integer, ByVal codempresa As Integer) As Boolean
        cnn = New System.Data.SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As System.Data.SqlClient.SqlCommand
        cmd = cnn.CreateCommand
        ' The new key is one more than what sentFuncion.Maximo returns for CODBANCO in BANCO, read
        ' before the transaction starts; for example, 7 gives 8.
        Dim Codigo As Long = sentFuncion.Maximo("CODBANCO", "BANCO") + 1
        ' Formatting with the culture's general pattern drops fractional seconds before reparsing;
        ' the stored FECGRA comes from the server's GETDATE() instead.
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b


        ' The transaction name is passed again to Rollback, and SqlClient rejects commands on this
        ' connection unless they carry this transaction.
        myTrans = cnn.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "BancoInsertar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The numeric values Codigo, CODUSUARIO and codempresa are concatenated into the text,
            ' while the string columns go in as parameters; a Nothing string is stored as an empty
            ' string.
            sql = "INSERT INTO BANCO(CODBANCO, " & _
            "NUMBANCO, " & _
            "DESBANCO, DIRECCION, TELEFONO, WEB, " & _
            " EMAIL, FECGRA, CODUSUARIO, codempresa )  " & _
            "VALUES ( " & Codigo & "," & _
            "@NUMBANCO, " & _
            "@DESBANCO, " & _
            "@DIRECCION, " & _
            "@TELEFONO,  (" & _
            "@WEB), (" & _
            "@EMAIL),  GETDATE () ," & _
            CODUSUARIO & ", " & _
            codempresa & " )"

            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@NUMBANCO", If(NUMBANCO, ""))
            cmd.Parameters.AddWithValue("@DESBANCO", If(DESBANCO, ""))
            cmd.Parameters.AddWithValue("@DIRECCION", If(DIRECCION, ""))
            cmd.Parameters.AddWithValue("@TELEFONO", If(TELEFONO, ""))
            cmd.Parameters.AddWithValue("@WEB", If(WEB, ""))
            cmd.Parameters.AddWithValue("@EMAIL", If(EMAIL, ""))
            cmd.ExecuteNonQuery()
            ' The parameters are cleared so that InsertarTabla can reuse the same command without
            ' leftover names.
            cmd.Parameters.Clear()

            ' The flags 1,0,0 mark an insert; Eliminar passes 0,0,1 and Modificar passes 0,1,0.
            ' The audit runs inside the same transaction, so if it fails the insert is rolled back
            ' too.
            auditoria.InsertarTabla("Banco", NUMBANCO, DESBANCO, 1, 0, 0, CODUSUARIO, codempresa, cmd)
            myTrans.Commit()
            Return True
        Catch e As Exception
            ' Any failure triggers a rollback. A SqlException raised by the rollback itself is
            ' swallowed, and every failure path returns False.
            Try
                myTrans.Rollback("BancoInsertar")
            Catch ex As System.Data.SqlClient.SqlException
                If (Not myTrans.Connection Is Nothing) Then

                    Return False
                End If
            End Try
            Return False
        Finally
            ' The connection is closed on every path, including after Commit and Return.
            abd.Cerrar(cnn)
        End Try

    End Function

    Public Function Eliminar(ByVal valor_de_la_clave_primaria As String, ByVal numbanco As String, ByVal desbanco As String, ByVal CODEMPRESA As Integer, ByVal codusuario As Long) As Boolean
        cnn = New System.Data.SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As System.Data.SqlClient.SqlCommand
        cmd = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "BANCOEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Rows are matched by the trimmed valor_de_la_clave_primaria within the company;
            ' numbanco and desbanco feed only the audit row. A Nothing key throws inside the Try,
            ' so the method returns False. Deleting zero rows still commits and returns True.
            sql = "DELETE FROM BANCO WHERE NUMBANCO = @NUMBANCO" _
                  & " AND CODEMPRESA = " & CODEMPRESA & ""
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@NUMBANCO", valor_de_la_clave_primaria.Trim)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Banco", numbanco, desbanco, 0, 0, 1, codusuario, CODEMPRESA, cmd)
            myTrans.Commit()
            Return True
        Catch e As Exception
            Try
                myTrans.Rollback("BANCOEliminar")
            Catch ex As System.Data.SqlClient.SqlException
                If (Not myTrans.Connection Is Nothing) Then

                    Return False
                End If
            End Try
            Return False
        Finally
            abd.Cerrar(cnn)
        End Try
    End Function
    Public Function Modificar(ByVal NUMBANCO As String, ByVal DESBANCO As String, ByVal DIRECCION As String, ByVal TELEFONO As String, ByVal WEB As String, ByVal EMAIL As String, ByVal CODUSUARIO As Integer, ByVal codempresa As Integer) As Boolean
        cnn = New System.Data.SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As System.Data.SqlClient.SqlCommand
        cmd = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(System.Data.IsolationLevel.ReadCommitted, "BancoModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Rows are matched by NUMBANCO and company, and CODEMPRESA is rewritten to the same
            ' value it filters on. CODUSUARIO is quoted as text, so the server converts it. A
            ' missing row still commits and returns True.
            sql = "UPDATE Banco SET DESBANCO = @DESBANCO" & _
            ", DIRECCION = @DIRECCION" & _
            ", TELEFONO = @TELEFONO" & _
            ", WEB = @WEB" & _
             ", EMAIL= @EMAIL" & _
             ", FECGRA = GETDATE(), CODUSUARIO = '" & CODUSUARIO & "'" & _
             ", CODEMPRESA = " & codempresa & _
             " WHERE NUMBANCO = @NUMBANCO" & _
                      " AND CODEMPRESA = " & codempresa & ""


            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@DESBANCO", If(DESBANCO, ""))
            cmd.Parameters.AddWithValue("@DIRECCION", If(DIRECCION, ""))
            cmd.Parameters.AddWithValue("@TELEFONO", If(TELEFONO, ""))
            cmd.Parameters.AddWithValue("@WEB", If(WEB, ""))
            cmd.Parameters.AddWithValue("@EMAIL", If(EMAIL, ""))
            ' Parameter names must match the placeholders in the text; SqlClient binds them by
            ' name, so their order here doesn't matter.
            cmd.Parameters.AddWithValue("@NUMBANCO", If(NUMBANCO, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Banco", NUMBANCO, DESBANCO, 0, 1, 0, CODUSUARIO, codempresa, cmd)
            myTrans.Commit()
            Return True
        Catch e As Exception
            Try
                myTrans.Rollback("BancoModificar")
            Catch ex As System.Data.SqlClient.SqlException
                If (Not myTrans.Connection Is Nothing) Then

                    Return False
                End If
            End Try
            Return False
        Finally
            abd.Cerrar(cnn)
        End Try
    End Function
    'Modificar sql para cada estructura'
    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As System.Data.DataSet
        cnn = New System.Data.SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        da = New System.Data.SqlClient.SqlDataAdapter
        ' Only the CODBANCO of each bank in the company is returned; a company with no banks
        ' yields a DataSet holding an empty table.
        da = New System.Data.SqlClient.SqlDataAdapter("SELECT CODBANCO AS CODBANCO " & "FROM BANCO" & _
                                            " WHERE CODEMPRESA = " & cod_empresa & "", cnn)
        ds = New System.Data.DataSet
        Try
            ' The connection is already open, so Fill leaves it open and Finally closes it; the
            ' returned DataSet holds its rows without a connection.
            da.Fill(ds)
        Finally
            abd.Cerrar(cnn)
        End Try
        Return ds

    End Function
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As System.Data.DataSet
        cnn = New System.Data.SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        da = New SqlClient.SqlDataAdapter

        sql = ""
        ' RTRIM strips the trailing spaces that fixed-width columns pad values with. CODBANCO is
        ' compared against a string parameter, which the server converts, and a Nothing code is
        ' searched as an empty string.
        sql = "SELECT RTRIM(B.NUMBANCO) as NUMBANCO, " & _
        "rtrim(B.DESBANCO) as DESBANCO, rtrim(B.DIRECCION) as DIRECCION, " & _
        " RTRIM(B.TELEFONO) AS TELEFONO, RTRIM(B.WEB) AS WEB, RTRIM(B.EMAIL)AS EMAIL " & _
        "FROM BANCO B WHERE CODBANCO = @CODBANCO" & _
        " AND CODEMPRESA = " & codigo_empresa & " "


        da = New SqlClient.SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@CODBANCO", If(codigo_de_busqueda, ""))
        ds = New System.Data.DataSet
        Try
            da.Fill(ds)
        Finally
            abd.Cerrar(cnn)
        End Try
        Return ds
    End Function

End Class
