Imports System.Windows.Forms
Imports Xunit

' The ledger-account look-up of CuentaBancaria and TipoDebito.
Public Class BuscarCuentaTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Lista_solo_las_cuentas_asentables_y_devuelve_clave_y_numero_de_la_elegida()
        ' Company 96 gets three ledger accounts. 1621 has ASENTABLE 0, so the filter passed below
        ' should leave only 1622 and 1623 in the grid. Insertar is asserted true, so a failed seed
        ' stops the test before any dialog opens.
        Assert.True(f.Insertar("INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE, CODEMPRESA) VALUES (1621, '1', 'ACTIVO', 0, 96) " & _
                               "INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE, CODEMPRESA) VALUES (1622, '10101001', 'CAJA', 1, 96) " & _
                               "INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE, CODEMPRESA) VALUES (1623, '10102001', 'BANCOS', 1, 96)"))
        Try
            ' Set before the dialog is built so that the list holds only company 96's accounts,
            ' which is what the count of two below relies on.
            Principal.EmpCodigo = 96
            Using buscar As New BuscarCuenta
                ' As TipoDebito's "*" on the account box.
                buscar.CargarConoSinAsentables("  and asentable = 1")
                Dim filas As Integer
                ' ShowDialog blocks, so the user's part runs in the Shown handler inside the
                ' dialog's own loop. Rows(1) is the second listed row, which is 1623 once 1621 is
                ' filtered out. If Aceptar did not close the dialog, Close makes ShowDialog return
                ' and the OK assertion fails instead of the test hanging.
                AddHandler buscar.Shown, Sub()
                                             Dim grilla = CType(buscar.Controls.Find("dgBuscar", True)(0), DataGridView)
                                             filas = grilla.Rows.Count
                                             grilla.CurrentCell = grilla.Rows(1).Cells("NumCuenta")
                                             buscar.AcceptButton.PerformClick()
                                             If buscar.DialogResult = DialogResult.None Then buscar.Close()
                                         End Sub
                Assert.Equal(DialogResult.OK, buscar.ShowDialog())
                Assert.Equal(2, filas)
                Assert.Equal("1623", buscar.ResultadoBusqueda.CodBuscarCuenta)
                Assert.Equal("10102001", buscar.ResultadoBusqueda.NumBuscarCuenta)
            End Using
        Finally
            ' Runs in Finally so that company 96's accounts never outlive the test, even when an
            ' assertion fails.
            f.Insertar("DELETE FROM PLANCUENTAS WHERE CODEMPRESA = 96")
        End Try
    End Sub
End Class
