Imports System.Reflection

' The data classes report their errors with MsgBox, a modal box that nobody closes under Xvfb. A
' test class that inherits this one has every such box closed at once (by a timer of the test's
' thread, which the box's own message loop runs) and its text kept in Mensajes.
Public MustInherit Class CierraMensajes
    Implements IDisposable

    Protected ReadOnly Mensajes As New List(Of String)
    Private ReadOnly reloj As New Timer With {.Interval = 100}

    Protected Sub New()
        AddHandler reloj.Tick, AddressOf Cerrar
        reloj.Start()
    End Sub

    ' Mono's message box is a Form that keeps its text in msgbox_text.
    Private Sub Cerrar(ByVal sender As Object, ByVal e As EventArgs)
        For Each caja As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim texto = caja.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If texto Is Nothing Then Continue For
            Mensajes.Add(CStr(texto.GetValue(caja)))
            caja.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Dispose()
    End Sub
End Class
