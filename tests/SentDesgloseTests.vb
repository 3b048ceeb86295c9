Imports Xunit

' SentDesglose.SentDesglose, the banknote denominations (its Billetes form is not in the tree):
' amount and currency as the text the boxes hold.
Public Class SentDesgloseTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly billetes As New SentDesglose.SentDesglose

    <Fact>
    Public Sub Billete_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        Dim codigo As Integer = billetes.Insertar("1101", "CIEN MIL", "100000", "1", 1, 1)
        Assert.NotEqual(0, codigo)
        Assert.Single(billetes.DsRecorrerCodigo(1).Tables(0).Select("codbillete = " & codigo))
        ' A change that the table refuses leaves the row and the audit as they were.
        Assert.False(billetes.Modificar("1101", New String("X"c, 61), "100000", "1", 1, 1))
        Assert.True(billetes.Modificar("1101", "CINCUENTA MIL", "50000", "1", 1, 1))
        Dim fila = billetes.DsRecorrerDescripcion(codigo, 1).Tables(0).Rows(0)
        Assert.Equal("CINCUENTA MIL", fila("DESBILLETE"))
        Assert.Equal("50000.00", fila("IMPORTE"))
        Assert.Equal("GUARANIES", fila("DESMONEDA"))
        Assert.True(billetes.Eliminar(codigo, "1101", "CINCUENTA MIL", 1, 1))
        Assert.Equal("0", f.CONTADOR("CODBILLETE", "BILLETES", "NUMBILLETE = '1101'"))
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Denominación de Billetes' AND NUMCODIGO = '1101' AND USUARIO = 'admin'"))
    End Sub

    ' On a machine whose culture writes the date otherwise (ko-KR: "2026-12-17 오후 3:30:00"), the
    ' denominations are still saved and deleted.
    <Fact>
    Public Sub Billete_se_inserta_y_borra_con_otra_cultura_en_la_maquina()
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ko-KR")
        Try
            Dim codigo As Integer = billetes.Insertar("1102", "DIEZ MIL", "10000", "1", 1, 1)
            Assert.NotEqual(0, codigo)
            Assert.True(billetes.Eliminar(codigo, "1102", "DIEZ MIL", 1, 1))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
        End Try
    End Sub
End Class
