Imports BD.ABD
Imports Funcion.Funcion

Public Class Auditoria

    ''' <summary>
    ''' Every method below reuses these shared fields: the connection sqlc, the command cmd, the
    ''' adapter da and the sql string. Each call sets cmd.Connection and cmd.CommandText again, so
    ''' calls on one instance must not overlap.
    ''' </summary>
    Dim funcion As New Funcion.Funcion
    Dim ser As New BD.ABD
    Dim sqlc As New SqlClient.SqlConnection
    Dim cmd As New System.Data.SqlClient.SqlCommand
    Dim myTrans As SqlClient.SqlTransaction
    Dim sql As String

    ''' <summary>
    ''' DsRecorrerCodigoTablas and DsRecorrerCodigoMovimientos share this table. Each call clears
    ''' and refills the same object, so a caller that kept the earlier result sees it replaced.
    ''' </summary>
    Dim dtCodigo As New DataTable("CODIGO")
    ''' <summary>
    ''' The table and movement detail queries share this table even though they return different
    ''' columns. That is why both clear the columns as well as the rows.
    ''' </summary>
    Dim dtDetalle As New DataTable("AUDITORIA")
    Dim dtMonitoreo As New DataTable("MONITOREO")
    Dim dr As SqlClient.SqlDataReader
    Dim da As SqlClient.SqlDataAdapter

    Dim usuario As String
    Dim nivel As String

    Dim dtSistema As New DataTable("SISTEMA")
    Dim dtModulo As New DataTable("MODULO")
    Dim dtModuloUsuario As New DataTable("MODULOUSUARIO")

    ''' <summary>
    ''' Writes one audit row for a table change through the caller's command, so it runs on the
    ''' caller's connection and inside any transaction already set on it. The insertar, modificar
    ''' and eliminar bytes are stored as given. The list queries later show the first of them that
    ''' equals 1.
    ''' </summary>
    Sub InsertarTabla(ByVal tabla As String, ByVal codigo As String, ByVal descripcion As String, ByVal insertar As Byte, ByVal modificar As Byte, ByVal eliminar As Byte, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cmd As SqlClient.SqlCommand)

        ' The user's description and NIVELCUENTA are looked up with the same key pair, codUsuario
        ' and codEmpresa.
        usuario = funcion.Descripcion_Tabla("DESUSUARIO", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)

        Dim nivelV As String = funcion.Descripcion_Tabla("NIVELCUENTA", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)

        ' Only "1" and "2" get their own labels. Any other value, including an empty or unexpected
        ' one, falls to "Operador": for example, "3" gives Operador.
        If nivelV = "1" Then
            nivel = "Administrador"
        ElseIf nivelV = "2" Then
            nivel = "Supervisor"
        Else
            nivel = "Operador"
        End If

        sql = ""
        ' The new CODIGO is computed inside the same statement as MAX+1 over the whole table, not
        ' per company. An empty table gives ISNULL(NULL,0)+1 = 1, and a table whose highest code
        ' is 57 gives 58. codEmpresa and the three flag bytes are joined in as numerals, while
        ' every text value goes through a parameter.
        sql = "INSERT INTO AUDITORIATABLAS(CODIGO, EMPRESA, TABLA, NUMCODIGO, DESCRIPCION, " _
            & "USUARIO, NIVEL, INSERTAR, MODIFICAR, ELIMINAR) " _
            & "SELECT ISNULL(MAX(CODIGO), 0) + 1, " & codEmpresa & ", @AUD_TABLA, @AUD_NUMCODIGO, @AUD_DESCRIPCION, " _
            & "@AUD_USUARIO, @AUD_NIVEL, " & insertar & ", " & modificar & ", " & eliminar & " " _
            & "FROM AUDITORIATABLAS"

        ' This replaces the caller's CommandText, so a caller that reuses cmd afterwards has to
        ' set its own text again.
        cmd.CommandText = sql
        AgregarParametro(cmd, "@AUD_TABLA", tabla)
        AgregarParametro(cmd, "@AUD_NUMCODIGO", codigo)
        AgregarParametro(cmd, "@AUD_DESCRIPCION", descripcion)
        AgregarParametro(cmd, "@AUD_USUARIO", usuario)
        AgregarParametro(cmd, "@AUD_NIVEL", nivel)
        ' The Finally removes the @AUD_ parameters even when the insert throws. This returns the
        ' caller's command to the parameter set it had before, so a later audit call on it does
        ' not find these names still attached.
        Try
            cmd.ExecuteNonQuery()
        Finally
            QuitarParametros(cmd, "@AUD_TABLA", "@AUD_NUMCODIGO", "@AUD_DESCRIPCION", "@AUD_USUARIO", "@AUD_NIVEL")
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as InsertarTabla, for AUDITORIAMOVIMIENTOS. Every movement field arrives as a
    ''' string and is bound as text, so how dates, amounts and rates are written is up to the caller
    ''' and to how the server converts them to the column types.
    ''' </summary>
    Sub InsertarMovimiento(ByVal movimiento As String, ByVal sucursal As String, ByVal comprobante As String, ByVal numero As String, ByVal moneda As String, _
    ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal fechaMovimiento As String, ByVal fechaProceso As String, ByVal observacion As String, _
    ByVal importe As String, ByVal detalle As String, _
    ByVal insertar As Byte, ByVal modificar As Byte, ByVal eliminar As Byte, _
    ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal cmd As SqlClient.SqlCommand)

        usuario = funcion.Descripcion_Tabla("DESUSUARIO", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)

        Dim nivelV As String = funcion.Descripcion_Tabla("NIVELCUENTA", "USUARIO", "CODUSUARIO", codUsuario, codEmpresa)

        If nivelV = "1" Then
            nivel = "Administrador"
        ElseIf nivelV = "2" Then
            nivel = "Supervisor"
        Else
            nivel = "Operador"
        End If

        sql = ""
        ' CODIGO uses the same MAX+1 rule over the whole AUDITORIAMOVIMIENTOS table. Its first row
        ' gets 1.
        sql = "INSERT INTO AUDITORIAMOVIMIENTOS(CODIGO, EMPRESA, MOVIMIENTO, SUCURSAL, COMPROBANTE, NUMERO, " _
            & "MONEDA, COTIZACION1, COTIZACION2, FECHAMOVIMIENTO, FECHAPROCESO, OBSERVACION, " _
            & "IMPORTE, DETALLE, " _
            & "USUARIO, NIVEL, INSERTAR, MODIFICAR, ELIMINAR) " _
            & "SELECT ISNULL(MAX(CODIGO), 0) + 1, " & codEmpresa & ", @AUD_MOVIMIENTO, @AUD_SUCURSAL, @AUD_COMPROBANTE" & _
            ", @AUD_NUMERO, @AUD_MONEDA, @AUD_COTIZACION1" & _
            ", @AUD_COTIZACION2, @AUD_FECHAMOVIMIENTO, @AUD_FECHAPROCESO, @AUD_OBSERVACION, " & _
                "@AUD_IMPORTE, @AUD_DETALLE, @AUD_USUARIO, @AUD_NIVEL, " & insertar & ", " & modificar & ", " & eliminar & " " & _
                "FROM AUDITORIAMOVIMIENTOS"

        cmd.CommandText = sql
        AgregarParametro(cmd, "@AUD_MOVIMIENTO", movimiento)
        AgregarParametro(cmd, "@AUD_SUCURSAL", sucursal)
        AgregarParametro(cmd, "@AUD_COMPROBANTE", comprobante)
        AgregarParametro(cmd, "@AUD_NUMERO", numero)
        AgregarParametro(cmd, "@AUD_MONEDA", moneda)
        AgregarParametro(cmd, "@AUD_COTIZACION1", cotizacion1)
        AgregarParametro(cmd, "@AUD_COTIZACION2", cotizacion2)
        AgregarParametro(cmd, "@AUD_FECHAMOVIMIENTO", fechaMovimiento)
        AgregarParametro(cmd, "@AUD_FECHAPROCESO", fechaProceso)
        AgregarParametro(cmd, "@AUD_OBSERVACION", observacion)
        AgregarParametro(cmd, "@AUD_IMPORTE", importe)
        AgregarParametro(cmd, "@AUD_DETALLE", detalle)
        AgregarParametro(cmd, "@AUD_USUARIO", usuario)
        AgregarParametro(cmd, "@AUD_NIVEL", nivel)
        ' The removal list below must match the fourteen names added above. A new audited field
        ' has to be added in both places.
        Try
            cmd.ExecuteNonQuery()
        Finally
            QuitarParametros(cmd, "@AUD_MOVIMIENTO", "@AUD_SUCURSAL", "@AUD_COMPROBANTE", "@AUD_NUMERO", "@AUD_MONEDA", _
                "@AUD_COTIZACION1", "@AUD_COTIZACION2", "@AUD_FECHAMOVIMIENTO", "@AUD_FECHAPROCESO", "@AUD_OBSERVACION", _
                "@AUD_IMPORTE", "@AUD_DETALLE", "@AUD_USUARIO", "@AUD_NIVEL")
        End Try

    End Sub

    ''' <summary>
    ''' Runs a DELETE on CARGO through the caller's command, so it joins whatever transaction the
    ''' caller set. Errors reach the caller unchanged.
    ''' </summary>
    Sub Eliminar(ByVal codigo As Long, ByVal cmd As SqlClient.SqlCommand)
        Try
            sql = ""
            sql = "DELETE FROM CARGO WHERE CODCARGO = " & codigo & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Returns each distinct TABLA value across all companies. The value is exposed twice, as
    ''' ARCHIVO and VALOR, in one table inside the returned DataSet.
    ''' </summary>
    Function Tablas() As DataSet

        Dim ds As New DataSet

        ser.Abrir(sqlc)

        da = New SqlClient.SqlDataAdapter

        sql = ""
        sql = "SELECT DISTINCT TABLA AS ARCHIVO, TABLA AS VALOR FROM AUDITORIATABLAS"

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql

            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(ds)

        Catch ex As Exception
            Throw
        Finally
            ' The shared connection is closed whether Fill succeeds or throws.
            ser.Cerrar(sqlc)
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Same as Tablas, over the MOVIMIENTO values of AUDITORIAMOVIMIENTOS.
    ''' </summary>
    Function Movimientos() As DataSet

        Dim ds As New DataSet

        ser.Abrir(sqlc)

        da = New SqlClient.SqlDataAdapter

        sql = ""
        sql = "SELECT DISTINCT MOVIMIENTO AS ARCHIVO, MOVIMIENTO AS VALOR FROM AUDITORIAMOVIMIENTOS"

        Try
            cmd.Connection = sqlc
            cmd.CommandText = sql

            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(ds)

        Catch ex As Exception
            Throw
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Deletes the company's table audit rows inside a named transaction. It returns True only
    ''' after Commit. Any failure returns False rather than throwing.
    ''' </summary>
    Function EliminarHistorialTablas(ByVal condicion As String, ByVal codEmpresa As Long) As Boolean
        Dim miTransaction As Boolean

        ser.Abrir(sqlc)

        ' A command on a connection with a pending transaction must have its Transaction property
        ' set before it runs. The name given here is reused by Rollback below.
        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarHistoTablas")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' condicion is appended as raw SQL right after the company filter, so it must be empty
            ' or begin with AND or OR. For example, " AND TABLA = 'X'" narrows the delete to one
            ' table.
            sql = "DELETE FROM AUDITORIATABLAS " _
            & " WHERE EMPRESA = " & codEmpresa & " " _
                & condicion & ""

            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            myTrans.Commit()

            miTransaction = True

        Catch ex As Exception

            ' A failed rollback is swallowed. Either way, the assignment after this block makes
            ' the result False.
            Try    ' Attempt to roll back the transaction.
                myTrans.Rollback("EliminarHistoTablas")
            Catch ex2 As Exception
                ' This catch block will handle any errors that may have occurred
                ' on the server that would cause the rollback to fail, such as
                ' a closed connection.
                If Not (myTrans.Connection Is Nothing) Then
                    miTransaction = False
                End If
            End Try

            miTransaction = False

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return miTransaction

    End Function

    ''' <summary>
    ''' Same flow as EliminarHistorialTablas, over AUDITORIAMOVIMIENTOS under its own transaction
    ''' name. condicion follows the same raw-SQL rule.
    ''' </summary>
    Function EliminarHistorialMovimientos(ByVal condicion As String, ByVal codEmpresa As Long) As Boolean
        Dim miTransaction As Boolean

        ser.Abrir(sqlc)

        myTrans = sqlc.BeginTransaction(IsolationLevel.ReadCommitted, "EliminarHistoMovimientos")

        cmd.Connection = sqlc
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "DELETE FROM AUDITORIAMOVIMIENTOS " _
            & " WHERE EMPRESA = " & codEmpresa & " " _
                & condicion & ""

            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            myTrans.Commit()

            miTransaction = True

        Catch ex As Exception

            Try    ' Attempt to roll back the transaction.
                myTrans.Rollback("EliminarHistoMovimientos")
            Catch ex2 As Exception
                ' This catch block will handle any errors that may have occurred
                ' on the server that would cause the rollback to fail, such as
                ' a closed connection.
                If Not (myTrans.Connection Is Nothing) Then
                    miTransaction = False
                End If
            End Try

            miTransaction = False

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return miTransaction

    End Function

    ''' <summary>
    ''' Lists the days that have table audit rows for the company passed in codigo. Style 103
    ''' formats each FECHA as dd/mm/yyyy, and DISTINCT on that text gives one row per day. Query
    ''' errors are swallowed, so the result may be empty.
    ''' </summary>
    Function DsRecorrerCodigoTablas(ByVal codigo As Long) As DataTable

        dtCodigo.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""
        sql = "SELECT DISTINCT CONVERT(VARCHAR(10),FECHA,103) AS FECHA " _
            & "FROM AUDITORIATABLAS " _
            & "WHERE EMPRESA = " & codigo & " "

        Try
            '---> Select
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtCodigo)

        Catch ex As Exception

        Finally


            ser.Cerrar(sqlc)

        End Try

        Return dtCodigo
    End Function

    ''' <summary>
    ''' Returns the table audit rows of one day for one company, joined to EMPRESA for its
    ''' NOMFANTASIA.
    ''' </summary>
    Function DsRecorrerDescripcionTablas(ByVal fecha As String, ByVal codEmpresa As Long) As DataTable
        dtDetalle.Rows.Clear()
        ' Dropping the columns stops Fill from merging this schema with the one left by
        ' DsRecorrerDescripcionMovimientos.
        dtDetalle.Columns.Clear()

        ser.Abrir(sqlc)

        sql = ""
        ' HORAABM uses style 108, a fixed-width 24-hour hh:mi:ss. Sorting that text therefore
        ' sorts rows by time within the day.
        sql = " SELECT A.CODIGO AS NUMEROABM, E.NOMFANTASIA AS EMPRESA, CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM, " _
            & "A.TABLA AS ARCHIVO, " _
            & " A.NUMCODIGO AS CODIGO, A.DESCRIPCION AS DESCRIPCION, " _
            & " A.USUARIO AS USUARIO, A.NIVEL AS NIVEL, " _
            & " CASE " _
            & " WHEN A.INSERTAR = 1 THEN 'Registro creado' " _
            & " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " _
            & " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " _
            & " END AS ABM, " _
            & " CONVERT(VARCHAR(10), A.FECHA, 103) AS FECHAABM " _
            & " FROM AUDITORIATABLAS A INNER JOIN EMPRESA E ON A.EMPRESA = E.CODEMPRESA " _
            & " WHERE CODEMPRESA = " & codEmpresa & " " _
            & " AND FECHA >= CAST(@FECHA + ' 00:00:00 ' AS DATETIME) AND FECHA <= CAST(@FECHA + ' 23:59:59 ' AS DATETIME) " _
            & " ORDER BY HORAABM, ARCHIVO "


        Try
            '---> Select
            cmd.Connection = sqlc
            cmd.CommandText = sql
            ' Clearing first removes any parameters left on the shared command before @FECHA is
            ' bound.
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@FECHA", fecha)
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDetalle)

        Catch ex As Exception
            Throw
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtDetalle
    End Function

    ''' <summary>
    ''' Mirror of DsRecorrerCodigoTablas for AUDITORIAMOVIMIENTOS. It refills the same shared
    ''' dtCodigo, with errors swallowed in the same way.
    ''' </summary>
    Function DsRecorrerCodigoMovimientos(ByVal codigo As Long) As DataTable

        dtCodigo.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""
        sql = "SELECT DISTINCT CONVERT(VARCHAR(10),FECHA,103) AS FECHA " _
            & "FROM AUDITORIAMOVIMIENTOS " _
            & "WHERE EMPRESA = " & codigo & " "

        Try
            '---> Select
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtCodigo)

        Catch ex As Exception

        Finally


            ser.Cerrar(sqlc)

        End Try

        Return dtCodigo
    End Function

    ''' <summary>
    ''' Returns one day's movement audit rows for one company. It applies the same date range and
    ''' flag CASE as the table detail, and sorts by time and then movement.
    ''' </summary>
    Function DsRecorrerDescripcionMovimientos(ByVal fecha As String, ByVal codEmpresa As Long) As DataTable
        dtDetalle.Rows.Clear()
        dtDetalle.Columns.Clear()

        ser.Abrir(sqlc)

        sql = ""
        sql = " SELECT A.CODIGO AS NUMEROABM, E.NOMFANTASIA AS EMPRESA, A.MOVIMIENTO AS MOVIMIENTO, " _
        & " A.SUCURSAL AS SUCURSAL, A.COMPROBANTE AS COMPROBANTE, " _
            & " A.IMPORTE, " _
            & " A.NUMERO AS NUMERO, A.MONEDA AS MONEDA, A.COTIZACION1, A.COTIZACION2, " _
            & " A.FECHAMOVIMIENTO, A.FECHAPROCESO,A.DETALLE AS LINEASDETALLE, " _
            & " A.USUARIO, A.NIVEL, " _
            & " CASE " _
            & " WHEN A.INSERTAR = 1 THEN 'Registro creado' " _
            & " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " _
            & " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " _
            & " END AS ABM, " _
            & " CONVERT(VARCHAR(10), A.FECHA, 103) AS FECHAABM, " _
            & " CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM " _
            & " FROM AUDITORIAMOVIMIENTOS A INNER JOIN EMPRESA E ON A.EMPRESA = E.CODEMPRESA " _
            & " WHERE CODEMPRESA =   " & codEmpresa & " " _
            & " AND FECHA >= CAST(@FECHA + ' 00:00:00 ' AS DATETIME) AND FECHA <= CAST(@FECHA + ' 23:59:59 ' AS DATETIME) " _
            & " ORDER BY HORAABM, A.MOVIMIENTO  "


        Try
            '---> Select
            cmd.Connection = sqlc
            cmd.CommandText = sql
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@FECHA", fecha)
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtDetalle)

        Catch ex As Exception
            Throw
        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtDetalle
    End Function

    ''' <summary>
    ''' Merges the movement and table audit rows of one day into a single timeline on a connection
    ''' the caller supplies. The connection is opened only when it is Closed and is never closed
    ''' here, so the caller owns its lifetime.
    ''' </summary>
    Function Monitoreo(ByVal codEmpresa As Long, ByVal fecha As String, ByRef cnn As SqlClient.SqlConnection) As DataTable
        dtMonitoreo.Rows.Clear()

        If cnn.State = ConnectionState.Closed Then
            ser.Abrir(cnn)
        End If


        sql = ""
        ' UNION ALL keeps every row from both tables. TABLA is aliased as MOVIMIENTO so both
        ' branches line up. The final ORDER BY sorts the combined rows by the full FECHA datetime
        ' and then by that name.
        sql = " SELECT FECHA, CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM, A.MOVIMIENTO AS MOVIMIENTO, " _
            & " A.USUARIO, A.NIVEL, " _
            & " CASE " _
            & " WHEN A.INSERTAR = 1 THEN 'Registro creado' " _
            & " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " _
            & " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " _
            & " END AS ABM " _
            & " FROM AUDITORIAMOVIMIENTOS A " _
            & " WHERE EMPRESA =   " & codEmpresa & " " _
            & " AND FECHA >= CAST(@FECHA + ' 00:00:00 ' AS DATETIME) AND FECHA <= CAST(@FECHA + ' 23:59:59 ' AS DATETIME) " _
            & " UNION ALL " _
            & " SELECT FECHA, CONVERT(VARCHAR(10), A.FECHA, 108) AS HORAABM, A.TABLA AS MOVIMIENTO, " _
            & " A.USUARIO, A.NIVEL, " _
            & " CASE " _
            & " WHEN A.INSERTAR = 1 THEN 'Registro creado' " _
            & " WHEN A.MODIFICAR = 1 THEN 'Registro modificado' " _
            & " WHEN A.ELIMINAR = 1 THEN 'Registro eliminado' " _
            & " END AS ABM " _
            & " FROM AUDITORIATABLAS A " _
            & " WHERE EMPRESA =   " & codEmpresa & " " _
            & " AND FECHA >= CAST(@FECHA + ' 00:00:00 ' AS DATETIME) AND FECHA <= CAST(@FECHA + ' 23:59:59 ' AS DATETIME) " _
            & " ORDER BY FECHA, MOVIMIENTO  "

        Try
            '---> Select
            cmd.Connection = cnn
            cmd.CommandText = sql
            ' Clearing the shared command first leaves @FECHA as its only parameter.
            cmd.Parameters.Clear()
            AgregarParametro(cmd, "@FECHA", fecha)
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtMonitoreo)

        Catch ex As Exception
            Throw
        Finally

        End Try

        Return dtMonitoreo
    End Function

    ''' <summary>
    ''' Lists the company's systems with trimmed number and description, sorted by description.
    ''' Query errors are swallowed, so the table may come back empty.
    ''' </summary>
    Function DsSistemas(ByVal empcodigo As Long) As DataTable
        dtSistema.Rows.Clear()
        ser.Abrir(sqlc)

        sql = " SELECT CODSISTEMAS AS CODIGO, RTRIM(NUMSISTEMAS)  AS NUMSISTEMA, " _
            & " RTRIM(DESSISTEMAS) AS DESCRIPCION" _
            & " FROM SISTEMAS " _
            & " WHERE CODEMPRESA = " & empcodigo & " " _
            & " ORDER BY DESCRIPCION"


        Try
            '---> Select
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtSistema)

        Catch ex As Exception

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtSistema
    End Function

    ''' <summary>
    ''' Lists the modules of one system for the company, trimmed and sorted by description. As with
    ''' DsSistemas, errors are swallowed.
    ''' </summary>
    Function DsModulos(ByVal codSistema As Long, ByVal empcodigo As Long) As DataTable

        dtModulo.Rows.Clear()
        ser.Abrir(sqlc)

        sql = " SELECT CODMODULO AS CODIGO, RTRIM(DESMODULO) AS DESCRIPCION " _
            & " FROM MODULOS M, SISTEMAS S WHERE M.CODSISTEMAS = S.CODSISTEMAS " _
            & " AND M.CODSISTEMAS = " & codSistema & " AND M.CODEMPRESA = " & empcodigo & " " _
            & " ORDER BY DESCRIPCION "

        Try
            '---> Select
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtModulo)

        Catch ex As Exception

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtModulo

    End Function

    ''' <summary>
    ''' Shows one user's per-module permission flags within one system and company as 'Si' or 'No'
    ''' text.
    ''' </summary>
    Function DsRecorrerModuloUsuario(ByVal CodUsuario As Long, ByVal CodSistema As Long, ByVal codEmpresa As Long) As DataTable
        dtModuloUsuario.Rows.Clear()

        ser.Abrir(sqlc)

        sql = ""
        ' The column names SELECT, INSERT, UPDATE, DELETE, PRINT and DESC are bracketed because
        ' they are reserved words. Each CASE gives 'No' only for 0. A NULL fails the = 0 test and
        ' shows 'Si', like 1 does.
        sql = " SELECT MU.CODMODULO AS CODMODULO, " _
        & " CASE " _
        & " WHEN  MU.[SELECT] = 0 THEN 'No' " _
        & "ELSE 'Si' " _
        & "END AS SELECTS, " _
        & " CASE WHEN MU.[INSERT] = 0 THEN 'No' " _
        & "ELSE 'Si'  " _
        & "END AS INSERTS, " _
        & " CASE WHEN  MU.[UPDATE] = 0 THEN 'No' " _
        & "ELSE 'Si' " _
        & "END AS UPDATES, " _
        & " CASE WHEN MU.[DELETE] = 0 THEN 'No' " _
        & "ELSE 'Si' " _
        & "END  AS DELETES, " _
        & " CASE WHEN MU.[PRINT] = 0 THEN 'No' " _
        & "ELSE 'Si'  " _
        & "END AS PRINTS, " _
        & " CASE WHEN MU.[LIMITECREDITO] = 0 THEN 'No' " _
        & "ELSE 'Si'" _
        & "END AS LIMITECREDITO, " _
        & " CASE WHEN MU.[DESC] = 0 THEN 'No'" _
        & "ELSE 'Si' " _
        & "END AS DESCUENTOS, " _
        & " CASE WHEN MU.VENCIDAS = 0 THEN 'No' " _
        & "ELSE 'Si' " _
        & "END AS VENCIDAS, " _
        & " CASE WHEN  MU.ANULAR = 0 THEN 'No' " _
        & "ELSE 'Si' " _
        & "END AS ANULAR, " _
        & " M.DESMODULO AS DESMODULO " _
        & " FROM MODULOS M, MODULOUSUARIO MU " _
        & " WHERE M.CODSISTEMAS =        " & CodSistema & " " _
        & " AND  MU.CODMODULO = M.CODMODULO AND " _
        & " MU.CODUSUARIO =   " & CodUsuario & " AND " _
        & " MU.CODEMPRESA =   " & codEmpresa & " " _
        & " ORDER BY DESMODULO "


        Try
            '---> Select
            cmd.Connection = sqlc
            cmd.CommandText = sql
            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtModuloUsuario)

        Catch ex As Exception

        Finally
            ser.Cerrar(sqlc)
        End Try

        Return dtModuloUsuario
    End Function

    ''' <summary>
    ''' A Nothing value is bound as an empty string. A parameter whose value is null is treated as
    ''' not supplied and makes the command fail. String values are bound as text parameters.
    ''' </summary>
    Private Sub AgregarParametro(ByVal cmd As SqlClient.SqlCommand, ByVal nombre As String, ByVal valor As String)
        cmd.Parameters.AddWithValue(nombre, If(valor, ""))
    End Sub

    ''' <summary>
    ''' Only the names currently on the command are removed, so absent names are skipped without
    ''' error.
    ''' </summary>
    Private Sub QuitarParametros(ByVal cmd As SqlClient.SqlCommand, ByVal ParamArray nombres() As String)
        For Each nombre As String In nombres
            If cmd.Parameters.Contains(nombre) Then
                cmd.Parameters.RemoveAt(nombre)
            End If
        Next
    End Sub

End Class
