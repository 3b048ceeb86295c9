Imports System.Windows.Forms
Imports Xunit

' The confirmation every form asks before it changes or deletes.
Public Class frmMensajeTests
    ' Shows the question and answers it as Contestar does (through the dialog's own message loop,
    ' which its Shown event did not always reach under Mono).
    Private Shared Function Responder(ByVal si As Boolean) As DialogResult
        Using mensaje As New frmMensaje
            mensaje.Controls.Find("lblMensaje", True)(0).Text = "Desea eliminar el Comprobante"
            Respondiendo(Of frmMensaje)(Contestar(si), Sub() mensaje.ShowDialog())
            Return mensaje.DialogResult
        End Using
    End Function

    <Fact>
    Public Sub Enter_responde_Yes_y_Escape_No()
        Assert.Equal(DialogResult.Yes, Responder(True))
        Assert.Equal(DialogResult.No, Responder(False))
    End Sub
End Class
