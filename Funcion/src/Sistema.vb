' Facts about the running program that the screens need to find their files.
Public Class Sistema
    ' The program's folder (where Bancos.exe, DsBalance.xsd and the reports stand), with a
    ' closing backslash when conBarra is True.
    Public Function AppPath(Optional ByVal conBarra As Boolean = False) As String
        Dim ruta As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
        If conBarra Then
            Return ruta & "\"
        End If
        Return ruta
    End Function
End Class
