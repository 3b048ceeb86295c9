' Stores and reads banknote breakdowns for bank deposits: a DesgloseBillete header (bank, account,
' currency, company, user) and DesgloseBilleteDet rows holding a count for each banknote code.
' Insertar, Modificar and Eliminar each open their own connection and run every statement on one
' command inside a named Snapshot transaction. Each writes an audit entry through that same
' command and then commits; on any error it rolls back and returns False. The read methods either
' fill a DataSet and close the connection before returning, or return an open SqlDataReader whose
' connection closes only when the caller closes the reader.
Imports BD.ABD
Imports System.Data.SqlClient

Public Class SentDesgloseBillete

    ''' <summary>
    ''' Working fields shared by all methods and overwritten on every call, so after a call they
    ''' still hold whatever that call left in them.
    ''' </summary>
    Dim sql As String
    Dim sentFuncion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Dim cmd As SqlCommand
    Dim ds As DataSet
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim cnn As SqlConnection
    Dim myTrans As SqlTransaction
    ''' <summary>
    ''' Used by DsRecorrerCodigo; drDetalle and drDesgloseBillete replace it with a new instance
    ''' before opening their connection.
    ''' </summary>
    Dim ser As New BD.ABD
    Dim strFecha As String
    Dim max As New Funcion.Funcion
    ''' <summary>
    ''' Paraguayan Spanish culture, used only in Modificar to format the current time and parse it
    ''' back.
    ''' </summary>
    Dim formato As New Globalization.CultureInfo("es-PY", True)
    Dim fecha, b As Date


    ''' <summary>
    ''' Returns one row per coddesglose belonging to the company. The DataSet is disconnected, so it
    ''' stays readable after the connection is closed below.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection

        cnn = ser.Abrir

        da = New SqlDataAdapter

        sql = ""

        ' codigo_empresa is a Long, so it is concatenated into the SQL as a plain number, for
        ' example "... where codempresa = 5".
        sql = "select coddesglose from desglosebillete where codempresa = " & codigo_empresa & ""

        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        da.Fill(ds)
        ser.Cerrar(cnn)

        Return ds
    End Function

    Public Function Insertar(ByVal NumCuenta As String, ByVal CodBanco As String, ByVal CodUsuario As Long, ByVal CodEmpresa As Long, _
                             ByVal Detalles As DataTable, ByVal CodMoneda As String, ByVal NumDesglose As String, ByVal desbanco As String, _
                               ByVal desmoneda As String, ByVal importe As String) As Boolean


        cnn = New SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        ' New header key: the value Maximo returns for codDesglose in DesgloseBillete plus one, so
        ' 41 gives 42. It is computed before the transaction begins.
        Dim CodDesgloseBillete As Long = sentFuncion.Maximo("codDesglose", "DesgloseBillete") + 1
        Dim myTrans As SqlTransaction
        ' Snapshot isolation needs ALLOW_SNAPSHOT_ISOLATION enabled on the database; otherwise the
        ' first statement fails, which sends control to the Catch.
        myTrans = cnn.BeginTransaction(IsolationLevel.Snapshot, "DesgloseBilleteInsertar")
        cmd.Connection = cnn
        ' One command carries the transaction for the header, the details and the audit entry, so
        ' a single Commit or Rollback covers all of them.
        cmd.Transaction = myTrans

        Try
            Dim Cantidad As Decimal
            Dim i As Integer
            sql = ""
            sql = "INSERT INTO DESGLOSEBILLETE (coddesglose, numdesglose, codbanco, numcuenta, codmoneda, CodUsuario, CodEmpresa, FECGRA) " & _
                      " VALUES (@coddesglose, @numdesglose, @codbanco, @numcuenta, @codmoneda, @codusuario,@codempresa, getdate ())"

            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@coddesglose", CodDesgloseBillete)
            cmd.Parameters.AddWithValue("@numdesglose", NumDesglose)
            cmd.Parameters.AddWithValue("@codbanco", CodBanco)
            cmd.Parameters.AddWithValue("@numcuenta", NumCuenta)
            cmd.Parameters.AddWithValue("@codmoneda", CodMoneda)
            cmd.Parameters.AddWithValue("@codusuario", CodUsuario)
            cmd.Parameters.AddWithValue("@codempresa", CodEmpresa)

            cmd.ExecuteNonQuery()
            ' Only rows whose Cantidad is above zero become detail rows. With counts 3, 0 and 2,
            ' two rows are inserted. A Cantidad that cannot convert to Decimal throws and rolls
            ' everything back.
            For i = 0 To Detalles.Rows.Count - 1

                Cantidad = Detalles.Rows(i)("Cantidad")
                If Cantidad > 0 Then
                    sql = ""
                    sql = "INSERT INTO DesgloseBilleteDet(CODDESGLOSE, CODBILLETE, CANTIDAD, FECGRA) " & _
                                      " VALUES (@coddesglose, @codbillete, @cantidad, getdate ())"
                    cmd.CommandText = sql
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@coddesglose", CodDesgloseBillete)
                    cmd.Parameters.AddWithValue("@codbillete", Detalles.Rows(i)("Codbillete"))
                    cmd.Parameters.AddWithValue("@cantidad", Detalles.Rows(i)("Cantidad"))
                    cmd.ExecuteNonQuery()
                End If
            Next

            ' Clearing leaves the command with an empty parameter set but still bound to the open
            ' transaction before it goes to the audit call.
            cmd.Parameters.Clear()
            ' The three numeric flags differ by operation: Insertar passes 1,0,0, Modificar 0,1,0
            ' and Eliminar 0,0,1.
            auditoria.InsertarTabla("Desglose de Billetes", "Nro Desglose = " & NumDesglose & " Cuenta = " & NumCuenta, " Banco = " & desbanco & " Moneda = " & desmoneda & " Total a Depositar = " & importe, 1, 0, 0, CodUsuario, CodEmpresa, cmd)

            myTrans.Commit()
            Return True

        Catch ex As Exception

            MsgBox(ex.Message, 48, "Error en la carga ")

            ' Rollback uses the name given at BeginTransaction. A SqlException during rollback is
            ' swallowed, and the method returns False on both paths.
            Try
                myTrans.Rollback("DesgloseBilleteInsertar")
            Catch exRoll As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False

                End If
            End Try
            Return False

        Finally
            ' Runs on success and on failure, so the connection opened at the start is always
            ' handed back to Cerrar once the Try is entered.
            abd.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Returns one row per detail banknote of the given desglose, with bank, currency and banknote
    ''' descriptions. The plain joins drop a desglose that has no detail rows. A Fill error is shown
    ''' to the user and an empty DataSet is returned.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' RTRIM is also applied to DT.CANTIDAD, so CANTIDAD comes back as text rather than as a
        ' number.
        sql = "SELECT RTRIM(DT.CANTIDAD) AS CANTIDAD, RTRIM(D.NUMDESGLOSE) AS NUMDESGLOSE, RTRIM(B.CODBANCO) AS CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO, " & _
"RTRIM(D.NUMCUENTA) AS NUMCUENTA, RTRIM(D.CODMONEDA) AS CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(B.DESBANCO) AS DESBANCO, " & _
"RTRIM(M.DESMONEDA) AS DESMONEDA, RTRIM(DT.CODBILLETE) AS CODBILLETE, RTRIM(BI.DESCRIPCION) AS DESCRI " & _
"FROM DESGLOSEBILLETE D, BANCO B, MONEDA M, DESGLOSEBILLETEDET DT, BILLETES BI WHERE D.CODDESGLOSE = @codigo AND D.CODMONEDA=M.CODMONEDA AND D.CODBANCO=B.CODBANCO AND D.CODDESGLOSE=DT.CODDESGLOSE AND DT.CODBILLETE=BI.CODBILLETE "
        da = New SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@codigo", codigo_de_busqueda)

        ds = New DataSet
        Try
            da.Fill(ds)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
        abd.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Lists every banknote of a currency with a constant Cantidad of 0. Its CODBILLETE and
    ''' Cantidad columns match the names Insertar and Modificar read from the Detalles table.
    ''' </summary>
    Public Function drDetalle(ByVal Codigo_Busqueda As String) As SqlDataReader

        ser = New BD.ABD

        cnn = ser.Abrir

        sql = ""
        sql = "SELECT  B.CODMONEDA, B.CODBILLETE, B.NUMBILLETE, B.MONTO, 0 as Cantidad, rtrim(Descripcion) as Desbillete FROM BILLETES B WHERE B.CODMONEDA = @codigo"

        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@codigo", Codigo_Busqueda)
            ' CloseConnection ties the connection to the reader: the caller must close the
            ' returned reader, or the connection stays open.
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try

    End Function


    ''' <summary>
    ''' Rebuilds a saved breakdown against every banknote of its currency. Banknotes with no detail
    ''' row appear with CANTIDAD 0 through the left join and ISNULL. For example, five banknotes
    ''' with two counted give five rows, three of them with 0.
    ''' </summary>
    Public Function drDesgloseBillete(ByVal Codigo_Busqueda As String) As SqlDataReader

        ser = New BD.ABD

        cnn = ser.Abrir

        sql = ""
        ' The left joins to BANCO and MONEDA keep the rows even when no matching bank or currency
        ' row exists; those columns are then NULL.
        sql = "SELECT ISNULL(DT.CANTIDAD,0) AS CANTIDAD, RTRIM(D.NUMDESGLOSE) AS NUMDESGLOSE, RTRIM(B.NUMBANCO) AS NUMBANCO, " & _
