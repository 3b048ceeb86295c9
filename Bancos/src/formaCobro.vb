''' <summary>
''' Keeps the rows of TIPOFORMACOBRO: it inserts, updates and deletes them for a company, reads them
''' and the MODELO list into DataSets, and resets their priority flag. Each method gets a fresh
''' connection from BD.ABD.Abrir, does its work and closes that connection in a Finally block.
''' Insertar, Modificar and Eliminar run inside a named ReadCommitted transaction and report failure
''' through their return value (0 or False) instead of throwing. The readers let exceptions reach
''' the caller. The fields sql, cmd, ds, da, cnn, myTrans and strFecha are shared instance state
''' that every call overwrites, so calls on one instance must not overlap.
''' </summary>
Public Class formaCobro
#Region "ATRIBUTOS"
    Private sql As String
    Private max As New Funcion.Funcion ' declaracion de Nombre_espacio.Clase
    Private cmd As SqlClient.SqlCommand
    Private ds As DataSet
    Private dr As SqlClient.SqlDataReader
    Private da As SqlClient.SqlDataAdapter
    Private cnn As SqlClient.SqlConnection
    Private myTrans As SqlClient.SqlTransaction
    Private strFecha As String
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha, fechaServidor As Date
#End Region

#Region "Metodos"
    Public Function Insertar(ByVal usugra As Integer, ByVal codempresa As Integer, ByVal numforcobro As String, ByVal desforcobro As String, ByVal codplancuenta As String, ByVal prioridad As String, ByVal cobranzas As String, ByVal caja As String) As Integer
        'Abrir la conexion
        cnn = New SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand

        'Reservando la clave primaria 
        Dim clave_primaria As Integer = max.MaximoMas1("codforcobro", "tipoformacobro", cnn)
        If (clave_primaria = 0) Then clave_primaria = 1

        '*************************************************
        'LEEMOS LA HORA Y LA FECHA DEL SERVIDOR 
        '*************************************************
        fechaServidor = Now
        strFecha = fechaServidor

        'Para transaccion
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "FormaCobroInsertar")
        cmd.Connection = cnn
        ' SqlClient refuses to run a command on a connection with a pending local transaction
        ' unless that transaction is set on the command, so this assignment is required.
        cmd.Transaction = myTrans

        Try
            'Comprobra la forma de cobro
            If (codplancuenta = 0) Then codplancuenta = "NULL"

            'Generar la instruccion sql 
            sql = ""
            sql = "INSERT INTO tipoformacobro(CODFORCOBRO, NUMFORCOBRO, DESFORCOBRO, CODUSUARIO, CODEMPRESA, CODPLANCUENTA, PRIORIDAD, COBRANZAS, CAJA, FECGRA) " &
                  " VALUES ('" & clave_primaria & "', @numforcobro, @desforcobro, '" & usugra & " ','" & codempresa & "',@codplancuenta,@prioridad, @cobranzas,@caja, getdate ())"
            cmd.CommandText = sql
            ' The "NULL" marker becomes DBNull so the column stores SQL NULL. For example, "0"
            ' stores NULL, while "15" is stored as "15".
            cmd.Parameters.AddWithValue("@codplancuenta", If(codplancuenta = "NULL", CType(DBNull.Value, Object), CType(codplancuenta, Object)))
            ' A parameter whose value is Nothing is not sent by SqlClient, so each Nothing string
            ' is turned into an empty string.
            cmd.Parameters.AddWithValue("@numforcobro", If(numforcobro, ""))
            cmd.Parameters.AddWithValue("@desforcobro", If(desforcobro, ""))
            cmd.Parameters.AddWithValue("@prioridad", If(prioridad, ""))
            cmd.Parameters.AddWithValue("@cobranzas", If(cobranzas, ""))
            cmd.Parameters.AddWithValue("@caja", If(caja, ""))
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            ' The Finally block still runs before this value is returned, so the connection closes
            ' on success as well.
            Return clave_primaria
        Catch e As Exception
            Try
                myTrans.Rollback("FormaCobroInsertar")
            Catch ex As SqlClient.SqlException
                ' When the rollback itself fails, both branches return 0, so the caller sees the
                ' same result either way.
                If myTrans.Connection IsNot Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ' This runs on every path, including the early returns in Catch.
            cnn.Close()
        End Try
    End Function

    Public Function Eliminar(ByVal valor_de_la_clave_primaria As String) As Boolean
        'Abrir la conexion
        cnn = New SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand

        '*************************************************
        'LEEMOS LA HORA Y LA FECHA DEL SERVIDOR 
        '*************************************************
        fechaServidor = Now
        strFecha = fechaServidor

        'Para transaccion
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "FormaCobroEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            'Generar la instruccion sql 
            sql = ""
            sql = "DELETE FROM TIPOFORMACOBRO WHERE codforcobro = @codforcobro"
            cmd.CommandText = sql
            ' The key arrives as a string and is trimmed, so " 7 " deletes the row with code 7. No
            ' matching row still commits and returns True.
            cmd.Parameters.AddWithValue("@codforcobro", valor_de_la_clave_primaria.Trim)
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch e As Exception
            Try
                myTrans.Rollback("FormaCobroEliminar")
            Catch ex As SqlClient.SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            cnn.Close()
        End Try
    End Function

    Public Function Modificar(codforcobro As Integer, ByVal usugra As Integer, ByVal codempresa As Integer, ByVal numforcobro As String, ByVal desforcobro As String, ByVal codplancuenta As String, ByVal prioridad As String, ByVal cobranzas As String, ByVal caja As String) As Boolean
        'Abrir la conexion
        cnn = New SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand

        '*************************************************
        'LEEMOS LA HORA Y LA FECHA DEL SERVIDOR 
        '*************************************************
        fechaServidor = Now
        strFecha = fechaServidor

        'Para transaccion
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "FormaCobroModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            'Comprobra la forma de cobro
            If (codplancuenta = 0) Then codplancuenta = "NULL"

            sql = ""
            ' The row is selected by CODFORCOBRO alone. NUMFORCOBRO is not part of the SET list,
            ' so its stored value stays as it was.
            sql = "UPDATE TIPOFORMACOBRO SET DESFORCOBRO=@desforcobro, CODUSUARIO='" & usugra & "', CODEMPRESA='" & codempresa & "', " &
                  "CODPLANCUENTA = @codplancuenta , PRIORIDAD = @prioridad, " &
                  "COBRANZAS = @cobranzas, CAJA = @caja, FECGRA = getdate () " &
                  "WHERE CODFORCOBRO='" & codforcobro & "'"

            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@desforcobro", If(desforcobro, ""))
            cmd.Parameters.AddWithValue("@codplancuenta", If(codplancuenta = "NULL", CType(DBNull.Value, Object), CType(codplancuenta, Object)))
            ' Appending a space turns Nothing into " ", so the parameter is always sent. A value
            ' such as "1" is stored as "1 ".
            cmd.Parameters.AddWithValue("@prioridad", prioridad & " ")
            cmd.Parameters.AddWithValue("@cobranzas", cobranzas & " ")
            cmd.Parameters.AddWithValue("@caja", caja & " ")
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Return True
        Catch e As Exception
            Try
                ' The rollback uses the name given to BeginTransaction in this method.
                myTrans.Rollback("FormaCobroModificar")
            Catch ex As SqlClient.SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            cnn.Close()
        End Try
    End Function

    '*************************************************
    'recorre el combo box y devuelve lista de items
    '*************************************************
    Public Function ComBoBoxModelo() As DataSet
        cnn = New SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir()

        'Genera el sql 
        da = New SqlClient.SqlDataAdapter
        ' The adapter runs on the connection that Abrir opened. Without a Catch, a failed query
        ' reaches the caller, and Finally still closes the connection.
        da = New SqlClient.SqlDataAdapter("SELECT CODMODELO, DESMODELO FROM MODELO", cnn)
        ds = New DataSet

        Try
            'Llena el DataAdapter
            da.Fill(ds)
        Finally
            cnn.Close()
        End Try
        Return ds
    End Function

    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir()

        da = New SqlClient.SqlDataAdapter
        ' This returns one table holding only the codes of the given company, possibly with no
        ' rows.
        da = New SqlClient.SqlDataAdapter("SELECT CODFORCOBRO FROM TIPOFORMACOBRO WHERE CODEMPRESA = " & cod_empresa & "", cnn)
        ds = New DataSet

        Try
            'Llena el DataAdapter
            da.Fill(ds)
        Finally
            cnn.Close()
        End Try
        Return ds

    End Function

    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir()

        da = New SqlClient.SqlDataAdapter
        ' @Empre holds the company once and is used by both plan-account lookups and the outer
        ' filter. An account code that has no plancuentas row in the same company yields 0 for
        ' codplancuenta and '' for its number and description. Those two texts are cut to 40
        ' characters.
        da = New SqlClient.SqlDataAdapter("declare @Empre numeric(9) set @Empre = " & codigo_empresa & " " &
                                          "SELECT T.CODFORCOBRO, rtrim(T.NUMFORCOBRO) as numforcobro, rtrim(T.DESFORCOBRO) as desforcobro, " &
                                          "T.CODUSUARIO, " &
                                          "T.CODEMPRESA, " &
                                          "isnull(t.codplancuenta, 0) as codplancuenta, " &
                                          "isnull(rtrim(cast((SELECT pla.numplancuenta FROM plancuentas pla where pla.codempresa = @Empre and " &
                                          "t.codplancuenta = pla.codplancuenta) as varchar(40))),'')  as NUMPLANCUENTA, " &
                                          "isnull(rtrim(cast((SELECT pla.desplancuenta FROM plancuentas pla where pla.codempresa = @Empre and " &
                                          "t.codplancuenta = pla.codplancuenta) as varchar(40))),'')  as DESPLANCUENTA, " &
                                          "T.PRIORIDAD, " &
                                          "T.COBRANZAS, " &
                                          "T.CAJA, " &
                                          "T.FECGRA FROM TIPOFORMACOBRO T WHERE T.CODFORCOBRO = " & codigo_de_busqueda & "" &
                                          " AND T.CODEMPRESA = @Empre ", cnn)
        ds = New DataSet

        Try
            'Llena el DataAdapter
            da.Fill(ds)
        Finally
            cnn.Close()
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' This demotes every row of the company whose PRIORIDAD is '1' to '0', and stamps each one
    ''' with the user and the client clock. It uses no transaction and returns False on any error.
    ''' Example: company 3 with two rows marked '1' ends with both marked '0'.
    ''' </summary>
    Public Function Modificarpriori(ByVal cod_Usuario As Integer, ByVal cod_empresa As Integer) As Boolean
        'Abrir la conexion
        cnn = New SqlClient.SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        '*************************************************
        'LEEMOS LA HORA Y LA FECHA DEL SERVIDOR 
        '*************************************************
        fechaServidor = Now
        ' The fixed yyyyMMdd HH:mm:ss format, built with the invariant culture, lets SQL Server
        ' read the date the same way whatever its language settings are.
        strFecha = fechaServidor.ToString("yyyyMMdd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)
        Dim primero As String = "0"
        Dim segundo As String = "1"

        Try
            'Generar la instruccion sql 
            sql = ""
            sql = "UPDATE TIPOFORMACOBRO SET CODUSUARIO = '" & cod_Usuario & "', FECGRA = '" & strFecha & "', " &
                  "PRIORIDAD = '" & primero & "' WHERE " &
                  "PRIORIDAD = '" & segundo & "' AND CODEMPRESA = " & cod_empresa & " "
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.ExecuteNonQuery()
        Catch
            Return False
        Finally
            cnn.Close()
        End Try
        ' This is reached only when no exception occurred. An update that touches zero rows still
        ' returns True.
        Return True
    End Function
#End Region
End Class
