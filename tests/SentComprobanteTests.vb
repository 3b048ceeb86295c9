Imports Xunit

' SentComprobante.Comprobante (its Comprobante form is not in the tree): company as text, the
' module flags as "1" or "0" check-box values, the ledger account as Val(TxtConta1.Tag).
Public Class SentComprobanteTests
    ''' <summary>
    ''' Comprobantes is shared by the one test below, which creates, reads, changes and deletes type
    ''' number 1101 through it.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly comprobantes As New SentComprobante.Comprobante

    <Fact>
    Public Sub Tipo_de_comprobante_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        ' Seeds ledger account 1103 first, because the new type refers to it by Val("1103") and
        ' its read-back expects that account's number in NUMPLANCUENTA; the account is deleted
        ' again at the end.
        Assert.True(f.Insertar("INSERT INTO PLANCUENTAS (CODPLANCUENTA, CODEMPRESA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE) VALUES (1103, 1, '2.1.1.03', 'PROVEEDORES', 1)"))
        ' An insert that the table refuses leaves no row and no audit.
        Assert.Equal(0, comprobantes.Insertar(1, "1", "1101", New String("X"c, 61), "0", "0", "0", "1", "0", "0", "0", "0", "1", "0", Val("1103"), "PROVEEDORES"))
        ' CONTADOR is expected to give "0" for type number 1101, so the refused insert left no row
        ' behind.
        Assert.Equal("0", f.CONTADOR("CODCOMPROBANTE", "TIPOCOMPROBANTE", "NUMTIPOCOMPRO = '1101'"))
        ' Insertar returns the new CODCOMPROBANTE, or 0 as above when the row is refused, so a
        ' non-zero code is the success signal.
        Dim codigo As Integer = comprobantes.Insertar(1, "1", "1101", "ORDEN DE PAGO", "0", "0", "0", "1", "0", "0", "0", "0", "1", "0", Val("1103"), "PROVEEDORES")
        Assert.NotEqual(0, codigo)
        Assert.Single(comprobantes.DsRecorrerCodigo(1).Tables(0).Select("CODCOMPROBANTE = " & codigo))
        Dim fila = comprobantes.DsRecorrerDescripcion(codigo, 1).Tables(0).Rows(0)
        Assert.Equal("ORDEN DE PAGO", fila("DESCOMPROBANTE"))
        ' Of the ten module flags passed to Insertar, two are "1", and PAGOS and NDEBITO are the
        ' columns read back as 1.
        Assert.Equal(1, CInt(fila("PAGOS")))
        Assert.Equal(1, CInt(fila("NDEBITO")))
        Assert.Equal("2.1.1.03", fila("NUMPLANCUENTA"))
        ' With no ledger account (0) the type keeps none.
        Assert.True(comprobantes.Modificar(codigo, 1, "CHEQUE EMITIDO", "0", "0", "0", "1", "0", "0", "0", "0", "0", "1", Val(""), "1101", "", 1))
        fila = comprobantes.DsRecorrerDescripcion(codigo, 1).Tables(0).Rows(0)
        Assert.Equal("CHEQUE EMITIDO", fila("DESCOMPROBANTE"))
        Assert.Equal(0, CInt(fila("NDEBITO")))
        Assert.Equal(1, CInt(fila("OTROS")))
        Assert.Equal(0D, CDec(fila("codplancuenta")))
        ' Eliminar takes the code as text, with the type number that the audit query below finds
        ' in NUMCODIGO.
        Assert.True(comprobantes.Eliminar(CStr(codigo), "1101", "CHEQUE EMITIDO", "", 1, 1))
        Assert.Equal("0", f.CONTADOR("CODCOMPROBANTE", "TIPOCOMPROBANTE", "NUMTIPOCOMPRO = '1101'"))
        ' Joins the three audit sums as text: "111" means one insert, one modify and one delete
        ' were recorded for type 1101 by admin, so the refused insert added no audit row.
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Tipo de Comprobante' AND NUMCODIGO = '1101' AND USUARIO = 'admin'"))
        Assert.True(f.Insertar("DELETE FROM PLANCUENTAS WHERE CODPLANCUENTA = 1103"))
    End Sub
End Class
