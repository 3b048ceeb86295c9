Imports System.Windows.Forms
Imports Xunit

' "Monedas y Cotización" (Moneda) on company 86: a currency added, modified and deleted through
' the screen's buttons, with the rate of the day it shows.
Public Class MonedaTests
    Private ReadOnly f As New Funcion.Funcion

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
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro guardado correctamente", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Dim codigo As String = f.ExecuteScalar("SELECT CODMONEDA FROM MONEDA WHERE CODEMPRESA = 86 AND NUMMONEDA = 'M2601'")
            Assert.Equal("MONEDA 2601 M$ 0 1", f.ExecuteScalar("SELECT RTRIM(DESMONEDA) + ' ' + RTRIM(SIMBOLO) + ' ' + CONVERT(VARCHAR(5), PRIORIDAD) + ' ' + CONVERT(VARCHAR(5), DECIMALES) FROM MONEDA WHERE CODMONEDA = " & codigo))
            ' The screen shows the new currency, and its latest rate up to today once there is one.
            Assert.Equal(codigo, Control(ventana, "TextBox1").Text)
            Assert.True(f.Insertar("INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORCOBRO, FACTORVENTA) VALUES (86, " & codigo & ", '20260102', 7100, 7250)"))
            Pulsar(ventana, "cmdUltimo")
            Assert.Equal("7100.00", CObj(Control(ventana, "TxtMoneda1")).TxtMonedaBase)
            Assert.Equal("7250.00", CObj(Control(ventana, "TxtMoneda2")).TxtMonedaBase)

            Pulsar(ventana, "cmdModificar")
            Control(ventana, "TextBox3").Text = "MONEDA DOS MIL SEISCIENTOS UNO"
            CType(Control(ventana, "Si"), RadioButton).Checked = True
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("MONEDA DOS MIL SEISCIENTOS UNO 1", f.ExecuteScalar("SELECT RTRIM(DESMONEDA) + ' ' + CONVERT(VARCHAR(5), PRIORIDAD) FROM MONEDA WHERE CODMONEDA = " & codigo))

            Assert.Equal({"Esta seguro de eliminar la Moneda MONEDA DOS MIL SEISCIENTOS UNO?"}, ContestandoSi(Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro Eliminado", CObj(Control(ventana, "WinPopup1")).WinPopupMensaje)
            Assert.Equal("0", f.ExecuteScalar("SELECT COUNT(*) FROM MONEDA WHERE CODEMPRESA = 86"))
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
