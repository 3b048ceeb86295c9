Imports System.Windows.Forms
Imports Xunit

' "Monedas y Cotización" (Moneda) on company 86: a currency added, modified and deleted through
' the screen's buttons, with the rate of the day typed on it, which Funcion.Moneda_Cotizacion
' then reads for today as the screens that convert amounts do.
Public Class MonedaTests
    Private ReadOnly f As New Funcion.Funcion

    ' The buying and selling rates that Moneda_Cotizacion reads for the currency today, and its rows.
    Private Function Cotizacion(ByVal codigo As String) As String
        Dim fila = f.Moneda_Cotizacion(86, CLng(codigo), Today.ToShortDateString).Tables(0).Rows(0)
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.00} {1:0.00} ", fila("Cotizacion1Compra"), fila("Cotizacion1Venta")) &
            f.ExecuteScalar("SELECT COUNT(*) FROM COTIZACION WHERE CODMONEDA = " & codigo)
    End Function

    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM COTIZACION WHERE CODEMPRESA = 86 DELETE FROM CONFIGURACION WHERE CODEMPRESA = 86 " &
                               "DELETE FROM MONEDA WHERE CODEMPRESA = 86"))
    End Sub

    <Fact>
    Public Sub Una_moneda_agregada_modificada_y_eliminada_con_su_cotizacion_del_dia()
        Limpiar()
        Principal.EmpCodigo = 86
        Principal.UsuCodigo = 1
        Dim ventana As New Moneda
        Try
            Assert.True(f.Insertar("INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (86, 1, 2)"))
            ventana.Show()
            Pulsar(ventana, "cmdNuevo")
            Control(ventana, "TextBox2").Text = "M2601"
            Control(ventana, "TextBox3").Text = "MONEDA 2601"
            Control(ventana, "TextBox5").Text = "M$"
            CType(Control(ventana, "CheckBox1"), CheckBox).Checked = True
            ' The selling rate typed (the focus in its box), the buying one empty: refused, nothing saved.
            Control(ventana, "TxtMoneda2").Focus()
            Control(ventana, "TxtMoneda2").Text = "7250"
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("La Cotización Compra debe ser un número", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM MONEDA WHERE CODEMPRESA = 86"))
            Control(ventana, "TxtMoneda1").Text = "7.100,50"
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro guardado correctamente", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Dim codigo As String = f.ExecuteScalar("SELECT CODMONEDA FROM MONEDA WHERE CODEMPRESA = 86 AND NUMMONEDA = 'M2601'")
            Assert.Equal("MONEDA 2601 M$ 0 1", f.ExecuteScalar("SELECT RTRIM(DESMONEDA) + ' ' + RTRIM(SIMBOLO) + ' ' + CONVERT(VARCHAR(5), PRIORIDAD) + ' ' + CONVERT(VARCHAR(5), DECIMALES) FROM MONEDA WHERE CODMONEDA = " & codigo))
            ' The screen shows the new currency with the rate of today it now has.
            Assert.Equal(codigo, Control(ventana, "TextBox1").Text)
            Assert.Equal("7100.50 7250.00 1", Cotizacion(codigo))
            Assert.Equal("7100.50", CObj(Control(ventana, "TxtMoneda1")).TxtMonedaBase)
            Assert.Equal("7250.00", CObj(Control(ventana, "TxtMoneda2")).TxtMonedaBase)

            ' Saved again the same day, its rate replaces that of today.
            Pulsar(ventana, "cmdModificar")
            Control(ventana, "TextBox3").Text = "MONEDA DOS MIL SEISCIENTOS UNO"
            CType(Control(ventana, "Si"), RadioButton).Checked = True
            Control(ventana, "TxtMoneda2").Text = "7300"
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("MONEDA DOS MIL SEISCIENTOS UNO 1", f.ExecuteScalar("SELECT RTRIM(DESMONEDA) + ' ' + CONVERT(VARCHAR(5), PRIORIDAD) FROM MONEDA WHERE CODMONEDA = " & codigo))
            Assert.Equal("7100.50 7300.00 1", Cotizacion(codigo))
            Assert.Equal("7300.00", CObj(Control(ventana, "TxtMoneda2")).TxtMonedaBase)

            Assert.Equal({"Esta seguro de eliminar la Moneda MONEDA DOS MIL SEISCIENTOS UNO?"}, ContestandoSi(Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro Eliminado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM MONEDA WHERE CODEMPRESA = 86"))
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
