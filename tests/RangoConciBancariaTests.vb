Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The reconciliation summary filter (RangoConciBancaria): bank, account and both dates; Mostrar
' shows InfConciBancaria over the rows of Empresa85.
Public Class RangoConciBancariaTests

    <Fact>
    Public Sub Mostrar_da_los_totales_conciliados_y_lo_pendiente()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoConciBancaria
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                Escribir(ventana, "TextBox2", "CTA2500")
                Escribir(ventana, "Fecha1", "01/03/2026")
                Escribir(ventana, "Fecha2", "31/03/2026")
                Pulsar(ventana, "cmdActualiza")
                Dim ds = InformeMostrado()
                Dim filas = Detalle(ds)
                Assert.Equal(3, filas.Length)
                ' The row with Campo2 "2" carries the reconciled total of 500000.
                Assert.Equal(500000D, CDec(filas.Single(Function(r) CStr(r("Campo2")) = "2")("Numero2")))
                ' The row with Campo2 "4" is the pending item: cheque 2501 to JUAN PEREZ for
                ' 200000.
                Dim pendiente = filas.Single(Function(r) CStr(r("Campo2")) = "4")
                Assert.Equal("2501", pendiente("Campo4"))
                Assert.Equal("JUAN PEREZ", pendiente("Campo5"))
                Assert.Equal(200000D, CDec(pendiente("Numero4")))
                Dim cab = Cabecera(ds)
                ' The header's 700000 equals the 500000 of row "2" plus the pending 200000.
                Assert.Equal(700000D, CDec(cab("Numero1")))
                Assert.Equal("CTA2500", cab("Campo5"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_fecha_desde_no_muestra_nada_y_la_pide()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoConciBancaria
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                Escribir(ventana, "TextBox2", "CTA2500")
                Pulsar(ventana, "cmdActualiza")
                ' Unlike RangoConcBancaria, this filter refuses an empty "desde".
                Assert.Equal("Ingrese fecha desde", Aviso(ventana))
                Assert.Empty(VentanasDeInforme())
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
