Imports Xunit

' The tests share one database: they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The program's data helpers through the SQL Server stand-in, on the schema and first rows of
' Bancos/src/Bancos.sql.
Public Class BaseDeDatosTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Maximo_da_cero_sin_filas_y_el_mayor_codigo_con_filas()
        ' With no rows in company 90 the result is 0 rather than an error; the second argument
        ' carries both the table and its filter.
        Assert.Equal(0L, f.Maximo("CODBANCO", "BANCO WHERE CODEMPRESA = 90"))
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (907, '7', 'SIETE', 90)"))
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (903, '3', 'TRES', 90)"))
        ' 903 is inserted after 907, so 907 as the result shows that Maximo takes the largest
        ' code, not the latest one.
        Assert.Equal(907L, f.Maximo("CODBANCO", "BANCO WHERE CODEMPRESA = 90"))
        Assert.True(f.Insertar("DELETE FROM BANCO WHERE CODEMPRESA = 90"))
    End Sub

    <Fact>
    Public Sub Usuario_entra_con_su_clave_y_no_con_otra()
        ' The row holds the user's level, which is 1 for admin.
        Dim dr = f.usuario("admin", "admin", 1)
        Assert.True(dr.Read())
        Assert.Equal(1, CInt(dr("nivel")))
        dr.Close()
        ' Names compare as SQL Server does: case and trailing blanks aside.
        dr = f.usuario("ADMIN ", "admin", 1)
        Assert.True(dr.Read())
        dr.Close()
        ' A wrong password gives a reader with no rows, not an error.
        dr = f.usuario("admin", "otra", 1)
        Assert.False(dr.Read())
        dr.Close()
    End Sub

    <Fact>
    Public Sub Entrar_OpciondeMenu_abre_un_modulo_dado_y_no_uno_desconocido()
        ' A known menu option gives a non-zero code; an unknown option gives 0.
        Assert.NotEqual(0L, f.Entrar_OpciondeMenu(1, "Conciliación de Depósitos", 1, "BANCOS"))
        Assert.Equal(0L, f.Entrar_OpciondeMenu(1, "Desconocido", 1, "BANCOS"))
    End Sub

    <Fact>
    Public Sub Banco_se_inserta_modifica_y_borra_con_su_auditoria()
        Dim bancos As New SentBancos.SentBancos
        Assert.True(bancos.Insertar("B91", "BANCO DE PRUEBA", "CALLE 1", "021 000", "", "", 1, 1))
        Assert.Equal("BANCO DE PRUEBA", f.Descripcion_Tabla("DESBANCO", "BANCO", "NUMBANCO", "B91", 1))
        Assert.True(bancos.Modificar("B91", "BANCO MODIFICADO", "CALLE 2", "021 111", "", "", 1, 1))
        ' CODBANCO is assigned on insert, so it is read back through the bank's number.
        Dim codigo = f.Descripcion_Tabla("CODBANCO", "BANCO", "NUMBANCO", "B91", 1)
        Dim fila = bancos.DsRecorrerDescripcion(codigo, 1).Tables(0).Rows(0)
        Assert.Equal("BANCO MODIFICADO", fila("DESBANCO"))
        Assert.Equal("021 111", fila("TELEFONO"))
        ' Insert, modify and delete each leave an audit row naming admin and his level, three rows
        ' in all.
        Assert.True(bancos.Eliminar("B91", "B91", "BANCO MODIFICADO", 1, 1))
        Assert.Equal("0", f.CONTADOR("CODBANCO", "BANCO", "NUMBANCO = 'B91'"))
        Assert.Equal("3", f.CONTADOR("CODIGO", "AUDITORIATABLAS", "TABLA = 'Banco' AND NUMCODIGO = 'B91' AND USUARIO = 'admin' AND NIVEL = 'Administrador'"))
    End Sub

    <Fact>
    Public Sub InsertarSistemas_con_DECLARE_SET_e_IF_NOT_EXISTS_inserta_una_sola_vez()
        Dim usuarios As New sentUsuarios.sentUsuarios
        ' The second call differs only in case and a trailing blank, which compare as equal, so IF
        ' NOT EXISTS skips the insert.
        Assert.True(usuarios.InsertarSistemas(1, 1, "PRUEBA", "Sistema de prueba"))
        Assert.True(usuarios.InsertarSistemas(1, 1, "prueba ", "Otra vez"))
        Assert.Equal("1", f.CONTADOR("CODSISTEMAS", "SISTEMAS", "NUMSISTEMAS = 'PRUEBA'"))
        ' The new system gets code 2, the next one after the seeded system 1.
        Assert.Equal("2", f.Descripcion_Tabla("CODSISTEMAS", "SISTEMAS", "NUMSISTEMAS", "PRUEBA", 1))
        Assert.True(f.Insertar("DELETE FROM SISTEMAS WHERE NUMSISTEMAS = 'PRUEBA'"))
    End Sub

    <Fact>
    Public Sub Una_sentencia_que_falla_deshace_su_transaccion()
        ' The whole batch runs in one transaction: the failing second statement undoes the first
        ' insert, and Insertar returns False.
        Assert.False(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (950, 'B95', 'NO QUEDA', 1) " & _
                                "INSERT INTO NOEXISTE (X) VALUES (1)"))
        Assert.Equal("0", f.CONTADOR("CODBANCO", "BANCO", "CODBANCO = 950"))
    End Sub

    <Fact>
    Public Sub Formas_de_TSQL_que_el_programa_usa()
        ' Dates come day first, as the program writes them.
        Assert.Equal("20261215", f.ExecuteScalar("SELECT CONVERT(VARCHAR(8), CAST('15/12/2026' AS DATETIME), 112)"))
        ' Style 103 writes dd/mm/yyyy, style 108 writes hh:mm:ss and style 112 writes yyyymmdd.
        Assert.Equal("15/12/2026", f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), CAST('20261215' AS DATETIME), 103)"))
        Assert.Equal("10:30:00", f.ExecuteScalar("SELECT CONVERT(VARCHAR(8), CAST('15/12/2026 10:30:00' AS DATETIME), 108)"))
        Assert.Equal(Today.ToString("dd/MM/yyyy"), f.ExecuteScalar("SELECT CONVERT(VARCHAR(10), GETDATE(), 103)"))
        Assert.Equal("2026 12 15", f.ExecuteScalar("SELECT STR(YEAR(CAST('15/12/2026' AS DATETIME)), 4) + ' ' + CAST(MONTH(CAST('15/12/2026' AS DATETIME)) AS VARCHAR) + ' ' + CAST(DAY(CAST('15/12/2026' AS DATETIME)) AS VARCHAR)"))
        ' DATEDIFF counts day boundaries, so 1 December to 15 December gives 14.
        Assert.Equal("14", f.ExecuteScalar("SELECT DATEDIFF(DAY, CAST('01/12/2026' AS DATETIME), CAST('15/12/2026' AS DATETIME))"))
        ' Strings: +, LEN without trailing blanks, REPLICATE, ISNULL of mixed types, RTRIM of numbers.
        Assert.Equal("0007-EMPRESA PRINCIPAL", f.ExecuteScalar("SELECT REPLICATE('0', 3) + RTRIM(7) + '-' + RTRIM(NOMFANTASIA) FROM EMPRESA WHERE CODEMPRESA = '1'"))
        Assert.Equal("3", f.ExecuteScalar("SELECT LEN('abc  ')"))
        ' MAX over no rows is NULL, so ISNULL supplies 0, which is read back as text.
        Assert.Equal("0", f.ExecuteScalar("SELECT ISNULL(RTRIM(MAX(NUMBANCO)), 0) FROM BANCO WHERE CODEMPRESA = 90"))
        ' The same case for a date column, with an empty string as the fallback.
        Assert.Equal("", f.ExecuteScalar("SELECT ISNULL(CONVERT(VARCHAR, MAX(FECGRA), 103), '') FROM BANCO WHERE CODEMPRESA = 90"))
        ' [bracketed] names and a string compared with a number.
        Assert.Equal("1", f.ExecuteScalar("SELECT MU.[SELECT] FROM MODULOUSUARIO MU WHERE MU.CODUSUARIO = '1' AND MU.CODMODULO = 1"))
    End Sub
End Class
