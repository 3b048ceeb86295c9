Imports System.Data.SqlClient
Imports BD

''' <summary>
''' Connection, transaction, adapter, dataset and SQL text are instance fields, so one instance must
''' not serve two calls at the same time.
''' </summary>
Public Class SentConciCreditos

    Dim sql As String
    Dim sentfuncion As New Funcion.Funcion
    
    Dim cmd As SqlCommand
    Dim ds As DataSet
    Dim dr As SqlDataReader
    Dim da As SqlDataAdapter
    Dim cnn As SqlConnection
    Dim myTrans As SqlTransaction
    Dim strFecha As String
	
    Dim formato As New System.Globalization.CultureInfo("es-PY", True)
    Dim fecha As System.DateTime
    Dim b As System.DateTime


    Public Function Modificar(ByVal CodCredito As Long, ByVal numcuenta As String, ByVal codmoneda As Long, _
                             ByVal codbanco As Long, ByVal codtipocredito As Long, _
                             ByVal numdeposito As Long, ByVal fecha As String, ByVal numcedula As String, _
                             ByVal importe As Long, ByVal efectivo As Long, ByVal cotizacion1 As Long, _
                             ByVal cotizacion2 As Long, ByVal codusuario As Integer, ByVal codempresa As Integer, ByVal detalle As String, ByVal FechaConc As String) As Boolean
        cnn = New SqlConnection()


        Dim pin As New ABD()
        cnn = pin.Abrir
        Dim command As SqlCommand = cnn.CreateCommand


        Try
            b = System.DateTime.Parse(Now.ToString(formato), formato)
            strFecha = b


            ' Inicia una transacción de base de datos local.
            myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CreditosModificar")
        Catch
            pin.Cerrar(cnn)
            Throw
        End Try

        ' Debe asignarse la transacción al objeto Command para
        ' que la instrucción ExecuteNonQuery pueda aportar 
        command.Connection = cnn
        command.Transaction = myTrans


        ' The name given to BeginTransaction must match the one passed to Rollback below.
        Try
            sql = ""
            sql = "UPDATE Creditos SET FECHACONCILIACION = @FechaConc WHERE CODCREDITO = " & CodCredito & " AND CODEMPRESA = " & codempresa & ""
            command.CommandText = sql
            ' A Nothing date is sent as an empty string, not NULL. DsRecorrerCodigo counts both
            ' NULL and 01/01/1900 as unreconciled.
            command.Parameters.AddWithValue("@FechaConc", If(FechaConc, ""))
            command.ExecuteNonQuery()
            ' Enviar los cambios al origen de datos.
            myTrans.Commit()
            Return True
        Catch e As Exception
            ' Whether or not the rollback succeeds, the caller only gets False and the exception
            ' is not passed on.
            Try
                ' Attempt to roll back the transaction.
                myTrans.Rollback("CreditosModificar")
            Catch ex2 As SqlException
                ' This catch block will handle any errors that may have occurred
                ' on the server that would cause the rollback to fail, such as
                ' a closed connection.
                If myTrans.Connection IsNot Nothing Then
                    Return False

                End If
            End Try

            Return False
        Finally
            ' This runs after either Return, so the connection is closed on success and on
            ' failure.
            pin.Cerrar(cnn)
        End Try


    End Function

    Public Function DModificar(ByVal CodCredito As Long, ByVal numcuenta As String, ByVal codmoneda As Long, _
                             ByVal codbanco As Long, ByVal codtipocredito As Long, _
                             ByVal numdeposito As Long, ByVal fecha As String, ByVal numcedula As String, _
                             ByVal importe As Long, ByVal efectivo As Long, ByVal cotizacion1 As Long, _
                             ByVal cotizacion2 As Long, ByVal codusuario As Integer, ByVal codempresa As Integer, ByVal detalle As String, ByVal FechaConc As String) As Boolean
        cnn = New SqlConnection()


        Dim pin As New ABD()
        cnn = pin.Abrir
        Dim command As SqlCommand = cnn.CreateCommand


        b = System.DateTime.Parse(Now.ToString(formato), formato)
        strFecha = b


        ' Inicia una transacción de base de datos local.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CreditosModificar")

        ' Debe asignarse la transacción al objeto Command para
        ' que la instrucción ExecuteNonQuery pueda aportar 
        command.Connection = cnn
        command.Transaction = myTrans

        Try
            sql = ""
            ' Clearing to NULL puts the credit back in the DsRecorrerCodigo list.
            sql = "UPDATE Creditos SET FECHACONCILIACION = NULL" & " WHERE CODCREDITO = " & CodCredito & " AND CODEMPRESA = " & codempresa & ""
            command.CommandText = sql
            command.ExecuteNonQuery()
            ' Enviar los cambios al origen de datos.
            myTrans.Commit()
            Return True
        Catch e As Exception
            Try
                ' Attempt to roll back the transaction.
                myTrans.Rollback("CreditosModificar")
            Catch ex2 As SqlException
                ' This catch block will handle any errors that may have occurred
                ' on the server that would cause the rollback to fail, such as
                ' a closed connection.
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try

            Return False
        Finally
            pin.Cerrar(cnn)
        End Try


    End Function

    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlConnection()
        Dim pin As New ABD()
        cnn = pin.Abrir
        da = New SqlDataAdapter
        ' Only credits whose CODBANCO exists in BANCO are listed. The literal '01/01/1900' reads
        ' the same whether the server takes the day or the month first.
        da = New SqlDataAdapter("SELECT RTRIM(C.codcredito) As codcredito, C.CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO " & _
        " FROM Creditos C, BANCO B WHERE C.CODEMPRESA = " & cod_empresa & " And (fechaconciliacion Is null or fechaconciliacion = '01/01/1900') AND C.CODBANCO=B.CODBANCO", cnn) 'CARGA EL DATASET DE LA TABLA BANCO
        ds = New DataSet()
        Try
            da.Fill(ds) 'LLENA EL DATASET
        Finally
            pin.Cerrar(cnn)
        End Try
        'RECORRER LOS CODIGOS DE BANCO
        Return ds
    End Function

    ''' <summary>
    ''' Inner joins: a credit with no matching credit type, currency, account or bank returns no
    ''' row.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection()
        Dim pin As New ABD()
        cnn = pin.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' CODBANCO is selected twice, from the credit and from the bank, so after Fill the second
        ' column is named CODBANCO1. The bank is reached through the account (CB.CODBANCO), so it
        ' can differ from the credit's own CODBANCO.
        sql = "SELECT rtrim(C.DETALLE) AS DETALLE, rtrim(C.CODBANCO) AS CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO, " & _
            "rtrim(C.NUMCUENTA) AS NUMCUENTA, rtrim(CB.DESCRIPCION)AS DESCRIPCION, rtrim(M.CODMONEDA) AS CODMONEDA, " & _
            "rtrim(M.DESMONEDA) AS DESMONEDA, rtrim(M.NUMMONEDA) AS NUMMONEDA,  rtrim(C.CODTIPOCREDITO) as CODTIPOCREDITO, " & _
            "rtrim(TC.DESTIPOCREDITO) AS DESTIPOCREDITO, rtrim(TC.NUMTIPOCREDITO) AS NUMTIPOCREDITO, rtrim(C.NUMDEPOSITO) as NUMDEPOSITO, " & _
            "rtrim(B.CODBANCO) AS CODBANCO,  rtrim(B.DESBANCO) AS DESBANCO, (C.FECHA) AS FECHA, rtrim(C.NUMCEDULA) AS NUMCEDULA, " & _
            "(C.IMPORTE) AS IMPORTE, (C.EFECTIVO) AS EFECTIVO,  (C.COTIZACION1) AS COTIZACION1, (C.COTIZACION2) AS COTIZACION2 " & _
            "FROM Creditos C, TipoCredito TC, CuentaBancaria CB, Moneda M, Banco B " & _
            "WHERE CodCredito = @CodCredito AND C.CODEMPRESA = " & codigo_empresa & " AND C.CODtipocredito = TC.CODTipoCredito  AND C.CODMONEDA = M.CODMONEDA AND C.NUMCUENTA = CB.NUMCUENTA AND CB.CODBANCO = B.CODBANCO"
        da = New SqlDataAdapter(sql, cnn)
        ' A Nothing code is sent as an empty string.
        da.SelectCommand.Parameters.AddWithValue("@CodCredito", If(codigo_de_busqueda, ""))
        ds = New DataSet()
        Try
            da.Fill(ds)
            'RECORRER LAS DESCRIPCIONES
        Finally
            pin.Cerrar(cnn)
        End Try
        Return ds
    End Function

    Public Function eliminar()
    End Function

    Public Function insertar()
    End Function
End Class
