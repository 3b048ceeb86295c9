Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The reconciliation control filter (RangoConcBancaria): bank, account, reconciliation dates and
' the kind of listing; Mostrar shows InfConcBancaria over the rows of Empresa85.
Public Class RangoConcBancariaTests
    Inherits CierraMensajes

    <Fact>
    Public Sub Mostrar_da_la_clase_de_listado_elegida()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoConcBancaria
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                Escribir(ventana, "TextBox2", "CTA2500")
                Escribir(ventana, "Fecha1", "01/03/2026")
                Escribir(ventana, "Fecha2", "31/03/2026")
                ' SelectedItem must equal the item's text exactly for the listing kind to change.
                Hijo(Of ComboBox)(ventana, "FlatComboBox1").SelectedItem = "No Conciliado"
                Pulsar(ventana, "cmdActualiza")
                ' What is not reconciled: the cheque due on 10/03, then the voided one.
                Dim ds = InformeMostrado()
                Dim filas = Detalle(ds)
                Assert.Equal(2, filas.Length)
                Assert.Equal("10/03/2026", filas(0)("Campo1"))
                Assert.Equal(200000D, CDec(filas(0)("Numero10")))
                ' The report writes "NO Conciliado", in a different case from the combo item "No
                ' Conciliado".
                Assert.Equal("NO Conciliado", filas(0)("Campo11"))
                Assert.Equal("CHEQUE ANULADO", filas(1)("Campo3"))
                Assert.Equal("admin", Cabecera(ds)("Campo4"))

                ' The same window is reused: changing the kind and pressing again produces a new
                ' report.
                Hijo(Of ComboBox)(ventana, "FlatComboBox1").SelectedItem = "Conciliado"
                Pulsar(ventana, "cmdActualiza")
                filas = Detalle(InformeMostrado())
                ' Campo1 is converted with CDate so the check does not depend on how the date is
                ' formatted.
                Assert.Equal(New Date(2026, 3, 20), CDate(filas(0)("Campo1")))
                Assert.Equal(500000D, CDec(filas(0)("Numero3")))
                Assert.Equal("Conciliado", filas(0)("Campo11"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_cuenta_no_muestra_nada_y_la_pide()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoConcBancaria
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                Pulsar(ventana, "cmdActualiza")
                ' A bank without an account is refused before any report is built.
                Assert.Equal("Ingrese una Cuenta", Aviso(ventana))
                Assert.Empty(VentanasDeInforme())
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_fecha_desde_lista_desde_el_principio()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoConcBancaria
                ventana.Show()
                Escribir(ventana, "TextBox1", "B25")
                Escribir(ventana, "TextBox2", "CTA2500")
                Escribir(ventana, "Fecha2", "31/03/2026")
                Hijo(Of ComboBox)(ventana, "FlatComboBox1").SelectedItem = "Conciliado"
                Pulsar(ventana, "cmdActualiza")
                ' The empty "desde" is SQL Server's 1900-01-01: no opening balance, and what was
                ' reconciled in February too, by reconciliation date; the voided cheque last.
                Dim filas = Detalle(InformeMostrado())
                ' The empty date is accepted without any message.
                Assert.Empty(Mensajes)
                Assert.Equal(4, filas.Length)
                Assert.Equal(New Date(2026, 2, 25), CDate(filas(0)("Campo1")))
                ' With no lower date there is no opening balance, so Numero4 is 0 on the first
                ' row.
                Assert.Equal(0D, CDec(filas(0)("Numero4")))
                Assert.Equal(1000000D, CDec(filas(0)("Numero3")))
                Assert.Equal(300000D, CDec(filas(1)("Numero10")))
                Assert.Equal(1200000D, CDec(filas(2)("Numero2")))
                Assert.Equal("CHEQUE ANULADO", filas(3)("Campo3"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
