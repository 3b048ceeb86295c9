Imports Xunit

' Bancos › Configuración del Sistema for admin in company 85: the user's round
' (Empresa85.Mantener) over SISTEMAS; company 1's system BANCOS, which the menu checks, stays.
Public Class SistemasTests
    Inherits CierraMensajes

    <Fact>
    Public Sub Graba_modifica_y_elimina_sistemas_y_rechaza_uno_sin_codigo()
        Empresa85.EnElMenu(Of Sistemas)("ConfiguraciónDelSistemaToolStripMenuItem",
            Sub(ventana)
                Empresa85.Mantener(ventana, "SISTEMAS", {"TextBox2", "CONTA25", "TextBox3", "CONTABILIDAD"}, {"TextBox2", "STOCK25", "TextBox3", "STOCK"},
                                   "INVENTARIO", "Esta seguro de eliminar el Sistema INVENTARIO?")
                Assert.Equal("1", New Funcion.Funcion().CONTADOR("CODSISTEMAS", "SISTEMAS", "NUMSISTEMAS = 'BANCOS'"))
                Assert.Empty(Mensajes)
            End Sub)
    End Sub
End Class
