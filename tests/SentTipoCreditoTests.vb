Imports Xunit

' SentTipoCredito.SentTipoCredito (no form calls it yet), called as the TipoDebito form calls its
' twin: the ledger account as Val(TxtConta1.Tag) (0 when none), the default flag as "1" or "0".
Public Class SentTipoCreditoTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly tipos As New SentTipoCredito.SentTipoCredito

    <Fact>
    Public Sub Tipo_de_credito_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        Assert.True(f.Insertar("INSERT INTO PLANCUENTAS (CODPLANCUENTA, CODEMPRESA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE) VALUES (1102, 1, '1.1.1.02', 'BANCO REGIONAL', 1)"))
        Dim codigo As Integer = tipos.Insertar("1101", "DEPOSITO EN EFECTIVO", Val("1102"), "0", "BANCO REGIONAL", 1, 1)
        Assert.NotEqual(0, codigo)
        Assert.Single(tipos.DsRecorrerCodigo(1).Tables(0).Select("codtipocredito = " & codigo))
        Dim fila = tipos.DsRecorrerDescripcion(codigo, 1).Tables(0).Rows(0)
        Assert.Equal("DEPOSITO EN EFECTIVO", fila("destipocredito"))
        Assert.Equal("1.1.1.02", fila("NUMPLANCUENTA"))
        Assert.Equal("BANCO REGIONAL", fila("DESPLANCUENTA"))
        ' A change that the table refuses leaves the row and the audit as they were.
        Assert.Equal(0, tipos.Modificar("1101", New String("X"c, 61), Val("1102"), "0", "BANCO REGIONAL", 1, 1))
        ' With no ledger account (0) the type keeps none.
        Assert.Equal(-1, tipos.Modificar("1101", "DEPOSITO EN CHEQUE", Val(""), "0", "", 1, 1))
        fila = tipos.DsRecorrerDescripcion(codigo, 1).Tables(0).Rows(0)
        Assert.Equal("DEPOSITO EN CHEQUE", fila("destipocredito"))
        Assert.Equal("", fila("CODPLANCUENTA"))
        Assert.True(tipos.Eliminar(codigo, "1101", "DEPOSITO EN CHEQUE", "", 1, 1))
        Assert.Equal("0", f.CONTADOR("CODTIPOCREDITO", "TIPOCREDITO", "NUMTIPOCREDITO = '1101'"))
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Tipo de Crédito' AND NUMCODIGO = '1101' AND USUARIO = 'admin'"))
        Assert.True(f.Insertar("DELETE FROM PLANCUENTAS WHERE CODPLANCUENTA = 1102"))
    End Sub

    ' The one default type of company 91, or nothing when there is none or more than one.
    Private Const Predeterminado = "SELECT RTRIM(MAX(NUMTIPOCREDITO)) FROM TIPOCREDITO WHERE CODEMPRESA = 91 AND PRIORIDAD = 1 HAVING COUNT(*) = 1"

    <Fact>
    Public Sub Un_solo_tipo_de_credito_predeterminado_por_empresa()
        Dim primero As Integer = tipos.Insertar("1102", "PRIMERO", Val(""), "1", "", 1, 91)
        Dim segundo As Integer = tipos.Insertar("1103", "SEGUNDO", Val(""), "1", "", 1, 91)
        Assert.Equal("1103", f.ExecuteScalar(Predeterminado))
        Assert.Equal(-1, tipos.Modificar("1102", "PRIMERO", Val(""), "1", "", 1, 91))
        Assert.Equal("1102", f.ExecuteScalar(Predeterminado))
        Assert.True(tipos.Eliminar(primero, "1102", "PRIMERO", "", 1, 91))
        Assert.True(tipos.Eliminar(segundo, "1103", "SEGUNDO", "", 1, 91))
    End Sub
End Class
