Imports System.Windows.Forms

' The confirmation (frmMensaje) that a form asks before it deletes or annuls waits for the user. A
' test that opens one inside Using New ContestaSi has it answered Si at once (by a timer of the
' test's thread, which the dialog's own message loop runs), as the user would, and its question
' kept in Preguntas.
Public NotInheritable Class ContestaSi
    Implements IDisposable

    Public ReadOnly Preguntas As New List(Of String)
    Private ReadOnly reloj As New Timer With {.Interval = 100}

    Public Sub New()
        AddHandler reloj.Tick, AddressOf Contestar
        reloj.Start()
    End Sub

    Private Sub Contestar(ByVal sender As Object, ByVal e As EventArgs)
        For Each pregunta As frmMensaje In Application.OpenForms.OfType(Of frmMensaje)().ToList()
            If Not pregunta.Visible Then Continue For
            Preguntas.Add(pregunta.Controls.Find("lblMensaje", True)(0).Text)
            pregunta.AcceptButton.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Dispose()
    End Sub
End Class
