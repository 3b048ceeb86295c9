Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The statement filter (RangoExtractoCuentas): bank, account, due dates and report currency;
' Mostrar shows the account's statement (InfExtractoCuentas) over the rows of Empresa85.
Public Class RangoExtractoCuentasTests

    <Fact>
    Public Sub Mostrar_da_los_movimientos_de_la_cuenta_con_el_saldo_que_arrastra()
        ' The session for company 85 is opened before its rows are seeded, and Borrar in the
        ' Finally removes those rows even when an assertion fails.
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoExtractoCuentas
                ventana.Show()
                ' The default currency (guaraníes) is already chosen.
                Assert.Equal("GUARANIES", Hijo(Of Label)(ventana, "Label12").Text)
                Escribir(ventana, "TextBox1", "B25")
                Escribir(ventana, "TextBox2", "CTA2500")
                Escribir(ventana, "Fecha1", "01/03/2026")
                Escribir(ventana, "Fecha2", "31/03/2026")
                Hijo(Of Button)(ventana, "cmdActualiza").PerformClick()
                Dim ds = InformeMostrado()
                Dim filas = Detalle(ds)
                ' There are three rows: the balance carried into the range first, then two
                ' movements, each with the balance left after it.
                Assert.Equal(3, filas.Length)
                Assert.Equal(700000D, CDec(filas(0)("Numero4")))
                Assert.Equal("JUAN PEREZ", filas(1)("Campo4"))
                ' Worked through: 700.000 carried in, less JUAN PEREZ's cheque of 200.000, leaves
                ' 500.000. The COBRANZAS deposit then takes it to 1.000.000, so that deposit is
                ' 500.000.
                Assert.Equal(200000D, CDec(filas(1)("Numero10")))
                Assert.Equal(500000D, CDec(filas(1)("Numero2")))
                Assert.Equal("COBRANZAS", filas(2)("Campo3"))
                Assert.Equal(1000000D, CDec(filas(2)("Numero2")))
                ' The header takes the bank, the account and the report currency from the filter.
                Dim cab = Cabecera(ds)
                Assert.Equal("BANCO VEINTICINCO", cab("Campo3"))
                Assert.Equal("CUENTA VEINTICINCO", cab("Campo5"))
                Assert.Equal("GUARANIES", cab("Campo6"))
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
            Using ventana As New RangoExtractoCuentas
                ventana.Show()
                ' Only the account is filled. The empty bank stops Mostrar before any report
                ' window opens.
                Escribir(ventana, "TextBox2", "CTA2500")
                Hijo(Of Button)(ventana, "cmdActualiza").PerformClick()
                Assert.Equal("Debe ingresar un banco..verifique..!", Aviso(ventana))
                Assert.Empty(VentanasDeInforme())
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