"RTRIM(D.NUMCUENTA) AS NUMCUENTA,  RTRIM(D.CODMONEDA) AS CODMONEDA, RTRIM(M.NUMMONEDA) AS NUMMONEDA, RTRIM(B.DESBANCO) AS DESBANCO, " & _
"RTRIM(M.DESMONEDA) AS DESMONEDA, RTRIM(BI.CODBILLETE) AS CODBILLETE, RTRIM(BI.DESCRIPCION) AS DESBILLETE, " & _
"RTRIM(BI.MONTO) AS MONTO, RTRIM(BI.NUMBILLETE) AS NUMBILLETE FROM BILLETES BI INNER JOIN DESGLOSEBILLETE D ON D.CODMONEDA=BI.CODMONEDA LEFT OUTER JOIN DESGLOSEBILLETEDET DT ON " & _
"BI.CODBILLETE=DT.CODBILLETE AND D.CODDESGLOSE=DT.CODDESGLOSE LEFT OUTER JOIN BANCO B ON " & _
"D.CODBANCO=B.CODBANCO LEFT OUTER JOIN  MONEDA M ON D.CODMONEDA=M.CODMONEDA WHERE D.CODDESGLOSE = @codigo "

        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@codigo", Codigo_Busqueda)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally
        End Try

    End Function

    ''' <summary>
    ''' The detail rows are deleted before the header row they belong to, both inside one
    ''' transaction, so either both deletes persist or neither does.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As String, ByVal numdesglose As String, ByVal desbanco As String, _
                                ByVal desmoneda As String, ByVal importe As String, ByVal numcuenta As String, ByVal codusuario As Long, ByVal codempresa As Long) As Boolean
        cnn = New SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        myTrans = cnn.BeginTransaction(IsolationLevel.Snapshot, "DesgloseBilleteEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "DELETE FROM DesgloseBilleteDet WHERE coddesglose = @coddesglose"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            ' This single @coddesglose parameter is reused by the second DELETE, so parameters are
            ' not cleared between the two statements.
            cmd.Parameters.AddWithValue("@coddesglose", valor_de_la_clave_primaria)
            cmd.ExecuteNonQuery()
            sql = ""
            sql = "DELETE FROM DesgloseBillete WHERE coddesglose = @coddesglose"
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Desglose de Billetes", "Nro Desglose = " & numdesglose & " Cuenta = " & numcuenta, " Banco = " & desbanco & " Moneda = " & desmoneda & " Total a Depositar = " & importe, 0, 0, 1, codusuario, codempresa, cmd)

            myTrans.Commit()
            Return True

        Catch ex As Exception

            Try
                myTrans.Rollback("DesgloseBilleteEliminar")
            Catch exRoll As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False

                End If
            End Try
            Return False

        Finally
            abd.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Replaces a breakdown by deleting the header and detail rows and inserting them again under
    ''' the same CodDesgloseBillete key. FECGRA therefore takes the time of the modification.
    ''' </summary>
    Public Function Modificar(ByVal NumCuenta As String, ByVal CodBanco As String, ByVal CodUsuario As Long, _
                         ByVal CodEmpresa As Long, ByVal detalles As DataTable, ByVal CodMoneda As String, _
                         ByVal NumDesglose As String, ByVal CodDesgloseBillete As String, ByVal desbanco As String, _
                                ByVal desmoneda As String, ByVal importe As String) As Boolean


        cnn = New SqlConnection
        Dim abd As New BD.ABD
        cnn = abd.Abrir

        Dim cmd As SqlCommand = cnn.CreateCommand
        ' Formats Now as es-PY text and parses it back, which drops the fractional seconds;
        ' strFecha receives the result as a string.
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.Snapshot, "DesgloseBilleteModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            Dim Cantidad As Decimal
            Dim i As Integer
            sql = ""

            sql = "DELETE FROM DesgloseBilleteDet WHERE coddesglose = @coddesglose"
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@coddesglose", CodDesgloseBillete)
            cmd.ExecuteNonQuery()
            sql = ""
            sql = "DELETE FROM DesgloseBillete WHERE coddesglose = @coddesglose"

            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            sql = "INSERT INTO DESGLOSEBILLETE (coddesglose, numdesglose, codbanco, numcuenta, codmoneda, CodUsuario, CodEmpresa, FECGRA) " & _
                      " VALUES (@coddesglose, @numdesglose, @codbanco, @numcuenta, @codmoneda, @codusuario,@codempresa, getdate ())"

            ' Parameters were not cleared after the deletes, so @coddesglose from the DELETE is
            ' still present and reused here with the newly added values.
            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numdesglose", NumDesglose)
            cmd.Parameters.AddWithValue("@codbanco", CodBanco)
            cmd.Parameters.AddWithValue("@numcuenta", NumCuenta)
            cmd.Parameters.AddWithValue("@codmoneda", CodMoneda)
            cmd.Parameters.AddWithValue("@codusuario", CodUsuario)
            cmd.Parameters.AddWithValue("@codempresa", CodEmpresa)
            cmd.ExecuteNonQuery()

            For i = 0 To detalles.Rows.Count - 1
                Cantidad = detalles.Rows(i)("Cantidad")
                If Cantidad > 0 Then
                    sql = ""
                    sql = "INSERT INTO DesgloseBilleteDet(CODDESGLOSE, CODBILLETE, CANTIDAD, FECGRA) " & _
                                      " VALUES (@coddesglose, @codbillete, @cantidad, getdate ())"
                    cmd.CommandText = sql
                    ' The detail inserts clear the parameters and add @coddesglose again on each
                    ' pass, so each row carries only its own three values.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@coddesglose", CodDesgloseBillete)
                    cmd.Parameters.AddWithValue("@codbillete", detalles.Rows(i)("Codbillete"))
                    cmd.Parameters.AddWithValue("@cantidad", detalles.Rows(i)("Cantidad"))
                    cmd.ExecuteNonQuery()
                End If

            Next

            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Desglose de Billetes", "Nro Desglose = " & NumDesglose & " Cuenta = " & NumCuenta, " Banco = " & desbanco & " Moneda = " & desmoneda & " Total a Depositar = " & importe, 0, 1, 0, CodUsuario, CodEmpresa, cmd)

            myTrans.Commit()
            Return True


        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                ' Rolling back undoes the deletes as well, so the previous breakdown is left as it
                ' was before the call.
                myTrans.Rollback("DesgloseBilleteModificar")
            Catch exRoll As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False

                End If
            End Try
            Return False
        Finally
            abd.Cerrar(cnn)
        End Try
    End Function

End Class
