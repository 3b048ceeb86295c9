Imports System.Windows.Forms
Imports Xunit

' "Depósitos Realizados por Fecha de Venta": company 84's deposits by the date of the sales they
' hold, for a range of banks, a credit type and a range of sale dates. Deposits 2400 (sales of
' 14/03/2026, 400.000 in cheques and 100.000 cash) and 2401 (sales of 20/03/2026), both of type
' DEP into bank B2400, and 2402 with no sale date.
Public Class DepositoFechaVentaTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Ejecutar(ByVal sql As String)
        Assert.True(f.Insertar(sql), sql)
    End Sub

    Private Sub Borrar()
        ' All of company 84's rows used here are cleared, deposits before the types, banks and
        ' currency.
        Ejecutar("DELETE FROM CREDITOS WHERE CODEMPRESA = 84 DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 84 DELETE FROM BANCO WHERE CODEMPRESA = 84 " &
                 "DELETE FROM COTIZACION WHERE CODEMPRESA = 84 DELETE FROM CONFIGURACION WHERE CODEMPRESA = 84 DELETE FROM MONEDA WHERE CODEMPRESA = 84")
    End Sub

    Private Sub Sembrar()
        Borrar()
        ' {0} is both the code and the deposit number, and {1} is the deposit date. {2} is passed
        ' already quoted, so it can also be a bare NULL. Each deposit totals 400000 + 100000 =
        ' 500000.
        Dim deposito = "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, CODMONEDA, CODTIPOCREDITO, NUMDEPOSITO, FECHA, FECHAVENTA, IMPORTE, EFECTIVO, COTIZACION1, DETALLE) " &
                       "VALUES ({0}, 84, 2400, 'CTA-2400', 2400, 2400, {0}, '{1}', {2}, 400000, 100000, 1, 'COBRANZAS') "
        ' Both configured currencies and the rate, with factor 1, point to currency 2400.
        Ejecutar("INSERT INTO MONEDA (CODMONEDA, NUMMONEDA, DESMONEDA, DECIMALES, PRIORIDAD, CODEMPRESA) VALUES (2400, '2400', 'GUARANIES 84', 0, 1, 84) " &
                 "INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (84, 2400, 2400) " &
                 "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (84, 2400, '20260101', 1, 1) " &
                 "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2400, 'B2400', 'BANCO 2400', 84) " &
                 "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (2400, 'DEP', 'DEPOSITO 84', 84) " &
                 String.Format(deposito, 2400, "15/03/2026", "'14/03/2026'") &
                 String.Format(deposito, 2401, "21/03/2026", "'20/03/2026'") &
                 String.Format(deposito, 2402, "14/03/2026", "NULL"))
    End Sub

    Private Function Abrir() As DepositoFechaVenta
        Principal.EmpCodigo = 84
        Principal.EmpDescripcion = "EMPRESA 84"
        Dim ventana As New DepositoFechaVenta
        ventana.Show()
        ' The bank range runs from B2400 to B2400, with credit type DEP.
        Escribir(ventana, "TextBox1", "B2400")
        Escribir(ventana, "TextBox3", "B2400")
        Escribir(ventana, "TextBox2", "DEP")
        Return ventana
    End Function

    <Fact>
    Public Sub Mostrar_da_los_depositos_de_las_ventas_de_las_fechas_elegidas()
        Sembrar()
        Dim ventana = Abrir()
        Try
            ' The range 14/03 to 14/03 picks only 2400. 2401's sales are of 20/03, and 2402 was
            ' deposited on 14/03 but has no sale date.
            Escribir(ventana, "Fecha1", "14/03/2026")
            Escribir(ventana, "Fecha2", "14/03/2026")
            Pulsar(ventana, "cmdActualiza")
            Dim ds = Informe()
            Dim fila = Filas(ds).Single()
            Assert.Equal("14/03/2026", fila("Campo1"))
            Assert.Equal("2400", fila("Campo2"))
            ' Numero3 adds the cheques and the cash: 400000 + 100000.
            Assert.Equal(500000D, CDec(fila("Numero3")))
            Assert.Equal("B2400", fila("Campo7"))
            Dim cabecera = Filas(ds, "Cabecera").Single()
            Assert.Equal("DEPOSITO 84", cabecera("Campo7"))
            Assert.Equal("GUARANIES 84", cabecera("Campo5"))
            ' The header's Campo14 carries the starting sale date.
            Assert.Equal(New Date(2026, 3, 14), CDate(cabecera("Campo14")))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Con_las_fechas_al_reves_no_muestra_nada()
        Sembrar()
        Dim ventana = Abrir()
        Try
            ' The start is after the end.
            Escribir(ventana, "Fecha1", "20/03/2026")
            Escribir(ventana, "Fecha2", "14/03/2026")
            Pulsar(ventana, "cmdActualiza")
            ' No report is produced.
            Assert.Empty(Informes())
            Assert.Equal("La fecha debe ser mayor", Aviso(ventana))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
