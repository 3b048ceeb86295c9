Imports Xunit

' The date box's rules: dd/mm/yyyy to the ANSI text the SQL takes, and its check on leaving.
Public Class FechaTests
    Private Class FechaPrueba
        Inherits Fecha.Fecha
        Public Sub Validar()
            OnValidated(EventArgs.Empty)
        End Sub
    End Class

    <Fact>
    Public Sub FechaANSI_da_yyyymmdd()
        Using f As New FechaPrueba
            f.Text = "15/12/2026"
            ' Text in dd/mm/yyyy becomes yyyymmdd followed by a midnight time.
            Assert.Equal("20261215 00:00:00", f.FechaANSI)
            ' A day the month does not have gives an empty FechaANSI, not a rolled-over date.
            f.Text = "31/02/2026"
            Assert.Equal("", f.FechaANSI)
        End Using
    End Sub

    <Fact>
    Public Sub Validar_deja_la_mascara_y_avisa_una_fecha_no_valida()
        Using f As New FechaPrueba
            f.Text = "45/13/2026"
            f.Validar()
            ' An invalid day and month resets the text to the empty mask and sets Mensaje.
            Assert.Equal("  /  /    ", f.Text)
            Assert.Equal("Fecha no valida", f.Mensaje)
            f.Text = ""
            f.Validar()
            ' Empty text yields Mensaje "0" rather than the invalid-date notice.
            Assert.Equal("0", f.Mensaje)
        End Using
    End Sub
End Class
