Imports System.Windows.Forms
Imports Xunit

' "Listado de Cheques Emitidos por Estado": the cheques of a bank account in a date range, those
' still to be debited apart from those debited, on company 84's own bank, account and currency.
Public Class ChequesEmitidosTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Ejecutar(ByVal sql As String)
        ' The statement is passed as the failure message, so a failing seed or cleanup shows which
        ' SQL broke.
        Assert.True(f.Insertar(sql), sql)
    End Sub

    Private Sub Borrar()
        ' Cheques are deleted first, then their types, accounts, bank and finally the currency
        ' setup they depend on.
        Ejecutar("DELETE FROM DEBITOS WHERE CODEMPRESA = 84 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 84 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 84 DELETE FROM BANCO WHERE CODEMPRESA = 84 " &
                 "DELETE FROM COTIZACION WHERE CODEMPRESA = 84 DELETE FROM CONFIGURACION WHERE CODEMPRESA = 84 DELETE FROM MONEDA WHERE CODEMPRESA = 84")
    End Sub

    Private Sub Sembrar()
        Borrar()
        ' Cheque 2400 is not debited and 2401 is. 2402 falls in the next month, outside the range
        ' typed in the test. The currency has a rate of 1 and is the configured default.
        Ejecutar("INSERT INTO MONEDA (CODMONEDA, NUMMONEDA, DESMONEDA, DECIMALES, PRIORIDAD, CODEMPRESA) VALUES (2400, '2400', 'GUARANIES 84', 0, 1, 84) " &
                 "INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (84, 2400, 2400) " &
                 "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (84, 2400, '20260101', 1, 1) " &
                 "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2400, 'B2400', 'BANCO 2400', 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA-2400', 'CUENTA 2400', 2400, 2400, 84) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (2400, 'CH', 'CHEQUE', 1, 84) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (2400, 84, 2400, 'CTA-2400', 2400, '05/03/2026', '05/03/2026', 100000, 1, 'JUAN PEREZ', 2400, 0, 0) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (2401, 84, 2400, 'CTA-2400', 2401, '06/03/2026', '20/04/2026', 200000, 1, 'ANA GOMEZ', 2400, 1, 0) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, NOMBREBENE, CODTIPODEBITO, DEBITADO, ANULADO) " &
                 "VALUES (2402, 84, 2400, 'CTA-2400', 2402, '02/04/2026', '02/04/2026', 300000, 1, 'ABRIL', 2400, 0, 0)")
    End Sub

    <Fact>
    Public Sub Mostrar_da_los_cheques_de_la_cuenta_y_las_fechas_elegidas()
        Sembrar()
        Principal.EmpCodigo = 84
        Principal.EmpDescripcion = "EMPRESA 84"
        Dim ventana As New ChequesEmitidos
        Try
            ventana.Show()
            Escribir(ventana, "TextBox1", "B2400")
            Escribir(ventana, "TextBox2", "CTA-2400")
            Escribir(ventana, "Fecha1", "01/03/2026")
            Escribir(ventana, "Fecha2", "31/03/2026")
            ' The codes typed into the boxes are resolved to the bank and account descriptions
            ' shown in the labels.
            Assert.Equal("BANCO 2400", Control(Of Label)(ventana, "Label18").Text)
            Assert.Equal("CUENTA 2400", Control(Of Label)(ventana, "Label30").Text)
            Pulsar(ventana, "cmdActualiza")
            Dim ds = Informe()
            Dim filas = Ventanas.Filas(ds)
            ' Only the two cheques inside the range are listed. 2402 is left out by its date.
            Assert.Equal(2, filas.Length)
            ' The cheque still to be debited on the left, the debited one on the right.
            Dim porDebitar = filas.Single(Function(r) Not IsDBNull(r("Campo11")))
            Assert.Equal("2400", porDebitar("Campo11"))
            Assert.Equal(100000D, CDec(porDebitar("Numero10")))
            Dim debitado = filas.Single(Function(r) Not IsDBNull(r("Campo13")))
            Assert.Equal("2401", debitado("Campo13"))
            Assert.Equal(200000D, CDec(debitado("Numero3")))
            ' The header repeats the bank number, the account and its description, and the
            ' description of the currency that both the account and CONFIGURACION use.
            Dim cabecera = Ventanas.Filas(ds, "Cabecera").Single()
            Assert.Equal("B2400", cabecera("Campo2"))
            Assert.Equal("CTA-2400", cabecera("Campo3"))
            Assert.Equal("CUENTA 2400", cabecera("Campo4"))
            Assert.Equal("GUARANIES 84", cabecera("Campo5"))
        Finally
            ' Close on a disposed form throws, so it is guarded in case the form is already gone.
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_cuenta_no_muestra_nada_y_la_pide()
        Sembrar()
        Principal.EmpCodigo = 84
        Dim ventana As New ChequesEmitidos
        Try
            ventana.Show()
            Escribir(ventana, "TextBox1", "B2400")
            ' Only the bank is filled in when the report is asked for, with no account.
            Pulsar(ventana, "cmdActualiza")
            ' No report window opens, and the screen's notice asks for the missing account
            ' instead.
            Assert.Empty(Informes())
            Assert.Equal("Ingrese una Cuenta", Aviso(ventana))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
