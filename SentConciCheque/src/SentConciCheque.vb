' Reads and updates rows of the Debitos table for one company, keyed by coddebito and CODEMPRESA.
' Modificar writes a conciliation date and DModificar clears it to NULL; Eliminar deletes the row.
' Each of these three runs in its own ReadCommitted transaction and returns True or False.
' DsRecorrerCodigo lists the company's debits that have no conciliation date, and
' DsRecorrerDescripcion loads one debit with its account, bank, currency and type details. Every
' method opens its own connection through BD.ABD.Abrir and releases it with Cerrar in a Finally
' block, and stores its connection, transaction and adapter in instance fields that each call
' overwrites.
Imports System.Data.SqlClient

Public Class SentConciCheque

    Dim sql As String
    Private sentfuncion As New Funcion.Funcion
    Private cmd As SqlClient.SqlCommand
    Private ds As DataSet
    Private dr As SqlClient.SqlDataReader
    Private da As SqlClient.SqlDataAdapter
    Private cnn As SqlClient.SqlConnection
    ''' <summary>
    ''' Holds the transaction of the most recent write call, which the Catch blocks roll back.
    ''' </summary>
    Private myTrans As SqlClient.SqlTransaction
    Dim strFecha As String
    Dim formato As New System.Globalization.CultureInfo("es-PY", True)
    Dim fecha As DateTime
    Dim b As Date


#Region "Modificar"
    ''' <summary>
    ''' Of all the parameters, only Coddebito, codempresa and fechaconci reach the statement. The
    ''' method returns True after a commit and False after any exception from the update.
    ''' </summary>
    Public Function Modificar(ByVal Codbanco As Long, ByVal Coddebito As Long, ByVal numcuenta As String, ByVal numBoleta As Long, ByVal CodTipoDebito As Long, _
        ByVal fecha As String, ByVal importe As Long, ByVal numcedula As String, ByVal nombre As String, ByVal apellido As String, _
        ByVal autorizado As String, ByVal ciautorizado As String, ByVal nombrebene As String, ByVal cotizacion1 As Long, _
        ByVal cotizacion2 As Long, ByVal codusuario As Long, ByVal codempresa As Long, ByVal tipocheque As Long, ByVal fechavencimiento As String, _
        ByVal debitado As Integer, ByVal fechaconci As String) As Boolean


        cnn = New SqlConnection()
        Dim n As New BD.ABD()
        cnn = n.Abrir
        Dim cmd As SqlCommand
        cmd = cnn.CreateCommand()

        b = Now
        strFecha = b

        '/****** Comienza혀진acci킥 *************/

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosModificar")
        cmd.Connection = cnn
        ' SqlClient requires a command on a connection with a pending local transaction to be
        ' enlisted in it; otherwise ExecuteNonQuery throws.
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "UPDATE Debitos set fechaconciliacion = @fechaconci WHERE coddebito = " & Coddebito & " AND CODEMPRESA = " & codempresa & " "

            cmd.CommandText = sql
            ' A Nothing date is sent as an empty string, not as NULL. SQL Server casts '' to
            ' 01/01/1900, which DsRecorrerCodigo still treats as unconciliated.
            cmd.Parameters.AddWithValue("@fechaconci", If(fechaconci, ""))
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            Modificar = True

            ' Exiting here still runs the Finally block, so the connection is closed on success
            ' too.
            Exit Function

        Catch e As Exception
            Try
                ' Rolls back by the name given to BeginTransaction. Only a SqlException from the
                ' rollback is caught here; any other exception leaves the method.
                myTrans.Rollback("DebitosModificar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Modificar = False
                    Exit Function
                End If
            End Try
            Modificar = False
            Exit Function
        Finally
            ' Runs on every path, including the early Exit Function calls.
            n.Cerrar(cnn)
        End Try

        '/****** Finaliza la transacci킥 *************/
    End Function
#End Region

#Region "Modificar"
    ''' <summary>
    ''' Same flow as Modificar, but the date is cleared rather than written, so fechaconci and the
    ''' other detail parameters are not read.
    ''' </summary>
    Public Function DModificar(ByVal Codbanco As Long, ByVal Coddebito As Long, ByVal numcuenta As String, ByVal numBoleta As Long, ByVal CodTipoDebito As Long, _
        ByVal fecha As String, ByVal importe As Long, ByVal numcedula As String, ByVal nombre As String, ByVal apellido As String, _
        ByVal autorizado As String, ByVal ciautorizado As String, ByVal nombrebene As String, ByVal cotizacion1 As Long, _
        ByVal cotizacion2 As Long, ByVal codusuario As Long, ByVal codempresa As Long, ByVal tipocheque As Long, ByVal fechavencimiento As String, _
        ByVal debitado As Integer, ByVal fechaconci As String) As Boolean


        cnn = New SqlConnection()
        Dim n As New BD.ABD()
        cnn = n.Abrir
        Dim cmd As SqlCommand
        cmd = cnn.CreateCommand()

        b = Now
        strFecha = b

        '/****** Comienza혀진acci킥 *************/

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Setting NULL makes the row match the filter in DsRecorrerCodigo again.
            sql = "UPDATE Debitos set fechaconciliacion = NULL WHERE coddebito = " & Coddebito & " AND CODEMPRESA = " & codempresa & " "

            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            myTrans.Commit()
            DModificar = True

            Exit Function

        Catch e As Exception
            Try
                myTrans.Rollback("DebitosModificar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    DModificar = False
                    Exit Function
                End If
            End Try
            DModificar = False
            Exit Function
        Finally
            n.Cerrar(cnn)
        End Try

        '/****** Finaliza la transacci킥 *************/
    End Function
#End Region

#Region "DsRecorrerCodigo"
    ''' <summary>
    ''' No Catch block: an error from Fill reaches the caller after the connection is closed.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim ab As New BD.ABD()
        cnn = ab.Abrir
        da = New SqlDataAdapter()

        ' Both NULL and 01/01/1900 count as unconciliated. For example, a row set through
        ' Modificar with an empty string casts to 01/01/1900 and is listed here. The join on BANCO
        ' drops debits whose CODBANCO has no bank row. Results are ordered by bank code.
        da = New SqlDataAdapter("SELECT RTRIM(D.CODDEBITO) As CODDEBITO, D.CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO FROM Debitos D, BANCO B WHERE D.CODEMPRESA = " & cod_empresa & " And (cast(d.fechaconciliacion as datetime) Is null or cast(d.fechaconciliacion as datetime) = cast('01/01/1900' as datetime)) AND D.CODBANCO=B.CODBANCO ORDER BY D.CODBANCO ASC", cnn)

        ds = New DataSet()
        Try
            da.Fill(ds)
        Finally
            ab.Cerrar(cnn)
        End Try

        Return ds
    End Function
#End Region

#Region "DsRecorrerDescripcion"
    ''' <summary>
    ''' Returns one debit's full description. The empty DataSet table has no rows when any joined
    ''' lookup is missing.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim ab As New BD.ABD()
        cnn = ab.Abrir
        da = New SqlDataAdapter()
        sql = ""
        ' Style 103 formats dates as dd/mm/yyyy. A NULL FECHAVENCIMIENTO becomes ''. CODBANCO is
        ' selected twice, so the filled table names the second column CODBANCO1. The bank and
        ' currency come through the account (CB), not from D.CODBANCO.
        sql = "SELECT rtrim(D.CODBANCO) AS CODBANCO, RTRIM(B.NUMBANCO)AS NUMBANCO, rtrim(D.NUMCUENTA) AS NUMCUENTA, rtrim(CB.DESCRIPCION)AS DESCRIPCION, " _
                & "rtrim(D.CODTIPODEBITO) as CODTIPODEBITO,  rtrim(TD.DESTIPODEBITO) AS DESTIPODEBITO, rtrim(TD.NUMTIPODEBITO) AS NUMTIPODEBITO, rtrim(D.NUMBOLETA) as NUMBOLETA, " _
                & "CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, (D.IMPORTE) AS IMPORTE, rtrim(D.NUMCEDULA) AS NUMCEDULA, rtrim(D.NOMBRE) AS NOMBRE, " _
                & "isnull(CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103),'') AS FECHAVENCIMIENTO,  rtrim(D.APELLIDO) AS APELLIDO, rtrim(D.AUTORIZADO) AS AUTORIZADO, " _
                & "rtrim(D.CIAUTORIZADO)AS CIAUTORIZADO, rtrim(D.NOMBREBENE) AS NOMBREBENE, rtrim(B.CODBANCO) AS CODBANCO, rtrim(B.DESBANCO) AS DESBANCO, " _
                & "(D.COTIZACION1) AS COTIZACION1, (D.COTIZACION2) AS COTIZACION2, rtrim(M.CODMONEDA) AS CODMONEDA, rtrim(M.DESMONEDA) AS DESMONEDA, " _
                & "rtrim(D.CODTIPOCHEQUE) AS TIPOCHEQUE, RTRIM(DT.DESTIPOCHEQUE) AS DESTIPOCHEQUE, RTRIM(DT.NUMTIPOCHEQUE) AS CODIGO " _
                & "FROM TIPOCHEQUE DT, Debitos D, TipoDebito TD, CuentaBancaria CB, Banco B, Moneda M  " _
                & " WHERE CodDebito = @codigo AND D.CODEMPRESA = " & codigo_empresa & " AND D.CODTIPOCHEQUE = DT.CODTIPOCHEQUE AND D.CODtipodebito = TD.CODTipoDebito AND D.NUMCUENTA = CB.NUMCUENTA AND B.CODBANCO = CB.CODBANCO and M.CODMONEDA = CB.CODMONEDA "
        da = New SqlDataAdapter(sql, cnn)
        ' The search code goes in as a parameter, and a Nothing value is sent as an empty string.
        da.SelectCommand.Parameters.AddWithValue("@codigo", If(codigo_de_busqueda, ""))
        ds = New DataSet()
        Try
            da.Fill(ds)
        Finally
            ab.Cerrar(cnn)
        End Try

        Return ds
    End Function
