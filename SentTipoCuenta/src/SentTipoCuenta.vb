Imports System
Imports System.Globalization
Imports System.Data
Imports System.Data.SqlClient

''' <summary>
''' Maintains a company's account types. Each call reopens cnn and overwrites the shared sql,
''' myTrans and dataset fields, so calls on one instance must not overlap.
''' </summary>
Public Class SentTipoCuenta

    Private sql As String
    Private sentFuncion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    Private cmd As SqlCommand 'para ejecutar sentencias SQL
    Private ds As DataSet ' para representar conjunto de datos / utilizado para mostrar datos
    Private dr As SqlClient.SqlDataReader ' para obtener un flujo de registro
    Private da As SqlDataAdapter ' para ejecutar cualquier accion sql/ utilizado para rellenar objetos DataSet
    Private cnn As SqlConnection ' para conectar o abrir la base de datos
    Dim myTrans As SqlTransaction 'declaramos una transaccion
    Dim strFecha As String
    ''' <summary>
    ''' es-PY culture. The current time is taken directly into b and strFecha.
    ''' </summary>
    Private formato As New CultureInfo("es-PY", True)
    Dim fecha As DateTime

    Dim b As DateTime
    'METODO PARA INSERTAR ***************************************************************************
    Public Function Insertar(ByVal numTipoCuenta As String, ByVal desTipoCuenta As String, _
                           ByVal prioridad As String, ByVal usugra As Integer, ByVal codempresa As Integer) As Integer

        '----- INICIO DEL BLOQUE DE TRANSACCION -----
        ' declaramos las variables que necesitamos

        cnn = New SqlConnection
        Dim BD As New BD.ABD
        cnn = BD.Abrir()
        Dim sqlins As SqlCommand = cnn.CreateCommand()
        'estableciendo el valor del siguiente codigo de la tabla tipo cuenta
        Dim valor As Long = sentFuncion.Maximo("codTipoCuenta", "TipoCuenta") + 1
        ' A result of zero is replaced by 1, so the new code is never 0.
        If valor = 0 Then
            valor = 1
        End If
        ' obtenermos la fecha del sistema y la convertimos en formato dateTime
        b = Now
        strFecha = CType(b, String)
        ' declaramos una nueva transaccion
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoCuentaInsertar")
        sqlins.Connection = cnn
        sqlins.Transaction = myTrans
        Try
        ' prioridad must be numeric text. When it converts to 1 and the company already has a
        ' priority type, that one is reset first, so only one priority type per company remains.
        If CDbl(prioridad) = 1 Then
            If sentFuncion.ExistePrioridad("TipoCuenta", "CODTipoCuenta", codempresa, "codempresa", "prioridad") Then
                sentFuncion.EstablerPrioridad("TipoCuenta", usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", sqlins)
            End If
        End If
            sql = ""
            ' The new code and the numeric ids are written into the text. The user-entered strings
            ' go in as parameters.
            sql = "INSERT INTO TipoCuenta (codTipoCuenta, numTipoCuenta, desTipoCuenta, " & _
                  "CODUSUARIO, CODEMPRESA, PRIORIDAD, FECGRA) " & _
                  " VALUES (" & valor & ", @numTipoCuenta, @desTipoCuenta, " & _
                usugra & "," & codempresa & ", @prioridad, getdate ())"
            sqlins.CommandText = sql
            ' Nothing is sent as an empty string. A parameter whose value is Nothing would count
            ' as not supplied to the query.
            sqlins.Parameters.AddWithValue("@numTipoCuenta", If(numTipoCuenta, ""))
            sqlins.Parameters.AddWithValue("@desTipoCuenta", If(desTipoCuenta, ""))
            sqlins.Parameters.AddWithValue("@prioridad", prioridad)
            sqlins.ExecuteNonQuery()
            ' The command is cleared and handed to the audit, so the audit row is written in the
            ' same transaction and a rollback undoes both.
            sqlins.Parameters.Clear()
            ' The three flags mark the operation: 1,0,0 for insert here, 0,1,0 in Modificar and
            ' 0,0,1 in Eliminar.
            auditoria.InsertarTabla("Tipo de Cuenta", numTipoCuenta, desTipoCuenta, 1, 0, 0, usugra, codempresa, sqlins)
            myTrans.Commit()
            ' The new code is returned on success, and 0 on any failure.
            Return CInt(valor)
        Catch ex As Exception
            Try
                ' Failure returns 0 whether or not the rollback succeeds. Only a SqlException from
                ' the rollback is caught.
                myTrans.Rollback("TipoCuentaInsertar")
            Catch exc2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            ' Runs on every path, including the early returns.
            BD.Cerrar(cnn)
        End Try
        ' ----- FIN  DEL BLOQUE DE TRANSACCION-----
    End Function
    ' **************************************************************************************************
    ' METODO PARA ELIMINAR *****************************************************************************
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Long, _
                             ByVal numtipocuenta As String, ByVal destipocuenta As String, _
                             ByVal codusuario As String, ByVal codempresa As String) As Boolean
        '----- INICIO DEL BLOQUE DE TRANSACCION -----
        ' declaramos las variables que vamos a necesitar
        cnn = New SqlConnection
        Dim BD As New BD.ABD
        cnn = BD.Abrir()
        Dim sqlelim As SqlCommand = cnn.CreateCommand()
        ' obtenemos la fecha del sistema y la convertimos en formato dateTime
        b = Now
        strFecha = CType(b, String)
        ' declaramos una nueva tranasccion
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoCuentaEliminar")
        sqlelim.Connection = cnn
        sqlelim.Transaction = myTrans
        Try
            sql = ""
            ' The row is found by codTipoCuenta alone. The number, description and company are
            ' used only for the audit record.
            sql = "DELETE FROM TipoCuenta WHERE codTipoCuenta = " & valor_de_la_clave_primaria & ""
            sqlelim.CommandText = sql
            sqlelim.ExecuteNonQuery()
            auditoria.InsertarTabla("Tipo de Cuenta", numtipocuenta, destipocuenta, 0, 0, 1, codusuario, codempresa, sqlelim)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("TipoCuentaEliminar")
            Catch exc2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            BD.Cerrar(cnn)
        End Try
    End Function
    ' *************************************************************************************************

    'METODO PARA MODIFICAR ***************************************************************************
    Public Function Modificar(ByVal numTipoCuenta As String, ByVal desTipoCuenta As String, _
                              ByVal prioridad As String, ByVal usugra As Integer, ByVal codempresa As Integer) As Integer

        '----- INICIO DEL BLOQUE DE TRANSACCION -----
        ' declaramos las variables que necesitamos
        cnn = New SqlConnection
        Dim BD As New BD.ABD
        cnn = BD.Abrir()
        Dim sqlmod As SqlCommand = cnn.CreateCommand()
        ' obtenemos la fecha del sistema y la convertimos en formato dateTime
        b = Now
        strFecha = CType(b, String)
        ' declaramos una nueva transaccion
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "TipoCuentaModificar")
        sqlmod.Connection = cnn
        sqlmod.Transaction = myTrans
        Try
        If CDbl(prioridad) = 1 Then

            If sentFuncion.ExistePrioridad("TipoCuenta", "CODTipoCuenta", codempresa, "codempresa", "prioridad") Then
                sentFuncion.EstablerPrioridad("TipoCuenta", usugra, codempresa, "CODUSUARIO", "FECGRA", "codempresa", "prioridad", sqlmod)
            End If
        End If
            sql = ""
            ' The row is found by numTipoCuenta within the company, so this method cannot change
            ' numTipoCuenta itself. CODEMPRESA is written back with the same value.
            sql = "UPDATE TipoCuenta SET desTipoCuenta=@desTipoCuenta, " & _
            "CODUSUARIO=" & CInt(usugra) & ", CODEMPRESA=" & CInt(codempresa) & _
            ", PRIORIDAD = @prioridad, FECGRA = GETDATE () " & _
            "WHERE numTipoCuenta=@numTipoCuenta AND CODEMPRESA = " & CInt(codempresa) & ""
            sqlmod.CommandText = sql
            sqlmod.Parameters.AddWithValue("@desTipoCuenta", If(desTipoCuenta, ""))
            sqlmod.Parameters.AddWithValue("@numTipoCuenta", If(numTipoCuenta, ""))
            sqlmod.Parameters.AddWithValue("@prioridad", prioridad)
            sqlmod.ExecuteNonQuery()
            sqlmod.Parameters.Clear()
            auditoria.InsertarTabla("Tipo de Cuenta", numTipoCuenta, desTipoCuenta, 0, 1, 0, usugra, codempresa, sqlmod)
            myTrans.Commit()
            ' Success returns -1 and failure returns 0, unlike Insertar, which returns the new
            ' code.
            Return -1
        Catch ex As Exception
            Try
                myTrans.Rollback("TipoCuentaModificar")

            Catch exc2 As SqlException
                If myTrans.Connection IsNot Nothing Then
                    Return 0
                End If
            End Try
            Return 0
        Finally
            BD.Cerrar(cnn)
        End Try
        ' ----- FIN  DEL BLOQUE DE TRANSACCION-----
    End Function
    ' **************************************************************************************************

    ' metodo para obtener los registros y mostrarlos en una lista
    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet

        cnn = New SqlConnection
        Dim BD As New BD.ABD
        cnn = BD.Abrir()
        da = New SqlDataAdapter
        ' Returns only the codes of the company's account types, one row each.
        da = New SqlDataAdapter("SELECT codTipoCuenta FROM TipoCuenta WHERE CODEMPRESA = " & cod_empresa & "", cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            BD.Cerrar(cnn)
        End Try
        Return ds

    End Function

    'metodo para recorrer el DataSet select de tipos de cuenta
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, _
                         ByVal codigo_empresa As Long) As DataSet

        cnn = New SqlConnection
        Dim BD As New BD.ABD
        cnn = BD.Abrir()
        da = New SqlDataAdapter
        sql = ""
        ' rtrim removes trailing blanks, so callers get the text without padding. Both the code
        ' and the company must match, or the dataset has no rows.
        sql = "SELECT rtrim(numTipoCuenta) as numTipoCuenta, rtrim(desTipoCuenta) as desTipoCuenta, PRIORIDAD " & _
           "FROM TipoCuenta WHERE codTipoCuenta = " & codigo_de_busqueda & " AND " & _
           "CODEMPRESA = " & codigo_empresa & ""
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            BD.Cerrar(cnn)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Sets PRIORIDAD from 1 to 0 for every account type of the company. This runs without a
    ''' transaction and returns False on any error.
    ''' </summary>
    Public Function Modificarpriori(ByVal cod_Usuario As Integer, ByVal cod_empresa As Integer) As Boolean
        '-------- INICIO DE BLOQUE DE ACTUALIZACION --------
        cnn = New SqlConnection
        Dim BD As New BD.ABD
        cnn = BD.Abrir()
        b = Now
        ' FECGRA receives this current time as a parameter here, while the other methods store GETDATE().
        strFecha = CType(b, String)
        Dim priori0, priori1 As String
        priori0 = "0"
        priori1 = "1"
        Try
            sql = ""
            sql = "UPDATE TipoCuenta SET CODUSUARIO = '" & cod_Usuario & "', " & _
            "FECGRA = @fecha, PRIORIDAD = '" & priori0 & "' WHERE PRIORIDAD = '" & priori1 & _
            "' AND CODEMPRESA = " & cod_empresa & " "
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@fecha", b)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Return False
        Finally
            BD.Cerrar(cnn)
        End Try
        Return True
    End Function

End Class
