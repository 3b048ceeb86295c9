Imports Xunit

' SentChequeras.Chequera, the chequebooks of an account (no form calls it yet): the lines are a
' grid with the columns of drDetalle, the ranges as the text the grid shows.
Public Class SentChequerasTests
    Inherits CierraMensajes
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly chequeras As New SentChequeras.Chequera

    ''' <summary>
    ''' Each range gives RANGO1, RANGO2 and ULTIMONUMERO in that order, all as text. Every line gets
    ''' cheque type 1101 and an empty NOMREPORT, and a range with fewer than three values throws.
    ''' </summary>
    Private Function Lineas(ByVal ParamArray rangos()() As String) As DataTable
        Dim t As New DataTable
        For Each columna In {"CODTIPOCHEQUE", "RANGO1", "RANGO2", "ULTIMONUMERO", "NOMREPORT"}
            t.Columns.Add(columna)
        Next
        For Each rango In rangos
            t.Rows.Add("1101", rango(0), rango(1), rango(2), "")
        Next
        Return t
    End Function

    <Fact>
    Public Sub Chequera_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        ' Seeds one bank, account, cheque type and voucher under company 1 for the chequebook to
        ' refer to.
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1102, '1102', 'BANCO CHEQUES', 1) " & _
                               "INSERT INTO CUENTABANCARIA (NUMCUENTA, CODBANCO, CODEMPRESA, CODMONEDA, DESCRIPCION) VALUES ('1102-01', 1102, 1, 1, 'CUENTA CHEQUES') " & _
                               "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (1101, '1101', 'CHEQUE AL DIA', 1) " & _
                               "INSERT INTO TIPOCOMPROBANTE (CODCOMPROBANTE, NUMTIPOCOMPRO, DESCOMPROBANTE, CODEMPRESA) VALUES (1101, '1101', 'CHEQUE EMITIDO', 1)"))
        ' A line that the table refuses undoes the lines before it: no chequebook and no audit.
        Assert.False(chequeras.Insertar("1102-01", "1102", 1, 1, Lineas({"1001", "1050", "1000"}, {"1051", "X", "1050"}), "BANCO CHEQUES", "CHEQUE EMITIDO", "1101"))
        ' After the refused insert, the first line, which was valid, is gone as well.
        Assert.Equal("0", f.CONTADOR("NUMCUENTA", "CHEQUERA", "NUMCUENTA = '1102-01'"))
        ' The same valid line, this time alone, goes in.
        Assert.True(chequeras.Insertar("1102-01", "1102", 1, 1, Lineas({"1001", "1050", "1000"}), "BANCO CHEQUES", "CHEQUE EMITIDO", "1101"))
        ' DsRecorrerCodigo lists company 1's chequebooks, and exactly one of them belongs to this
        ' account and bank.
        Assert.Single(chequeras.DsRecorrerCodigo(1).Tables(0).Select("NUMCUENTA = '1102-01' AND CODBANCO = 1102"))
        ' DsRecorrerDescripcion brings the chequebook back with the descriptions of its voucher,
        ' cheque type and account.
        Dim fila = chequeras.DsRecorrerDescripcion("1102-01", 1).Tables(0).Rows(0)
        Assert.Equal("CHEQUE EMITIDO", fila("DESCOMPROBANTE"))
        Assert.Equal("CHEQUE AL DIA", fila("DESTIPOCHEQUE"))
        Assert.Equal("CUENTA CHEQUES", fila("DESCRIPCION"))
        Assert.Equal("1050", fila("RANGO2"))
        ' The grid comes back from drDetalle; a change replaces the account's chequebooks.
        Dim detalle As New DataTable
        detalle.Load(chequeras.drDetalle("1102-01", "1102"))
        For Each columna As DataColumn In detalle.Columns
            ' Columns filled by DataTable.Load can come in read-only, so each one is opened before
            ' rows are edited or added.
            columna.ReadOnly = False
        Next
        detalle.Rows(0)("NOMREPORT") = "Generico"
        ' Adds a second chequebook, range 1051 to 1100 with last number 1050, in the same column
        ' order that drDetalle returns.
        detalle.Rows.Add(detalle.Rows(0)("CODBANCO"), "1101", "1102-01", "1101", "CHEQUE AL DIA", "1051", "1100", "", "1050")
        ' A change that fails on a line leaves the chequebooks as they were.
        detalle.Rows(1)("RANGO1") = "X"
        Assert.False(chequeras.Modificar("1102-01", "1102", 1, 1, detalle, 2, "BANCO CHEQUES", "CHEQUE EMITIDO", "1101"))
        ' The failed change raised exactly one message.
        Assert.Single(Mensajes)
        ' The stored chequebook still has the empty NOMREPORT, so the failed change left nothing
        ' behind.
        Assert.Equal("1", f.CONTADOR("NUMCUENTA", "CHEQUERA", "NUMCUENTA = '1102-01' AND NOMREPORT = ''"))
        detalle.Rows(1)("RANGO1") = "1051"
        Assert.True(chequeras.Modificar("1102-01", "1102", 1, 1, detalle, 2, "BANCO CHEQUES", "CHEQUE EMITIDO", "1101"))
        ' After the good change the first chequebook carries Generico, and both lines have voucher
        ' 1101.
        Assert.Equal("1", f.CONTADOR("NUMCUENTA", "CHEQUERA", "NUMCUENTA = '1102-01' AND NOMREPORT = 'Generico'"))
        Assert.Equal("2", f.CONTADOR("NUMCUENTA", "CHEQUERA", "NUMCUENTA = '1102-01' AND CODCOMPROBANTE = 1101"))
        ' ModificarRPT only adds ranges.
        Assert.True(chequeras.ModificarRPT("1102-01", "1102", 1, 1, Lineas({"1101", "1150", "1100"})))
        ' There are three lines now: ModificarRPT inserted the 1101 to 1150 range beside the two
        ' it left alone.
        Assert.Equal("3", f.CONTADOR("NUMCUENTA", "CHEQUERA", "NUMCUENTA = '1102-01'"))
        ' Eliminar removes every chequebook of the account.
        Assert.True(chequeras.Eliminar("1102-01", "1102", detalle, "BANCO CHEQUES", "CHEQUE EMITIDO", "1102-01", 1, 1))
        Assert.Equal("0", f.CONTADOR("NUMCUENTA", "CHEQUERA", "NUMCUENTA = '1102-01'"))
        ' INSERTAR, MODIFICAR and ELIMINAR each sum to 1, giving 111, so only the insert, change
        ' and delete that succeeded were audited. With no matching rows SUM gives NULL, and the
        ' concatenated text is NULL as well.
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Chequera' AND NUMCODIGO = ' Cuenta = 1102-01' AND USUARIO = 'admin'"))
        ' Removes the rows the test seeded; the chequebooks are already gone.
        Assert.True(f.Insertar("DELETE FROM BANCO WHERE CODBANCO = 1102 DELETE FROM CUENTABANCARIA WHERE NUMCUENTA = '1102-01' " & _
                               "DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE = 1101 DELETE FROM TIPOCOMPROBANTE WHERE CODCOMPROBANTE = 1101"))
    End Sub

    <Fact>
    Public Sub Las_chequeras_de_una_cuenta_no_se_mezclan_con_las_del_mismo_numero_en_otro_banco()
        ' Account number 1104-01 exists under two banks, each with one chequebook: 1 to 50 at bank
        ' 1104 and 501 to 550 at bank 1105.
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1104, '1104', 'BANCO UNO', 1) " & _
                               "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1105, '1105', 'BANCO DOS', 1) " & _
                               "INSERT INTO CUENTABANCARIA (NUMCUENTA, CODBANCO, CODEMPRESA, CODMONEDA, DESCRIPCION) VALUES ('1104-01', 1104, 1, 1, 'EN EL UNO') " & _
                               "INSERT INTO CUENTABANCARIA (NUMCUENTA, CODBANCO, CODEMPRESA, CODMONEDA, DESCRIPCION) VALUES ('1104-01', 1105, 1, 1, 'EN EL DOS') " & _
                               "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (1102, '1102', 'CHEQUE AL DIA', 1) " & _
                               "INSERT INTO CHEQUERA (NUMCUENTA, CODBANCO, CODTIPOCHEQUE, RANGO1, RANGO2, ULTIMONUMERO, CODEMPRESA) VALUES ('1104-01', 1104, 1102, 1, 50, 0, 1) " & _
                               "INSERT INTO CHEQUERA (NUMCUENTA, CODBANCO, CODTIPOCHEQUE, RANGO1, RANGO2, ULTIMONUMERO, CODEMPRESA) VALUES ('1104-01', 1105, 1102, 501, 550, 500, 1)"))
        ' The lines of the account at one bank, which Modificar puts back under that bank.
        Dim detalle As New DataTable
        ' drDetalle, keyed by account and bank, returns only bank 1104's chequebook.
        detalle.Load(chequeras.drDetalle("1104-01", "1104"))
        Assert.Equal("1", Assert.Single(detalle.Rows)("RANGO1"))
        ' One row for each chequebook of the number, each with its own account's description.
        Dim filas = chequeras.DsRecorrerDescripcion("1104-01", 1).Tables(0)
        ' DsRecorrerDescripcion, keyed by the account number alone, returns both chequebooks, each
        ' joined to the account of its own bank.
        Assert.Equal(2, filas.Rows.Count)
        Assert.Equal("EN EL UNO", Assert.Single(filas.Select("CODBANCO = 1104"))("DESCRIPCION"))
        ' Deletes the chequebooks before the accounts, banks and cheque type they refer to.
        Assert.True(f.Insertar("DELETE FROM CHEQUERA WHERE NUMCUENTA = '1104-01' DELETE FROM CUENTABANCARIA WHERE NUMCUENTA = '1104-01' " & _
                               "DELETE FROM BANCO WHERE CODBANCO IN (1104, 1105) DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE = 1102"))
    End Sub
End Class
