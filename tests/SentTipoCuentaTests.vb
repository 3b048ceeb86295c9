Imports Xunit

' SentTipoCuenta.SentTipoCuenta as the TipoCuenta form calls it: code, description and the
' default flag as the text boxes hold them ("1" or "0").
Public Class SentTipoCuentaTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly tipos As New SentTipoCuenta.SentTipoCuenta

    <Fact>
    Public Sub Tipo_de_cuenta_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        Dim codigo As Integer = tipos.Insertar("1101", "CUENTA CORRIENTE", "0", 1, 1)
        Assert.NotEqual(0, codigo)
        Assert.Single(tipos.DsRecorrerCodigo(1).Tables(0).Select("codTipoCuenta = " & codigo))
        ' A change that the table refuses leaves the row and the audit as they were.
        Assert.Equal(0, tipos.Modificar("1101", New String("X"c, 61), "0", 1, 1))
        Assert.Equal(-1, tipos.Modificar("1101", "CAJA DE AHORRO", "0", 1, 1))
        Dim fila = tipos.DsRecorrerDescripcion(CLng(Val(codigo)), 1).Tables(0).Rows(0)
        Assert.Equal("1101", fila("numTipoCuenta"))
        Assert.Equal("CAJA DE AHORRO", fila("desTipoCuenta"))
        Assert.Equal(0, CInt(fila("PRIORIDAD")))
        Assert.True(tipos.Eliminar(CLng(codigo), "1101", "CAJA DE AHORRO", "1", "1"))
        Assert.Equal("0", f.CONTADOR("CODTIPOCUENTA", "TIPOCUENTA", "NUMTIPOCUENTA = '1101'"))
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Tipo de Cuenta' AND NUMCODIGO = '1101' AND USUARIO = 'admin'"))
    End Sub

    ' The one default type of company 91, or nothing when there is none or more than one.
    Private Const Predeterminado = "SELECT RTRIM(MAX(NUMTIPOCUENTA)) FROM TIPOCUENTA WHERE CODEMPRESA = 91 AND PRIORIDAD = 1 HAVING COUNT(*) = 1"

    <Fact>
    Public Sub Un_solo_tipo_de_cuenta_predeterminado_por_empresa()
        Dim primero As Integer = tipos.Insertar("1102", "PRIMERO", "1", 1, 91)
        Dim segundo As Integer = tipos.Insertar("1103", "SEGUNDO", "1", 1, 91)
        Assert.Equal("1103", f.ExecuteScalar(Predeterminado))
        Assert.Equal(-1, tipos.Modificar("1102", "PRIMERO", "1", 1, 91))
        Assert.Equal("1102", f.ExecuteScalar(Predeterminado))
        ' A default type that the table refuses leaves the company's default as it was.
        Assert.Equal(0, tipos.Insertar("1104", New String("X"c, 61), "1", 1, 91))
        Assert.Equal("1102", f.ExecuteScalar(Predeterminado))
        Assert.Equal(0, tipos.Modificar("1103", New String("X"c, 61), "1", 1, 91))
        Assert.Equal("1102", f.ExecuteScalar(Predeterminado))
        Assert.True(tipos.Eliminar(primero, "1102", "PRIMERO", "1", "91"))
        Assert.True(tipos.Eliminar(segundo, "1103", "SEGUNDO", "1", "91"))
    End Sub
End Class
