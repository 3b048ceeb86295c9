Imports System.Windows.Forms
Imports Xunit
Imports Bancos.Tests.Empresa85

' The deposits by collector filter (ResumenDepositosRealizadosRecaudador): bank, accounts,
' collectors, dates, closing and report currency; Mostrar shows the summary and Mostrar Planilla
' the sheet (InfResumenDepositosRealizadosRecaudador(Planilla)) over the rows of Empresa85, whose
' deposits the collector R25 recorded, and who closed the cash on 15/03.
Public Class ResumenDepositosRealizadosRecaudadorTests

    ''' <summary>
    ''' Adds to Empresa85's rows the collector R25 (code 2500) and a cash closing by user 2500 on
    ''' 15/03. It also sets every company 85 credit to user 2500, so all of its deposits count as
    ''' R25's.
    ''' </summary>
    Private Sub Sembrar()
        Empresa85.Sembrar()
        Empresa85.Ejecutar("INSERT INTO USUARIOCAUDALES (CODUSUARIOCAUDALES, NUMUSUARIOCAUDALES, DESUSUARIOCAUDALES, CODEMPRESA) VALUES (2500, 'R25', 'JOSE COBRADOR', 85) " &
                           "INSERT INTO CAJACIERRE (NUMCIERRE, CODUSUARIO, FECCIERRE, CODEMPRESA) VALUES (2500, 2500, '15/03/2026', 85) " &
                           "UPDATE CREDITOS SET CODUSUARIO = 2500 WHERE CODEMPRESA = 85")
    End Sub

    ' The filter of March, bank B25 and the collector R25, as the user fills it.
    Private Shared Sub Filtrar(ByVal ventana As Form)
        ' TextBox2 and TextBox3 are the from and to collectors; giving R25 in both makes a range
        ' of one.
        Escribir(ventana, "TextBox1", "B25")
        Escribir(ventana, "TextBox2", "R25")
        Escribir(ventana, "TextBox3", "R25")
        Escribir(ventana, "Fecha1", "01/03/2026")
        Escribir(ventana, "Fecha2", "31/03/2026")
    End Sub

    <Fact>
    Public Sub Mostrar_suma_los_depositos_del_recaudador_por_dia_con_su_cierre()
        Empresa85.Sesion()
        Sembrar()
        Try
            Using ventana As New ResumenDepositosRealizadosRecaudador
                ventana.Show()
                Filtrar(ventana)
                ' cmdActualiza gives the summary by day, while Button1 in the next test gives the
                ' sheet.
                Pulsar(ventana, "cmdActualiza")
                Dim ds = InformeMostrado()
                ' There is a single row, for the day of the closing, 15/03, with the collector's
                ' name.
                Dim fila = Detalle(ds).Single()
                Assert.Equal("BANCO VEINTICINCO", fila("Campo1"))
                Assert.Equal("15/03/2026", fila("Campo4"))
                Assert.Equal("JOSE COBRADOR", fila("Campo6"))
                ' The two parts add up to the total: 400.000 plus 100.000 is 500.000.
                Assert.Equal(400000D, CDec(fila("Numero1")))
                Assert.Equal(100000D, CDec(fila("Numero2")))
                Assert.Equal(500000D, CDec(fila("Numero3")))
                ' Numero5 shows 2500, the value seeded both as the closing number and as its user.
                Assert.Equal(2500D, CDec(fila("Numero5")))
                Dim cab = Cabecera(ds)
                Assert.Equal("R25", cab("Campo6"))
                Assert.Equal("JOSE COBRADOR", cab("Campo7"))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Mostrar_Planilla_da_cada_deposito_del_recaudador()
        Empresa85.Sesion()
        Sembrar()
        Try
            Using ventana As New ResumenDepositosRealizadosRecaudador
                ventana.Show()
                Filtrar(ventana)
                Pulsar(ventana, "Button1")
                ' The sheet lists the deposit itself, number 7501 into CTA2500, rather than the
                ' day's sum.
                Dim fila = Detalle(InformeMostrado()).Single()
                Assert.Equal("R25", fila("Campo1"))
                Assert.Equal("CTA2500", fila("Campo4"))
                Assert.Equal("7501", fila("Campo6"))
                Assert.Equal("COBRANZAS", fila("Campo7"))
                Assert.Equal(500000D, CDec(fila("Numero3")))
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_hasta_menor_que_el_desde_no_muestra_nada()
        Empresa85.Sesion()
        Sembrar()
        Try
            Using ventana As New ResumenDepositosRealizadosRecaudador
                ventana.Show()
                ' R20 sorts before R25, so the to collector is below the from one. Mostrar stops
                ' with the warning and opens no report.
                Escribir(ventana, "TextBox2", "R25")
                Escribir(ventana, "TextBox3", "R20")
                Pulsar(ventana, "cmdActualiza")
                Assert.Equal("El Hasta no puede ser menor al desde. Favor Verifique..", Aviso(ventana))
                Assert.Empty(VentanasDeInforme())
            End Using
        Finally
            Empresa85.Borrar()
        End Try
    End Sub
End Class
