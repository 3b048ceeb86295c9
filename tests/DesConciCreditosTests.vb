Imports System.Windows.Forms
Imports Xunit

' "Desconciliación de Depósitos", one at a time: finds one of company 84's reconciled deposits
' and clears its reconciliation date. The deposit: 2400 of account CTA-2400 (bank 2400, numbered
' B2400, which also has AHO-2401), 400.000 in cheques and 100.000 cash on 14/03/2026, reconciled
' on 16/03/2026.
Public Class DesConciCreditosTests
    Inherits CierraMensajes

    ''' <summary>
    ''' Used by the seeding and by the checks that read CREDITOS directly.
    ''' </summary>
    Private ReadOnly f As New Funcion.Funcion

    Private Sub Ejecutar(ByVal sql As String)
        ' A failed statement fails the test, with its SQL as the message.
        Assert.True(f.Insertar(sql), sql)
    End Sub

    Private Sub Borrar()
        ' Deposits and their type are deleted before the accounts and the bank they refer to.
        Ejecutar("DELETE FROM CREDITOS WHERE CODEMPRESA = 84 DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 84 " &
                 "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 84 DELETE FROM BANCO WHERE CODEMPRESA = 84")
    End Sub

    Private Sub Sembrar()
        ' Leftovers from a run that stopped before Finally are cleared first, so the fixed codes
        ' do not collide.
        Borrar()
        ' Bank 2400 gets two accounts, and OTRA-2402 belongs to bank 2401, so the asterisk test
        ' can show that the lookup keeps to the deposit's bank. The deposit is 400.000 in cheques
        ' plus 100.000 in cash.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2400, 'B2400', 'BANCO 2400', 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA-2400', 'CUENTA 2400', 2400, 1, 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('AHO-2401', 'AHORRO 2401', 2400, 1, 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('OTRA-2402', 'DE OTRO BANCO', 2401, 1, 84) " &
                 "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (2400, 'DEP', 'DEPOSITO 84', 84) " &
                 "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, CODMONEDA, CODTIPOCREDITO, NUMDEPOSITO, FECHA, FECHACONCILIACION, NUMCEDULA, IMPORTE, EFECTIVO, " &
                 "COTIZACION1, COTIZACION2, CODUSUARIO, DETALLE) " &
                 "VALUES (2400, 84, 2400, 'CTA-2400', 1, 2400, 2400, '14/03/2026', '16/03/2026', '2400', 400000, 100000, 1, 1, 1, 'COBRANZAS')")
    End Sub

    ''' <summary>
    ''' Every test starts with the deposit already found and shown, so the search and its result are
    ''' asserted here once.
    ''' </summary>
    Private Function Abrir() As DesConciCreditos
        Principal.EmpCodigo = 84
        Principal.EmpDescripcion = "EMPRESA 84"
        Dim ventana As New DesConciCreditos
        ventana.Show()
        ' Buscar, choosing the reconciled deposit 2400 in the search's list.
        Assert.Equal(1, Respondiendo(Of BuscadoresGrilla)(Elegir("2400"), Sub() Pulsar(ventana, "cmdBuscar")))
        Assert.Equal("2400", Caja(ventana, "TextBox3").Text)
        Return ventana
    End Function

    <Fact>
    Public Sub Buscar_Modificar_y_Grabar_quitan_la_conciliacion_del_deposito()
        Sembrar()
        Dim ventana = Abrir()
        Try
            Pulsar(ventana, "cmdModificar")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", Aviso(ventana))
            ' ISNULL returns an empty string only when the reconciliation date is gone; a kept
            ' date would come back as dd/mm/yyyy text.
            Assert.Equal("", f.ExecuteScalar("SELECT ISNULL(CONVERT(VARCHAR(10), FECHACONCILIACION, 103), '') FROM CREDITOS WHERE CODCREDITO = 2400"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Reporte_muestra_los_depositos_de_la_empresa()
        Sembrar()
        Dim ventana = Abrir()
        Try
            Pulsar(ventana, "cmdReporte")
            ' Single requires exactly one report row, which company 84's one seeded deposit
            ' provides.
            Dim fila = Filas(Informe()).Single()
            Assert.Equal("CTA-2400", fila("Campo1"))
            Assert.Equal("2400", fila("Campo4"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Eliminar_no_borra_el_deposito_y_lo_dice()
        Sembrar()
        Dim ventana = Abrir()
        Try
            ' The deletion is confirmed with Yes, yet the row must stay and the screen must report
            ' that.
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro no fue Eliminado", Aviso(ventana))
            ' A count of 1 shows that the deposit was kept.
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM CREDITOS WHERE CODCREDITO = 2400"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Asterisco_en_la_cuenta_elige_entre_las_del_banco_del_deposito()
        Sembrar()
        Dim ventana = Abrir()
        Try
            Dim listadas As New List(Of String)
            ' Elegir records in listadas each code the lookup offers, then picks AHO-2401.
            Assert.Equal(1, Respondiendo(Of BuscarProducto)(Elegir("AHO-2401", listadas), Sub() Tecla(ventana, "TextBox6", "*"c)))
            ' The list is sorted because its order is not under test. OTRA-2402, of bank 2401,
            ' must not appear.
            Assert.Equal({"AHO-2401", "CTA-2400"}, listadas.OrderBy(Function(c) c))
            Assert.Equal("AHO-2401", Caja(ventana, "TextBox6").Text)
            ' Label7 takes the description of the chosen account.
            Assert.Equal("AHORRO 2401", Control(Of Label)(ventana, "Label7").Text)
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
