' SQL Server stand-in: one client connection's session on PostgreSQL. A batch is read into statements
' (Traductor.vb); DECLARE, SET @v, IF and BEGIN...END are run here, each other statement is written as
' PostgreSQL with the variables' and parameters' values in it as literals, so that PostgreSQL converts
' them where SQL Server would.
Imports System.Globalization
Imports System.Linq
Imports Npgsql

Public Class Columna
    Public Nombre As String
    Public Tipo As Type          ' String, Int16, Int32, Int64, Byte, Boolean, Decimal, Double, Single, DateTime, Byte()
    Public Largo As Integer      ' for strings: the declared length, 0 when not known
    Public Precision As Byte     ' for Decimal
    Public Escala As Byte        ' for Decimal
End Class

Public Class Resultado
    Public Columnas As List(Of Columna)      ' Nothing when the statement gives no rows
    Public Filas As New List(Of Object())    ' DBNull.Value for NULL
    Public FilasAfectadas As Integer = -1    ' -1 when the statement counts nothing
End Class

' An error that reaches the client as SQL Server's ERROR token.
Public Class ErrorSql
    Inherits Exception
    Public Numero As Integer
    Public Sub New(ByVal numero As Integer, ByVal mensaje As String)
        MyBase.New(mensaje)
        Me.Numero = numero
    End Sub
End Class

' A T-SQL variable of the batch, or a parameter of the request (Tipo Nothing).
Friend Class Variable
    Public Tipo As String        ' PostgreSQL type
    Public Cadena As Boolean     ' string type: its value goes into the SQL untyped
    Public Valor As Object = DBNull.Value
End Class

