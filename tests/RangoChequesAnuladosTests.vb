Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The voided cheques filter (RangoChequesAnulados): bank and account ranges, due dates and report
' currency; Mostrar shows InfRangoChequesAnulados over the rows of Empresa85.
Public Class RangoChequesAnuladosTests

    <Fact>
    Public Sub Mostrar_da_los_cheques_anulados_del_rango()
        ' The session is set up before the rows are seeded; Borrar in the Finally block removes
        ' the seeded rows even when an assertion fails.
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoChequesAnulados
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                ' Both ends of the bank range are B25, so only that bank's cheques qualify.
                Escribir(ventana, "TextBox4", "B25")
                Escribir(ventana, "TextBox2", "CTA2500")
                Escribir(ventana, "Fecha1", "01/03/2026")
                Escribir(ventana, "Fecha2", "31/03/2026")
                Pulsar(ventana, "cmdActualiza")
                Dim ds = InformeMostrado()
                ' Single throws unless exactly one voided cheque falls within the banks, account
                ' and dates entered.
                Dim fila = Detalle(ds).Single()
                Assert.Equal("2502", fila("Campo1"))
                Assert.Equal("ANULADO", fila("Campo2"))
                Assert.Equal(50000D, CDec(fila("Numero1")))
                Assert.Equal("B25", fila("Campo8"))
                Assert.Equal("BANCO VEINTICINCO", fila("Campo11"))
                Dim cab = Cabecera(ds)
                Assert.Equal("B25", cab("Campo9"))
                Assert.Equal("CTA2500", cab("Campo5"))
                Assert.Equal("CUENTA VEINTICINCO", cab("Campo7"))
                ' The header carries the report currency, here GUARANIES.
                Assert.Equal("GUARANIES", cab("Campo11"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_hasta_menor_que_el_desde_no_muestra_nada()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoChequesAnulados
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                ' Compared as text, "B20" comes before "B25", so Hasta is less than Desde.
                Escribir(ventana, "TextBox4", "B20")
                Pulsar(ventana, "cmdActualiza")
                Assert.Equal("El Hasta no puede ser menor al desde. Favor Verifique..", Aviso(ventana))
                ' The check stops Mostrar before any report window is opened.
                Assert.Empty(VentanasDeInforme())
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
