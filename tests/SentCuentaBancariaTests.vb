Imports Xunit

' SentCuentaBancaria.SentCuentaBancaria as the CuentaBancaria form calls it: codes as Val of the
' boxes' tags (0 for no ledger account), the opening date as CDate of the box's text and the
' minimum balance as the amount box's text.
Public Class SentCuentaBancariaTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly cuentas As New SentCuentaBancaria.SentCuentaBancaria

    <Fact>
    Public Sub Cuenta_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        ' Seeds bank 1101, account type 1101 and ledger account 1104; they are deleted again at
        ' the end.
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1101, '1101', 'BANCO CUENTAS', 1) " & _
                               "INSERT INTO TIPOCUENTA (CODTIPOCUENTA, NUMTIPOCUENTA, DESTIPOCUENTA, CODEMPRESA, PRIORIDAD) VALUES (1101, '1101', 'CUENTA CORRIENTE', 1, 0) " & _
                               "INSERT INTO PLANCUENTAS (CODPLANCUENTA, CODEMPRESA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE) VALUES (1104, 1, '1.1.1.04', 'BANCO CUENTAS CTA', 1)"))
        ' Val("") gives 0, so the account is created with no ledger account. The minimum balance
        ' goes in as the text "1.500.000".
        Assert.True(cuentas.Insertar("1101-01", Val("1101"), Val(""), Val("1"), Val("1101"), "CUENTA OPERATIVA", CDate("15/12/2026"), "1.500.000", "CUENTA CORRIENTE", "", 1, 1))
        Assert.Single(cuentas.DsRecorrerCodigo(1).Tables(0).Select("NUMCUENTA = '1101-01' AND codbanco = 1101"))
        Dim fila = cuentas.DsRecorrerDescripcion("1101-01", 1101, 1).Tables(0).Rows(0)
        Assert.Equal("CUENTA CORRIENTE", fila("DESTIPOCUENTA"))
        ' With no ledger account, CODPLANCUENTA reads back as an empty string.
        Assert.Equal("", fila("CODPLANCUENTA"))
        ' Currency code Val("1") reads back as GUARANIES; after the change, code 2 reads back as
        ' DOLARES.
        Assert.Equal("GUARANIES", fila("DESMONEDA"))
        Assert.Equal("BANCO CUENTAS", fila("DESBANCO"))
        Assert.Equal("15/12/2026", fila("FECHAAPERTURA"))
        ' "1.500.000" is stored as 1500000, since the dots are thousands separators.
        Assert.Equal(1500000D, CDec(fila("SALDOMINIMO")))
        ' A change that the table refuses leaves the row and the audit as they were.
        Assert.False(cuentas.Modificar("1101-01", Val("1101"), Val("1104"), Val("2"), Val("1101"), New String("X"c, 61), CDate("01/12/2026"), "2.500", "CUENTA CORRIENTE", "BANCO CUENTAS CTA", 1, 1))
        ' The same change succeeds with a valid description. It sets ledger account 1104, currency
        ' 2, a new opening date, and a minimum balance of "2.500", which reads back as 2500.
        Assert.True(cuentas.Modificar("1101-01", Val("1101"), Val("1104"), Val("2"), Val("1101"), "CUENTA EN DOLARES", CDate("01/12/2026"), "2.500", "CUENTA CORRIENTE", "BANCO CUENTAS CTA", 1, 1))
        fila = cuentas.DsRecorrerDescripcion("1101-01", 1101, 1).Tables(0).Rows(0)
        Assert.Equal("CUENTA EN DOLARES", fila("DESCRIPCION"))
        Assert.Equal("1.1.1.04", fila("NUMPLANCUENTA"))
        Assert.Equal("DOLARES", fila("DESMONEDA"))
        Assert.Equal("01/12/2026", fila("FECHAAPERTURA"))
        Assert.Equal(2500D, CDec(fila("SALDOMINIMO")))
        ' Eliminar takes the account number and bank code, then the account number again with the
        ' descriptive texts.
        Assert.True(cuentas.Eliminar("1101-01", 1101, "1101-01", "CUENTA EN DOLARES", "CUENTA CORRIENTE", "BANCO CUENTAS CTA", 1, 1))
        Assert.Equal("0", f.CONTADOR("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA = '1101-01'"))
        ' "111" means one insert, one modify and one delete audit row, so the refused change added
        ' no modify row.
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Cuenta Bancaria' AND NUMCODIGO = '1101-01' AND USUARIO = 'admin'"))
        Assert.True(f.Insertar("DELETE FROM BANCO WHERE CODBANCO = 1101 DELETE FROM TIPOCUENTA WHERE CODTIPOCUENTA = 1101 DELETE FROM PLANCUENTAS WHERE CODPLANCUENTA = 1104"))
    End Sub
End Class
