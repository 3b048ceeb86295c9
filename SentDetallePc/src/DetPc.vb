' Maintains rows of table DETPC, keyed by company, branch, IP text and voucher code, each holding
' a range RANGO1 to RANGO2, a current value ULTIMO and a printer name. Insertar, Modificar,
' Eliminar and ModificarUltimo each open a connection through ABD.Abrir and run one statement
' inside a named ReadCommitted transaction. They then commit, close the connection with ser.Cerrar
' in Finally, and return True, or False after an exception. ExisteDetPc, CargarDetPc and Ultimo
' read by the same key. IP and printer are passed as parameters, while numeric values are
' concatenated into the SQL text. The connection and SQL text are instance fields rewritten by
' every method, so overlapping calls on one instance share them.
Imports System.Data.SqlClient
Imports BD
Imports Funcion
Public Class DetPc


    ''' <summary>
    ''' ExisteDetPc and Ultimo replace this helper with a fresh ABD before opening; the other
    ''' methods reuse it.
    ''' </summary>
    Private ser As New ABD
    Private max As New Funcion.Funcion
    Private sql As String
    Private cmd As SqlClient.SqlCommand
    Private ds As DataSet
    ''' <summary>
    ''' Holds the reader from the latest ExisteDetPc or Ultimo call; the one from Ultimo is the same
    ''' object returned to the caller.
    ''' </summary>
    Private dr As SqlClient.SqlDataReader
    Private da As SqlClient.SqlDataAdapter
    Private cnn As SqlClient.SqlConnection
    Private myTrans As SqlClient.SqlTransaction
    Private strFecha As String
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha, b As Date

    Public Function Insertar( _
    ByVal Codigo_Empresa As Long, _
    ByVal Codigo_Sucursal As Long, _
    ByVal Codigo_Ip As String, _
    ByVal Codigo_Comprobante As Long, _
    ByVal Rango1 As Long, _
    ByVal Rango2 As Long, _
    ByVal Impresora As String, _
    ByVal Codigo_Usuario As Long) As Boolean


        ' The new SqlConnection is replaced at once by the one Abrir returns; BeginTransaction and
        ' the command run on it without opening it, so Abrir has to return it open.
        cnn = New SqlConnection()

        cnn = ser.Abrir()
        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand()

        ' The name given here is passed again to Rollback below. This call sits outside the Try,
        ' so a failure here reaches the caller instead of producing False.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "InsertarDetPc")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""

            ' ULTIMO starts equal to Rango1: Rango1 = 1 and Rango2 = 500 store RANGO1 1, RANGO2
            ' 500, ULTIMO 1.
            sql = "INSERT INTO DETPC(" & _
            "CODEMPRESA," & _
            "CODSUCURSAL," & _
            " IP," & _
            "CODCOMPROBANTE," & _
            " RANGO1," & _
            " RANGO2," & _
            " ULTIMO," & _
            " IMPRESORA) " & _
            "VALUES ( " & _
            Codigo_Empresa & ", " & _
            Codigo_Sucursal & ", " & _
            "@IP, " & _
            Codigo_Comprobante & " ," & _
            Rango1 & ", " & _
            Rango2 & "," & _
            Rango1 & "," & _
            "@IMPRESORA)"
            cmd.CommandText = sql
            ' A Nothing argument becomes an empty string, so the parameter always carries a value.
            cmd.Parameters.AddWithValue("@IP", If(Codigo_Ip, ""))
            cmd.Parameters.AddWithValue("@IMPRESORA", If(Impresora, ""))
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Insertar = True


        Catch ex As Exception

            Try
                ' A SqlException from the rollback itself is caught and ignored; other exception
                ' types from Rollback leave the method.
                myTrans.Rollback("InsertarDetPc")

            Catch ex2 As SqlException


                If myTrans.Connection Is Nothing = False Then
                    Insertar = False
                End If


            End Try
            ' Set after the inner Try whether or not rollback succeeded, so the If above never
            ' changes the outcome.
            Insertar = False
        Finally
            ' Runs after success or failure, so each call releases its connection through ABD.
            ser.Cerrar(cnn)
        End Try

    End Function

    Public Function ExisteDetPc( _
    ByVal Codigo_Ip As String, _
    ByVal Codigo_Sucursal As Long, _
    ByVal Codigo_Empresa As Long, _
    ByVal Codigo_Comprobante As Long _
    ) As Boolean

        ser = New ABD
        cnn = ser.Abrir()

        sql = ""

        ' The CASE yields the text 'True' for a positive count and 'False' for zero. The two
        ' counts use the same filter, so the query returns exactly one row.
        sql = "" & _
                "select " & _
                "case when " & _
                "(SELECT count(*) as cantidad FROM DETPC where codempresa = " & Codigo_Empresa & " and ip = @IP and codsucursal = " & Codigo_Sucursal & " and codcomprobante = " & Codigo_Comprobante & ") <= 0 " & _
                " then 'False' " & _
                "when " & _
                "(SELECT count(*) as cantidad FROM DETPC where codempresa = " & Codigo_Empresa & " and ip = @IP and codsucursal = " & Codigo_Sucursal & " and codcomprobante = " & Codigo_Comprobante & ") > 0 " & _
                " then 'True' end as Existe "
        Try


            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@IP", If(Codigo_Ip, ""))
            dr = cmd.ExecuteReader
            Try
                dr.Read()


                ' Compares text, not a Boolean. If Read or this comparison throws, the empty Catch
                ' hides it and the function returns the default False.
                If dr("Existe") = "True" Then

                    ExisteDetPc = True
                Else
                    ExisteDetPc = False
                End If

            Catch ex As Exception


            Finally
                ' Closes the reader, then the connection, also after a swallowed error. An
                ' exception from ExecuteReader comes before this inner Try and leaves without
                ' reaching Cerrar.
                dr.Close()
                ser.Cerrar(cnn)


            End Try

        Finally

        End Try
    End Function
    Public Function Eliminar( _
        ByVal Codigo_Empresa As Long, _
        ByVal Codigo_Sucursal As Long, _
        ByVal Codigo_Ip As String, _
        ByVal Codigo_Comprobante As Long) As Boolean

        cnn = New SqlConnection()
        cnn = ser.Abrir()
        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand()

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarDetPc")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""


            ' Removes every row matching the four-part key. With no match, the delete still
            ' commits and returns True, because the affected-row count is not checked.
            sql = "DELETE FROM DETPC WHERE IP = @IP" & _
            " AND CODEMPRESA = " & Codigo_Empresa & _
            " AND CODSUCURSAL = " & Codigo_Sucursal & _
            " AND CODCOMPROBANTE = " & Codigo_Comprobante & ""


            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@IP", If(Codigo_Ip, ""))
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Eliminar = True


        Catch ex As Exception

            Try
                myTrans.Rollback("EliminarDetPc")

            Catch ex2 As SqlException


                If myTrans.Connection Is Nothing = False Then
                    Eliminar = False
                End If


            End Try
            Eliminar = False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

    Public Function Modificar( _
        ByVal Codigo_Empresa As Long, _
        ByVal Codigo_Sucursal As Long, _
        ByVal Codigo_Ip As String, _
        ByVal Codigo_Comprobante As Long, _
        ByVal Rango1 As Long, _
        ByVal Rango2 As Long, _
        ByVal Impresora As String, _
        ByVal Codigo_Usuario As Long) As Boolean


        cnn = New SqlConnection()


        cnn = ser.Abrir()
        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand()

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarPc")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""


            ' Also resets ULTIMO to Rango1, so changing the range restarts the counter: Rango1 501
            ' and Rango2 1000 leave ULTIMO at 501. With no matching row, it still returns True.
            sql = "UPDATE DETPC SET RANGO1 = " & Rango1 & ", RANGO2 = " & Rango2 & ", ULTIMO = " & Rango1 & ", IMPRESORA = @IMPRESORA WHERE IP = @IP" & _
            " AND CODEMPRESA = " & Codigo_Empresa & _
            " AND CODSUCURSAL = " & Codigo_Sucursal & _
            " AND CODCOMPROBANTE = " & Codigo_Comprobante & ""


            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@IMPRESORA", If(Impresora, ""))
            cmd.Parameters.AddWithValue("@IP", If(Codigo_Ip, ""))
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Modificar = True


        Catch ex As Exception

            Try
                myTrans.Rollback("ModificarPc")

            Catch ex2 As SqlException


                If myTrans.Connection Is Nothing = False Then
                    Modificar = False
                End If


            End Try
            Modificar = False
        Finally

            ser.Cerrar(cnn)

        End Try

    End Function

    Public Function CargarDetPc(ByVal Codigo_empresa As Long, _
    ByVal Codigo_Ip As String, _
    ByVal Codigo_Sucursal As Long) As Data.DataSet

        cnn = New SqlConnection()

        cnn = ser.Abrir()

        da = New SqlClient.SqlDataAdapter
        sql = ""

        ' The join on CODCOMPROBANTE drops DETPC rows whose voucher code has no TIPOCOMPROBANTE
        ' row. The result is one table ordered by voucher code, highest first.
        sql = "SELECT isnull(D.CODCOMPROBANTE,0) AS CODCOMPROBANTE, " & _
        "RTRIM(T.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO, " & _
        " RTRIM(T.DESCOMPROBANTE) AS DESCOMPROBANTE, " & _
        "RTRIM(D.IMPRESORA) AS IMPRESORA, " & _
        " D.RANGO1, " & _
        "D.RANGO2, " & _
        "D.ULTIMO, " & _
        "D.CODSUCURSAL, " & _
        "D.IP " & _
        "FROM " & _
        "DETPC D, " & _
        "TIPOCOMPROBANTE T " & _
        "WHERE " & _
        "D.codempresa = " & Codigo_empresa & _
        " And D.CODSUCURSAL = " & Codigo_Sucursal & _
        "  AND D.IP = @IP " & _
        "AND D.CODCOMPROBANTE = T.CODCOMPROBANTE " & _
        "ORDER BY CODCOMPROBANTE desc"
        da = New SqlClient.SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@IP", If(Codigo_Ip, ""))
        ds = New DataSet
        ' Fill runs on the connection already opened; an exception here leaves the method before
        ' Cerrar.
        da.Fill(ds)

        ser.Cerrar(cnn)
        ' The DataSet was filled before closing, so the caller can use it with no open connection.
        CargarDetPc = ds

    End Function
    ''' <summary>
    ''' The reader is returned still open, over ULTIMO and IMPRESORA, and the caller must close it;
    ''' closing it closes the connection too. If the key is absent, the reader has no rows. The
    ''' isnull calls only cover NULL columns in a row that exists.
    ''' </summary>
    Public Function Ultimo(ByVal Codigo_comprobante As Long, _
    ByVal Codigo_Ip As String, _
    ByVal Codigo_empresa As Long, _
    ByVal Codigo_Sucursal As Long) As SqlClient.SqlDataReader

        ser = New ABD
        cnn = ser.Abrir()

        sql = ""

        ' There is no join with TIPOCOMPROBANTE here, so a row is found even when CargarDetPc
        ' would leave it out.
        sql = "" & _
        "SELECT isnull(D.ULTIMO,0) AS ULTIMO, " & _
        "isnull(RTRIM(D.IMPRESORA),'') AS IMPRESORA " & _
        "FROM DETPC D " & _
        "WHERE D.codempresa = " & Codigo_empresa & _
        " And D.CODSUCURSAL = " & Codigo_Sucursal & _
          " AND D.IP = @IP" & _
        " AND D.CODCOMPROBANTE = " & Codigo_comprobante & _
    ""

        Try


            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@IP", If(Codigo_Ip, ""))
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)

            Return dr

        Finally


        End Try

    End Function

    Public Function ModificarUltimo( _
       ByVal Codigo_Empresa As Long, _
       ByVal Codigo_Sucursal As Long, _
       ByVal Codigo_Ip As String, _
       ByVal Codigo_Comprobante As Long, _
       ByVal ultimo As Long) As Boolean


        cnn = New SqlConnection()


        cnn = ser.Abrir()
        Dim cmd As SqlClient.SqlCommand = cnn.CreateCommand()

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificarUltimoPc")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""

            ' Changes only ULTIMO, leaving range and printer alone. The value is not checked
            ' against RANGO1 and RANGO2: passing 38 stores 38 whatever the range.
            sql = "UPDATE DETPC SET ULTIMO = " & ultimo & _
            " WHERE IP = @IP" & _
            " AND CODEMPRESA = " & Codigo_Empresa & _
            " AND CODSUCURSAL = " & Codigo_Sucursal & _
            " AND CODCOMPROBANTE = " & Codigo_Comprobante & ""


            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@IP", If(Codigo_Ip, ""))
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            ' True means only that the update committed; a key with no row also gives True.
            ModificarUltimo = True


        Catch ex As Exception

            Try
                myTrans.Rollback("ModificarUltimoPc")

            Catch ex2 As SqlException


                If myTrans.Connection Is Nothing = False Then
                    ModificarUltimo = False
                End If


            End Try
            ModificarUltimo = False
        Finally

            ser.Cerrar(cnn)

        End Try

    End Function

End Class