#End Region


#Region "Eliminar"
    ''' <summary>
    ''' Deletes one debit of the given company inside a transaction. It returns True whenever the
    ''' commit succeeds.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As String, ByVal CODEMPRESA As Integer) As Boolean

        cnn = New SqlConnection()

        Dim n As New BD.ABD()
        cnn = n.Abrir
        Dim cmd As SqlCommand
        cmd = cnn.CreateCommand()

        b = Now
        strFecha = b

        '/****** Comienza혀진acci킥 *************/

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosEliminar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The company filter keeps a code from deleting another company's debit with the same
            ' number.
            sql = "DELETE FROM Debitos WHERE codDebito = @codDebito AND CODEMPRESA = " & CODEMPRESA & ""

            cmd.CommandText = sql
            ' Trim lets a padded key such as " 15 " match. A Nothing key throws inside the Try, so
            ' the method rolls back and returns False.
            cmd.Parameters.AddWithValue("@codDebito", valor_de_la_clave_primaria.Trim)
            ' The affected-row count is not checked, so deleting a code that does not exist still
            ' commits and returns True.
            cmd.ExecuteNonQuery()
            myTrans.Commit()

            Eliminar = True

            Exit Function

        Catch e As Exception

            Try
                myTrans.Rollback("DebitosEliminar")

            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then

                    Eliminar = False
                    Exit Function

                End If
            End Try

            Eliminar = False
            Exit Function
        Finally
            ' Closes the connection whether the delete committed, rolled back or failed to roll
            ' back.
            n.Cerrar(cnn)
        End Try

        '/****** Finaliza la transacci킥 *************/
    End Function
#End Region

End Class
