' Stores and reads cheque-book number ranges (Chequera rows) keyed by account number and bank.
' Each row is built from a detail DataTable with the columns Codtipocheque, rango1, rango2 and
' ultimonumero, plus nomreport in Modificar. Each write method opens its own connection through
' BD.ABD and starts a named RepeatableRead transaction. It runs every statement on one reused
' command, and all but ModificarRPT also log an audit entry on that command so it joins the
' transaction. They then commit, or roll back and return False, and close the connection in
' Finally. The fields sql, cnn, da, ds, dr, myTrans, b and strFecha are overwritten by each call,
' so calls on one instance share and replace that state.
Imports System.Data.SqlClient

Imports VelneLin.Auditoria

Public Class Chequera
    Private sql As String
    Private sentFuncion As New Funcion.Funcion
    Private auditoria As New VelneLin.Auditoria
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    Private myTrans As SqlTransaction

    ''' <summary>
    ''' Instance-level connection helper, used by DsRecorrerCodigo and replaced by drDetalle; the
    ''' write methods declare a local ser that shadows it.
    ''' </summary>
    Private ser As New BD.ABD

    Private strFecha As String
    Private max As New Funcion.Funcion
    ''' <summary>
    ''' Paraguayan Spanish culture with user overrides enabled (second argument True), used to
    ''' format and re-parse the current time in the modify methods.
    ''' </summary>
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha, b As DateTime

    'VALOR DEL TIPO DE COMPROBANTE (NULL SI NO SE INDICA)
    Private Function ValorComprobante(ByVal TipoComprobante As String) As Object
        ' Nothing, or "NULL" in any letter case with surrounding spaces (e.g. " null "), becomes a
        ' database NULL; any other text is passed through untrimmed. The optional parameter
        ' defaults to "NULL", so callers that omit it store a NULL comprobante.
        If TipoComprobante Is Nothing OrElse TipoComprobante.Trim.ToUpper = "NULL" Then
            Return DBNull.Value
        End If
        Return TipoComprobante
    End Function

    'INSERTAR EN LAS TABLAS EN SUS RESPECTIVOS DETALLES
    Public Function Insertar(ByVal NumCuenta As String, ByVal CodBanco As String, ByVal CodUsuario As Long, ByVal CodEmpresa As Long, ByVal Detalles As DataTable, ByVal desbanco As String, ByVal destipocomprobante As String, Optional ByVal TipoComprobante As String = "NULL") As Boolean
        cnn = New SqlConnection
        Dim ser As New BD.ABD
        ' The SqlConnection created on the previous line is replaced by the connection that Abrir
        ' returns; all later work runs on the returned one.
        cnn = ser.Abrir
        Dim cmd As SqlCommand
        cmd = cnn.CreateCommand
        Dim myTrans As SqlTransaction
        ' The transaction is named so the Rollback in the Catch block can name the same
        ' transaction.
        myTrans = cnn.BeginTransaction(IsolationLevel.RepeatableRead, "ChequeraInsertar")
        cmd.Connection = cnn
        ' A command on a connection with a pending local transaction must carry that transaction,
        ' or ExecuteNonQuery throws.
        cmd.Transaction = myTrans

        ''''''''''inicio de insertar'''''''''''''
        Try
            Dim i As Integer
            Dim Impresora As String

            ' Inserts one Chequera row per detail row; an empty table inserts nothing, but the
            ' audit entry is still written and committed.
            For i = 0 To Detalles.Rows.Count - 1
                ' Impresora is reset to an empty string on each pass, so every row inserted here
                ' gets an empty NOMREPORT.
                Impresora = ""
                sql = ""
                sql = "INSERT INTO Chequera(CODCOMPROBANTE, CODTIPOCHEQUE, NUMCUENTA, CODBANCO, RANGO1, RANGO2, ULTIMONUMERO, NOMREPORT, CODUSUARIO, CODEMPRESA) " & _
                      " VALUES (@TipoComprobante, @CodTipoCheque, @NumCuenta, @CodBanco, @Rango1, @Rango2, @UltimoNumero, @NomReport, @CodUsuario, @CodEmpresa)"
                cmd.CommandText = sql
                ' The command is reused for every row, so its parameters are cleared first;
                ' otherwise AddWithValue would add a second @TipoComprobante and the execution
                ' would fail.
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@TipoComprobante", ValorComprobante(TipoComprobante))
                cmd.Parameters.AddWithValue("@CodTipoCheque", Detalles.Rows(i)("Codtipocheque"))
                ' A Nothing account number is sent as an empty string rather than NULL.
                cmd.Parameters.AddWithValue("@NumCuenta", If(NumCuenta, ""))
                cmd.Parameters.AddWithValue("@CodBanco", CodBanco)
                cmd.Parameters.AddWithValue("@Rango1", Detalles.Rows(i)("rango1"))
                cmd.Parameters.AddWithValue("@Rango2", Detalles.Rows(i)("rango2"))
                cmd.Parameters.AddWithValue("@UltimoNumero", Detalles.Rows(i)("ultimonumero"))
                cmd.Parameters.AddWithValue("@NomReport", Impresora)
                cmd.Parameters.AddWithValue("@CodUsuario", CodUsuario)
                cmd.Parameters.AddWithValue("@CodEmpresa", CodEmpresa)
                cmd.ExecuteNonQuery()
            Next
            cmd.Parameters.Clear()

            ' Passing cmd makes the audit insert part of the same transaction, so a failed audit
            ' rolls back the Chequera rows too. The flags are 1,0,0 here, 0,1,0 in Modificar and
            ' 0,0,1 in Eliminar.
            auditoria.InsertarTabla("Chequera", " Cuenta = " & NumCuenta, " Banco = " & desbanco & " Tipo de Comprobante = " & destipocomprobante, 1, 0, 0, CodUsuario, CodEmpresa, cmd)
            ' Commit is reached only after every row insert and the audit entry have succeeded.
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                ' Undoes everything done under this transaction name. Whether the rollback
                ' succeeds or throws a SqlException, the method returns False and the exception is
                ' not passed on.
                myTrans.Rollback("ChequeraInsertar")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs on every path, including the Return statements, so the connection is closed
            ' after commit or rollback.
            ser.Cerrar(cnn)
        End Try
        '''''fin de insertar''''''''
    End Function

    'ELIMINAR LA TABLA MAESTRA Y LOS DETALLES
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As String, ByVal Valor_Banco As String, ByVal detalles As DataTable, ByVal desbanco As String, ByVal destipocomprobante As String, ByVal numcuenta As String, ByVal codusuario As Long, ByVal codempresa As Long) As Boolean
        cnn = New SqlConnection
        Dim ser As New BD.ABD
        cnn = ser.Abrir
        Dim cmd As SqlCommand
        cmd = cnn.CreateCommand
        ' Uses the myTrans field rather than a local variable, so it replaces any transaction
        ' object a previous call left there.
        myTrans = cnn.BeginTransaction(IsolationLevel.RepeatableRead, "ChequeraEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        ''''''''''inicio de Eliminar'''''''''''''
        Try
            sql = ""
            ' Removes every Chequera row for the account and bank pair, whatever their company or
            ' cheque type.
            sql = "DELETE FROM CHEQUERA WHERE NUMCUENTA = @NumCuenta AND CODBANCO = @CodBanco"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' The delete filters on valor_de_la_clave_primaria, while the audit text below uses
            ' the separate numcuenta argument.
            cmd.Parameters.AddWithValue("@NumCuenta", If(valor_de_la_clave_primaria, ""))
            cmd.Parameters.AddWithValue("@CodBanco", Valor_Banco)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            auditoria.InsertarTabla("Chequera", " Cuenta = " & numcuenta, " Banco = " & desbanco & " Tipo de Comprobante = " & destipocomprobante, 0, 0, 1, codusuario, codempresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("ChequeraEliminar")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try

        '''''fin de eliminar''''''''
    End Function

    'MODIFICAR LOS DETALLES Y SE ELIMINA CUANDO HAY UN DETALLE QUE ELIMINAR
    Public Function Modificar(ByVal NumCuenta As String, ByVal CodBanco As String, ByVal CodUsuario As Long, ByVal CodEmpresa As Long, ByVal detalles As DataTable, ByVal valor As Long, ByVal desbanco As String, ByVal destipocomprobante As String, Optional ByVal TipoComprobante As String = "NULL") As Boolean

        cnn = New SqlConnection
        Dim ser As New BD.ABD
        cnn = ser.Abrir
        Dim cmd As SqlCommand
        cmd = cnn.CreateCommand
        ' Formats Now with the es-PY pattern and parses it back, which drops the sub-second part
        ' of the time; strFecha then holds b converted to a string.
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.RepeatableRead, "ChequeraModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        ''''''''''''''''''''''''''''''''''''''''''''inicio de modificar'''''''''''''''
        Try
            sql = ""
            ' Replacement strategy: all existing rows for the account and bank are deleted before
            ' the detail rows are reinserted, so a range missing from detalles is gone after the
            ' commit.
            sql = "DELETE FROM CHEQUERA WHERE NUMCUENTA = @NumCuenta AND CODBANCO = @CodBanco"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@NumCuenta", If(NumCuenta, ""))
            cmd.Parameters.AddWithValue("@CodBanco", CodBanco)
            cmd.ExecuteNonQuery()

            ''''''''''''''''''dependiendo del valor del parametro procede a los inserts modificados '''''''''''''''''''
            If (valor = 2) Then
                Dim i As Integer
                For i = 0 To detalles.Rows.Count - 1
                    sql = ""
                    sql = "INSERT INTO Chequera(CODCOMPROBANTE, CODTIPOCHEQUE, NUMCUENTA, CODBANCO, RANGO1, RANGO2, ULTIMONUMERO, NOMREPORT, CODUSUARIO, CODEMPRESA) " & _
                          " VALUES (@TipoComprobante, @CodTipoCheque, @NumCuenta, @CodBanco, @Rango1, @Rango2, @UltimoNumero, @NomReport, @CodUsuario, @CodEmpresa)"
                    cmd.CommandText = sql
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@TipoComprobante", ValorComprobante(TipoComprobante))
                    cmd.Parameters.AddWithValue("@CodTipoCheque", detalles.Rows(i)("Codtipocheque"))
                    cmd.Parameters.AddWithValue("@NumCuenta", If(NumCuenta, ""))
                    cmd.Parameters.AddWithValue("@CodBanco", CodBanco)
                    cmd.Parameters.AddWithValue("@Rango1", detalles.Rows(i)("rango1"))
                    cmd.Parameters.AddWithValue("@Rango2", detalles.Rows(i)("rango2"))
                    cmd.Parameters.AddWithValue("@UltimoNumero", detalles.Rows(i)("ultimonumero"))
                    ' ToString turns a DBNull nomreport into an empty string, so NOMREPORT is
                    ' never stored as NULL by this method.
                    cmd.Parameters.AddWithValue("@NomReport", detalles.Rows(i)("nomreport").ToString)
                    cmd.Parameters.AddWithValue("@CodUsuario", CodUsuario)
                    cmd.Parameters.AddWithValue("@CodEmpresa", CodEmpresa)
                    cmd.ExecuteNonQuery()
                Next
            Else
                Dim i As Integer
                For i = 0 To detalles.Rows.Count - 1
                    sql = ""
                    sql = "INSERT INTO Chequera(CODCOMPROBANTE, CODTIPOCHEQUE, NUMCUENTA, CODBANCO, RANGO1, RANGO2, ULTIMONUMERO, NOMREPORT, CODUSUARIO, CODEMPRESA) " & _
                          " VALUES (@TipoComprobante, @CodTipoCheque, @NumCuenta, @CodBanco, @Rango1, @Rango2, @UltimoNumero, @NomReport, @CodUsuario, @CodEmpresa)"
                    cmd.CommandText = sql
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@TipoComprobante", ValorComprobante(TipoComprobante))
                    cmd.Parameters.AddWithValue("@CodTipoCheque", detalles.Rows(i)("Codtipocheque"))
                    cmd.Parameters.AddWithValue("@NumCuenta", If(NumCuenta, ""))
                    cmd.Parameters.AddWithValue("@CodBanco", CodBanco)
                    cmd.Parameters.AddWithValue("@Rango1", detalles.Rows(i)("rango1"))
                    cmd.Parameters.AddWithValue("@Rango2", detalles.Rows(i)("rango2"))
                    cmd.Parameters.AddWithValue("@UltimoNumero", detalles.Rows(i)("ultimonumero"))
                    cmd.Parameters.AddWithValue("@NomReport", detalles.Rows(i)("nomreport").ToString)
                    cmd.Parameters.AddWithValue("@CodUsuario", CodUsuario)
                    cmd.Parameters.AddWithValue("@CodEmpresa", CodEmpresa)
                    cmd.ExecuteNonQuery()
                Next
            End If
            cmd.Parameters.Clear()

            ' Logged on the same command and transaction as the delete and inserts, so the audit
            ' entry commits or rolls back together with them.
            auditoria.InsertarTabla("Chequera", " Cuenta = " & NumCuenta, " Banco = " & desbanco & " Tipo de Comprobante = " & destipocomprobante, 0, 1, 0, CodUsuario, CodEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            ' The message box is shown before the rollback, so the transaction stays open and
            ' holds its locks until the user dismisses it.
            MsgBox(ex.Message)
            Try
                myTrans.Rollback("ChequeraModificar")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try

        '''''''''''''''''''''''''''''''''''''''fin de modificar '''''''''''''''''''''''''
    End Function

    'DATASET QUE RECORRE LOS REGISTROS PARA EL MANTENEDOR(muestra por id de estos por Codigo)
    Public Function DsRecorrerCodigo(ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        ' Uses the instance-level ser rather than a local helper.
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' The company code is a Long, so it is concatenated into the SQL text without quotes. The
        ' GROUP BY returns one row per account and bank pair: three ranges on one account at bank
        ' 5 give a single row.
        sql = "select RTRIM(C.NUMCUENTA) AS NUMCUENTA, C.CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO " & _
              "  from CHEQUERA C, BANCO B where C.codempresa = " & codigo_empresa & " AND C.CODBANCO = B.CODBANCO GROUP BY C.NUMCUENTA, C.CODBANCO, B.NUMBANCO"
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet

        da.Fill(ds)
        ser.Cerrar(cnn)
        Return ds
    End Function

    'DATASET QUE RECORRE LOS REGISTROS PARA EL MANTENEDOR(muestra por id de estos por Descripcion)
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim aser As New BD.ABD
        ' A local helper, aser, opens and closes this connection, leaving the ser field untouched.
        cnn = aser.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' A NULL CODCOMPROBANTE is shown as 0, and the comprobante number and description come
        ' from subqueries limited to the same company, cast to VARCHAR(40) and defaulted to ''.
        ' The WHERE joins drop any Chequera row with no matching cheque type, bank or bank
        ' account. There is no bank filter, so ranges for that account number at every bank are
        ' returned.
        sql = "SELECT ISNULL(C.CODCOMPROBANTE,0) AS CODCOMPROBANTE, " & _
              "isnull(rtrim(cast((SELECT RTRIM(T.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO FROM TIPOCOMPROBANTE T WHERE C.CODCOMPROBANTE = T.CODCOMPROBANTE AND T.CODEMPRESA = " & codigo_empresa & ") AS VARCHAR(40))),'')" & _
              " AS NUMTIPOCOMPRO, isnull(rtrim(cast((SELECT RTRIM(T.DESCOMPROBANTE) AS " & _
              "DESCOMPROBANTE FROM TIPOCOMPROBANTE T WHERE C.CODCOMPROBANTE = T.CODCOMPROBANTE AND T.CODEMPRESA = " & codigo_empresa & ") AS VARCHAR(40))),'')" & _
              " AS DESCOMPROBANTE, C.CODBANCO, C.CODTIPOCHEQUE, " & _
              "RTRIM(TC.NUMTIPOCHEQUE) AS NUMTIPOCHEQUE, RTRIM(TC.DESTIPOCHEQUE) AS " & _
              "DESTIPOCHEQUE, RTRIM(CB.DESCRIPCION) AS DESCRIPCION, C.CODBANCO AS " & _
              "CODBANCO, RTRIM(B.NUMBANCO)AS NUMBANCO, RTRIM(B.DESBANCO) AS DESBANCO, " & _
              "RTRIM(C.RANGO1) AS RANGO1, RTRIM(C.RANGO2) AS RANGO2, RTRIM(C.NOMREPORT) AS NOMREPORT, RTRIM(C.ULTIMONUMERO) AS ULTIMONUMERO FROM CHEQUERA" & _
              " C, TIPOCHEQUE TC , CUENTABANCARIA CB, BANCO B WHERE C.NUMCUENTA = @NumCuenta AND " & _
              " C.CODTIPOCHEQUE = TC.CODTIPOCHEQUE And C.CODBANCO = B.CODBANCO And CB." & _
              "NUMCUENTA = C.NUMCUENTA And CB.CODBANCO = C.CODBANCO And C.CODEMPRESA = " & codigo_empresa & " "
        da = New SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@NumCuenta", If(codigo_de_busqueda, ""))
        ds = New DataSet
        Try
            ' A failed fill is shown to the user and not rethrown, so the caller still gets a
            ' DataSet that may be empty.
            da.Fill(ds)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        aser.Cerrar(cnn)
        Return ds
    End Function


    'SQLDATAREADER QUE RECORRE LOS DETALLES PARA EL MANTENEDOR
    Public Function drDetalle(ByVal Codigo_Busqueda As String, ByVal Codigo_Banco As String) As SqlDataReader

        ' Replaces the instance-level ser, so later DsRecorrerCodigo calls on this instance use
        ' this new helper.
        ser = New BD.ABD
        cnn = ser.Abrir
        sql = ""
        ' Unlike the other reads, this query has no company filter, and NULL NOMREPORT values come
        ' back as ''.
        sql = "SELECT  C.CODBANCO, C.CODTIPOCHEQUE, RTRIM(C.NUMCUENTA) as NUMCUENTA, RTRIM (TC.NUMTIPOCHEQUE) AS NUMTIPOCHEQUE, " & _
              "RTRIM(TC.DESTIPOCHEQUE) AS DESTIPOCHEQUE,RTRIM(C.RANGO1) AS RANGO1," & _
              " RTRIM(C.RANGO2) AS RANGO2, ISNULL(RTRIM(C.NOMREPORT),'') AS NOMREPORT," & _
              " RTRIM(C.ULTIMONUMERO) AS ULTIMONUMERO, C.CODEMPRESA" & _
              " FROM CHEQUERA C, TIPOCHEQUE TC" & _
              " WHERE C.CODTIPOCHEQUE = TC.CODTIPOCHEQUE AND C.NUMCUENTA = @NumCuenta AND C.CODBANCO = @CodBanco"
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@NumCuenta", If(Codigo_Busqueda, ""))
            cmd.Parameters.AddWithValue("@CodBanco", Codigo_Banco)
            ' The reader is returned open; closing it, as the caller must, closes its connection.
            ' A later call on the same instance replaces cnn, cmd and dr.
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr

        Finally

        End Try
    End Function

    'MODIFICAR PERO DETALLES SOLAMENTE
    Public Function ModificarRPT(ByVal NumCuenta As String, ByVal CodBanco As String, ByVal CodUsuario As Long, ByVal CodEmpresa As Long, ByVal detalles As DataTable) As Boolean

        cnn = New SqlConnection
        Dim ser As New BD.ABD
        cnn = ser.Abrir
        Dim cmd As SqlCommand
        cmd = cnn.CreateCommand
        ' Same timestamp round-trip as in Modificar, storing the result in b and strFecha.
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b

        ' Reuses the transaction name "ChequeraModificar", which the Rollback below refers to.
        myTrans = cnn.BeginTransaction(IsolationLevel.RepeatableRead, "ChequeraModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        ''''''''''''''''''''''''''''''''''''''''''''inicio de modificar'''''''''''''''
        Try

            Dim i As Integer

            ' Only inserts: nothing is deleted first, so the new rows are added beside the
            ' existing ones for the account and bank. CODCOMPROBANTE and NOMREPORT are left out of
            ' the column list and take whatever the table supplies for missing columns.
            For i = 0 To detalles.Rows.Count - 1
                sql = ""
                sql = "INSERT INTO Chequera(CODTIPOCHEQUE, NUMCUENTA, CODBANCO, RANGO1, RANGO2, ULTIMONUMERO, CODUSUARIO, CODEMPRESA) " & _
                      " VALUES (@CodTipoCheque, @NumCuenta, @CodBanco, @Rango1, @Rango2, @UltimoNumero, @CodUsuario, @CodEmpresa)"
                cmd.CommandText = sql
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@CodTipoCheque", detalles.Rows(i)("Codtipocheque"))
                cmd.Parameters.AddWithValue("@NumCuenta", If(NumCuenta, ""))
                cmd.Parameters.AddWithValue("@CodBanco", CodBanco)
                cmd.Parameters.AddWithValue("@Rango1", detalles.Rows(i)("rango1"))
                cmd.Parameters.AddWithValue("@Rango2", detalles.Rows(i)("rango2"))
                cmd.Parameters.AddWithValue("@UltimoNumero", detalles.Rows(i)("ultimonumero"))
                cmd.Parameters.AddWithValue("@CodUsuario", CodUsuario)
                cmd.Parameters.AddWithValue("@CodEmpresa", CodEmpresa)
                cmd.ExecuteNonQuery()
            Next

            ' No audit entry is written before this commit.
            myTrans.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                myTrans.Rollback("ChequeraModificar")
            Catch ex2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try

        '''''''''''''''''''''''''''''''''''''''fin de modificar '''''''''''''''''''''''''
    End Function

End Class
