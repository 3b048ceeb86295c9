Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The bank book filter by income and expense (RangoIngEgreso): one or two banks and accounts, dates
' and report currency; Mostrar shows InfRangoIngEgreso over the rows of Empresa85 and, for the
' second bank, a deposit of 300.000 in cash on 16/03 into account CTA2501 of bank B26.
Public Class RangoIngEgresoTests

    <Fact>
    Public Sub Mostrar_da_el_libro_de_cada_cuenta_con_su_saldo()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        ' Adds a second bank B26 with its own account CTA2501 in the same currency 2500. Its only
        ' movement is deposit 8501, all of it in cash (EFECTIVO 300.000, IMPORTE 0).
        Empresa85.Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2501, 'B26', 'BANCO VEINTISEIS', 85) " &
                           "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2501', 'CUENTA VEINTISEIS', 2501, 2500, 85) " &
                           "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                           "VALUES (2502, 85, 2501, 'CTA2501', 8501, '16/03/2026', 0, 300000, 1, 2500, 2500, 'VENTAS')")
        Try
            Using ventana As New RangoIngEgreso
                ventana.Show()
                Escribir(ventana, "txtBanco1", "B25")
                Escribir(ventana, "txtNroCuenta1", "CTA2500")
                Escribir(ventana, "txtBanco2", "B26")
                Escribir(ventana, "txtNroCuenta2", "CTA2501")
                Escribir(ventana, "Fecha1", "01/03/2026")
                Escribir(ventana, "Fecha2", "31/03/2026")
                Pulsar(ventana, "cmdActualiza")
                Dim ds = InformeMostrado()
                Dim filas = Detalle(ds)
                ' There are five rows, one account's block after the other: CTA2500's opening row
                ' and its two movements, then CTA2501's opening row and its deposit.
                Assert.Equal(5, filas.Length)
                Assert.Equal("CTA2500", filas(0)("Campo7"))
                ' CTA2500's balance runs from 700.000, less 200.000 to 500.000, then plus 500.000
                ' to 1.000.000.
                Assert.Equal(700000D, CDec(filas(0)("Numero3")))
                Assert.Equal("JUAN PEREZ", filas(1)("Campo4"))
                Assert.Equal(500000D, CDec(filas(1)("Numero3")))
                Assert.Equal(1000000D, CDec(filas(2)("Numero3")))
                Assert.Equal("CTA2501", filas(3)("Campo7"))
                Assert.Equal("BANCO VEINTISEIS", filas(3)("Campo10"))
                ' CTA2501 has nothing before March, so it opens at 0. The cash deposit of 300.000
                ' takes it to 300.000 even though IMPORTE is 0, so EFECTIVO counts toward the
                ' balance.
                Assert.Equal(0D, CDec(filas(3)("Numero3")))
                Assert.Equal("8501", filas(4)("Campo3"))
                Assert.Equal(300000D, CDec(filas(4)("Numero3")))
                ' The header carries the report currency and both accounts, the second one by
                ' number and by description.
                Dim cab = Cabecera(ds)
                Assert.Equal("GUARANIES", cab("Campo2"))
                Assert.Equal("CUENTA VEINTICINCO", cab("Campo8"))
                Assert.Equal("CTA2501", cab("Campo10"))
                Assert.Equal("CUENTA VEINTISEIS", cab("Campo11"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_segundo_banco_sin_cuenta_no_muestra_nada_y_la_pide()
        Empresa85.Sesion()
        Empresa85.Sembrar()
        Try
            Using ventana As New RangoIngEgreso
                ventana.Show()
                Escribir(ventana, "txtBanco1", "B25")
                Escribir(ventana, "txtNroCuenta1", "CTA2500")
                ' The second bank is given without its account. That missing account is what the
                ' check reports, even though Fecha2 is also left empty.
                Escribir(ventana, "txtBanco2", "B25")
                Escribir(ventana, "Fecha1", "01/03/2026")
                Pulsar(ventana, "cmdActualiza")
                Assert.Equal("Debe ingresar una cuenta para el segundo banco... Verifique...!", Aviso(ventana))
                Assert.Empty(VentanasDeInforme())
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
