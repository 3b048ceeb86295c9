Imports System.Windows.Forms
Imports Xunit

' "Conciliación de Cheques": browses company 84's cheques not yet reconciled, sets the
' reconciliation date of the one shown, lists the debits and prints the cheque. The cheque: 2400
' of account CTA-2400 (bank 2400), debit type 2400 numbered "1" (ElriVo.xml's TipoCh, a cheque),
' whose chequebook has voucher type 2401.
Public Class ConciChequeTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' If Insertar returns False, the test fails with the SQL itself as the message, which points
    ''' to the statement that failed.
    ''' </summary>
    Private Sub Ejecutar(ByVal sql As String)
        Assert.True(f.Insertar(sql), sql)
    End Sub

    ''' <summary>
    ''' Deletes in the reverse order of Sembrar's inserts: printer rows, chequebooks and debits
    ''' first, then the types, accounts and bank they refer to, all for company 84.
    ''' </summary>
    Private Sub Borrar()
        Ejecutar("DELETE FROM DETPC WHERE CODEMPRESA = 84 DELETE FROM CHEQUERA WHERE CODEMPRESA = 84 DELETE FROM DEBITOS WHERE CODEMPRESA = 84 " &
                 "DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 84 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 84 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 84 DELETE FROM BANCO WHERE CODEMPRESA = 84")
    End Sub

    ''' <summary>
    ''' Starts with Borrar so that leftovers of a failed run cannot collide with these keys. The
    ''' single debit has DEBITADO 0, ANULADO 0 and no FECHACONCILIACION, so it is the one the screen
    ''' shows.
    ''' </summary>
    Private Sub Sembrar()
        Borrar()
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2400, 'B2400', 'BANCO 2400', 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA-2400', 'CUENTA 2400', 2400, 1, 84) " &
                 "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (2400, '1', 'CHEQUE 84', 1, 84) " &
                 "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (2400, '2400', 'AL DIA 84', 84) " &
                 "INSERT INTO CHEQUERA (CODBANCO, NUMCUENTA, CODTIPOCHEQUE, CODCOMPROBANTE, NOMREPORT, CODEMPRESA) VALUES (2400, 'CTA-2400', 2400, 2401, 'CheGenerico', 84) " &
                 "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, COTIZACION2, NOMBREBENE, NUMCEDULA, " &
                 "CODTIPODEBITO, CODTIPOCHEQUE, CODUSUARIO, DEBITADO, ANULADO) " &
                 "VALUES (2400, 84, 2400, 'CTA-2400', 2400, '05/03/2026', '05/04/2026', 150000, 1, 1, 'JUAN PEREZ', '2400', 2400, 2400, 1, 0, 0)")
    End Sub

    ''' <summary>
    ''' The company description feeds the report header, and the IP is what the print test's DETPC
    ''' row matches.
    ''' </summary>
    Private Function Abrir() As ConciCheque
        Principal.EmpCodigo = 84
        Principal.EmpDescripcion = "EMPRESA 84"
        Principal.IpMaquina = "10.0.0.84"
        Dim ventana As New ConciCheque
        ventana.Show()
        Return ventana
    End Function

    <Fact>
    Public Sub Modificar_y_Grabar_concilian_el_cheque_mostrado_en_la_fecha_dada()
        Sembrar()
        Dim ventana = Abrir()
        Try
            ' The only debit is loaded on opening.
            Assert.Equal("2400", Caja(ventana, "TextBox3").Text)
            Assert.Equal("CTA-2400", Caja(ventana, "TextBox5").Text)
            Pulsar(ventana, "cmdModificar")
            Escribir(ventana, "TextBox17", "15/04/2026")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", Aviso(ventana))
            ' "15/04/2026" typed as dd/mm/yyyy is stored as 15 April 2026.
            Assert.Equal(New Date(2026, 4, 15), CDate(f.ExecuteScalar("SELECT FECHACONCILIACION FROM DEBITOS WHERE CODDEBITO = 2400")))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Reporte_muestra_los_debitos_de_la_empresa()
        Sembrar()
        Dim ventana = Abrir()
        Try
            Pulsar(ventana, "cmdReporte")
            Dim ds = Informe()
            Dim fila = Filas(ds).Single()
            Assert.Equal("CTA-2400", fila("Campo1"))
            Assert.Equal("CHEQUE 84", fila("Campo2"))
            Assert.Equal("2400", fila("Campo3"))
            Assert.Equal("JUAN PEREZ", fila("Campo11"))
            ' Campo15 is expected to be "admin", a user that Abrir does not set in this file.
            Assert.Equal("admin", fila("Campo15"))
            ' The header table carries the company description that Abrir set.
            Assert.Equal("EMPRESA 84", Filas(ds, "Cabecera").Single()("Campo1"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Imprimir_busca_la_impresora_del_tipo_de_comprobante_de_la_chequera()
        Sembrar()
        ' The workstation's printer for the chequebook's voucher type (2401), not for the debit
        ' type (2400).
        Ejecutar("INSERT INTO DETPC (CODCOMPROBANTE, CODEMPRESA, CODSUCURSAL, IP, IMPRESORA) VALUES (2401, 84, 0, '10.0.0.84', 'IMPRESORA 2400')")
        Principal.SucCodigo = 0
        Dim ventana = Abrir()
        Try
            ' Found: the cheque goes to that printer, which is not installed here, so it is not
            ' printed, and the screen stays open.
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "debi")))
            Assert.Equal("No ha seleccionado una impresora", Aviso(ventana))
            Assert.False(ventana.IsDisposed)
            ' With no printer for it the screen says so and closes.
            Ejecutar("DELETE FROM DETPC WHERE CODEMPRESA = 84")
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "debi")))
            Assert.True(ventana.IsDisposed)
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
