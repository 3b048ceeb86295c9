Imports System.Windows.Forms
Imports Xunit

' "Tipo Comprobante" (Comprobante) on company 86: a voucher type with its ledger account and
' modules added, modified and deleted through the screen's buttons.
Public Class ComprobanteTests
    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' CType throws InvalidCastException if the named control is not a CheckBox.
    ''' </summary>
    Private Shared Sub Marcar(ByVal ventana As Form, ByVal casilla As String, ByVal valor As Boolean)
        CType(Control(ventana, casilla), CheckBox).Checked = valor
    End Sub

    ''' <summary>
    ''' Flattens a TIPOCOMPROBANTE row into one string so a single assertion checks it. The string
    ''' is the trimmed description, a space, the ten module flags as digits in column order from
    ''' COMPRAS to OTROS, a space, and the account or NULL. Worked: CheckBox4 and CheckBox9 checked
    ''' give "0001000010", so the fourth flag (PAGOS) and the ninth (NDEBITO) are 1.
    ''' </summary>
    Private Function Fila(ByVal codigo As String) As String
        Return f.ExecuteScalar("SELECT RTRIM(DESCOMPROBANTE) + ' ' + CONVERT(VARCHAR(5), COMPRAS) + CONVERT(VARCHAR(5), VENTAS) + CONVERT(VARCHAR(5), COBROS) + " &
                               "CONVERT(VARCHAR(5), PAGOS) + CONVERT(VARCHAR(5), INVENTARIO) + CONVERT(VARCHAR(5), CONVENTAS) + CONVERT(VARCHAR(5), CONCOMPRAS) + " &
                               "CONVERT(VARCHAR(5), NCREDITO) + CONVERT(VARCHAR(5), NDEBITO) + CONVERT(VARCHAR(5), OTROS) + ' ' + ISNULL(CONVERT(VARCHAR(18), CODPLANCUENTA), 'NULL') " &
                               "FROM TIPOCOMPROBANTE WHERE CODCOMPROBANTE = " & codigo)
    End Function

    ''' <summary>
    ''' Clears voucher types before accounts, for company 86 only.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM TIPOCOMPROBANTE WHERE CODEMPRESA = 86 DELETE FROM PLANCUENTAS WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Un_tipo_de_comprobante_agregado_modificado_y_eliminado()
        Limpiar()
        ' The account and the type created below belong to company 86, the one Limpiar clears.
        Principal.EmpCodigo = 86
        Principal.UsuCodigo = 1
        Dim ventana As New Comprobante
        Try
            ' Account 2601 is seeded first so that typing its number fills Label13 with
            ' "PROVEEDORES 2601".
            Assert.True(f.Insertar("INSERT INTO PLANCUENTAS (CODPLANCUENTA, CODEMPRESA, NUMPLANCUENTA, DESPLANCUENTA, ASENTABLE) VALUES (2601, 86, '2601', 'PROVEEDORES 2601', 1)"))
            ventana.Show()
            Pulsar(ventana, "cmdNuevo")
            Escribir(ventana, "TextBox2", "C2601", "TextBox3")
            Escribir(ventana, "TextBox3", "ORDEN DE PAGO", "TxtConta1")
            Escribir(ventana, "TxtConta1", "2601", "CheckBox1")
            Assert.Equal("PROVEEDORES 2601", Control(ventana, "Label13").Text)
            Marcar(ventana, "CheckBox4", True)
            Marcar(ventana, "CheckBox9", True)
            Pulsar(ventana, "cmdGrabar")
            ' CObj makes the WinPopupMensaje read late-bound.
            Assert.Equal("Registro guardado correctamente", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            ' The type's code is not typed on the screen, so the test reads it back by the number
            ' C2601 typed into TextBox2.
            Dim codigo As String = f.ExecuteScalar("SELECT CODCOMPROBANTE FROM TIPOCOMPROBANTE WHERE CODEMPRESA = 86 AND NUMTIPOCOMPRO = 'C2601'")
            Assert.Equal("ORDEN DE PAGO 0001000010 2601", Fila(codigo))
            ' The screen shows the new type with its account and modules.
            Assert.Equal(codigo, Control(ventana, "TextBox1").Text)
            Assert.Equal("PROVEEDORES 2601", Control(ventana, "Label13").Text)
            Assert.True(CType(Control(ventana, "CheckBox9"), CheckBox).Checked)
            Assert.False(CType(Control(ventana, "CheckBox1"), CheckBox).Checked)

            ' Without account the type keeps none.
            Pulsar(ventana, "cmdModificar")
            Escribir(ventana, "TextBox3", "CHEQUE EMITIDO", "TxtConta1")
            Escribir(ventana, "TxtConta1", "", "CheckBox1")
            Marcar(ventana, "CheckBox4", False)
            Marcar(ventana, "CheckBox10", True)
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            ' Worked: CheckBox4 cleared and CheckBox10 checked, with CheckBox9 still checked, give
            ' "0000000011". The blank account is stored as NULL.
            Assert.Equal("CHEQUE EMITIDO 0000000011 NULL", Fila(codigo))

            ' Company 86 has only this type, so the last record is the one cmdEliminar acts on.
            Pulsar(ventana, "cmdUltimo")
            ' ContestandoSi answers Yes and returns the prompts shown; the prompt names the new
            ' description, not the old one.
            Assert.Equal({"Esta seguro de eliminar el Tipo de Comprobante CHEQUE EMITIDO?"}, ContestandoSi(Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro Eliminado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM TIPOCOMPROBANTE WHERE CODEMPRESA = 86"))
        Finally
            ' The window is closed before Limpiar deletes the rows it shows.
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
