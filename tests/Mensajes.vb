Imports System.Windows.Forms

' Some data classes show a message box when a write fails (MsgBox in their Catch). A call made
' through SinEsperar has each such box closed, as the user would close it with OK, so that the
' call returns its result instead of waiting; cerrados tells how many boxes were closed.
Module Mensajes
    Function SinEsperar(Of T)(ByVal llamada As Func(Of T), Optional ByRef cerrados As Integer = 0) As T
        Dim n = 0
        Dim reloj As New Timer With {.Interval = 100}
        AddHandler reloj.Tick, Sub()
                                   For Each ventana As Form In Application.OpenForms
                                       If ventana.GetType().Name = "MessageBoxForm" Then ventana.Close() : n += 1 : Exit For
                                   Next
                               End Sub
        reloj.Start()
        Try
            Return llamada()
        Finally
            reloj.Dispose()
            cerrados = n
        End Try
    End Function
End Module
