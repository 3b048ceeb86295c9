Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The filter of what is not reconciled (RangoNoConcBancaria): bank, account and dates; Mostrar
' shows InfConcBancaria's unreconciled movements over the rows of Empresa85.
Public Class RangoNoConcBancariaTests

    <Fact>
    Public Sub Mostrar_da_lo_que_falta_conciliar()
        ' Borrar in the Finally removes company 85's seeded rows however the test ends.
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoNoConcBancaria
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                Escribir(ventana, "TextBox2", "CTA2500")
                Escribir(ventana, "Fecha1", "01/03/2026")
                Escribir(ventana, "Fecha2", "31/03/2026")
                Pulsar(ventana, "cmdActualiza")
                Dim filas = Detalle(InformeMostrado())
                ' There are two rows. The first, dated 10/03, is the 200.000 cheque with 500.000
                ' as the balance after it, marked NO Conciliado; the second is the one whose
                ' Campo5 is 3.
                Assert.Equal(2, filas.Length)
                Assert.Equal("1", filas(0)("Campo5"))
                Assert.Equal("10/03/2026", filas(0)("Campo1"))
                Assert.Equal(200000D, CDec(filas(0)("Numero10")))
                Assert.Equal(500000D, CDec(filas(0)("Numero2")))
                Assert.Equal("NO Conciliado", filas(0)("Campo11"))
                Assert.Equal("3", filas(1)("Campo5"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_banco_no_muestra_nada_y_lo_pide()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoNoConcBancaria
                ventana.Show()
                ' The account is given without a bank. The check on the bank stops Mostrar, so no
                ' report window is opened.
                Escribir(ventana, "TextBox2", "CTA2500")
                Pulsar(ventana, "cmdActualiza")
                Assert.Equal("Ingrese un banco", Aviso(ventana))
                Assert.Empty(VentanasDeInforme())
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
