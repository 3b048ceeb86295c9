Imports Xunit

' SentDesgloseBillete.SentDesgloseBillete, the banknote breakdown slips (its DesgloseBilletes form
' is not in the tree): the lines are the grid that drDetalle fills, with the quantities typed in.
Public Class SentDesgloseBilleteTests
    Inherits CierraMensajes
    ''' <summary>
    ''' f runs raw SQL and counts, desgloses is the class under test, and billetes creates the notes
    ''' that the grid lists.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly desgloses As New SentDesgloseBillete.SentDesgloseBillete
    Private ReadOnly billetes As New SentDesglose.SentDesglose

    <Fact>
    Public Sub Desglose_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1103, '1103', 'BANCO DESGLOSE', 1)"))
        ' Both notes are saved with currency "1", the currency passed to drDetalle and Insertar;
        ' the codes Insertar returns pick the notes' rows out of the grid.
        Dim cien As Integer = billetes.Insertar("1102", "CIEN MIL", "100000", "1", 1, 1)
        Dim cincuenta As Integer = billetes.Insertar("1103", "CINCUENTA MIL", "50000", "1", 1, 1)
        ' The grid lists every note of the currency, with its value and no quantity.
        Dim lineas As New DataTable
        lineas.Load(desgloses.drDetalle("1"))
        ' Cantidad is read-only once it is loaded from the reader, so it is unlocked before the
        ' quantities are typed in.
        lineas.Columns("Cantidad").ReadOnly = False
        Dim linea = lineas.Select("CODBILLETE = " & cien)(0)
        Assert.Equal(100000D, CDec(linea("MONTO")))
        Assert.Equal("CIEN MIL", linea("Desbillete"))
        Assert.Equal(0, CInt(linea("Cantidad")))
        linea("Cantidad") = 3
        ' There are 3 notes of 100000 on the slip, numbered "1101"; "300.000" is the total as the
        ' form shows it.
        Assert.True(desgloses.Insertar("1103-01", "1103", 1, 1, lineas, "1", "1101", "BANCO DESGLOSE", "GUARANIES", "300.000"))
        ' The slip's key is read back by its number, because Insertar returns only True or False.
        Dim codigo = f.ExecuteScalar("SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE NUMDESGLOSE = '1101'")
        Assert.Single(desgloses.DsRecorrerCodigo(1).Tables(0).Select("coddesglose = " & codigo))
        ' The first row is the 100000 line with quantity 3, and its CANTIDAD comes back as text.
        Dim fila = desgloses.DsRecorrerDescripcion(codigo, 1).Tables(0).Rows(0)
        Assert.Equal("3", fila("CANTIDAD"))
        Assert.Equal("CIEN MIL", fila("DESCRI"))
        Assert.Equal("BANCO DESGLOSE", fila("DESBANCO"))
        ' A line left with no quantity fails the change, which leaves the slip as it was.
        linea("Cantidad") = DBNull.Value
        Assert.False(desgloses.Modificar("1103-01", "1103", 1, 1, lineas, "1", "1101", codigo, "BANCO DESGLOSE", "GUARANIES", "0"))
        Assert.Single(Mensajes)
        Assert.Equal("3", f.ExecuteScalar("SELECT CANTIDAD FROM DESGLOSEBILLETEDET WHERE CODDESGLOSE = " & codigo))
        ' For the second change, 0 × 100000 + 4 × 50000 = 200000.
        linea("Cantidad") = 0
        lineas.Select("CODBILLETE = " & cincuenta)(0)("Cantidad") = 4
        Assert.True(desgloses.Modificar("1103-01", "1103", 1, 1, lineas, "1", "1101", codigo, "BANCO DESGLOSE", "GUARANIES", "200.000"))
        ' Read back for editing, the slip lists every note of its currency, those left at 0 too.
        Dim guardadas As New DataTable
        ' Adding CANTIDAD × MONTO over every saved line, the 0 line included, gives 0 + 200000.
        guardadas.Load(desgloses.drDesgloseBillete(codigo))
        Dim total = 0D
        For Each guardada As DataRow In guardadas.Rows
            total += CDec(guardada("CANTIDAD")) * CDec(Val(guardada("MONTO")))
        Next
        Assert.Equal(lineas.Rows.Count, guardadas.Rows.Count)
        ' In this table CODBILLETE is compared as quoted text.
        Assert.Equal(0D, CDec(guardadas.Select("CODBILLETE = '" & cien & "'")(0)("CANTIDAD")))
        Assert.Equal(200000D, total)
        Assert.True(desgloses.Eliminar(codigo, "1101", "BANCO DESGLOSE", "GUARANIES", "200.000", "1103-01", 1, 1))
        ' The delete removes both the detail lines and the header.
        Assert.Equal("0", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETEDET", "CODDESGLOSE = " & codigo))
        Assert.Equal("0", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETE", "CODDESGLOSE = " & codigo))
        ' The three sums are joined as text, so "111" is one insert, one change and one delete;
        ' the failed change added no audit row. NUMCODIGO joins the slip number and the account.
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Desglose de Billetes' AND NUMCODIGO = 'Nro Desglose = 1101 Cuenta = 1103-01' AND USUARIO = 'admin'"))
        ' The notes are removed after the slip, and the bank last.
        Assert.True(billetes.Eliminar(cien, "1102", "CIEN MIL", 1, 1))
        Assert.True(billetes.Eliminar(cincuenta, "1103", "CINCUENTA MIL", 1, 1))
        Assert.True(f.Insertar("DELETE FROM BANCO WHERE CODBANCO = 1103"))
    End Sub
End Class
