Imports Xunit

' sentUsuarios.sentUsuarios: users and their rights on each module.
Public Class sentUsuariosTests
    ''' <summary>
    ''' Gives raw SQL, scalar lookups and login checks against the same tables, so each step can be
    ''' checked apart from sentUsuarios.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly usuarios As New sentUsuarios.sentUsuarios

    <Fact>
    Public Sub Usuario_se_inserta_modifica_recorre_y_borra()
        Assert.True(usuarios.Insertar("cajero92", "clave", 3, "admin", 92))
        ' Exactly one row is expected, so company 92 must hold no other users when this runs.
        Dim codigos = usuarios.DsRecorrerCodigo(92).Rows
        Assert.Equal(1, codigos.Count)
        Dim codigo = CLng(codigos(0)("CODUSUARIO"))
        Assert.True(usuarios.Modificar(codigo, "cajero92", "otra", 2, 1, 92))
        Dim fila = usuarios.DsRecorrerDescripcion(codigo).Rows(0)
        Assert.Equal("otra", fila("PASSUSUARIO"))
        ' The level is compared as the text "2", so it comes back as a string.
        Assert.Equal("2", fila("NIVELCUENTA"))
        ' The login lookup must find the user by the new password. The reader is closed before the
        ' next command.
        Dim dr = f.usuario("cajero92", "otra", 92)
        Assert.True(dr.Read())
        dr.Close()
        ' A name that does not fit its column leaves no user.
        Assert.False(usuarios.Insertar(New String("u"c, 51), "clave", 3, "admin", 92))
        Assert.True(usuarios.Eliminar(codigo, 92))
        Assert.Equal("0", f.CONTADOR("*", "USUARIO", "CODEMPRESA = 92"))
    End Sub

    <Fact>
    Public Sub Derechos_de_un_usuario_en_un_modulo_se_dan_cambian_y_quitan()
        ' Fixed codes of 1202 are inserted directly and removed by the last statement.
        Assert.True(f.Insertar("INSERT INTO SISTEMAS (CODSISTEMAS, CODEMPRESA, NUMSISTEMAS, DESSISTEMAS) VALUES (1202, 92, 'S1202', 'SISTEMA 1202')"))
        Assert.True(f.Insertar("INSERT INTO USUARIO (CODUSUARIO, CODEMPRESA, DESUSUARIO, PASSUSUARIO, NIVELCUENTA) VALUES (1202, 92, 'cajero1202', 'x', 3)"))
        Assert.True(usuarios.InsertarModulos(92, 1, 1202, "MODULO 1202"))
        ' InsertarModulos only reports success, so the new module code is read back by its system
        ' code.
        Dim modulo = CLng(f.Descripcion_Tabla("CODMODULO", "MODULOS", "CODSISTEMAS", "1202", 92))
        ' Returns 0 when the user has no row for the module, and the module code once one exists.
        Assert.Equal(0L, usuarios.ExisteModuloUsuario(1202, 1202, modulo, 92))
        Assert.True(usuarios.InsertarModuloUsuario(modulo, 1202, 1, 0, 0, 0, 1, 0, 0, 0, 0, 92))
        Assert.Equal(modulo, usuarios.ExisteModuloUsuario(1202, 1202, modulo, 92))
        Assert.True(usuarios.ModificarModuloUsuario(modulo, 1202, 1, 1, 1, 0, 1, 0, 0, 0, 0, 92))
        ' Sets one right by its bracketed column name.
        Assert.True(usuarios.ModificarModuloPermiso(modulo, 1202, "[DELETE]", 1, 92))
        ' RTRIM strips padding so the four rights join to "1 1 1 1".
        Assert.Equal("1 1 1 1", f.ExecuteScalar("SELECT RTRIM([SELECT]) + ' ' + RTRIM([INSERT]) + ' ' + RTRIM([UPDATE]) + ' ' + RTRIM([DELETE]) FROM MODULOUSUARIO WHERE CODUSUARIO = 1202"))
        Assert.NotEqual(0L, f.Entrar_OpciondeMenu(1202, "MODULO 1202", 92, "S1202"))
        Assert.True(usuarios.EliminarModuloUsuario(1202, modulo, 92))
        ' Once the row is removed, the menu entry is refused with 0.
        Assert.Equal(0L, f.Entrar_OpciondeMenu(1202, "MODULO 1202", 92, "S1202"))
        Assert.True(f.Insertar("DELETE FROM MODULOS WHERE CODSISTEMAS = 1202 DELETE FROM SISTEMAS WHERE CODSISTEMAS = 1202 DELETE FROM USUARIO WHERE CODUSUARIO = 1202"))
    End Sub
End Class
