Imports System.Windows.Forms
Imports Xunit

' "Billetes" (the banknote denominations) on company 86: a banknote of currency 2601 added,
' modified and deleted through the screen's buttons.
Public Class BilletesTests
    Private ReadOnly f As New Funcion.Funcion

    Private Sub Limpiar()
        ' Deletes banknotes first, then the currency they use; it runs before and after the test.
        Assert.True(f.Insertar("DELETE FROM BILLETES WHERE CODEMPRESA = 86 DELETE FROM MONEDA WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Un_billete_agregado_modificado_y_eliminado()
        Limpiar()
        Principal.EmpCodigo = 86
        Principal.UsuCodigo = 1
        Dim ventana As New Billetes
        Try
            ' Currency 2601 has no decimals.
            Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, PRIORIDAD, DECIMALES) VALUES (2601, 86, 'M26', 'MONEDA 2601', 1, 0)"))
            ventana.Show()
            ' Nuevo is pressed before typing, and each box is followed by the box named next.
            Pulsar(ventana, "cmdNuevo")
            Escribir(ventana, "TextBox2", "B2601", "TextBox3")
            Escribir(ventana, "TextBox3", "cien mil", "TextBox4")
            Escribir(ventana, "TextBox4", "M26", "TxtMoneda1")
            ' Typing the currency number shows the currency's description.
            Assert.Equal("MONEDA 2601", Control(ventana, "Label8").Text)
            Escribir(ventana, "TxtMoneda1", "100000", "TextBox2")
            Pulsar(ventana, "cmdGrabar")
            ' Saving is reported in WinPopup1's message, which is read late-bound through CObj.
            Assert.Equal("Registro guardado correctamente", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Dim codigo As String = f.ExecuteScalar("SELECT CODBILLETE FROM BILLETES WHERE CODEMPRESA = 86 AND NUMBILLETE = 'B2601'")
            ' The description is stored in upper case and the amount with two decimals.
            Assert.Equal("CIEN MIL 2601 100000.00", f.ExecuteScalar("SELECT RTRIM(DESBILLETE) + ' ' + CONVERT(VARCHAR(18), CODMONEDA) + ' ' + CONVERT(VARCHAR(18), IMPORTE) FROM BILLETES WHERE CODBILLETE = " & codigo))
            ' The screen shows the new banknote, its amount in whole guaraníes of currency 2601.
            Assert.Equal(codigo, Control(ventana, "TextBox1").Text)
            Assert.Equal("100.000,", Control(ventana, "TxtMoneda1").Text)

            Pulsar(ventana, "cmdModificar")
            Escribir(ventana, "TxtMoneda1", "50000", "TextBox3")
            ' TextBox3 is set directly instead of being typed.
            Control(ventana, "TextBox3").Text = "CINCUENTA MIL"
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("CINCUENTA MIL 50000.00", f.ExecuteScalar("SELECT RTRIM(DESBILLETE) + ' ' + CONVERT(VARCHAR(18), IMPORTE) FROM BILLETES WHERE CODBILLETE = " & codigo))

            ' The only banknote of company 86 is also the first one, so it is the record that gets
            ' deleted.
            Pulsar(ventana, "cmdPrimero")
            Assert.Equal({"Esta seguro de eliminar el Billete CINCUENTA MIL?"}, ContestandoSi(Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro Eliminado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            ' Company 86 has no banknotes left.
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM BILLETES WHERE CODEMPRESA = 86"))
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
