' SQL Server stand-in: one client connection speaking TDS 7.4 as Mono's System.Data.SqlClient does
' (PRELOGIN without TLS, LOGIN7, SQL batches, sp_executesql RPCs, transaction-manager requests,
' attention), each statement run on PostgreSQL through one Sesion.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Reads one request message at a time, dispatches it on the packet type and answers by writing
''' tokens into a single in-memory buffer, which Enviar splits into packets and then clears. The
''' Sesion created at login runs every later batch, RPC and transaction request, and is disposed
''' when the loop ends, whether the client left or an error stopped it.
''' </summary>
Public Class TdsConexion
    Private Const Servidor As String = "BANCOS"
    Private Const DONE_MORE As Integer = &H1, DONE_ERROR As Integer = &H2, DONE_COUNT As Integer = &H10, DONE_ATTN As Integer = &H20
    Private Const TOK_DONE As Byte = &HFD, TOK_DONEPROC As Byte = &HFE, TOK_DONEINPROC As Byte = &HFF

    Private cliente As TcpClient
    Private red As NetworkStream
    Private cadena As String
    Private spid As Integer
    Private tamPaquete As Integer = 4096
    Private sesion As Sesion
    Private transaccion As Long              ' descriptor of the client's open transaction, 0 when none
    Private ultimaTransaccion As Long
    Private salida As New MemoryStream       ' tokens of the reply being built
    Private w As New BinaryWriter(salida)

    Public Sub New(ByVal cliente As TcpClient, ByVal cadena As String, ByVal spid As Integer)
        Me.cliente = cliente
        Me.cadena = cadena
        Me.spid = spid
    End Sub

    Public Sub Atender()
        Try
            red = cliente.GetStream()
            Do
                Dim tipo As Byte, estado As Byte
                Dim datos = LeerMensaje(tipo, estado)
                If datos Is Nothing Then Exit Do
                ' RESETCONNECTION (pooled connection reused): a clean session, no open transaction
                If (estado And &H8) <> 0 Then Reiniciar()
                Select Case tipo
                    Case &H12 : Prelogin(datos)
                    Case &H10 : If Not Login(datos) Then Exit Do
                    Case &H1 : Lote(datos)
                    Case &H3 : Rpc(datos)
                    Case &HE : PedidoTransaccion(datos)
                    Case &H6      ' attention: the request it cancels has already been answered
                        Done(TOK_DONE, DONE_ATTN, 0, 0)
                        Enviar()
                    Case Else
                        Throw New InvalidDataException("TDS packet type 0x" & tipo.ToString("X2") & " is not supported")
                End Select
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine("connection " & spid & ": " & ex.ToString())
        Finally
            Try
                If sesion IsNot Nothing Then sesion.Dispose()
            Catch
            End Try
            cliente.Close()
        End Try
    End Sub

    ' ---- packets ----

    ' One request message (packets up to the one with EOM); Nothing when the client has gone.
    Private Function LeerMensaje(ByRef tipo As Byte, ByRef estado As Byte) As Byte()
        Dim mensaje As New MemoryStream
        Dim cab(7) As Byte
        Dim primero = True
        Do
            If Not LeerTodo(cab, 8) Then Return Nothing
            If primero Then tipo = cab(0) : estado = cab(1)
            primero = False
            Dim largo = CInt(cab(2)) * 256 + cab(3) - 8
            Dim cuerpo(largo - 1) As Byte
            If Not LeerTodo(cuerpo, largo) Then Return Nothing
            mensaje.Write(cuerpo, 0, largo)
            If (cab(1) And &H2) <> 0 Then Return LeerMensaje(tipo, estado)   ' IGNORE: the client dropped this message
        Loop While (cab(1) And &H1) = 0
        Return mensaje.ToArray()
    End Function

    Private Function LeerTodo(ByVal buf As Byte(), ByVal n As Integer) As Boolean
        Dim leidos = 0
        While leidos < n
            Dim r = red.Read(buf, leidos, n - leidos)
            If r <= 0 Then Return False
            leidos += r
        End While
        Return True
    End Function

    ' Sends the reply built so far as tabular-result packets of the negotiated size.
    Private Sub Enviar()
        Dim datos = salida.ToArray()
        salida.SetLength(0)
        Dim pos = 0, id = 1
        Do
            Dim n = Math.Min(tamPaquete - 8, datos.Length - pos)
            Dim paquete(n + 7) As Byte
            paquete(0) = 4
            paquete(1) = If(pos + n = datos.Length, 1, 0)
            paquete(2) = (n + 8) >> 8
            paquete(3) = (n + 8) And 255
            paquete(4) = (spid >> 8) And 255
            paquete(5) = spid And 255
            paquete(6) = id And 255
            Buffer.BlockCopy(datos, pos, paquete, 8, n)
            red.Write(paquete, 0, paquete.Length)
            pos += n
            id += 1
        Loop While pos < datos.Length
    End Sub

    ' ---- tokens ----

    ' Starts a token with a 2-byte length; Cerrar fills the length in.
    Private Function Abrir(ByVal token As Byte) As Long
        w.Write(token)
        w.Write(CUShort(0))
        Return salida.Position
    End Function

    Private Sub Cerrar(ByVal inicio As Long)
        Dim fin = salida.Position
        salida.Position = inicio - 2
        w.Write(CUShort(fin - inicio))
        salida.Position = fin
    End Sub

    Private Sub Done(ByVal token As Byte, ByVal estado As Integer, ByVal comando As Integer, ByVal filas As Long)
        w.Write(token)
        w.Write(CUShort(estado))
        w.Write(CUShort(comando))
        w.Write(filas)
    End Sub

    Private Sub EnvChange(ByVal tipo As Byte, ByVal nuevo As String, ByVal viejo As String)
        Dim ini = Abrir(&HE3)
        w.Write(tipo)
        EscribirBVarchar(w, nuevo)
        EscribirBVarchar(w, viejo)
        Cerrar(ini)
    End Sub

    Private Sub EnvChange(ByVal tipo As Byte, ByVal nuevo As Byte(), ByVal viejo As Byte())
        Dim ini = Abrir(&HE3)
        w.Write(tipo)
        w.Write(CByte(nuevo.Length))
        w.Write(nuevo)
        w.Write(CByte(viejo.Length))
        w.Write(viejo)
        Cerrar(ini)
    End Sub

    Private Sub ErrorToken(ByVal numero As Integer, ByVal clase As Byte, ByVal mensaje As String)
        If mensaje.Length > 4000 Then mensaje = mensaje.Substring(0, 4000)
        Dim ini = Abrir(&HAA)
        w.Write(numero)
        w.Write(CByte(1))            ' state
        w.Write(clase)
        w.Write(CUShort(mensaje.Length))
        w.Write(Encoding.Unicode.GetBytes(mensaje))
        EscribirBVarchar(w, Servidor)
        EscribirBVarchar(w, "")      ' procedure
        w.Write(1)                   ' line
        Cerrar(ini)
    End Sub

    Private Sub ErrorToken(ByVal ex As Exception)
        ' Exceptions of every kind are sent with class 16, whereas SQL Server gives each error its
        ' own severity.
        ErrorToken(If(TypeOf ex Is ErrorSql, CType(ex, ErrorSql).Numero, 50000), 16, ex.Message)
    End Sub

    ' ---- requests ----

    Private Sub Prelogin(ByVal d As Byte())
        Dim pedidas As New List(Of Byte)
        Dim i = 0
        While d(i) <> &HFF
            pedidas.Add(d(i))
            i += 5
        End While
        Dim opciones As New List(Of KeyValuePair(Of Byte, Byte()))
        ' The version sent here is fixed, whereas SQL Server reports its own build.
        opciones.Add(New KeyValuePair(Of Byte, Byte())(0, New Byte() {12, 0, 7, 208, 0, 0}))   ' VERSION 12.0.2000
        opciones.Add(New KeyValuePair(Of Byte, Byte())(1, New Byte() {2}))                     ' ENCRYPT_NOT_SUP: no TLS
        If pedidas.Contains(2) Then opciones.Add(New KeyValuePair(Of Byte, Byte())(2, New Byte() {0}))   ' INSTOPT: instance matches
        If pedidas.Contains(3) Then opciones.Add(New KeyValuePair(Of Byte, Byte())(3, New Byte() {}))    ' THREADID
        If pedidas.Contains(4) Then opciones.Add(New KeyValuePair(Of Byte, Byte())(4, New Byte() {0}))   ' MARS off
        Dim pos = opciones.Count * 5 + 1
        For Each o In opciones
            w.Write(o.Key)
            w.Write(CByte(pos >> 8))
            w.Write(CByte(pos And 255))
            w.Write(CByte(0))
            w.Write(CByte(o.Value.Length))
            pos += o.Value.Length
        Next
        w.Write(CByte(&HFF))
        For Each o In opciones
            w.Write(o.Value)
        Next
        Enviar()
    End Sub

    ' LOGIN7: any user and password; the session runs on the configured PostgreSQL database.
    Private Function Login(ByVal d As Byte()) As Boolean
        Dim tam = BitConverter.ToInt32(d, 8)
        If tam < 512 OrElse tam > 32767 Then tam = 4096
        Dim base = Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, 68), BitConverter.ToUInt16(d, 70) * 2)
        ' An empty database name falls back to a fixed one, whereas SQL Server would use the
        ' login's default database.
        If base = "" Then base = "bancos"
        Try
            sesion = New Sesion(cadena)
        Catch ex As Exception
            ErrorToken(18456, 14, "Login failed: " & ex.Message)
            Done(TOK_DONE, DONE_ERROR, 0, 0)
            Enviar()
            Return False
        End Try
        EnvChange(1, base, "master")
        EnvChange(7, Collation, New Byte() {})
        EnvChange(2, "us_english", "")
        Dim ini = Abrir(&HAD)        ' LOGINACK
        w.Write(CByte(1))            ' interface: T-SQL
        w.Write(New Byte() {&H74, 0, 0, &H4})       ' TDS 7.4, high byte first
        EscribirBVarchar(w, "Microsoft SQL Server")
        w.Write(New Byte() {12, 0, 7, 208})         ' 12.0.2000
        Cerrar(ini)
        EnvChange(4, tam.ToString(), tamPaquete.ToString())
        Done(TOK_DONE, 0, 0, 0)
        Enviar()
        tamPaquete = tam
        Return True
    End Function

    Private Sub Reiniciar()
        Try
            If sesion IsNot Nothing AndAlso sesion.EnTransaccion Then sesion.Deshacer()
        Catch ex As Exception
            Console.Error.WriteLine("connection " & spid & ": reset: " & ex.Message)
        End Try
        transaccion = 0
        EnvChange(18, New Byte() {}, New Byte() {})  ' RESETCONNECTION acknowledged
    End Sub

    ' SQLBatch: ALL_HEADERS, then the text.
    Private Sub Lote(ByVal d As Byte())
        Dim ini = BitConverter.ToInt32(d, 0)
        Ejecutar(Encoding.Unicode.GetString(d, ini, d.Length - ini), Nothing, False)
        Enviar()
    End Sub

    ' RPC: sp_executesql (statement, declarations, then the named parameters).
    Private Sub Rpc(ByVal d As Byte())
        Dim l As New TdsLector(d, BitConverter.ToInt32(d, 0))
        Dim largo = l.U2()
        Dim nombre = If(largo = &HFFFF, "#" & l.U2(), l.Texto(largo))
        l.U2()                       ' option flags
        Dim valores As New List(Of KeyValuePair(Of String, Object))
        Try
            While l.pos < d.Length AndAlso d(l.pos) <> &H80 AndAlso d(l.pos) <> &HFF
                Dim n = l.Texto(l.B())
                l.B()                ' status flags (output parameters are not supported)
                valores.Add(New KeyValuePair(Of String, Object)(n, LeerValor(l)))
            End While
            ' Only sp_executesql runs, whether called by name or by procedure id 10, and any other
            ' procedure gives error 2812, whereas SQL Server executes any stored procedure.
            If (nombre <> "#10" AndAlso Not nombre.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase)) OrElse valores.Count = 0 Then
                Throw New ErrorSql(2812, "Could not find stored procedure '" & nombre & "'.")
            End If
        Catch ex As Exception
            ErrorToken(ex)
            Done(TOK_DONEPROC, DONE_ERROR, &HE0, 0)
            Enviar()
            Return
        End Try
        Dim parametros = valores.GetRange(Math.Min(2, valores.Count), Math.Max(0, valores.Count - 2))
        If Ejecutar(CStr(valores(0).Value), parametros, True) Then
            w.Write(CByte(&H79))     ' RETURNSTATUS 0
            w.Write(0)
            Done(TOK_DONEPROC, 0, &HE0, 0)
        Else
            Done(TOK_DONEPROC, DONE_ERROR, &HE0, 0)
        End If
        Enviar()
    End Sub

    ' Runs one statement text; writes its results, or the error. False on error.
    Private Function Ejecutar(ByVal sql As String, ByVal parametros As List(Of KeyValuePair(Of String, Object)), ByVal rpc As Boolean) As Boolean
        Dim token = If(rpc, TOK_DONEINPROC, TOK_DONE)
        Dim resultados As List(Of Resultado)
        Try
            resultados = sesion.Ejecutar(sql, parametros)
        Catch ex As Exception
            ErrorToken(ex)
            If Not rpc Then Done(TOK_DONE, DONE_ERROR, 0, 0)
            Return False
        End Try
        For i = 0 To resultados.Count - 1
            Dim res = resultados(i)
            Dim mas = If(rpc OrElse i < resultados.Count - 1, DONE_MORE, 0)
            If res.Columnas Is Nothing Then
                If res.FilasAfectadas >= 0 Then
                    Done(token, mas Or DONE_COUNT, &HC3, res.FilasAfectadas)
                Else
                    Done(token, mas, 0, 0)
                End If
            Else
                Dim cols = Describir(res)
                EscribirColMetadata(w, cols)
                For Each fila In res.Filas
                    EscribirFila(w, cols, fila)
                Next
                Done(token, mas Or DONE_COUNT, &HC1, res.Filas.Count)      ' &HC1: SELECT, not counted as rows affected
            End If
        Next
        If resultados.Count = 0 AndAlso Not rpc Then Done(TOK_DONE, 0, 0, 0)
        Return True
    End Function

    ' Transaction manager request: begin, commit, rollback (transaction names are not checked).
    Private Sub PedidoTransaccion(ByVal d As Byte())
        Dim l As New TdsLector(d, BitConverter.ToInt32(d, 0))
        Dim pedido = l.U2()
        Dim estado = 0
        Try
            Select Case pedido
                Case 5                   ' TM_BEGIN_XACT: isolation level, name (Sesion takes neither)
                    Comenzar()
                Case 7, 8                ' TM_COMMIT_XACT, TM_ROLLBACK_XACT: name, flags (bit 0: begin a new one)
                    l.Bytes(l.B())
                    Dim otra = l.pos < d.Length AndAlso (l.B() And 1) = 1
                    If pedido = 7 Then
                        If Not sesion.EnTransaccion Then Throw New ErrorSql(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
                        sesion.Confirmar()
                        Terminar(9)
                    Else
                        If sesion.EnTransaccion Then sesion.Deshacer()
                        Terminar(10)
                    End If
                    If otra Then Comenzar()
                Case Else
                    ' Only begin, commit and rollback are handled here. Save points, promotion and
                    ' the other transaction manager requests that SQL Server accepts end with
                    ' error 50000.
                    Throw New ErrorSql(50000, "Transaction manager request " & pedido & " is not supported.")
            End Select
        Catch ex As Exception
            ErrorToken(ex)
            estado = DONE_ERROR
            If transaccion <> 0 AndAlso Not sesion.EnTransaccion Then Terminar(10)
        End Try
        Done(TOK_DONE, estado, 0, 0)
        Enviar()
    End Sub

    Private Sub Comenzar()
        sesion.Comenzar()
        ultimaTransaccion += 1
        transaccion = ultimaTransaccion
        EnvChange(8, BitConverter.GetBytes(transaccion), New Byte() {})
    End Sub

    ' ENVCHANGE 9 (commit) or 10 (rollback) for the client's transaction.
    Private Sub Terminar(ByVal tipo As Byte)
        EnvChange(tipo, New Byte() {}, BitConverter.GetBytes(transaccion))
        transaccion = 0
    End Sub
End Class
