Imports Xunit

' VelneLin.Auditoria: the audit trail that the data classes write, browsed by day and purged, and the
' permission lists. Rows of their own: company 94, users and modules 1400-1499.
Public Class AuditoriaTests
    Private ReadOnly f As New Funcion.Funcion
    ''' <summary>
    ''' A single instance serves all the tests; its write methods take the caller's command, and the
    ''' listings take the company code.
    ''' </summary>
    Private ReadOnly auditoria As New VelneLin.Auditoria

    ' Company 94 with a supervisor (1400) and an operator (1401).
    Private Sub Empresa()
        ' The users' NIVELCUENTA values 2 and 3 appear in the listings as "Supervisor" and
        ' "Operador".
        Assert.True(f.Insertar("INSERT INTO EMPRESA (CODEMPRESA, NOMFANTASIA) VALUES (94, 'EMPRESA H') " &
            "INSERT INTO USUARIO (CODUSUARIO, CODEMPRESA, DESUSUARIO, PASSUSUARIO, NIVELCUENTA) VALUES (1400, 94, 'supervisor', 's', 2) " &
            "INSERT INTO USUARIO (CODUSUARIO, CODEMPRESA, DESUSUARIO, PASSUSUARIO, NIVELCUENTA) VALUES (1401, 94, 'operador', 'o', 3)"))
    End Sub

    Private Sub BorrarEmpresa()
        Assert.True(f.Insertar("DELETE FROM USUARIO WHERE CODEMPRESA = 94 DELETE FROM EMPRESA WHERE CODEMPRESA = 94"))
    End Sub

    ' Writes through the data classes' own call: a command on an open connection, in a transaction.
    Private Sub Escribir(ByVal escribir As Action(Of SqlClient.SqlCommand))
        ' Opens a connection, puts a transaction on its command, hands the command to the callback
        ' and commits only after the callback returns.
        Dim cnn = New BD.ABD().Abrir()
        Dim cmd = cnn.CreateCommand()
        cmd.Transaction = cnn.BeginTransaction()
        escribir(cmd)
        cmd.Transaction.Commit()
        cnn.Close()
    End Sub

    <Fact>
    Public Sub Auditoria_de_tablas_se_lista_por_dia_y_se_purga()
        Empresa()
        Escribir(Sub(cmd)
                     ' The three calls are a creation of H1 by 1400, a modification of H1 by 1401
                     ' and a deletion of H2 by 1401; the three numeric flags choose which of the
                     ' three actions is recorded.
                     auditoria.InsertarTabla("PruebaH", "H1", "UNO", 1, 0, 0, 1400, 94, cmd)
                     auditoria.InsertarTabla("PruebaH", "H1", "UNO", 0, 1, 0, 1401, 94, cmd)
                     auditoria.InsertarTabla("OtraH", "H2", "DOS", 0, 0, 1, 1401, 94, cmd)
                 End Sub)
        ' PruebaH was written twice but is listed once by Tablas.
        Assert.Equal(1, auditoria.Tablas().Tables(0).Select("ARCHIVO = 'PruebaH'").Length)
        Dim dias = auditoria.DsRecorrerCodigoTablas(94)
        ' All three rows were written today, so they form one day, formatted as dd/MM/yyyy.
        Assert.Equal(1, dias.Rows.Count)
        Assert.Equal(Today.ToString("dd/MM/yyyy"), dias.Rows(0)("FECHA"))

        ' The day's rows for company 94, sorted by NUMEROABM, which here puts the creation first,
        ' then the modification, then the deletion.
        Dim filas = auditoria.DsRecorrerDescripcionTablas(CStr(dias.Rows(0)("FECHA")), 94).Select("", "NUMEROABM")
        Assert.Equal(3, filas.Length)
        ' Each row shows the company's name and the user's name and level instead of their codes.
        Assert.Equal("EMPRESA H", filas(0)("EMPRESA"))
        Assert.Equal("supervisor", filas(0)("USUARIO"))
        Assert.Equal("Supervisor", filas(0)("NIVEL"))
        Assert.Equal("Registro creado", filas(0)("ABM"))
        Assert.Equal("Operador", filas(1)("NIVEL"))
        Assert.Equal("Registro modificado", filas(1)("ABM"))
        Assert.Equal("Registro eliminado", filas(2)("ABM"))
        Assert.Equal("H2", filas(2)("CODIGO"))
        ' The day before has no rows.
        Assert.Equal(0, auditoria.DsRecorrerDescripcionTablas(Today.AddDays(-1).ToString("dd/MM/yyyy"), 94).Rows.Count)

        ' The condition is appended to the company's filter, so PruebaH's two rows are removed and
        ' only OtraH's row remains.
        Assert.True(auditoria.EliminarHistorialTablas(" AND TABLA = 'PruebaH'", 94))
        Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIATABLAS", "EMPRESA = 94"))
        ' A condition the server rejects deletes nothing.
        Assert.False(auditoria.EliminarHistorialTablas(" AND NOEXISTE = 1", 94))
        ' An empty condition removes the rest of company 94's rows.
        Assert.True(auditoria.EliminarHistorialTablas("", 94))
        Assert.Equal("0", f.CONTADOR("CODIGO", "AUDITORIATABLAS", "EMPRESA = 94"))
        BorrarEmpresa()
    End Sub

    <Fact>
    Public Sub Auditoria_de_movimientos_se_lista_y_monitorea_por_dia_y_se_purga()
        Empresa()
        Escribir(Sub(cmd)
                     ' One movement recorded as created by the supervisor, together with a table
                     ' deletion by the operator; the monitor below shows both.
                     auditoria.InsertarMovimiento("DebitoH", "1", "CHEQUE", "1400", "GUARANIES", "1", "7300", "15/12/2026", "15/12/2026", "PAGO", "1.500.000", "1 linea",
                                                  1, 0, 0, 1400, 94, cmd)
                     auditoria.InsertarTabla("BancoH", "B1", "BANCO", 0, 0, 1, 1401, 94, cmd)
                 End Sub)
        ' Movimientos lists movements by VALOR.
        Assert.Equal(1, auditoria.Movimientos().Tables(0).Select("VALOR = 'DebitoH'").Length)
        Dim dia = CStr(auditoria.DsRecorrerCodigoMovimientos(94).Rows(0)("FECHA"))
        Assert.Equal(Today.ToString("dd/MM/yyyy"), dia)

        Dim fila = auditoria.DsRecorrerDescripcionMovimientos(dia, 94).Rows(0)
        Assert.Equal("DebitoH", fila("MOVIMIENTO"))
        ' Amount, movement date and detail lines come back exactly as they were written.
        Assert.Equal("1.500.000", fila("IMPORTE"))
        Assert.Equal("15/12/2026", fila("FECHAMOVIMIENTO"))
        Assert.Equal("1 linea", fila("LINEASDETALLE"))
        Assert.Equal("Supervisor", fila("NIVEL"))
        Assert.Equal("Registro creado", fila("ABM"))

        ' The day's monitor shows the movements and the table changes together.
        Dim cnn As New SqlClient.SqlConnection
        ' The caller supplies the connection and closes it afterwards; the result is sorted by
        ' MOVIMIENTO.
        Dim monitor = auditoria.Monitoreo(94, dia, cnn).Select("", "MOVIMIENTO")
        cnn.Close()
        Assert.Equal(2, monitor.Length)
        ' BancoH sorts before DebitoH; it is the operator's deletion.
        Assert.Equal("BancoH", monitor(0)("MOVIMIENTO"))
        Assert.Equal("Registro eliminado", monitor(0)("ABM"))
        Assert.Equal("operador", monitor(0)("USUARIO"))
        Assert.Equal("DebitoH", monitor(1)("MOVIMIENTO"))

        ' A condition the server rejects makes the call return False.
        Assert.False(auditoria.EliminarHistorialMovimientos(" AND NOEXISTE = 1", 94))
        Assert.True(auditoria.EliminarHistorialMovimientos(" AND MOVIMIENTO = 'DebitoH'", 94))
        Assert.Equal("0", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "EMPRESA = 94"))
        ' Removes the BancoH table row written in the setup.
        Assert.True(auditoria.EliminarHistorialTablas("", 94))
        BorrarEmpresa()
    End Sub

    <Fact>
    Public Sub Un_registro_de_auditoria_que_falla_llega_a_la_transaccion_de_quien_lo_escribe()
        ' The test opens its own transaction in the same way the data classes do.
        Dim cnn = New BD.ABD().Abrir()
        Dim cmd = cnn.CreateCommand()
        cmd.Transaction = cnn.BeginTransaction()
        ' NUMCODIGO holds 100 characters.
        Assert.Throws(Of SqlClient.SqlException)(Sub() auditoria.InsertarTabla("PruebaH", New String("9"c, 101), "", 1, 0, 0, 1, 1, cmd))
        ' The failed call leaves the caller's command with no parameters.
        Assert.Equal(0, cmd.Parameters.Count)
        ' The transaction stays the caller's to roll back.
        cmd.Transaction.Rollback()
        cnn.Close()
    End Sub

    <Fact>
    Public Sub Listas_de_sistemas_modulos_y_permisos_del_usuario()
        ' In the seed rows, system 1 of company 1 is BANCOS.
        Assert.Equal("BANCOS", auditoria.DsSistemas(1).Select("CODIGO = 1")(0)("NUMSISTEMA"))
        ' Module 1410 of system 1 and user 1410's rights on it; the nine right flags alternate 1
        ' and 0.
        Assert.True(f.Insertar("INSERT INTO MODULOS (CODMODULO, CODSISTEMAS, CODEMPRESA, DESMODULO, USUARIO) VALUES (1410, 1, 1, 'Auditoria H', 1) " &
            "INSERT INTO MODULOUSUARIO (CODUSUARIO, CODEMPRESA, CODMODULO, [SELECT], [INSERT], [UPDATE], [DELETE], [PRINT], VENCIDAS, LIMITECREDITO, [DESC], ANULAR) " &
            "VALUES (1410, 1, 1410, 1, 0, 1, 0, 1, 0, 1, 0, 1)"))
        Assert.Equal(1, auditoria.DsModulos(1, 1).Select("CODIGO = 1410 AND DESCRIPCION = 'Auditoria H'").Length)
        Dim permisos = auditoria.DsRecorrerModuloUsuario(1410, 1, 1)
        Assert.Equal(1, permisos.Rows.Count)
        Dim fila = permisos.Rows(0)
        Assert.Equal("Auditoria H", fila("DESMODULO"))
        ' Each flag is shown as "Si" when it is 1 and "No" when it is 0, so 1 0 1 0 1 0 1 0 1
        ' reads "Si No Si No Si No Si No Si".
        Assert.Equal("Si No Si No Si No Si No Si", String.Join(" ", fila("SELECTS"), fila("INSERTS"), fila("UPDATES"), fila("DELETES"), fila("PRINTS"),
                                                          fila("VENCIDAS"), fila("LIMITECREDITO"), fila("DESCUENTOS"), fila("ANULAR")))
        ' The same user and module give no row for company 94.
        Assert.Equal(0, auditoria.DsRecorrerModuloUsuario(1410, 1, 94).Rows.Count)
        Assert.True(f.Insertar("DELETE FROM MODULOUSUARIO WHERE CODUSUARIO = 1410 DELETE FROM MODULOS WHERE CODMODULO = 1410"))
    End Sub
End Class
