Imports System.Reflection
Imports System.Threading

' For screens that ask with MsgBox before they act, where CierraMensajes would answer No: every
' message box is answered at once, a Yes/No question with Yes and any other box closed, and its
' text kept in Mensajes. A timer of the pool finds the boxes, so that it also answers one that a
' screen shows from a thread of its own while the test's thread waits for that thread; BeginInvoke
' answers each on the thread that shows it.
Public MustInherit Class ContestaMensajes
    Implements IDisposable

    Protected ReadOnly Mensajes As New List(Of String)
    Private ReadOnly contestadas As New HashSet(Of Form)
    Private ReadOnly reloj As Threading.Timer

    Protected Sub New()
        reloj = New Threading.Timer(AddressOf Contestar, Nothing, 100, 100)
    End Sub

    ' Mono's message box is a Form that keeps its text in msgbox_text and its buttons in
    ' msgbox_buttons.
    Private Sub Contestar(ByVal estado As Object)
        Dim abiertas As Form()
        Try
            abiertas = Application.OpenForms.Cast(Of Form)().ToArray()
        Catch ex As InvalidOperationException
            Return
        End Try
        For Each caja As Form In abiertas
            Dim texto = caja.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If texto Is Nothing OrElse Not caja.IsHandleCreated Then Continue For
            SyncLock contestadas
                If Not contestadas.Add(caja) Then Continue For
            End SyncLock
            Dim botones = CType(caja.GetType().GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(caja), MessageBoxButtons)
            caja.BeginInvoke(New MethodInvoker(Sub()
                                                   SyncLock Mensajes
                                                       Mensajes.Add(CStr(texto.GetValue(caja)))
                                                   End SyncLock
                                                   If botones = MessageBoxButtons.YesNo Or botones = MessageBoxButtons.YesNoCancel Then
                                                       caja.DialogResult = DialogResult.Yes
                                                   Else
                                                       caja.Close()
                                                   End If
                                               End Sub))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Dispose()
    End Sub
End Class
