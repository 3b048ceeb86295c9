Imports Xunit

' Archivos › Tablas › Tipo de Crédito for admin in company 85: the user's round
' (Empresa85.Mantener) over TIPOCREDITO, on the screen it shares with Tipo de Débito.
Public Class TipoCreditoTests
    Inherits CierraMensajes

    <Fact>
    Public Sub Graba_modifica_y_elimina_tipos_de_credito_y_rechaza_uno_sin_codigo()
        Empresa85.EnElMenu(Of TipoCredito)("TipoDeCréditoToolStripMenuItem",
            Sub(ventana)
                Empresa85.Mantener(ventana, "TIPOCREDITO", {"TextBox2", "DP25", "TextBox3", "DEPOSITO"}, {"TextBox2", "TR26", "TextBox3", "TRANSFERENCIA"},
                                   "TRANSFERENCIA BANCARIA", "Esta seguro de eliminar la Descripcion & TRANSFERENCIA BANCARIA?")
                Assert.Empty(Mensajes)
            End Sub)
    End Sub
End Class
