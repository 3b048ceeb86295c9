Imports System.Configuration
Imports System.Data.SqlClient

' The program's connection to its database: every data class opens and closes through it.
' The connection string is the "Bancos" entry of the running program's config file
' (Bancos.exe.config, or a test assembly's .config), so a setting says where the server is.
Public Class ABD
    Public Function Abrir() As SqlConnection
        Dim cnn As New SqlConnection(ConfigurationManager.ConnectionStrings("Bancos").ConnectionString)
        cnn.Open()
        Return cnn
    End Function

    Public Sub Abrir(ByRef cnn As SqlConnection)
        cnn = Abrir()
    End Sub

    Public Sub Cerrar(ByRef cnn As SqlConnection)
        If Not cnn Is Nothing Then cnn.Close()
    End Sub
End Class
