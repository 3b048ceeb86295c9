' SQL Server stand-in: a process that listens on 127.0.0.1 like a SQL Server, speaks the part of
' TDS 7.4 that Mono's System.Data.SqlClient uses, and runs every statement on PostgreSQL (Sesion).
'   SqlServer.exe [--puerto N]         serve (port from the setting Puerto, default 1433)
'   SqlServer.exe --cargar FILE.sql    run FILE's batches (split on GO lines) if the database has no tables yet
'   --base NAME                         the PostgreSQL database (instead of the setting's)
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Module Program
    Sub Main(ByVal args() As String)
        Dim puerto = 1433
        If Not String.IsNullOrEmpty(ConfigurationManager.AppSettings("Puerto")) Then puerto = CInt(ConfigurationManager.AppSettings("Puerto"))
        Dim cadena = ConfigurationManager.ConnectionStrings("PostgreSQL").ConnectionString
        Dim archivo As String = Nothing
        For i = 0 To args.Length - 2
            If args(i) = "--puerto" Then puerto = CInt(args(i + 1))
            If args(i) = "--cargar" Then archivo = args(i + 1)
            If args(i) = "--base" Then cadena = New Npgsql.NpgsqlConnectionStringBuilder(cadena) With {.Database = args(i + 1)}.ConnectionString
        Next
        If archivo IsNot Nothing Then
            Environment.ExitCode = Cargar(cadena, archivo)
            Return
        End If

        Dim oyente As New TcpListener(IPAddress.Loopback, puerto)
        oyente.Start()
        Console.WriteLine("listening on 127.0.0.1:" & puerto)
        Dim spid = 50
        Do
            Dim cliente = oyente.AcceptTcpClient()
            cliente.NoDelay = True
            spid += 1
            Dim hilo As New Thread(AddressOf New TdsConexion(cliente, cadena, spid).Atender)
            hilo.IsBackground = True
            hilo.Start()
        Loop
    End Sub

    ' Loads the schema file through Sesion, all batches in one transaction, when the database is empty.
    Private Function Cargar(ByVal cadena As String, ByVal archivo As String) As Integer
        Using s As New Sesion(cadena)
            Dim r = s.Ejecutar("SELECT COUNT(*) FROM information_schema.tables WHERE table_schema = 'public'", Nothing)
            If Convert.ToInt64(r(0).Filas(0)(0)) > 0 Then
                Console.WriteLine("the database already has tables: nothing loaded")
                Return 0
            End If
            Dim lotes = Regex.Split(File.ReadAllText(archivo), "^[ \t]*GO[ \t]*\r?$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            Dim n = 0
            s.Comenzar()
            Try
                For Each lote In lotes
                    If lote.Trim() = "" Then Continue For
                    s.Ejecutar(lote, Nothing)
                    n += 1
                Next
                s.Confirmar()
            Catch ex As Exception
                If s.EnTransaccion Then s.Deshacer()
                Console.Error.WriteLine(archivo & ": batch " & (n + 1) & " failed, nothing loaded: " & ex.Message)
                Return 1
            End Try
            Console.WriteLine(n & " batches run from " & archivo)
        End Using
        Return 0
    End Function
End Module