Public Class Sesion
    Implements IDisposable
    Private Shared ReadOnly preparadas As New HashSet(Of String)
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private cnn As NpgsqlConnection
    Private trans As NpgsqlTransaction
    Private nivel As Integer             ' @@TRANCOUNT
    Private filas As Integer             ' @@ROWCOUNT
    Private vars As Dictionary(Of String, Variable)

    Public Sub New(ByVal cadena As String)
        SyncLock preparadas
            If Not preparadas.Contains(cadena) Then
                Preparar(cadena)
                preparadas.Add(cadena)
            End If
        End SyncLock
        cnn = New NpgsqlConnection(cadena)
        cnn.Open()
        ' dd/mm/yyyy dates; GETDATE in this machine's local time, as SQL Server gives its own
        Dim zona = TimeZoneInfo.Local.GetUtcOffset(DateTime.Now)
        ' Strings are read as dates day first, fixed for the session when the connection opens;
        ' SQL Server takes that order from the login's language or from SET DATEFORMAT (mdy under
        ' us_english).
        Dim ajustes = "SET DateStyle = 'ISO, DMY'; SET search_path = public, tsql; SET TIME ZONE INTERVAL '" &
            If(zona < TimeSpan.Zero, "-", "+") & zona.ToString("hh\:mm", Inv) & "' HOUR TO MINUTE"
        Using cmd As New NpgsqlCommand(ajustes, cnn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Creates the database when missing, and in it what the translation relies on (Preparacion.vb).
    Public Shared Sub Preparar(ByVal cadena As String)
        Dim c As New NpgsqlConnection(cadena)
        Try
            c.Open()
        Catch ex As PostgresException When ex.SqlState = "3D000"
            Dim b As New NpgsqlConnectionStringBuilder(cadena)
            Dim nombre = b.Database
            b.Database = "postgres"
            Using m As New NpgsqlConnection(b.ConnectionString)
                m.Open()
                Using cmd As New NpgsqlCommand("CREATE DATABASE " & Traductor.Citado(nombre), m)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            c.Open()
        End Try
        Using c
            Using tr = c.BeginTransaction()
                Using cmd As New NpgsqlCommand("SELECT pg_advisory_xact_lock(14330000)", c, tr)
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd As New NpgsqlCommand(Preparacion.Sql, c, tr)
                    cmd.ExecuteNonQuery()
                End Using
                tr.Commit()
            End Using
        End Using
    End Sub

    Public ReadOnly Property EnTransaccion() As Boolean
        Get
            Return nivel > 0
        End Get
    End Property

    ' Runs one batch as SqlClient sent it; parametros are the RPC's (name with "@", value or DBNull.Value).
    Public Function Ejecutar(ByVal sql As String, ByVal parametros As IList(Of KeyValuePair(Of String, Object))) As List(Of Resultado)
        vars = New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
        If Not parametros Is Nothing Then
            For Each p As KeyValuePair(Of String, Object) In parametros
                vars(If(p.Key.StartsWith("@"), p.Key, "@" & p.Key)) = New Variable With {.Valor = p.Value}
            Next
        End If
        Dim lista As New List(Of Resultado)
        Try
            Correr(Lector.Sentencias(Lector.Tokenizar(sql)), lista)
        Catch ex As ArgumentException
            Throw New ErrorSql(102, "Incorrect syntax: " & ex.Message)     ' a statement cut short
        End Try
        Return lista
    End Function

    ' False after RETURN.
    Private Function Correr(ByVal sentencias As List(Of Sentencia), ByVal lista As List(Of Resultado)) As Boolean
        For Each s As Sentencia In sentencias
            Select Case s.Clase
                Case "SQL" : Ordinaria(s.Toks, lista)
                Case "DECLARE" : Declarar(s.Toks)
                Case "SET" : Asignar(s.Toks)
                Case "IF"
                    Dim si = CInt(Valor(Traducir(s.Toks), "CASE WHEN ", " THEN 1 ELSE 0 END")) = 1
                    If si Then
                        If Not Correr(s.Cuerpo.GetRange(0, 1), lista) Then Return False
                    ElseIf s.Cuerpo.Count > 1 Then
                        If Not Correr(s.Cuerpo.GetRange(1, 1), lista) Then Return False
                    End If
                Case "BLOQUE"
                    If Not Correr(s.Cuerpo, lista) Then Return False
                Case "BEGINTRAN" : Comenzar()
                Case "COMMIT" : Confirmar()
                Case "ROLLBACK" : Deshacer()
                Case "RETURN" : Return False
            End Select
        Next
        Return True
    End Function

    Private Function Traducir(ByVal toks As List(Of Token)) As String
        Return New Traductor(toks, AddressOf Literal).Escribir()
    End Function

    ' Value of "SELECT antes expresion despues".
    Private Function Valor(ByVal expresion As String, ByVal antes As String, ByVal despues As String) As Object
        Dim r = Correr("SELECT " & antes & expresion & despues, Nothing, False)
        Return r.Filas(0)(0)
    End Function

    ' DECLARE @a [AS] type [= value] {, ...}
    Private Sub Declarar(ByVal toks As List(Of Token))
        Dim i = 0
        While i < toks.Count
            Dim k = toks(i)
            If k.Clase <> Tok.Variable Then Throw Sintaxis(k)
            i += 1
            If Sig(toks, i).Es("AS") Then i += 1
            Dim v As New Variable
            v.Tipo = Lector.Tipo(toks, i, 1, v.Cadena)
            vars(k.Texto) = v
            If Sig(toks, i).EsSimbolo("=") Then
                Dim fin = i + 1, prof = 0
                While fin < toks.Count AndAlso Not (prof = 0 AndAlso toks(fin).EsSimbolo(","))
                    If toks(fin).EsSimbolo("(") Then prof += 1
                    If toks(fin).EsSimbolo(")") Then prof -= 1
                    fin += 1
                End While
                v.Valor = Evaluar(toks.GetRange(i + 1, fin - i - 1), v)
                i = fin
            End If
            If Sig(toks, i).EsSimbolo(",") Then
                i += 1
            ElseIf i < toks.Count Then
                Throw Sintaxis(toks(i))
            End If
        End While
    End Sub

    ' SET @v = expression
    Private Sub Asignar(ByVal toks As List(Of Token))
        Dim v As Variable = Nothing
        If Not vars.TryGetValue(toks(0).Texto, v) Then Throw NoDeclarada(toks(0).Texto)
        If Not Sig(toks, 1).EsSimbolo("=") OrElse toks.Count < 3 Then Throw Sintaxis(Sig(toks, 1))
        If v.Tipo Is Nothing Then
            v.Valor = Valor(Traducir(toks.GetRange(2, toks.Count - 2)), "(", ")")     ' a parameter of the request
        Else
            v.Valor = Evaluar(toks.GetRange(2, toks.Count - 2), v)
        End If
    End Sub

    ' The expression's value converted to the variable's type.
    Private Function Evaluar(ByVal expr As List(Of Token), ByVal v As Variable) As Object
        If v.Cadena Then Return Valor(Traducir(expr), "CAST(tsql.txt(", ") AS " & v.Tipo & ")")
        Return Valor(Traducir(expr), "CAST((", ") AS " & v.Tipo & ")")
    End Function

    Private Shared Function NoDeclarada(ByVal nombre As String) As ErrorSql
        Return New ErrorSql(137, "Must declare the scalar variable """ & nombre & """.")
    End Function

    ' What the translated text holds for "@name".
    Private Function Literal(ByVal nombre As String) As String
        If nombre.StartsWith("@@") Then
            Select Case nombre.ToUpperInvariant()
                Case "@@TRANCOUNT" : Return nivel.ToString(Inv)
                Case "@@ROWCOUNT" : Return filas.ToString(Inv)
                ' Always 0 here, where SQL Server gives the number of the last statement's error;
                ' any other @@ name, @@IDENTITY and @@SPID among them, becomes NULL, while SQL
                ' Server returns a value for it.
                Case "@@ERROR" : Return "0"
                Case Else : Return "NULL"
            End Select
        End If
        Dim v As Variable = Nothing
        If Not vars.TryGetValue(nombre, v) Then Throw NoDeclarada(nombre)
        Return LiteralDe(v.Valor, If(v.Cadena, Nothing, v.Tipo))
    End Function

    ' A value as a literal: strings untyped (PostgreSQL gives them the type the context asks for, as
    ' SQL Server converts them), anything else typed (tipo: the variable's declared type, if any).
    Private Shared Function LiteralDe(ByVal valor As Object, ByVal tipo As String) As String
        If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return If(tipo Is Nothing, "NULL", "CAST(NULL AS " & tipo & ")")
        If TypeOf valor Is String OrElse TypeOf valor Is Char Then Return Lector.Literal(valor.ToString())
        Dim texto = Convert.ToString(valor, Inv)
        Dim propio As String
        If TypeOf valor Is Boolean Then
            propio = "boolean"
        ElseIf TypeOf valor Is DateTime Then
            texto = CDate(valor).ToString("yyyy-MM-dd HH:mm:ss.fff", Inv) : propio = "timestamp(3)"
        ElseIf TypeOf valor Is Decimal Then
            propio = "numeric"
        ElseIf TypeOf valor Is Integer Then
            propio = "integer"
        ElseIf TypeOf valor Is Long Then
            propio = "bigint"
        ElseIf TypeOf valor Is Short OrElse TypeOf valor Is Byte OrElse TypeOf valor Is SByte Then
            propio = "smallint"
        ElseIf TypeOf valor Is Double Then
            texto = CDbl(valor).ToString("R", Inv) : propio = "double precision"
        ElseIf TypeOf valor Is Single Then
            texto = CSng(valor).ToString("R", Inv) : propio = "real"
        ElseIf TypeOf valor Is Byte() Then
            texto = "\x" & BitConverter.ToString(CType(valor, Byte())).Replace("-", "") : propio = "bytea"
        ElseIf TypeOf valor Is Guid Then
            propio = "uuid"
        Else
            Return Lector.Literal(texto)
        End If
        Return "CAST('" & texto & "' AS " & If(tipo, propio) & ")"
    End Function

    ' One SELECT / INSERT / UPDATE / DELETE / CREATE ... statement.
    Private Sub Ordinaria(ByVal toks As List(Of Token), ByVal lista As List(Of Resultado))
        Dim tr As New Traductor(toks, AddressOf Literal)
        Dim items As List(Of ItemSelect) = Nothing
        Dim texto As String
        If toks(0).Es("CREATE") AndAlso Sig(toks, 1).Es("TABLE") Then
            texto = tr.CrearTabla()
        Else
            If toks(0).Es("SELECT") Then
                items = ListaSelect(toks, 0)
                For Each it As ItemSelect In items
                    ' aliases without AS, and 'alias' written as a string, as PostgreSQL takes them
                    If it.AliasImplicito >= 0 Then tr.Reemplazos(it.AliasImplicito) = "AS " & Traductor.Citado(it.Nombre)
                    If it.FinExpr = it.Hasta - 2 AndAlso toks(it.Hasta - 1).Clase = Tok.Cadena Then tr.Reemplazos(it.Hasta - 1) = Traductor.Citado(it.Nombre)
                Next
                Union(toks, tr)
            End If
            texto = tr.Escribir()
        End If
        Dim res = Correr(texto, items, False)
        If res.Columnas IsNot Nothing Then
            lista.Add(res)
            filas = res.Filas.Count
        ElseIf toks(0).Es("INSERT", "UPDATE", "DELETE") Then
            lista.Add(res)
            filas = res.FilasAfectadas
        Else
            filas = 0
        End If
    End Sub

    ' UNION branches with '' or a number where the other branches have dates / strings: SQL Server takes
    ' '' as 1900-01-01 and converts the number; here '' becomes that date and the number a string.
    Private Sub Union(ByVal toks As List(Of Token), ByVal tr As Traductor)
        Dim ramas = Lector.Ramas(toks)
        If ramas.Count < 2 Then Return
        Dim listas = ramas.Select(Function(r) ListaSelect(toks, r(0))).ToList()
        Dim suelto As Func(Of ItemSelect, Boolean) = Function(it) it.FinExpr = it.Desde + 1 AndAlso (toks(it.Desde).Clase = Tok.Cadena OrElse toks(it.Desde).Clase = Tok.Numero)
        If Not listas.Any(Function(l) l.Any(suelto)) Then Return
        Dim tipos As New List(Of List(Of Type))
        For b As Integer = 0 To ramas.Count - 1
            Dim res = Correr(tr.Escribir(ramas(b)(0), ramas(b)(1)), Nothing, True)
            If res.Columnas Is Nothing OrElse res.Columnas.Count <> listas(b).Count OrElse listas(b).Count <> listas(0).Count Then Return
            tipos.Add(res.Columnas.Select(Function(c) c.Tipo).ToList())
        Next
        For pos As Integer = 0 To listas(0).Count - 1
            Dim fecha = False, cadena = False
            For b As Integer = 0 To ramas.Count - 1
                If suelto(listas(b)(pos)) Then Continue For
                If tipos(b)(pos) Is GetType(DateTime) Then fecha = True
                If tipos(b)(pos) Is GetType(String) Then cadena = True
            Next
            For b As Integer = 0 To ramas.Count - 1
                Dim it = listas(b)(pos)
                If Not suelto(it) Then Continue For
                Dim k = toks(it.Desde)
                If fecha AndAlso k.Clase = Tok.Cadena AndAlso k.Texto.Trim() = "" Then tr.Reemplazos(it.Desde) = "CAST('19000101' AS timestamp(3))"
                If cadena AndAlso k.Clase = Tok.Numero Then tr.Reemplazos(it.Desde) = "'" & k.Texto & "'"
            Next
        Next
    End Sub

    ' Runs one PostgreSQL statement; inside a transaction under a savepoint, so that a failing statement
    ' leaves the transaction usable, as on SQL Server.
    Private Function Correr(ByVal texto As String, ByVal items As List(Of ItemSelect), ByVal soloEsquema As Boolean) As Resultado
        Try
            If trans Is Nothing Then Return Leer(texto, items, soloEsquema)
            trans.Save("tsql")
            Try
                Dim r = Leer(texto, items, soloEsquema)
                trans.Release("tsql")
                Return r
            Catch When cnn.FullState = ConnectionState.Open
                trans.Rollback("tsql")
                Throw
            End Try
        Catch ex As PostgresException
            Throw ErrorDe(ex)
        Catch ex As NpgsqlException
            Throw New ErrorSql(50000, ex.Message)
        Catch ex As InvalidCastException
            Throw New ErrorSql(50000, ex.Message)
        Catch ex As OverflowException
            Throw New ErrorSql(8115, "Arithmetic overflow error: " & ex.Message)
        End Try
    End Function

    Private Function Leer(ByVal texto As String, ByVal items As List(Of ItemSelect), ByVal soloEsquema As Boolean) As Resultado
        Dim res As New Resultado
        Using cmd As New NpgsqlCommand(texto, cnn, trans)
            Using r = cmd.ExecuteReader(If(soloEsquema, CommandBehavior.SchemaOnly, CommandBehavior.Default))
                If r.FieldCount = 0 Then
                    res.FilasAfectadas = r.RecordsAffected
                    Return res
                End If
                res.Columnas = New List(Of Columna)
                For i As Integer = 0 To r.FieldCount - 1
                    Dim c As New Columna With {.Nombre = NombreColumna(r.GetName(i), i, r.FieldCount, items), .Tipo = r.GetFieldType(i)}
                    ' declared length / precision, from e.g. "character varying(40)", "numeric(9, 2)"
                    Dim m = System.Text.RegularExpressions.Regex.Match(r.GetDataTypeName(i), "\((\d+)(?:,\s*(\d+))?\)")
                    If c.Tipo Is GetType(String) AndAlso m.Success Then c.Largo = CInt(m.Groups(1).Value)
                    If c.Tipo Is GetType(String) AndAlso r.GetDataTypeName(i) = "character" Then c.Largo = 1
                    If c.Tipo Is GetType(Decimal) Then
                        c.Precision = If(m.Success, CByte(m.Groups(1).Value), CByte(38))
                        c.Escala = If(m.Success AndAlso m.Groups(2).Success, CByte(m.Groups(2).Value), CByte(0))
                    End If
                    res.Columnas.Add(c)
                Next
                If soloEsquema Then Return res
                While r.Read()
                    Dim fila(r.FieldCount - 1) As Object
                    r.GetValues(fila)
                    res.Filas.Add(fila)
                End While
            End Using
        End Using
        ' numeric without a declared scale (sums, ISNULL...): the largest scale among the values
        For i As Integer = 0 To res.Columnas.Count - 1
            ' SQL Server derives a result's scale from the expression's types, but here it comes
            ' from the rows fetched. An empty result keeps scale 0, and the same query can report
            ' different scales as the data changes.
            If res.Columnas(i).Tipo Is GetType(Decimal) AndAlso res.Columnas(i).Precision = 38 Then
                For Each f As Object() In res.Filas
                    If TypeOf f(i) Is Decimal Then
                        Dim escala = CByte((Decimal.GetBits(CDec(f(i)))(3) >> 16) And &HFF)
                        If escala > res.Columnas(i).Escala Then res.Columnas(i).Escala = escala
                    End If
                Next
            End If
        Next
        Return res
    End Function

    ' SQL Server's name for column i: the alias as written, a column's name in upper case, "" for an
    ' expression; columns of a * keep PostgreSQL's name, in upper case.
    Private Shared Function NombreColumna(ByVal pg As String, ByVal i As Integer, ByVal total As Integer, ByVal items As List(Of ItemSelect)) As String
        If items IsNot Nothing Then
            Dim primera = items.FindIndex(Function(x) x.Nombre Is Nothing)
            If primera < 0 Then
                If items.Count = total Then Return items(i).Nombre
            Else
                Dim despues = items.Count - 1 - items.FindLastIndex(Function(x) x.Nombre Is Nothing)
                If i < primera Then Return items(i).Nombre
                If i >= total - despues Then Return items(items.Count - (total - i)).Nombre
            End If
        End If
        ' SQL Server keeps a table column's name in the case of the table's definition, whereas
        ' here every name that falls through to PostgreSQL's is upper-cased.
        Return If(pg = "?column?", "", pg.ToUpperInvariant())
    End Function

    Private Shared Function ErrorDe(ByVal ex As PostgresException) As ErrorSql
        Dim n = 50000
        Select Case ex.SqlState
            Case "23505" : n = 2627      ' unique / primary key
            Case "23503", "23514" : n = 547
            Case "23502" : n = 515
            Case "42P01" : n = 208
            Case "42703" : n = 207
            Case "42702" : n = 209
            Case "42P07" : n = 2714
            Case "42601" : n = 102
            Case "42883" : n = If(ex.MessageText.StartsWith("operator"), 402, 195)
            Case "42804" : n = 206
            Case "22P02", "22018" : n = 245
            Case "22007", "22008" : n = 241
            Case "22001" : n = 8152
            Case "22003" : n = 8115
            Case "22012" : n = 8134
            Case "21000" : n = 512
            Case "40P01", "40001" : n = 1205
        End Select
        Return New ErrorSql(n, ex.MessageText)
    End Function

    Public Sub Comenzar()
        If nivel = 0 Then trans = cnn.BeginTransaction()
        nivel += 1
    End Sub

    Public Sub Confirmar()
        If nivel = 0 Then Throw New ErrorSql(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        nivel -= 1
        If nivel > 0 Then Return
        Dim t = trans
        trans = Nothing
        Try
            t.Commit()
        Catch ex As PostgresException
            Throw ErrorDe(ex)
        End Try
    End Sub

    Public Sub Deshacer()
        If nivel = 0 Then Throw New ErrorSql(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        nivel = 0
        Dim t = trans
        trans = Nothing
        t.Rollback()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        cnn.Dispose()
    End Sub
End Class
