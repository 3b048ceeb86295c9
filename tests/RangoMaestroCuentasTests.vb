Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The available funds filter (RangoMaestroCuentas): a range of banks and the report currency with
' its rates; Mostrar shows InfMaestroCuentas, today's balance of each account, over the rows of
' Empresa85 (1.500.000 deposited, 500.000 in cheques that are not voided).
Public Class RangoMaestroCuentasTests

    <Fact>
    Public Sub Mostrar_da_el_saldo_de_cada_cuenta_en_la_moneda_del_informe()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoMaestroCuentas
                ventana.Show()
                ' It opens in the main currency (MONEDA1).
                Assert.Equal("GUARANIES", Hijo(Of Label)(ventana, "Label3").Text)
                Escribir(ventana, "TextBox1", "B25")
                Escribir(ventana, "TextBox2", "B25")
                ' In dollars, at their rate of 7.300.
                Escribir(ventana, "TextBox3", "2")
                Assert.Equal("DOLARES", Hijo(Of Label)(ventana, "Label3").Text)
                Pulsar(ventana, "cmdActualiza")
                Dim ds = InformeMostrado()
                Dim fila = Detalle(ds).Single()
                Assert.Equal("CTA2500", fila("Campo2"))
                Assert.Equal("GUARANIES", fila("Campo4"))
                Assert.Equal(1000000D, CDec(fila("Numero4")))
                Assert.Equal(136.99D, Math.Round(CDec(fila("Numero5")), 2))
                Dim cab = Cabecera(ds)
                Assert.Equal("BANCO VEINTICINCO", cab("Campo4"))
                Assert.Equal("2", cab("Campo2"))
                Assert.Equal("DOLARES", cab("Campo6"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Una_cotizacion_vacia_se_pide()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoMaestroCuentas
                ventana.Show()
                Escribir(ventana, "TextBox3", "2")
                Escribir(ventana, "TxtMoneda2", "")
                Assert.Equal("Debe ingresar una cotizacion..verifique", Aviso(ventana))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
