Imports System.Windows.Forms
Imports Xunit

' "Distribución de Cheques Emitidos" (RangoDistriCheques) on company 86: of the cheques of account
' CTA2601 issued in March 2026, those of the cheque types asked for.
Public Class RangoDistriChequesTests
    Inherits CierraMensajes

    ''' <summary>
    ''' Runs the cleanup and seeding batches for company 86.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion

    Private Sub Limpiar()
        ' DEBITOS is deleted first because its rows refer to the cheque types, debit type, bank
        ' and account deleted after it.
        Assert.True(f.Insertar("DELETE FROM DEBITOS WHERE CODEMPRESA = 86 DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 86 " &
                               "DELETE FROM TIPODEBITO WHERE CODEMPRESA = 86 DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 86 DELETE FROM BANCO WHERE CODEMPRESA = 86 " &
                               "DELETE FROM CONFIGURACION WHERE CODEMPRESA = 86 DELETE FROM MONEDA WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Muestra_los_cheques_del_tipo_pedido()
        Limpiar()
        Principal.EmpCodigo = 86
        Principal.EmpDescripcion = "EMPRESA 86"
        ' Created before Try so the Finally block can close it.
        Dim ventana As New RangoDistriCheques
        Try
            ' Three cheques: 2601 is type DIA, issued 05/03; 2602 is DIF, issued 06/03 and due
            ' 20/04; 2603 is DIF, issued 06/04 and due 30/04.
            Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, PRIORIDAD, DECIMALES) VALUES (2601, 86, 'M26', 'GUARANIES 86', 1, 0) " &
                "INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (86, 2601, 2601) " &
                "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2601, 'B2601', 'BANCO 2601', 86) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA2601', 'CUENTA 2601', 2601, 2601, 86) " &
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (2601, 'CH', 'CHEQUE', 1, 86) " &
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (2601, 'DIA', 'AL DIA', 86) " &
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (2602, 'DIF', 'DIFERIDO', 86) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) " &
                "VALUES (2601, 86, 2601, 'CTA2601', 2601, '05/03/2026', '05/03/2026', 100000, 1, 'JUAN PEREZ', 2601, 2601, 0, 0) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) " &
                "VALUES (2602, 86, 2601, 'CTA2601', 2602, '06/03/2026', '20/04/2026', 200000, 1, 'PROVEEDORA S.A.', 2601, 2602, 1, 0) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, CODTIPOCHEQUE, DEBITADO, ANULADO) " &
                "VALUES (2603, 86, 2601, 'CTA2601', 2603, '06/04/2026', '30/04/2026', 300000, 1, 'ABRIL', 2601, 2602, 0, 0)"))
            ventana.Show()
            Escribir(ventana, "TextBox1", "B2601", "TextBox2")
            Escribir(ventana, "TextBox2", "CTA2601", "Fecha1")
            Escribir(ventana, "Fecha1", "01/03/2026", "Fecha2")
            Escribir(ventana, "Fecha2", "31/03/2026", "TextBox3")
            Escribir(ventana, "TextBox3", "DIF", "TextBox4")
            ' Both ends of the cheque type range are DIF.
            Escribir(ventana, "TextBox4", "DIF", "cmdActualiza")
            Assert.Equal("DIFERIDO", Control(ventana, "Label6").Text)
            Pulsar(ventana, "cmdActualiza")
            ' Only 2602 qualifies: 2601 has another type, and 2603 was issued in April. The 2602
            ' cheque is kept although it is due in April, so the dates filter by issue date.
            Dim fila = Informe("Detalle").Rows.Cast(Of DataRow)().Single()
            Assert.Equal("2602 PROVEEDORA S.A. 20/04/2026 200000", fila("Campo1") & " " & fila("Campo2") & " " & fila("Campo4") & " " & CDec(fila("Numero1")))
            ' The header names the type asked for, DIFERIDO.
            Assert.Equal("DIFERIDO", Informe("Cabecera").Rows(0)("Campo13"))
        Finally
            CerrarInformes()
            ' Report windows are closed first, then the filter window, then the seeded rows.
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
