Imports Xunit

' SentMoneda.Moneda (its Moneda form is not in the tree): company as text, the default flag and
' decimals as numbers; and the currency data and exchange rates that Funcion reads for the forms.
Public Class SentMonedaTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly monedas As New SentMoneda.Moneda

    <Fact>
    Public Sub Moneda_se_inserta_recorre_modifica_y_borra_con_su_auditoria()
        ' An insert that the table refuses leaves no row and no audit.
        Assert.Equal(0, monedas.Insertar(0, 1, "1", "1101", New String("X"c, 61), 0, 2, "R$"))
        Assert.Equal("0", f.CONTADOR("CODMONEDA", "MONEDA", "NUMMONEDA = '1101'"))
        Dim codigo As Integer = monedas.Insertar(0, 1, "1", "1101", "REAL", 0, 2, "R$")
        Assert.NotEqual(0, codigo)
        Assert.Single(monedas.DsRecorrerCodigo(1).Tables(0).Select("CODMONEDA = " & codigo))
        Assert.True(monedas.Modificar(codigo, 1, "1", "1101", "REAL BRASILEÑO", 0, 2, "BRL"))
        Dim fila = monedas.DsRecorrerDescripcion(codigo, 1).Tables(0).Rows(0)
        Assert.Equal("1101", fila("NUMMONEDA"))
        Assert.Equal("REAL BRASILEÑO", fila("DESMONEDA"))
        Assert.Equal("BRL", fila("SIMBOLO"))
        Assert.Equal(2, CInt(fila("DECIMALES")))
        Assert.True(monedas.Eliminar(CStr(codigo), "1101", "REAL BRASILEÑO", 1, 1))
        Assert.Equal("0", f.CONTADOR("CODMONEDA", "MONEDA", "NUMMONEDA = '1101'"))
        Assert.Equal("111", f.ExecuteScalar("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) " & _
                                            "FROM AUDITORIATABLAS WHERE TABLA = 'Moneda' AND NUMCODIGO = '1101' AND USUARIO = 'admin'"))
    End Sub

    <Fact>
    Public Sub La_moneda_predeterminada_y_las_cotizaciones_que_leen_los_formularios()
        Dim local As Integer = monedas.Insertar(0, 1, "91", "1102", "GUARANI", 1, 0, "Gs")
        Dim euro As Integer = monedas.Insertar(0, 1, "91", "1103", "EURO", 1, 2, "EUR")
        ' The last currency saved as default is the company's only default.
        Dim predeterminada = f.Moneda_Predeterminada(91).Tables(0)
        Assert.Single(predeterminada.Rows)
        Assert.Equal("EURO", predeterminada.Rows(0)("DESMONEDA"))
        ' The rates in force on a day are those of the last date up to it.
        Assert.True(f.Insertar("INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (91, " & local & ", " & euro & ") " & _
                               "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (91, " & euro & ", '20261201', 8000, 7900) " & _
                               "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (91, " & euro & ", '20261220', 8100, 8000)"))
        Dim cotizacion = f.Moneda_Cotizacion(91, local, "15/12/2026").Tables(0).Rows(0)
        Assert.Equal("GUARANI", cotizacion("DesMoneda1"))
        Assert.Equal("EURO", cotizacion("Desmoneda2"))
        Assert.Equal("EUR", cotizacion("SimMoneda2"))
        Assert.Equal(8000D, CDec(cotizacion("Cotizacion2Venta")))
        Assert.Equal(7900D, CDec(cotizacion("Cotizacion2Compra")))
        Assert.Equal(0D, CDec(cotizacion("Cotizacion1Venta")))
        Assert.True(f.Insertar("DELETE FROM COTIZACION WHERE CODEMPRESA = 91 DELETE FROM CONFIGURACION WHERE CODEMPRESA = 91"))
        Assert.True(monedas.Eliminar(CStr(local), "1102", "GUARANI", 1, 91))
        Assert.True(monedas.Eliminar(CStr(euro), "1103", "EURO", 1, 91))
    End Sub
End Class
