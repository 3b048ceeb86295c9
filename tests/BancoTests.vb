Imports Xunit

' Archivos › Banco for admin in company 85: the user's round (Empresa85.Mantener) over BANCO, the
' other boxes saved as typed.
Public Class BancoTests
    Inherits CierraMensajes

    <Fact>
    Public Sub Graba_modifica_y_elimina_bancos_y_rechaza_uno_sin_codigo()
        ' Opens Banco from BancoToolStripMenuItem as company 85's admin and runs the checks on it.
        Empresa85.EnElMenu(Of Banco)("BancoToolStripMenuItem",
            Sub(ventana)
                ' Mantener gets the table, the boxes typed for a first bank and for a second one,
                ' and the description and question expected when the record is deleted.
                Empresa85.Mantener(ventana, "BANCO",
                                   {"TextBox2", "B2510", "TextBox3", "BANCO UNO", "TextBox4", "AVDA. MCAL. LOPEZ 2510", "TextBox5", "021 000", "TextBox6", "www.bancouno.com.py", "TextBox7", "info@bancouno.com.py"},
                                   {"TextBox2", "B2511", "TextBox3", "BANCO DOS"},
                                   "BANCO DOS S.A.", "Esta seguro de eliminar el Banco BANCO DOS S.A.?")
                ' The boxes filled only for the first bank are stored as typed; each is trimmed
                ' before they are joined.
                Assert.Equal("AVDA. MCAL. LOPEZ 2510 021 000 www.bancouno.com.py info@bancouno.com.py",
                             New Funcion.Funcion().ExecuteScalar("SELECT RTRIM(DIRECCION) + ' ' + RTRIM(TELEFONO) + ' ' + RTRIM(WEB) + ' ' + RTRIM(EMAIL) FROM BANCO WHERE CODEMPRESA = 85"))
                Assert.Empty(Mensajes)
            End Sub)
    End Sub
End Class
