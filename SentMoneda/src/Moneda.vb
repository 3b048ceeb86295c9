' Keeps the MONEDA currency table for one company: it adds, changes and deletes rows, records a
' currency's daily rate in COTIZACION, and reads codes and details back as DataSets. Each public
' method opens its own connection through ser.Abrir and closes it with ser.Cerrar before returning
' or rethrowing. Insertar and Modificar first check priority through sentFuncion, then stamp
' FECGRA, then write the row. Insertar, Modificar and Eliminar then log the change through
' auditoria.InsertarTabla, handing it the same command.
Imports BD
Imports Funcion
Imports VelneLin
Imports System.Data.SqlClient
Public Class Moneda
    ''' <summary>
    ''' These working fields are shared by every method, and each call overwrites the values the
    ''' previous call left in them.
    ''' </summary>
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
    ''' This culture turns the clock into text and back when FECGRA is stamped in Insertar and
    ''' Modificar.
    ''' </summary>
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha As DateTime
    Private b As DateTime

    ''' <summary>
    ''' Returns the new CODMONEDA, or 0 when the INSERT or its parameters fail; errors raised while
    ''' choosing the code or setting priority reach the caller instead.
    ''' </summary>
    Public Function Insertar(ByVal codMoneda As Integer, ByVal codUsuario As Integer, ByVal codEmpresa As String, ByVal numMoneda As String, ByVal desMoneda As String, ByVal prioRidad As Integer, ByVal decimales As Integer, ByVal Simbolo As String) As Integer
        Dim codigo_moneda As Integer
        cnn = New SqlConnection
        cnn = ser.Abrir()
        'INSERCION EN LA TABLA MONEDA
        Try
        codigo_moneda = sentFuncion.MaximoMas1("CODMONEDA", "MONEDA", cnn)
        ' A 0 result from MaximoMas1 becomes 1, so the new currency gets code 1.
        If codigo_moneda = 0 Then
            codigo_moneda = 1
        End If
        ' Priority is checked only when the new currency asks for priority 1, and this runs before
        ' the row exists. EstablerPrioridad is not given cnn.
        If prioRidad = 1 Then
            If sentFuncion.ExistePrioridad("MONEDA", "CODMONEDA", codEmpresa, "codempresa", "prioridad") Then
                sentFuncion.EstablerPrioridad("MONEDA", CLng(codUsuario), CInt(codEmpresa), "CODUSUARIO", "FECGRA", "codempresa", "prioridad")
            End If
        End If
        ' Formatting Now with es-PY and parsing it back keeps only what that format prints, so a
        ' time of 14:05:33.789 comes back as 14:05:33. CStr then writes b in the thread's current
        ' culture, and that text is bound as @FECGRA.
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = CStr(b)
        Catch
            ser.Cerrar(cnn)
            Throw
        End Try

        'TOMA LA FECHA Y HORA DEL SISTEMA
        Try
            sql = ""
            ' Code, user and priority go in as quoted literals and decimales unquoted. The text
            ' fields are parameters, and a Nothing value is bound as an empty string.
            sql = "INSERT INTO MONEDA(CODMONEDA, CODUSUARIO, CODEMPRESA, NUMMONEDA, DESMONEDA, FECGRA, PRIORIDAD, DECIMALES, SIMBOLO) " & _
                            "VALUES( '" & codigo_moneda & "', '" & codUsuario & "', @CODEMPRESA, @NUMMONEDA," & _
                             "@DESMONEDA,@FECGRA,'" & prioRidad & "', " & decimales & ",@SIMBOLO )"
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@CODEMPRESA", If(codEmpresa, ""))
            cmd.Parameters.AddWithValue("@NUMMONEDA", If(numMoneda, ""))
            cmd.Parameters.AddWithValue("@DESMONEDA", If(desMoneda, ""))
            cmd.Parameters.AddWithValue("@FECGRA", strFecha)
            cmd.Parameters.AddWithValue("@SIMBOLO", If(Simbolo, ""))
            cmd.ExecuteNonQuery()
            ' Clearing leaves cmd empty but still bound to the open connection before it is passed
            ' to the audit write.
            cmd.Parameters.Clear()
            Try
                auditoria.InsertarTabla("Moneda", numMoneda, desMoneda, 1, 0, 0, codUsuario, codEmpresa, cmd)
            Catch
            End Try
        Catch ex As Exception
            ' An audit write failure does not return 0, since the row is already inserted.
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try
        ' The new code is returned only after the Finally has closed the connection.
        Return codigo_moneda
    End Function

    Public Function Eliminar(ByVal valor_de_la_clave_primaria As String, ByVal nummoneda As String, ByVal desmoneda As String, ByVal codusuario As Long, ByVal codempresa As Long) As Boolean
        cnn = ser.Abrir()
        sql = ""
        Try
            ' The row is matched by CODMONEDA alone, and codempresa is used only by the audit
            ' call.
            sql = "DELETE FROM MONEDA WHERE CODMONEDA = @CODMONEDA"
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@CODMONEDA", valor_de_la_clave_primaria.Trim)
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            ' Unlike Insertar, an audit failure here falls into the Catch and returns False, even
            ' though the DELETE has already run.
            auditoria.InsertarTabla("Moneda", nummoneda, desmoneda, 0, 0, 1, codusuario, codempresa, cmd)
        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
        Return True
    End Function

    Public Function Modificar(ByVal codMoneda As Integer, ByVal codUsuario As Integer, ByVal codEmpresa As String, ByVal numMoneda As String, ByVal desMoneda As String, ByVal Prioridad As Integer, ByVal decimales As Integer, ByVal Simbolo As String) As Boolean
        cnn = New SqlConnection
        cnn = ser.Abrir()
        Try
        ' FECGRA is stamped the same way as in Insertar.
        b = DateTime.Parse(Now.ToString(formato), formato)
        strFecha = CStr(b)
        If Prioridad = 1 Then
            If sentFuncion.ExistePrioridad("MONEDA", "CODMONEDA", codEmpresa, "codempresa", "prioridad") Then
                sentFuncion.EstablerPrioridad("MONEDA", CLng(codUsuario), CInt(codEmpresa), "CODUSUARIO", "FECGRA", "codempresa", "prioridad")
            End If
        End If
        Catch
            ser.Cerrar(cnn)
            Throw
        End Try
        Try
            sql = ""
            sql = "UPDATE MONEDA SET " _
                        & "CODUSUARIO = '" & codUsuario & "', " _
                        & "CODEMPRESA = @CODEMPRESA, " _
                        & "NUMMONEDA = @NUMMONEDA" _
                        & ", DESMONEDA = @DESMONEDA, " _
                        & "FECGRA = @FECGRA, " _
                        & "PRIORIDAD = '" & Prioridad & "', " _
                        & "DECIMALES = " & decimales & ", " _
                        & "SIMBOLO = @SIMBOLO " _
                        & "WHERE CODMONEDA='" & codMoneda & "'"
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@CODEMPRESA", If(codEmpresa, ""))
            ' A space is appended, so "USD" is stored as "USD " and Nothing becomes " ".
            ' DsRecorrerDescripcion rtrims the column when reading it.
            cmd.Parameters.AddWithValue("@NUMMONEDA", numMoneda & " ")
            cmd.Parameters.AddWithValue("@DESMONEDA", If(desMoneda, ""))
            cmd.Parameters.AddWithValue("@FECGRA", strFecha)
            cmd.Parameters.AddWithValue("@SIMBOLO", If(Simbolo, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarTabla("Moneda", numMoneda, desMoneda, 0, 1, 0, codUsuario, codEmpresa, cmd)
        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Records the buying (FACTORCOBRO) and selling (FACTORVENTA) rate of the currency as its rate
    ''' of today in COTIZACION: dated today at 0:00, so Funcion.Moneda_Cotizacion finds it for
    ''' today's date given with or without the time. A rate the currency already has today, at any
    ''' hour, is replaced. False when nothing was written.
    ''' </summary>
    Public Function Cotizar(ByVal codMoneda As Long, ByVal codEmpresa As Long, ByVal compra As Decimal, ByVal venta As Decimal) As Boolean
        cnn = ser.Abrir()
        ' The DELETE and the INSERT run together under this transaction, so if the INSERT fails
        ' the rollback restores any rate that was deleted.
        Dim myTrans As SqlTransaction = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "MonedaCotizar")
        Try
            ' Both statements go in one batch on one command, and they share @CODEMPRESA,
            ' @CODMONEDA and @FECHA.
            sql = "DELETE FROM COTIZACION WHERE CODEMPRESA = @CODEMPRESA AND CODMONEDA = @CODMONEDA " & _
                  "AND FECHAMOVIMIENTO >= @FECHA AND FECHAMOVIMIENTO < @MANANA " & _
                  "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FACTORCOBRO, FACTORVENTA, FECHAMOVIMIENTO) " & _
                  "VALUES (@CODEMPRESA, @CODMONEDA, @FACTORCOBRO, @FACTORVENTA, @FECHA)"
            cmd = New SqlCommand(sql, cnn, myTrans)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
            cmd.Parameters.AddWithValue("@CODMONEDA", codMoneda)
            cmd.Parameters.AddWithValue("@FACTORCOBRO", compra)
            cmd.Parameters.AddWithValue("@FACTORVENTA", venta)
            cmd.Parameters.AddWithValue("@FECHA", Today)
            ' For day D the range runs from D 0:00 up to, but not including, D+1 0:00, which
            ' covers every time of day on D.
            cmd.Parameters.AddWithValue("@MANANA", Today.AddDays(1))
            cmd.ExecuteNonQuery()
            myTrans.Commit()
        Catch ex As Exception
            myTrans.Rollback("MonedaCotizar")
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
        Return True
    End Function

    Public Function DsRecorrerCodigo(ByVal codigo_empresa As Integer) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir()
        da = New SqlDataAdapter
        ' Query errors reach the caller. A company with no currencies gives a table with
        ' zero rows.
        Try
            ' The company code is placed directly into the query text; the ds field is replaced on
            ' every call and returned.
            da = New SqlDataAdapter("SELECT CODMONEDA FROM MONEDA WHERE CODEMPRESA = " & codigo_empresa & "", cnn)
            ds = New DataSet
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal codigo_empresa As Integer) As DataSet
        cnn = New SqlConnection
        cnn = ser.Abrir()
        da = New SqlDataAdapter
        sql = ""
        ' rtrim strips trailing spaces from the text columns. A code that does not belong to this
        ' company gives a table with zero rows, and query errors reach the caller, as in
        ' DsRecorrerCodigo.
        sql = "SELECT CODUSUARIO, rtrim(DESMONEDA) as DESMONEDA, rtrim(NUMMONEDA) as NUMMONEDA, FECGRA, PRIORIDAD, DECIMALES, rtrim(SIMBOLO) as SIMBOLO FROM MONEDA WHERE CODMONEDA = " _
            & codigo_de_busqueda & " AND CODEMPRESA = " & codigo_empresa & ""
        Try
            da = New SqlDataAdapter(sql, cnn)
            ds = New DataSet
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
End Class
