Imports System.Reflection
Imports Xunit

' SentDetallePc.DetPc: the document ranges and printers of a workstation, as the Pc form keeps
' them, and the printer lookup (Ultimo) that the cheque prints of ConciCheque, DesConciCheque and
' debitos make.
Public Class SentDetallePcTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly detPc As New SentDetallePc.DetPc

    <Fact>
    Public Sub Rango_de_una_maquina_se_graba_modifica_lista_y_borra()
        Assert.True(f.Insertar("INSERT INTO TIPOCOMPROBANTE (CODCOMPROBANTE, CODEMPRESA, NUMTIPOCOMPRO, DESCOMPROBANTE) VALUES (1201, 1, 'CH1201', 'CHEQUE 1201')"))
        ' GrabarDetPc: a new range is inserted, a known one modified.
        Assert.False(detPc.ExisteDetPc("10.0.0.12", 1, 1, 1201))
        Assert.True(detPc.Insertar(1, 1, "10.0.0.12", 1201, CLng("1"), CLng("500"), "EPSON LX", 1))
        Assert.True(detPc.ExisteDetPc("10.0.0.12", 1, 1, 1201))
        Assert.True(detPc.ModificarUltimo(1, 1, "10.0.0.12", 1201, 40))
        Assert.True(detPc.Modificar(1, 1, "10.0.0.12", 1201, CLng("501"), CLng("1000"), "EPSON FX", 1))
        Dim filas = detPc.CargarDetPc(1, "10.0.0.12", 1).Tables("Table").Rows
        Assert.Equal(1, filas.Count)
        Assert.Equal("CH1201", filas(0)("NUMTIPOCOMPRO"))
        Assert.Equal("EPSON FX", filas(0)("IMPRESORA"))
        Assert.Equal(1000L, CLng(filas(0)("RANGO2")))
        Assert.Equal(501L, CLng(filas(0)("ULTIMO")))
        ' A workstation whose IP does not fit its column is not saved.
        Assert.False(detPc.Insertar(1, 1, New String("9"c, 31), 1201, 1, 500, "EPSON LX", 1))
        Assert.True(detPc.Eliminar(1, 1, "10.0.0.12", 1201))
        Assert.Equal("0", f.CONTADOR("*", "DETPC", "CODCOMPROBANTE = 1201"))
        Assert.True(f.Insertar("DELETE FROM TIPOCOMPROBANTE WHERE CODCOMPROBANTE = 1201"))
    End Sub

    <Fact>
    Public Sub Ultimo_da_la_impresora_de_la_maquina_y_ninguna_a_otra()
        Assert.True(detPc.Insertar(1, 1, "10.0.0.13", 1202, 1, 500, "EPSON LX", 1))
        Dim dr = detPc.Ultimo(1202, "10.0.0.13", 1, 1)
        Assert.True(dr.Read())
        Assert.Equal("EPSON LX", dr("impresora"))
        Assert.Equal(1L, CLng(dr("ULTIMO")))
        dr.Close()
        ' The callers close the reader only: that closes its connection too.
        Assert.Equal(ConnectionState.Closed, CType(GetType(SentDetallePc.DetPc).GetField("cnn", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(detPc), SqlClient.SqlConnection).State)
        dr = detPc.Ultimo(1202, "10.0.0.14", 1, 1)
        Assert.False(dr.Read())
        dr.Close()
        Assert.True(detPc.Eliminar(1, 1, "10.0.0.13", 1202))
    End Sub
End Class
