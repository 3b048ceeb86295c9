' Builds report DataSets from reference tables such as BILLETES, TIPOPAGO, ZONA and
' TIPOFORMACOBRO, with one function per table and the same pattern in each. A function loads a
' DataSet layout from the XML file at Direccion and runs one SQL query filtered by EmpCodigo. It
' copies each result row into the generic Campo/Numero columns of the "Detalle" table, then adds
' one "Cabecera" row holding EmpDescripcion and the number of detail rows. cnn, cmd, dar and sql
' are not locals, so every call reassigns the same shared variables, and overlapping calls on that
' state would interfere.
Imports System.Data.SqlClient
Imports BD.Funciones


Partial Public Class Informes

    ''' <summary>
    ''' Returns a DataSet whose Detalle rows are the BILLETES rows for EmpCodigo, ordered by MONTO,
    ''' each with its MONEDA data and the USUARIO who recorded it.
    ''' </summary>
    Public Function Billetes(ByVal Direccion As String, _
                            ByVal EmpCodigo As Long, _
                            ByVal EmpDescripcion As String, _
                            ByVal SucCodigo As Long, _
                            ByVal SucDescripcion As String, _
                            Optional ByVal desdecodigo As String = "", _
                            Optional ByVal hastacodigo As String = "", _
                            Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        ' ReadXml must run before any NewRow call, because the "Detalle" and "Cabecera" tables and
        ' their Campo/Numero columns exist only once this file is loaded. A file without them
        ' makes the row-filling block below fail, and that failure is swallowed by its Catch.
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        ' The connection is opened only after the XML loads, so a bad Direccion throws before any
        ' connection is taken.
        cnn = ser.Abrir
        sql = ""
        ' The LEFT OUTER JOIN keeps rows with no matching MONEDA; for those rows DESMONEDA and
        ' NUMMONEDA come back as DBNull and are copied as such into Campo5 and Campo6. USUARIO is
        ' joined through the WHERE clause, so a row whose CODUSUARIO has no USUARIO match is
        ' dropped and not counted.
        sql = " SELECT rtrim(m.nummoneda) as nummoneda, " & _
        "isnull(B.CODMONEDA, 0) AS CODMONEDA, " & _
        "RTRIM(M.DESMONEDA) AS DESMONEDA, " & _
        "B.CODBILLETE AS CODBILLETE," & _
        "RTRIM(B.NUMBILLETE) AS NUMBILLETE, " & _
        "RTRIM(B.DESCRIPCION) AS DESBILLETE," & _
        "B.MONTO AS MONTO," & _
        "RTRIM(B.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
                "RTRIM(B.CODEMPRESA) AS CODEMPRESA " & _
        "FROM BILLETES B LEFT OUTER JOIN MONEDA M ON M.CODMONEDA=B.CODMONEDA,USUARIO U " & _
        "WHERE B.CODEMPRESA = @EmpCodigo AND " & _
        "B.CODUSUARIO = U.CODUSUARIO " & _
        "ORDER BY MONTO"
        Try
            cmd = New SqlCommand(sql, cnn)
            ' The company code is sent as a parameter instead of being concatenated into the text,
            ' and AddWithValue infers its SQL type from the Long value.
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            ' An error raised while executing the query closes the connection and goes to the caller.
            Try
                dar = cmd.ExecuteReader
            Catch
                ' Rethrowing here skips the inner Try below, whose Finally calls dar.Close, so
                ' that call is reached only once a reader exists.
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                ' numerofilas counts the rows added to Detalle and becomes the Cabecera row's
                ' Numero1. For example, a query returning 3 rows gives 3 Detalle rows and Numero1
                ' = 3, while an empty result still adds one Cabecera row with Numero1 = 0.
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("NUMBILLETE")
                    Fila("Campo2") = dar.Item("DESBILLETE")
                    Fila("Campo3") = dar.Item("FECGRA")
                    Fila("Campo4") = dar.Item("DESUSUARIO")
                    Fila("Campo5") = dar.Item("DESMONEDA")
                    Fila("Campo6") = dar.Item("NUMMONEDA")
                    ' MONTO is the only value placed in a Numero column of Detalle; every other
                    ' field goes into a Campo column.
                    Fila("Numero1") = dar.Item("MONTO")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                ' The header row is added only after the loop ends without error. If any
                ' assignment throws, the Catch below swallows it, and the DataSet keeps the
                ' Detalle rows added so far but gets no Cabecera row.
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                ' Runs on success and after a swallowed error alike. The reader is closed before
                ' the connection, and ser.Cerrar receives the connection after it has been closed.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        ' The DataSet comes back in whatever state the fill left it. The caller sees an exception
        ' only when ReadXml, ser.Abrir or ExecuteReader fails.
        Return (Ds)
    End Function

    ''' <summary>
    ''' Lists the TIPOPAGO rows for EmpCodigo, each with a SI/NO column derived from PRIORIDAD.
    ''' </summary>
    Public Function InfTipoPago(ByVal Direccion As String, _
                           ByVal EmpCodigo As Long, _
                           ByVal EmpDescripcion As String, _
                           ByVal SucCodigo As Long, _
                           ByVal SucDescripcion As String, _
                           Optional ByVal desdecodigo As String = "", _
                           Optional ByVal hastacodigo As String = "", _
                           Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        cnn = ser.Abrir
        sql = ""
        ' The CASE maps PRIORIDAD 0 to 'NO' and 1 to 'SI'. Any other value, or NULL, matches no
        ' WHEN and yields NULL, which reaches Campo5 as DBNull. Each correlated subquery looks up
        ' the same row by CODTIPOPAGO, and the unqualified CODEMPRESA inside it resolves to the
        ' inner alias TS.
        sql = " SELECT " & _
        "T.CODTIPOPAGO AS CODTIPOPAGO," & _
        "RTRIM(T.NUMTIPOPAGO) AS NUMTIPOPAGO, " & _
        "RTRIM(T.DESTIPOPAGO) AS DESTIPOPAGO," & _
        "RTRIM(T.PRIORIDAD) AS PRIORIDAD," & _
        "RTRIM(T.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
        "(SELECT CASE " & _
        "WHEN(SELECT (TS.PRIORIDAD) FROM TIPOPAGO TS WHERE T.CODTIPOPAGO = TS.CODTIPOPAGO AND CODEMPRESA = @EmpCodigo) = 0 THEN 'NO' " & _
        "WHEN(SELECT (TS.PRIORIDAD) FROM TIPOPAGO TS WHERE T.CODTIPOPAGO = TS.CODTIPOPAGO AND CODEMPRESA = @EmpCodigo) = 1 THEN 'SI' END AS PREDETERMINADO) AS PREDETERMINADO " & _
        "FROM TIPOPAGO T,USUARIO U " & _
        "WHERE T.CODEMPRESA = @EmpCodigo AND " & _
        "T.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            Try
                dar = cmd.ExecuteReader
            Catch
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("NUMTIPOPAGO")
                    Fila("Campo2") = dar.Item("DESTIPOPAGO")
                    ' FECGRA passes through RTRIM in the query, so it arrives as text. If the
                    ' column holds dates, Campo3 gets the server's default string conversion, not
                    ' a .NET date value.
                    Fila("Campo3") = dar.Item("FECGRA")
                    Fila("Campo4") = dar.Item("DESUSUARIO")
                    Fila("Campo5") = dar.Item("PREDETERMINADO")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        Return (Ds)
    End Function

    ''' <summary>
    ''' Lists the TIPOCREDITO rows for EmpCodigo, filling Detalle with code, description, FECGRA,
    ''' user and the SI/NO flag, in the same layout as InfTipoPago.
    ''' </summary>
    Public Function InfTipoCredito(ByVal Direccion As String, _
                          ByVal EmpCodigo As Long, _
                          ByVal EmpDescripcion As String, _
                          ByVal SucCodigo As Long, _
                          ByVal SucDescripcion As String, _
                          Optional ByVal desdecodigo As String = "", _
                          Optional ByVal hastacodigo As String = "", _
                          Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        cnn = ser.Abrir
        sql = ""
        ' PREDETERMINADO follows the same rule as in InfTipoPago: 0 gives 'NO', 1 gives 'SI',
        ' anything else gives NULL. For example, a row with PRIORIDAD 1 shows 'SI' in Campo5.
        sql = " SELECT " & _
        "T.CODTIPOCREDITO AS CODTIPOCREDITO," & _
        "RTRIM(T.NUMTIPOCREDITO) AS NUMTIPOCREDITO, " & _
        "RTRIM(T.DESTIPOCREDITO) AS DESTIPOCREDITO," & _
        "RTRIM(T.PRIORIDAD) AS PRIORIDAD," & _
        "RTRIM(T.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
        "(SELECT CASE " & _
        "WHEN(SELECT (TS.PRIORIDAD) FROM TIPOCREDITO TS WHERE T.CODTIPOCREDITO = TS.CODTIPOCREDITO AND CODEMPRESA = @EmpCodigo) = 0 THEN 'NO' " & _
        "WHEN(SELECT (TS.PRIORIDAD) FROM TIPOCREDITO TS WHERE T.CODTIPOCREDITO = TS.CODTIPOCREDITO AND CODEMPRESA = @EmpCodigo) = 1 THEN 'SI' END AS PREDETERMINADO) AS PREDETERMINADO " & _
        "FROM TIPOCREDITO T,USUARIO U " & _
        "WHERE T.CODEMPRESA = @EmpCodigo AND " & _
        "T.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            Try
                dar = cmd.ExecuteReader
            Catch
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                ' The counter is a local reset on every call, so the header count never carries
                ' over from an earlier report even though cnn, cmd and dar are shared.
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("NUMTIPOCREDITO")
                    Fila("Campo2") = dar.Item("DESTIPOCREDITO")
                    Fila("Campo3") = dar.Item("FECGRA")
                    Fila("Campo4") = dar.Item("DESUSUARIO")
                    Fila("Campo5") = dar.Item("PREDETERMINADO")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        Return (Ds)
    End Function

    ''' <summary>
    ''' Lists the ESTADOCUPON rows for EmpCodigo, with the same SI/NO flag derived from PRIORIDAD.
    ''' </summary>
    Public Function InfEstadoCupon(ByVal Direccion As String, _
                         ByVal EmpCodigo As Long, _
                         ByVal EmpDescripcion As String, _
                         ByVal SucCodigo As Long, _
                         ByVal SucDescripcion As String, _
                         Optional ByVal desdecodigo As String = " ", _
                         Optional ByVal hastacodigo As String = "ZZZZZZZZZZ", _
                         Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        cnn = ser.Abrir
        sql = ""
        ' The CASE subqueries read PRIORIDAD twice per row from ESTADOCUPON. A row with PRIORIDAD
        ' 2 matches neither WHEN, so its Campo5 is DBNull.
        sql = " SELECT " & _
        "T.CODESTADOCUPON AS CODESTADOCUPON," & _
        "RTRIM(T.NUMESTADOCUPON) AS NUMESTADOCUPON, " & _
        "RTRIM(T.DESESTADOCUPON) AS DESESTADOCUPON," & _
        "RTRIM(T.PRIORIDAD) AS PRIORIDAD," & _
        "RTRIM(T.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
        "(SELECT CASE " & _
        "WHEN(SELECT (TS.PRIORIDAD) FROM ESTADOCUPON TS WHERE T.CODESTADOCUPON = TS.CODESTADOCUPON AND CODEMPRESA = @EmpCodigo) = 0 THEN 'NO' " & _
        "WHEN(SELECT (TS.PRIORIDAD) FROM ESTADOCUPON TS WHERE T.CODESTADOCUPON = TS.CODESTADOCUPON AND CODEMPRESA = @EmpCodigo) = 1 THEN 'SI' END AS PREDETERMINADO) AS PREDETERMINADO " & _
        "FROM ESTADOCUPON T,USUARIO U " & _
        "WHERE T.CODEMPRESA = @EmpCodigo AND " & _
        "T.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            Try
                ' If ExecuteReader throws, the connection is closed and the exception reaches the
                ' caller, so no DataSet is returned.
                dar = cmd.ExecuteReader
            Catch
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("NUMESTADOCUPON")
                    Fila("Campo2") = dar.Item("DESESTADOCUPON")
                    Fila("Campo3") = dar.Item("FECGRA")
                    Fila("Campo4") = dar.Item("DESUSUARIO")
                    Fila("Campo5") = dar.Item("PREDETERMINADO")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        Return (Ds)
    End Function

    ''' <summary>
    ''' Lists the CODEUDORES rows for EmpCodigo across seven Campo columns: CEDULA, NOMBRE,
    ''' APELLIDO, DIRECCION, FECHANACIMIENTO, FECGRA and the user. No flag column is produced.
    ''' </summary>
    Public Function InfCodeudores(ByVal Direccion As String, _
                           ByVal EmpCodigo As Long, _
                           ByVal EmpDescripcion As String, _
                           ByVal SucCodigo As Long, _
                           ByVal SucDescripcion As String, _
                           Optional ByVal desdecodigo As String = "", _
                           Optional ByVal hastacodigo As String = "", _
                           Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        cnn = ser.Abrir
        sql = ""
        ' With no ORDER BY, the Detalle rows come in whatever order the server returns. RTRIM on
        ' FECHANACIMIENTO, as on FECGRA, delivers text rather than a date value.
        sql = " SELECT " & _
        "RTRIM(C.CEDULA) AS CEDULA, " & _
        "RTRIM(C.NOMBRE) AS NOMBRE, " & _
        "RTRIM(C.APELLIDO) AS APELLIDO,  " & _
        "RTRIM(C.DIRECCION) AS DIRECCION, " & _
        "RTRIM(C.FECHANACIMIENTO) AS FECHANACIMIENTO, " & _
        "RTRIM(C.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO  " & _
        "FROM CODEUDORES C, USUARIO U " & _
        "WHERE C.CODEMPRESA = @EmpCodigo AND " & _
        "C.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            Try
                dar = cmd.ExecuteReader
            Catch
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("CEDULA")
                    Fila("Campo2") = dar.Item("NOMBRE")
                    Fila("Campo3") = dar.Item("APELLIDO")
                    Fila("Campo4") = dar.Item("DIRECCION")
                    Fila("Campo5") = dar.Item("FECHANACIMIENTO")
                    Fila("Campo6") = dar.Item("FECGRA")
                    ' Campo7 is written here, so the Detalle schema loaded from the XML must
                    ' define at least seven Campo columns for this report to fill.
                    Fila("Campo7") = dar.Item("DESUSUARIO")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        Return (Ds)
    End Function

    ''' <summary>
    ''' Lists the ZONA rows for EmpCodigo with NUMZONA, DESZONA, FECGRA and the user.
    ''' </summary>
    Public Function InfZona(ByVal Direccion As String, _
                         ByVal EmpCodigo As Long, _
                         ByVal EmpDescripcion As String, _
                         ByVal SucCodigo As Long, _
                         ByVal SucDescripcion As String, _
                         Optional ByVal desdecodigo As String = "", _
                         Optional ByVal hastacodigo As String = "", _
                         Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        cnn = ser.Abrir
        sql = ""
        sql = " SELECT " & _
        "RTRIM(Z.NUMZONA) AS NUMZONA, " & _
        "RTRIM(Z.DESZONA) AS DESZONA, " & _
        "RTRIM(Z.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO  " & _
        "FROM ZONA Z, USUARIO U " & _
        "WHERE Z.CODEMPRESA = @EmpCodigo AND " & _
        "Z.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            Try
                dar = cmd.ExecuteReader
            Catch
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("NUMZONA")
                    Fila("Campo2") = dar.Item("DESZONA")
                    ' Campo3 is never assigned here: FECGRA lands in Campo4 and DESUSUARIO in
                    ' Campo5. Campo3 keeps the column default from the loaded schema, which is
                    ' DBNull unless the XML defines one.
                    Fila("Campo4") = dar.Item("FECGRA")
                    Fila("Campo5") = dar.Item("DESUSUARIO")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        Return (Ds)
    End Function
    ''' <summary>
    ''' Lists the CIUDAD rows for EmpCodigo in the same layout as InfZona: Campo3 skipped, date in
    ''' Campo4, user in Campo5.
    ''' </summary>
    Public Function InfCiudad(ByVal Direccion As String, _
                         ByVal EmpCodigo As Long, _
                         ByVal EmpDescripcion As String, _
                         ByVal SucCodigo As Long, _
                         ByVal SucDescripcion As String, _
                         Optional ByVal desdecodigo As String = "", _
                         Optional ByVal hastacodigo As String = "", _
                         Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        cnn = ser.Abrir
        sql = ""
        ' USUARIO is joined by CODUSUARIO in the WHERE clause, so a CIUDAD row whose user is
        ' missing does not appear and is not counted in Numero1.
        sql = " SELECT " & _
        "RTRIM(C.NUMCIUDAD) AS NUMCIUDAD, " & _
        "RTRIM(C.DESCIUDAD) AS DESCIUDAD," & _
        "RTRIM(C.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO  " & _
        "FROM CIUDAD C, USUARIO U " & _
        "WHERE C.CODEMPRESA = @EmpCodigo AND " & _
        "C.CODUSUARIO = U.CODUSUARIO"
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            Try
                dar = cmd.ExecuteReader
            Catch
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("NUMCIUDAD")
                    Fila("Campo2") = dar.Item("DESCIUDAD")
                    Fila("Campo4") = dar.Item("FECGRA")
                    Fila("Campo5") = dar.Item("DESUSUARIO")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        Return (Ds)
    End Function

    ''' <summary>
    ''' Lists the DEPARTAMENTO rows for EmpCodigo in the same layout as InfZona and InfCiudad, with
    ''' Campo3 left unassigned.
    ''' </summary>
    Public Function InfDepartamento(ByVal Direccion As String, _
                         ByVal EmpCodigo As Long, _
                         ByVal EmpDescripcion As String, _
                         ByVal SucCodigo As Long, _
                         ByVal SucDescripcion As String, _
                         Optional ByVal desdecodigo As String = "", _
                         Optional ByVal hastacodigo As String = "", _
                         Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        cnn = ser.Abrir
        sql = ""
        sql = " SELECT " & _
        "RTRIM(D.NUMDEPARTAMENTO) AS NUMDEPARTAMENTO, " & _
        "RTRIM(D.DESDEPARTAMENTO) AS DESDEPARTAMENTO," & _
        "RTRIM(D.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO  " & _
        "FROM DEPARTAMENTO D, USUARIO U " & _
        "WHERE D.CODEMPRESA = @EmpCodigo AND " & _
        "D.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            Try
                dar = cmd.ExecuteReader
            Catch
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("NUMDEPARTAMENTO")
                    Fila("Campo2") = dar.Item("DESDEPARTAMENTO")
                    Fila("Campo4") = dar.Item("FECGRA")
                    Fila("Campo5") = dar.Item("DESUSUARIO")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                ' This Finally runs whether the loop ends normally or through the swallowed
                ' exception, so the connection from ser.Abrir is released on both paths.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        Return (Ds)
    End Function
    ''' <summary>
    ''' Lists the TIPOFORMACOBRO rows for EmpCodigo with three SI/NO columns, derived from
    ''' PRIORIDAD, COBRANZAS and CAJA.
    ''' </summary>
    Public Function InfTipoFormaCobro(ByVal Direccion As String, _
                                      ByVal EmpCodigo As Long, _
                                      ByVal EmpDescripcion As String, _
                                      ByVal SucCodigo As Long, _
                                      ByVal SucDescripcion As String, _
                                      Optional ByVal desdecodigo As String = "", _
                                      Optional ByVal hastacodigo As String = "", _
                                      Optional ByVal menu As Long = 0) As DataSet

        Dim Ds As New DataSet
        Ds.ReadXml(Direccion)
        Dim Fila As DataRow
        cnn = ser.Abrir
        sql = ""
        ' Three CASE pairs turn PRIORIDAD, COBRANZAS and CAJA into PREDETERMINADO, COBRANZA and
        ' CAJAS, using one rule: 0 gives 'NO', 1 gives 'SI', anything else gives NULL. For
        ' example, a row with PRIORIDAD 0, COBRANZAS 1 and CAJA 1 yields NO, SI, SI. The raw
        ' COBRANZAS and CAJA values are also selected, but only the SI/NO forms reach Detalle.
        sql = " SELECT " & _
        "T.CODFORCOBRO AS CODFORCOBRO," & _
        "RTRIM(T.NUMFORCOBRO) AS NUMFORCOBRO," & _
        "RTRIM(T.COBRANZAS) AS COBRANZAS," & _
        "RTRIM(T.CAJA) AS CAJA," & _
        "RTRIM(T.DESFORCOBRO) AS DESFORCOBRO," & _
        "RTRIM(T.PRIORIDAD) AS PRIORIDAD," & _
        "RTRIM(T.FECGRA) AS FECGRA, " & _
        "RTRIM(U.DESUSUARIO) AS DESUSUARIO, " & _
        "(SELECT CASE " & _
        "WHEN(SELECT (TS.PRIORIDAD) FROM TIPOFORMACOBRO TS WHERE T.CODFORCOBRO = TS.CODFORCOBRO AND CODEMPRESA = @EmpCodigo) = 0 THEN 'NO' " & _
        "WHEN(SELECT (TS.PRIORIDAD) FROM TIPOFORMACOBRO TS WHERE T.CODFORCOBRO = TS.CODFORCOBRO AND CODEMPRESA = @EmpCodigo) = 1 THEN 'SI' END AS PREDETERMINADO) AS PREDETERMINADO, " & _
        "(SELECT CASE WHEN(SELECT (TS.COBRANZAS) FROM TIPOFORMACOBRO TS WHERE T.CODFORCOBRO = TS.CODFORCOBRO AND CODEMPRESA = @EmpCodigo) = 0 THEN 'NO' " & _
        "WHEN(SELECT (TS.COBRANZAS) FROM TIPOFORMACOBRO TS WHERE T.CODFORCOBRO = TS.CODFORCOBRO AND CODEMPRESA = @EmpCodigo) = 1 THEN 'SI' END AS COBRANZA) AS COBRANZA, " & _
        "(SELECT CASE WHEN(SELECT (TS.CAJA) FROM TIPOFORMACOBRO TS WHERE T.CODFORCOBRO = TS.CODFORCOBRO AND CODEMPRESA = @EmpCodigo) = 0 THEN 'NO' " & _
        "WHEN(SELECT (TS.CAJA) FROM TIPOFORMACOBRO TS WHERE T.CODFORCOBRO = TS.CODFORCOBRO AND CODEMPRESA = @EmpCodigo) = 1 THEN 'SI' END AS CAJAS) AS CAJAS " & _
        "FROM TIPOFORMACOBRO T, USUARIO U " & _
        "WHERE T.CODEMPRESA = @EmpCodigo AND " & _
        "T.CODUSUARIO = U.CODUSUARIO "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@EmpCodigo", EmpCodigo)
            Try
                dar = cmd.ExecuteReader
            Catch
                cnn.Close()
                ser.Cerrar(cnn)
                Throw
            End Try
            Try
                Dim numerofilas As Long = 0
                Do While dar.Read
                    Fila = Ds.Tables("Detalle").NewRow
                    numerofilas += 1
                    Fila("Campo1") = dar.Item("NUMFORCOBRO")
                    Fila("Campo2") = dar.Item("DESFORCOBRO")
                    Fila("Campo3") = dar.Item("FECGRA")
                    Fila("Campo4") = dar.Item("DESUSUARIO")
                    Fila("Campo5") = dar.Item("PREDETERMINADO")
                    ' Campo6 and Campo7 receive the COBRANZA and CAJAS flags. The loaded Detalle
                    ' schema therefore needs at least seven Campo columns here, just as
                    ' InfCodeudores does.
                    Fila("Campo6") = dar.Item("COBRANZA")
                    Fila("Campo7") = dar.Item("CAJAS")
                    Ds.Tables("Detalle").Rows.Add(Fila)
                Loop
                Fila = Ds.Tables("Cabecera").NewRow()
                Fila("Campo1") = EmpDescripcion
                ' As in every report here, Numero1 equals the number of Detalle rows added by this
                ' call, because Detalle starts with whatever rows the XML held and this counter
                ' ignores those.
                Fila("Numero1") = numerofilas
                Ds.Tables("Cabecera").Rows.Add(Fila)
            Catch ex As Exception
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally

        End Try
        Return (Ds)
    End Function
End Class
