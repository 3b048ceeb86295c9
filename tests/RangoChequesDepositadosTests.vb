Imports System.Windows.Forms
Imports Xunit

' "Detalle de Depósitos Realizados" (RangoChequesDepositados) on company 86: the deposits into
' account CTA2601 on 15/03/2026, each followed by the received cheques it took.
Public Class RangoChequesDepositadosTests
    Inherits CierraMensajes

    ''' <summary>
    ''' Runs the cleanup and seeding batches for company 86.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion

    Private Sub Limpiar()
        ' Deletions go from dependent rows to the ones they refer to, with MONEDA last.
        ' CREDITOSCHEQUE is deleted by credit codes because its rows, as inserted, carry no
        ' CODEMPRESA.
        Assert.True(f.Insertar("DELETE FROM CHEQUERECIBIDO WHERE CODEMPRESA = 86 DELETE FROM CREDITOSCHEQUE WHERE CODCREDITO IN (2601, 2602, 2603) " &
                               "DELETE FROM CREDITOS WHERE CODEMPRESA = 86 DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 86 " &
                               "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 86 DELETE FROM BANCO WHERE CODEMPRESA = 86 " &
                               "DELETE FROM CONFIGURACION WHERE CODEMPRESA = 86 DELETE FROM MONEDA WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Muestra_los_depositos_de_la_cuenta_y_el_dia_con_sus_cheques()
        ' Cleans before seeding as well, so rows from an interrupted run do not collide with the
        ' inserts.
        Limpiar()
        Principal.EmpCodigo = 86
        Principal.EmpDescripcion = "EMPRESA 86"
        ' Created before Try so the Finally block can close it.
        Dim ventana As New RangoChequesDepositados
        Try
            ' Deposit 2601 is on 15/03 with IMPORTE 400000 and EFECTIVO 100000, and took cheque
            ' CH-2601 from bank B2602. Deposit 2602 is on 16/03, outside the day asked for.
            Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, PRIORIDAD, DECIMALES) VALUES (2601, 86, 'M26', 'GUARANIES 86', 1, 0) " &
                "INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (86, 2601, 2601) " &
                "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2601, 'B2601', 'BANCO 2601', 86) " &
                "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2602, 'B2602', 'BANCO DEL CLIENTE', 86) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2601', 'CUENTA 2601', 2601, 2601, 86) " &
                "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (2601, 'DEP', 'DEPOSITO', 86) " &
                "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                "VALUES (2601, 86, 2601, 'CTA2601', 2601, '15/03/2026', 400000, 100000, 1, 2601, 2601, 'COBRANZAS') " &
                "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO, COTIZACION1, CODTIPOCREDITO, CODMONEDA, DETALLE) " &
                "VALUES (2602, 86, 2601, 'CTA2601', 2602, '16/03/2026', 0, 250000, 1, 2601, 2601, 'VENTAS') " &
                "INSERT INTO CREDITOSCHEQUE (CODCREDITO, NUMCHEQUE, CODBANCO) VALUES (2601, 'CH-2601', 2602) " &
                "INSERT INTO CHEQUERECIBIDO (NUMCHEQUE, CODBANCO, LIBRADOR, FECHAVCTO, IMPORTE, CODEMPRESA) VALUES ('CH-2601', 2602, 'CLIENTE SA', '14/03/2026', 400000, 86)"))
            ventana.Show()
            ' The fourth argument names the next field, so each value is entered and then left, as
            ' when tabbing through the form.
            Escribir(ventana, "TextBox1", "B2601", "TextBox2")
            Escribir(ventana, "TextBox2", "CTA2601", "Fecha1")
            Escribir(ventana, "Fecha1", "15/03/2026", "Fecha2")
            Escribir(ventana, "Fecha2", "15/03/2026", "TextBox3")
            Escribir(ventana, "TextBox3", "DEP", "TextBox4")
            ' Typing DEP resolves the credit type and shows its description.
            Assert.Equal("DEPOSITO", Control(ventana, "Label4").Text)
            Pulsar(ventana, "cmdActualiza")
            ' Each detail row becomes "Campo2 Campo7 Numero5", that is deposit, cheque and amount.
            Dim filas = Informe("Detalle").Rows.Cast(Of DataRow)().Select(Function(r) r("Campo2") & " " & r("Campo7") & " " & CDec(r("Numero5"))).ToArray()
            ' The deposit row has no cheque number, hence the double space, and its cheque follows
            ' it. Both rows carry 500000, which is IMPORTE 400000 plus EFECTIVO 100000.
            Assert.Equal({"2601  500000", "2601 CH-2601 500000"}, filas)
            Assert.Equal("DEP", Informe("Cabecera").Rows(0)("Campo3"))
        Finally
            ' Report windows are closed first, then the filter window, then the seeded rows.
            CerrarInformes()
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
