Imports System.Windows.Forms
Imports Xunit

' "Cuenta Bancaria": company 84's bank accounts, each with its bank (2400, numbered B2400), type
' (CC), ledger account (11010001 or 11010002) and currency (2400).
Public Class CuentaBancariaTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Ejecutar(ByVal sql As String)
        ' The SQL is also the assert's message, so the failing batch shows in the test output.
        Assert.True(f.Insertar(sql), sql)
    End Sub

    Private Sub Borrar()
        ' Accounts are deleted before the banks, types, ledger accounts and currencies they use.
        ' The table audit rows of company 84 go too.
        Ejecutar("DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 84 DELETE FROM BANCO WHERE CODEMPRESA = 84 DELETE FROM TIPOCUENTA WHERE CODEMPRESA = 84 " &
                 "DELETE FROM PLANCUENTAS WHERE CODEMPRESA = 84 DELETE FROM MONEDA WHERE CODEMPRESA = 84 " &
                 "DELETE FROM AUDITORIATABLAS WHERE EMPRESA = 84")
    End Sub

    Private Sub Sembrar()
        ' Cleared first, so leftover rows of company 84 do not clash with the fixed codes.
        Borrar()
        ' Two ledger accounts are seeded, 2400 (11010001) and 2401 (11010002), so a test can tell
        ' which one an account keeps.
        Ejecutar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2400, 'B2400', 'BANCO 2400', 84) " &
                 "INSERT INTO TIPOCUENTA (CODTIPOCUENTA, NUMTIPOCUENTA, DESTIPOCUENTA, CODEMPRESA) VALUES (2400, 'CC', 'CUENTA CORRIENTE 84', 84) " &
                 "INSERT INTO MONEDA (CODMONEDA, NUMMONEDA, DESMONEDA, DECIMALES, CODEMPRESA) VALUES (2400, '2400', 'GUARANIES 84', 0, 84) " &
                 "INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE, CODEMPRESA) VALUES (2400, '11010001', 'BANCO 2400 CTA CTE', 1, 84) " &
                 "INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE, CODEMPRESA) VALUES (2401, '11010002', 'BANCO 2400 AHORRO', 1, 84)")
    End Sub

    Private Function Abrir() As CuentaBancaria
        ' The company is set before the form is built, so the form sees it from the start.
        Principal.EmpCodigo = 84
        Principal.EmpDescripcion = "EMPRESA 84"
        Principal.UsuCodigo = 1
        Dim ventana As New CuentaBancaria
        ventana.Show()
        Return ventana
    End Function

    <Fact>
    Public Sub Nuevo_y_Grabar_guardan_la_cuenta_y_Eliminar_la_borra()
        Sembrar()
        Dim ventana = Abrir()
        Try
            Pulsar(ventana, "cmdNuevo")
            Escribir(ventana, "TextBox5", "B2400")
            Escribir(ventana, "TextBox7", "2410")
            Escribir(ventana, "TextBox2", "CC")
            ' 11010001 is ledger account 2400.
            Escribir(ventana, "TxtConta1", "11010001")
            Escribir(ventana, "TextBox4", "2400")
            Escribir(ventana, "TextBox6", "CUENTA 2410")
            Escribir(ventana, "TextBox1", "02/01/2026")
            Escribir(ventana, "TxtMoneda1", "500000")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro guardado correctamente", Aviso(ventana))
            ' Bank, type, ledger and currency all come back as 2400. Style 103 gives dd/mm/yyyy,
            ' and the INT cast drops SALDOMINIMO's decimals, so 500000.00 reads 500000.
            Assert.Equal("2400 2400 2400 2400 CUENTA 2410 02/01/2026 500000",
                         f.ExecuteScalar("SELECT CAST(CODBANCO AS VARCHAR(9)) + ' ' + CAST(CODTIPOCUENTA AS VARCHAR(9)) + ' ' + CAST(CODPLANCUENTA AS VARCHAR(9)) + ' ' + " &
                                         "CAST(CODMONEDA AS VARCHAR(9)) + ' ' + DESCRIPCION + ' ' + CONVERT(VARCHAR(10), FECHAAPERTURA, 103) + ' ' + CAST(CAST(SALDOMINIMO AS INT) AS VARCHAR(12)) " &
                                         "FROM CUENTABANCARIA WHERE CODEMPRESA = 84 AND NUMCUENTA = '2410'"))
            ' The screen shows the account saved; Eliminar, confirmed, deletes it.
            Assert.Equal("2410", Caja(ventana, "TextBox7").Text)
            ' The frmMensaje confirmation is answered with True while Eliminar runs.
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro Eliminado", Aviso(ventana))
            ' The count covers the whole company, so no account of 84 is left.
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM CUENTABANCARIA WHERE CODEMPRESA = 84"))
        Finally
            ' The form may already be disposed, and Close on a disposed form throws.
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Modificar_otra_cuenta_guarda_su_propia_cuenta_contable()
        Sembrar()
        ' The two accounts differ only in ledger account (2400 and 2401), number and description.
        Ejecutar("INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODTIPOCUENTA, CODPLANCUENTA, CODMONEDA, FECHAAPERTURA, SALDOMINIMO, CODUSUARIO, CODEMPRESA) " &
                 "VALUES ('CTA-2400', 'CUENTA 2400', 2400, 2400, 2400, 2400, '02/01/2026', 0, 1, 84) " &
                 "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODTIPOCUENTA, CODPLANCUENTA, CODMONEDA, FECHAAPERTURA, SALDOMINIMO, CODUSUARIO, CODEMPRESA) " &
                 "VALUES ('AHO-2401', 'AHORRO 2401', 2400, 2400, 2401, 2400, '02/01/2026', 0, 1, 84)")
        Dim ventana = Abrir()
        Try
            ' Browse to the other account and change only its description.
            Dim otra = If(Caja(ventana, "TextBox7").Text = "CTA-2400", "AHO-2401", "CTA-2400")
            ' With two accounts, Siguiente lands on the other one, as 507 checks.
            Pulsar(ventana, "cmdSiguiente")
            Assert.Equal(otra, Caja(ventana, "TextBox7").Text)
            Pulsar(ventana, "cmdModificar")
            Escribir(ventana, "TextBox6", "NUEVA DESCRIPCION")
            ' The user passes through the opening date on the way to Grabar.
            GetType(Control).GetMethod("OnGotFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Caja(ventana, "TextBox1"), {EventArgs.Empty})
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", Aviso(ventana))
            ' The expected ledger is the account's own: 2401 for AHO-2401 and 2400 for CTA-2400.
            Assert.Equal(If(otra = "AHO-2401", "2401", "2400") & " NUEVA DESCRIPCION 02/01/2026",
                         f.ExecuteScalar("SELECT CAST(CODPLANCUENTA AS VARCHAR(9)) + ' ' + DESCRIPCION + ' ' + CONVERT(VARCHAR(10), FECHAAPERTURA, 103) FROM CUENTABANCARIA WHERE CODEMPRESA = 84 AND NUMCUENTA = '" & otra & "'"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Reporte_muestra_las_cuentas_con_su_cuenta_contable()
        Sembrar()
        Ejecutar("INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODTIPOCUENTA, CODPLANCUENTA, CODMONEDA, FECHAAPERTURA, SALDOMINIMO, CODUSUARIO, CODEMPRESA) " &
                 "VALUES ('CTA-2400', 'CUENTA 2400', 2400, 2400, 2400, 2400, '02/01/2026', 0, 1, 84)")
        Dim ventana = Abrir()
        Try
            Pulsar(ventana, "cmdReporte")
            ' One account seeded gives exactly one report row.
            Dim fila = Filas(Informe()).Single()
            Assert.Equal("CTA-2400", fila("Campo1"))
            Assert.Equal("CUENTA CORRIENTE 84", fila("Campo2"))
            ' Campo13 carries NUMPLANCUENTA of ledger 2400.
            Assert.Equal("11010001", fila("Campo13"))
            Assert.Equal("BANCO 2400", fila("Campo5"))
        Finally
            If Not ventana.IsDisposed Then ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
