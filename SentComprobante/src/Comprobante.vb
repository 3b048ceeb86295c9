' Maintains voucher-type rows in TIPOCOMPROBANTE: insert, delete, update, and reads of codes or of
' one row for a company. Each method opens its own connection through ser.Abrir, runs one
' statement, and closes it in a Finally block through ser.Cerrar. The write methods log to
' auditoria.InsertarTabla with the same command after the statement runs, and report any failure
' as 0 or False instead of throwing. The connection, command, adapter, dataset and date fields are
' instance state reused by every call, so concurrent calls on one instance would overwrite each
' other's objects.
Imports BD
Imports Funcion
Imports VelneLin
Imports System.Data.SqlClient
Imports System.Data.DataRow
Imports System.Data.DataSet
Imports System.Globalization

Public Class Comprobante

    Private sql As String
    Private ser As New ABD
    Private sentFuncion As New Funcion.Funcion
    Private auditoria As New Auditoria

    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection

    Private strFecha As String
    ''' <summary>
    ''' Used to format the current time and parse it back, and strFecha then holds that moment as
    ''' text spliced into the INSERT and UPDATE statements.
    ''' </summary>
    Private formato As New CultureInfo("es-PY", True)
    Private fecha, b As Date


    ''' <summary>
    ''' Returns the new CODCOMPROBANTE on success and 0 on any exception. The flag strings are
    ''' passed to the parameters unchanged.
    ''' </summary>
    Function Insertar(ByVal codUsuario As Integer, ByVal codEmpresa As String, ByVal numTipoCompro As String, _
                ByVal desComprobante As String, ByVal Compras As String, ByVal Ventas As String, _
                ByVal Cobros As String, ByVal Pagos As String, ByVal Inventario As String, _
                ByVal ConVentas As String, ByVal ConCompras As String, ByVal Ncredito As String, _
                ByVal Ndebito As String, ByVal Otros As String, ByVal codPlancuenta As String, ByVal plancuenta As String) As Integer

        cnn = New SqlConnection
        cnn = ser.Abrir

        Dim codComprobante As Integer
        ' The key is taken from sentFuncion.MaximoMas1 over CODCOMPROBANTE on the open connection.
        ' A result of 0 is replaced by 1, so 0 never becomes a key and can serve as the failure
        ' value.
        codComprobante = sentFuncion.MaximoMas1("CODCOMPROBANTE", "TIPOCOMPROBANTE", cnn)
        If codComprobante = 0 Then
            codComprobante = 1
        End If

        ' Round-tripping Now through the es-PY general format keeps only whole seconds. Assigning
        ' the Date to a String then uses Visual Basic's date-to-string conversion.
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        If Val(codPlancuenta) = 0 Then codPlancuenta = "NULL"
        Try
            sql = ""
            sql = "INSERT INTO TIPOCOMPROBANTE" _
                & "(CODCOMPROBANTE, CODUSUARIO, CODEMPRESA, NUMTIPOCOMPRO, DESCOMPROBANTE, FECGRA, COMPRAS, VENTAS, COBROS, PAGOS, INVENTARIO, " _
                & "CONVENTAS, CONCOMPRAS, NCREDITO, NDEBITO, OTROS, CODPLANCUENTA) " _
                & "VALUES( " & codComprobante & ", " & codUsuario & ", @CODEMPRESA, @NUMTIPOCOMPRO, @DESCOMPROBANTE,'" & strFecha _
                & "', @COMPRAS, @VENTAS, @COBROS, @PAGOS, @INVENTARIO" _
                & ", @CONVENTAS, @CONCOMPRAS, @NCREDITO" _
                & ", @NDEBITO, @OTROS, @CODPLANCUENTA)"
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            ' Nothing is coalesced to an empty string only for these two text columns.
            cmd.Parameters.AddWithValue("@NUMTIPOCOMPRO", If(numTipoCompro, String.Empty))
            cmd.Parameters.AddWithValue("@DESCOMPROBANTE", If(desComprobante, String.Empty))
            cmd.Parameters.AddWithValue("@COMPRAS", Compras)
            cmd.Parameters.AddWithValue("@VENTAS", Ventas)
            cmd.Parameters.AddWithValue("@COBROS", Cobros)
            cmd.Parameters.AddWithValue("@PAGOS", Pagos)
            cmd.Parameters.AddWithValue("@INVENTARIO", Inventario)
            cmd.Parameters.AddWithValue("@CONVENTAS", ConVentas)
            cmd.Parameters.AddWithValue("@CONCOMPRAS", ConCompras)
            cmd.Parameters.AddWithValue("@NCREDITO", Ncredito)
            cmd.Parameters.AddWithValue("@NDEBITO", Ndebito)
            cmd.Parameters.AddWithValue("@OTROS", Otros)
            cmd.Parameters.AddWithValue("@CODPLANCUENTA", If(codPlancuenta = "NULL", CObj(DBNull.Value), codPlancuenta))
            cmd.ExecuteNonQuery()
            ' The three numeric arguments are 1,0,0 here, 0,1,0 in Modificar and 0,0,1 in
            ' Eliminar. If this call throws, the Catch still returns 0 even though the INSERT has
            ' already run.
            auditoria.InsertarTabla("Tipo de Comprobante", numTipoCompro, desComprobante & " Plan de Cuenta = " & plancuenta, 1, _
            0, 0, codUsuario, codEmpresa, cmd)
            Return codComprobante

        Catch ex As Exception
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    ''' <summary>
    ''' Deletes by primary key only and logs the deletion. It returns True after both steps succeed
    ''' and False on any exception.
    ''' </summary>
    Function Eliminar(ByVal valor_de_la_clave_primaria As String, ByVal numcomprobante As String, ByVal descomprobante As String, byval plancuenta as String, _
        ByVal codusuario As Long, ByVal codempresa As Long) As Boolean

        cnn = ser.Abrir

        sql = ""
        Try
            sql = "DELETE FROM TIPOCOMPROBANTE WHERE CODCOMPROBANTE = @CODCOMPROBANTE"
            cmd = New SqlCommand(sql, cnn)
            ' The trimmed key is sent as a string parameter, so " 7 " matches code 7.
            cmd.Parameters.AddWithValue("@CODCOMPROBANTE", valor_de_la_clave_primaria.Trim)
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Tipo de Comprobante", numcomprobante, descomprobante & " Plan de Cuenta = " & plancuenta, 0, _
                    0, 1, codusuario, codempresa, cmd)
            Return True
        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function

    Function Modificar(ByVal codComprobante As Integer, ByVal codUsuario As Integer, ByVal desComprobante As String, ByVal Compras As String, ByVal Ventas As String, _
                ByVal Cobros As String, ByVal Pagos As String, ByVal Inventario As String, ByVal ConVentas As String, ByVal ConCompras As String, _
                ByVal Ncredito As String, ByVal Ndebito As String, ByVal Otros As String, ByVal codPlancuenta As String, ByVal numcomprobante As String, _
                ByVal plancuenta As String, ByVal codempresa As Long) As Boolean

        If CDbl(codPlancuenta) = 0 Then codPlancuenta = "Null"

        cnn = New SqlConnection
        cnn = ser.Abrir

        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        Try
            sql = ""
            ' The row is selected by CODCOMPROBANTE alone, quoted as text. NUMTIPOCOMPRO and
            ' CODEMPRESA are left unchanged, and FECGRA is overwritten with the current time.
            sql = "UPDATE TIPOCOMPROBANTE SET CODUSUARIO = " & codUsuario & ", DESCOMPROBANTE = @DESCOMPROBANTE, FECGRA = '" & strFecha _
                & "', COMPRAS = @COMPRAS, VENTAS = @VENTAS, COBROS = @COBROS, PAGOS = @PAGOS" _
                & ", INVENTARIO = @INVENTARIO, CONVENTAS = @CONVENTAS, CONCOMPRAS = @CONCOMPRAS, NCREDITO = @NCREDITO" _
                & ", NDEBITO = @NDEBITO, OTROS = @OTROS, CODPLANCUENTA = @CODPLANCUENTA WHERE CODCOMPROBANTE ='" & codComprobante & "'"

            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@DESCOMPROBANTE", If(desComprobante, String.Empty))
            cmd.Parameters.AddWithValue("@COMPRAS", Compras)
            cmd.Parameters.AddWithValue("@VENTAS", Ventas)
            cmd.Parameters.AddWithValue("@COBROS", Cobros)
            cmd.Parameters.AddWithValue("@PAGOS", Pagos)
            cmd.Parameters.AddWithValue("@INVENTARIO", Inventario)
            cmd.Parameters.AddWithValue("@CONVENTAS", ConVentas)
            cmd.Parameters.AddWithValue("@CONCOMPRAS", ConCompras)
            cmd.Parameters.AddWithValue("@NCREDITO", Ncredito)
            cmd.Parameters.AddWithValue("@NDEBITO", Ndebito)
            cmd.Parameters.AddWithValue("@OTROS", Otros)
            cmd.Parameters.AddWithValue("@CODPLANCUENTA", If(codPlancuenta = "Null", CObj(DBNull.Value), codPlancuenta))
            cmd.ExecuteNonQuery()
            auditoria.InsertarTabla("Tipo de Comprobante", numcomprobante, desComprobante & " Plan de Cuenta = " & plancuenta, 0, _
                     1, 0, codUsuario, codempresa, cmd)
            Return True

        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try

    End Function


    ''' <summary>
    ''' Lists the codes for one company. An exception from Fill reaches the caller after the
    ''' connection is closed.
    ''' </summary>
    Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        da = New SqlDataAdapter("SELECT CODCOMPROBANTE FROM TIPOCOMPROBANTE WHERE CODEMPRESA = " & cod_empresa & "", cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Reads one voucher type by code and company. A missing plan account comes back as
    ''' codplancuenta 0, which matches the 0-means-none rule used by Insertar and Modificar. The
    ''' account number and description come from correlated subqueries on plancuentas for the same
    ''' company, trimmed, and are '' when no account matches.
    ''' </summary>
    Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir
        da = New SqlDataAdapter
        sql = ""
        sql = "SELECT RTRIM(C.NUMTIPOCOMPRO) AS NUMTIPOCOMPRO, RTRIM(C.DESCOMPROBANTE) AS DESCOMPROBANTE, C.COMPRAS, C.VENTAS, " _
            & "C.COBROS, C.PAGOS, C.INVENTARIO, C.CONVENTAS, C.CONCOMPRAS, C.NCREDITO, C.NDEBITO, isnull(C.codplancuenta, 0) as codplancuenta, C.OTROS, " _
            & "isnull(rtrim(cast((SELECT pla.numplancuenta FROM plancuentas pla where pla.codempresa = " & codigo_empresa & " and C.codplancuenta = pla.codplancuenta) as varchar(40))),'') " _
            & " as NUMPLANCUENTA, isnull(rtrim(cast((SELECT pla.desplancuenta FROM plancuentas pla where pla.codempresa = " & codigo_empresa _
            & " and C.codplancuenta = pla.codplancuenta) as varchar(40))),'')  as DESPLANCUENTA" _
            & " FROM TIPOCOMPROBANTE C WHERE C.CODCOMPROBANTE = " & codigo_de_busqueda & " AND C.CODEMPRESA = " & codigo_empresa & " "
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        ' When no row matches, the DataSet holds an empty table rather than Nothing.
        Return ds
    End Function

End Class
