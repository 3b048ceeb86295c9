Imports System.Windows.Forms
Imports Xunit

' The confirmation every form asks before it changes or deletes.
Public Class frmMensajeTests
    Private Shared Function Responder(ByVal boton As Func(Of frmMensaje, IButtonControl)) As DialogResult
        Using mensaje As New frmMensaje
            mensaje.Controls.Find("lblMensaje", True)(0).Text = "Desea eliminar el Comprobante"
            AddHandler mensaje.Shown, Sub()
                                          boton(mensaje).PerformClick()
                                          If mensaje.DialogResult = DialogResult.None Then mensaje.Close()
                                      End Sub
            mensaje.ShowDialog()
            Return mensaje.DialogResult
        End Using
    End Function

    <Fact>
    Public Sub Enter_responde_Yes_y_Escape_No()
        Assert.Equal(DialogResult.Yes, Responder(Function(m) m.AcceptButton))
        Assert.Equal(DialogResult.No, Responder(Function(m) m.CancelButton))
    End Sub
End Class
