Imports Xunit

' SentTipoDebito.SentTipoDebito as the TipoDebito form calls it: the ledger account as
' Val(TxtConta1.Tag) (0 when none), the default and cheque-printing flags as "1" or "0".
Public Class SentTipoDebitoTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly tipos As New SentTipoDebito.SentTipoDebito

    <Fact>
    Public Sub Tipo_de_debito_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        Assert.True(f.Insertar("INSERT INTO PLANCUENTAS (CODPLANCUENTA, CODEMPRESA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE) VALUES (1101, 1, '1.1.1.01', 'BANCO NACIONAL', 1)"))
        Dim codigo As Integer = tipos.Insertar("1101", "PAGO A PROVEEDORES", Val("1101"), "0", "1", "BANCO NACIONAL", 1, 1)
        Assert.NotEqual(0, codigo)
        Assert.Single(tipos.DsRecorrerCodigo(1).Tables(0).Select("codTipoDebito = " & codigo))
        Dim fila = tipos.DsRecorrerDescripcion(Val(CStr(codigo)), 1).Tables(0).Rows(0)
        Assert.Equal("PAGO A PROVEEDORES", fila("desTipoDebito"))
        Assert.Equal("1.1.1.01", fila("NUMPLANCUENTA"))
        Assert.Equal("BANCO NACIONAL", fila("DESPLANCUENTA"))
        Assert.Equal(1, CInt(fila("IMPRIMECHEQUE")))
        ' A change that the table refuses leaves the row and the audit as they were.
        Assert.Equal(0, tipos.Modificar(CStr(codigo), New String("X"c, 61), Val("1101"), "0", "1", "1101", "BANCO NACIONAL", 1, 1))
        ' With no ledger account (0) the type keeps none.
        Assert.Equal(-1, tipos.Modificar(CStr(codigo), "DEBITO BANCARIO", Val(""), "0", "0", "1101", "", 1, 1))
        fila = tipos.DsRecorrerDescripcion(Val(CStr(codigo)), 1).Tables(0).Rows(0)
        Assert.Equal("DEBITO BANCARIO", fila("desTipoDebito"))
        Assert.Equal("", fila("CODPLANCUENTA"))
        Assert.Equal(0, CInt(fila("IMPRIMECHEQUE")))
        Assert.True(tipos.Eliminar(CStr(codigo), "1101", "DEBITO BANCARIO", "", 1, 1))
        Assert.Equal("0", f.CONTADOR("CODTIPODEBITO", "TIPODEBITO", "NUMTIPODEBITO = '1101'"))
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Tipo de Débito' AND NUMCODIGO = '1101' AND USUARIO = 'admin'"))
        Assert.True(f.Insertar("DELETE FROM PLANCUENTAS WHERE CODPLANCUENTA = 1101"))
    End Sub

    ' The one default type of company 91, or nothing when there is none or more than one.
    Private Const Predeterminado = "SELECT RTRIM(MAX(NUMTIPODEBITO)) FROM TIPODEBITO WHERE CODEMPRESA = 91 AND PRIORIDAD = 1 HAVING COUNT(*) = 1"

    <Fact>
    Public Sub Un_solo_tipo_de_debito_predeterminado_por_empresa()
        Dim primero As Integer = tipos.Insertar("1102", "PRIMERO", Val(""), "1", "0", "", 1, 91)
        Dim segundo As Integer = tipos.Insertar("1103", "SEGUNDO", Val(""), "1", "0", "", 1, 91)
        Assert.Equal("1103", f.ExecuteScalar(Predeterminado))
        Assert.Equal(-1, tipos.Modificar(CStr(primero), "PRIMERO", Val(""), "1", "0", "1102", "", 1, 91))
        Assert.Equal("1102", f.ExecuteScalar(Predeterminado))
        Assert.True(tipos.Eliminar(primero, "1102", "PRIMERO", "", 1, 91))
        Assert.True(tipos.Eliminar(segundo, "1103", "SEGUNDO", "", 1, 91))
    End Sub
End Class
