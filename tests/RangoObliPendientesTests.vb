Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The pending obligations filter (RangoObliPendientes): bank, account, due dates and report
' currency; Mostrar shows InfObliPendientes, the post-dated debits, over the rows of Empresa85.
' On opening it looks up the cheque's debit type, Principal.Tcheque (ElriVo.xml's TipoCh, which
' the start reads): here company 85's.
Public Class RangoObliPendientesTests
    Inherits CierraMensajes

    <Fact>
    Public Sub Mostrar_da_los_cheques_diferidos_de_la_cuenta_que_vencen_en_el_rango()
        Empresa85.Sesion()
        Principal.Tcheque = "2500"
        Empresa85.Sembrar()
        ' Another account of the same bank, with a post-dated cheque of its own.
        Empresa85.Ejecutar("INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2501', 'OTRA CUENTA', 2500, 2500, 85) " &
                           "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                           "VALUES (2503, 85, 2500, 'CTA2501', 2503, '06/03/2026', '20/03/2026', 80000, 1, 'OTRO', 2500, 0, 0)")
        Try
            Using ventana As New RangoObliPendientes
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                Escribir(ventana, "TextBox2", "CTA2500")
                Escribir(ventana, "Fecha1", "01/03/2026")
                Escribir(ventana, "Fecha2", "31/03/2026")
                Pulsar(ventana, "cmdActualiza")
                Dim ds = InformeMostrado()
                Dim fila = Detalle(ds).Single()
                Assert.Equal("2501", fila("Campo1"))
                Assert.Equal("05/03/2026", fila("Campo3"))
                Assert.Equal("10/03/2026", fila("Campo4"))
                Assert.Equal(200000D, CDec(fila("Numero3")))
                Assert.Equal("BANCO VEINTICINCO", fila("Campo10"))
                Dim cab = Cabecera(ds)
                Assert.Equal("CTA2500", cab("Campo3"))
                Assert.Equal("CUENTA VEINTICINCO", cab("Campo4"))
                Assert.Equal("GUARANIES", cab("Campo2"))
                Assert.Empty(Mensajes)
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_cuenta_no_muestra_nada_y_la_pide()
        Empresa85.Sesion()
        Principal.Tcheque = "2500"
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoObliPendientes
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                Pulsar(ventana, "cmdActualiza")
                Assert.Equal("Ingrese una Cuenta", Aviso(ventana))
                Assert.Empty(VentanasDeInforme())
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
