' SQL Server stand-in: T-SQL read into tokens and statements (Lector), and one statement written as
' PostgreSQL (Traductor). The functions, operators and collation the output relies on are created by
' Preparacion.vb.
Imports System.Globalization
Imports System.Text

Friend Enum Tok
    Palabra     ' keyword or unquoted name
    Nombre      ' [name] or "name", Texto without the quotes
    Cadena      ' 'text', Texto without the quotes
    Numero
    Variable    ' @name or @@name
    Simbolo
End Enum

Friend Class Token
    Public Clase As Tok
    Public Texto As String

    Public Sub New(ByVal clase As Tok, ByVal texto As String)
        Me.Clase = clase
        Me.Texto = texto
    End Sub

    Public Function Es(ByVal ParamArray palabras() As String) As Boolean
        If Clase <> Tok.Palabra Then Return False
        For Each p As String In palabras
            If String.Equals(Texto, p, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Public Function EsSimbolo(ByVal s As String) As Boolean
        Return Clase = Tok.Simbolo AndAlso Texto = s
    End Function

    Public ReadOnly Property EsNombre() As Boolean
        Get
            Return Clase = Tok.Palabra OrElse Clase = Tok.Nombre
        End Get
    End Property
End Class

' One statement of a batch. Clase: SQL, DECLARE, SET, IF, BLOQUE, BEGINTRAN, COMMIT, ROLLBACK, RETURN, NADA.
Friend Class Sentencia
    Public Clase As String
    Public Toks As List(Of Token)            ' SQL: the statement; DECLARE/SET: what follows the keyword; IF: the condition
    Public Cuerpo As List(Of Sentencia)      ' BLOQUE: its statements; IF: then [, else]
End Class

' One item of a select list: tokens [Desde, Hasta), the expression [Desde, FinExpr).
Friend Class ItemSelect
    Public Desde, FinExpr, Hasta As Integer
    Public Nombre As String                  ' as SQL Server names the column; Nothing for * (PostgreSQL's name)
    Public AliasImplicito As Integer = -1    ' token of an alias written without AS
End Class

Friend Module Lector
    ' Words that begin a statement (see FinSentencia for SELECT, INSERT, UPDATE, DELETE and SET).
    Private ReadOnly Comienzos As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "DECLARE", "SET", "IF", "BEGIN", "END", "ELSE", "WHILE", "PRINT",
        "RETURN", "EXEC", "EXECUTE", "COMMIT", "ROLLBACK", "CREATE", "ALTER", "DROP", "TRUNCATE", "GO", "USE", "SAVE"}

    Public Function Tokenizar(ByVal sql As String) As List(Of Token)
        Dim l As New List(Of Token)
        Dim i = 0, n = sql.Length
        While i < n
            Dim c = sql(i)
            Dim sig = If(i + 1 < n, sql(i + 1), ChrW(0))
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso sig = "-"c Then
                While i < n AndAlso sql(i) <> vbLf
                    i += 1
                End While
            ElseIf c = "/"c AndAlso sig = "*"c Then
                Dim nivel = 0
                Do
                    If i + 1 < n AndAlso sql(i) = "/"c AndAlso sql(i + 1) = "*"c Then
                        nivel += 1 : i += 2
                    ElseIf i + 1 < n AndAlso sql(i) = "*"c AndAlso sql(i + 1) = "/"c Then
                        nivel -= 1 : i += 2
                    Else
                        i += 1
                    End If
                Loop While nivel > 0 AndAlso i < n
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso sig = "'"c) Then
                If c <> "'"c Then i += 1
                l.Add(New Token(Tok.Cadena, Entre(sql, i, "'"c)))
            ElseIf c = "["c Then
                l.Add(New Token(Tok.Nombre, Entre(sql, i, "]"c)))
            ElseIf c = """"c Then
                l.Add(New Token(Tok.Nombre, Entre(sql, i, """"c)))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso Char.IsDigit(sig)) Then
                Dim j = i
                While j < n AndAlso (Char.IsDigit(sql(j)) OrElse sql(j) = "."c)
                    j += 1
                End While
                If j + 1 < n AndAlso (sql(j) = "e"c OrElse sql(j) = "E"c) AndAlso (Char.IsDigit(sql(j + 1)) OrElse
                        ((sql(j + 1) = "+"c OrElse sql(j + 1) = "-"c) AndAlso j + 2 < n AndAlso Char.IsDigit(sql(j + 2)))) Then
                    j += 2
                    While j < n AndAlso Char.IsDigit(sql(j))
                        j += 1
                    End While
                End If
                l.Add(New Token(Tok.Numero, sql.Substring(i, j - i)))
                i = j
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "@"c Then
                Dim j = i + 1
                If c = "@"c AndAlso sig = "@"c Then j += 1
                While j < n AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse "_#$@".IndexOf(sql(j)) >= 0)
                    j += 1
                End While
                l.Add(New Token(If(c = "@"c, Tok.Variable, Tok.Palabra), sql.Substring(i, j - i)))
                i = j
            Else
                Dim dos = sql.Substring(i, Math.Min(2, n - i))
                If Array.IndexOf({"<>", "<=", ">=", "!=", "!<", "!>"}, dos) >= 0 Then
                    l.Add(New Token(Tok.Simbolo, dos)) : i += 2
                Else
                    l.Add(New Token(Tok.Simbolo, c.ToString())) : i += 1
                End If
            End If
        End While
        Return l
    End Function

    ' Text between quotes starting at sql(i), a doubled closing quote standing for one; leaves i after it.
    Private Function Entre(ByVal sql As String, ByRef i As Integer, ByVal cierre As Char) As String
        Dim sb As New StringBuilder
        Dim inicio = i
        i += 1
        While i < sql.Length
            If sql(i) = cierre Then
                If i + 1 < sql.Length AndAlso sql(i + 1) = cierre Then
                    sb.Append(cierre) : i += 2
                Else
                    i += 1
                    Return sb.ToString()
                End If
            Else
                sb.Append(sql(i)) : i += 1
            End If
        End While
        Throw New ErrorSql(105, "Unclosed quotation mark after the character string '" & sql.Substring(inicio) & "'.")
    End Function

    Public Function Sig(ByVal t As List(Of Token), ByVal i As Integer) As Token
        If i >= 0 AndAlso i < t.Count Then Return t(i)
        Return New Token(Tok.Simbolo, "")
    End Function

    ' Index of the ")" that closes the "(" at t(i).
    Public Function Cierre(ByVal t As List(Of Token), ByVal i As Integer) As Integer
        Dim prof = 0
        For j As Integer = i To t.Count - 1
            If t(j).EsSimbolo("(") Then prof += 1
            If t(j).EsSimbolo(")") Then
                prof -= 1
                If prof = 0 Then Return j
            End If
        Next
        Throw New ErrorSql(102, "Incorrect syntax: '(' without ')'.")
    End Function

    Public Function Sintaxis(ByVal k As Token) As ErrorSql
        Return New ErrorSql(156, "Incorrect syntax near '" & k.Texto & "'.")
    End Function

    Public Function Sentencias(ByVal t As List(Of Token)) As List(Of Sentencia)
        Dim i = 0
        Dim l = Bloque(t, i, False)
        If i < t.Count Then Throw Sintaxis(t(i))
        Return l
    End Function

    Private Function Bloque(ByVal t As List(Of Token), ByRef i As Integer, ByVal hastaEnd As Boolean) As List(Of Sentencia)
        Dim l As New List(Of Sentencia)
        While i < t.Count
            If t(i).EsSimbolo(";") Then
                i += 1
            ElseIf t(i).Es("END") Then
                If Not hastaEnd Then Throw Sintaxis(t(i))
                i += 1
                Return l
            Else
                l.Add(Una(t, i))
            End If
        End While
        If hastaEnd Then Throw New ErrorSql(102, "Incorrect syntax: BEGIN without END.")
        Return l
    End Function

    Private Function Una(ByVal t As List(Of Token), ByRef i As Integer) As Sentencia
        While Sig(t, i).EsSimbolo(";")
            i += 1
        End While
        If i >= t.Count Then Throw New ErrorSql(102, "Incorrect syntax near the end of the batch.")
        Dim p = t(i)
        Dim s As New Sentencia With {.Clase = "SQL"}
        If p.Es("BEGIN") AndAlso Sig(t, i + 1).Es("TRAN", "TRANSACTION") Then
            s.Clase = "BEGINTRAN" : i += 2 : SaltarNombre(t, i)
        ElseIf p.Es("BEGIN") Then
            i += 1
            s.Clase = "BLOQUE" : s.Cuerpo = Bloque(t, i, True)
        ElseIf p.Es("COMMIT", "ROLLBACK") Then
            s.Clase = p.Texto.ToUpperInvariant() : i += 1
            If Sig(t, i).Es("TRAN", "TRANSACTION", "WORK") Then i += 1
            SaltarNombre(t, i)
        ElseIf p.Es("IF") Then
            Dim fin = FinCondicion(t, i + 1)
            s.Clase = "IF" : s.Toks = t.GetRange(i + 1, fin - i - 1) : i = fin
            s.Cuerpo = New List(Of Sentencia) From {Una(t, i)}
            Dim j = i
            While Sig(t, j).EsSimbolo(";")
                j += 1
            End While
            If Sig(t, j).Es("ELSE") Then
                i = j + 1
                s.Cuerpo.Add(Una(t, i))
            End If
        ElseIf p.Es("RETURN") Then
            s.Clase = "RETURN" : i += 1
        Else
            Dim fin = FinSentencia(t, i)
            If p.Es("DECLARE") OrElse (p.Es("SET") AndAlso Sig(t, i + 1).Clase = Tok.Variable) Then
                s.Clase = p.Texto.ToUpperInvariant() : s.Toks = t.GetRange(i + 1, fin - i - 1)
            ElseIf p.Es("SET", "PRINT", "GO", "USE") Then
                s.Clase = "NADA"     ' session options and messages: nothing to do here
            Else
                s.Toks = t.GetRange(i, fin - i)
            End If
            i = fin
        End If
        Return s
    End Function

    Private Sub SaltarNombre(ByVal t As List(Of Token), ByRef i As Integer)
        Dim k = Sig(t, i)
        If k.Clase = Tok.Variable OrElse k.Clase = Tok.Nombre OrElse (k.Clase = Tok.Palabra AndAlso Not Comienzos.Contains(k.Texto)) Then i += 1
    End Sub

    ' End of the condition of an IF that starts at t(i): the first word at depth 0 that begins a statement.
    Private Function FinCondicion(ByVal t As List(Of Token), ByVal i As Integer) As Integer
        Dim prof = 0, casos = 0
        For j As Integer = i To t.Count - 1
            Dim k = t(j)
            If k.EsSimbolo("(") Then prof += 1
            If k.EsSimbolo(")") Then prof -= 1
            If prof = 0 AndAlso k.Es("CASE") Then casos += 1
            If prof = 0 AndAlso casos > 0 AndAlso k.Es("END") Then
                casos -= 1
            ElseIf prof = 0 AndAlso casos = 0 AndAlso k.Clase = Tok.Palabra AndAlso Comienzos.Contains(k.Texto) Then
                Return j
            End If
        Next
        Throw New ErrorSql(102, "Incorrect syntax near the end of the batch: IF without a statement.")
    End Function

    ' End (exclusive) of the statement that starts at t(inicio): a ";" or a word at depth 0 that begins the next one.
    Private Function FinSentencia(ByVal t As List(Of Token), ByVal inicio As Integer) As Integer
        Dim clase = t(inicio)
        Dim prof = 0, casos = 0
        Dim conValues = False, conSelect = False, conSet = False
        For j As Integer = inicio + 1 To t.Count - 1
            Dim k = t(j)
            If k.EsSimbolo("(") Then
                prof += 1
            ElseIf k.EsSimbolo(")") Then
                prof -= 1
            ElseIf prof > 0 Then
            ElseIf k.EsSimbolo(";") Then
                Return j
            ElseIf k.Clase = Tok.Palabra Then
                Dim previo = t(j - 1)
                If k.Es("CASE") Then
                    casos += 1
                ElseIf casos > 0 Then
                    If k.Es("END") Then casos -= 1
                ElseIf k.Es("VALUES") Then
                    conValues = True
                ElseIf k.Es("SELECT") Then
                    If previo.Es("UNION", "ALL", "EXCEPT", "INTERSECT") Then Continue For
                    If previo.Es("AS") AndAlso clase.Es("CREATE", "ALTER") Then Continue For
                    If clase.Es("INSERT") AndAlso Not conValues AndAlso Not conSelect Then
                        conSelect = True
                        Continue For
                    End If
                    Return j
                ElseIf k.Es("INSERT", "UPDATE", "DELETE") Then
                    If Not previo.Es("ON") Then Return j
                ElseIf k.Es("SET") Then
                    If Not (clase.Es("UPDATE") AndAlso Not conSet) Then Return j
                    conSet = True
                ElseIf Comienzos.Contains(k.Texto) Then
                    Return j
                End If
            End If
        Next
        Return t.Count
    End Function

    ' Items of the select list whose SELECT is t(iSelect).
    Public Function ListaSelect(ByVal t As List(Of Token), ByVal iSelect As Integer) As List(Of ItemSelect)
        Dim j = iSelect + 1
        If Sig(t, j).Es("DISTINCT", "ALL") Then j += 1
        Dim items As New List(Of ItemSelect)
        Dim desde = j, prof = 0, casos = 0
        While j < t.Count
            Dim k = t(j)
            If k.EsSimbolo("(") Then
                prof += 1
            ElseIf k.EsSimbolo(")") Then
                If prof = 0 Then Exit While
                prof -= 1
            ElseIf prof = 0 Then
                If k.Es("CASE") Then
                    casos += 1
                ElseIf casos > 0 Then
                    If k.Es("END") Then casos -= 1
                ElseIf k.EsSimbolo(",") Then
                    items.Add(Item(t, desde, j))
                    desde = j + 1
                ElseIf k.EsSimbolo(";") OrElse k.Es("FROM", "INTO", "WHERE", "GROUP", "HAVING", "ORDER", "UNION", "EXCEPT", "INTERSECT", "OPTION") Then
                    Exit While
                End If
            End If
            j += 1
        End While
        items.Add(Item(t, desde, j))
        Return items
    End Function

    ' Words after which a name is an operand, not an alias.
    Private ReadOnly NoAlias As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "END", "NULL", "AND", "OR", "NOT", "IS", "CASE", "WHEN", "THEN", "ELSE", "SELECT", "DISTINCT", "AS", "LIKE", "IN", "BETWEEN", "EXISTS"}

    Private Function Item(ByVal t As List(Of Token), ByVal a As Integer, ByVal b As Integer) As ItemSelect
        Dim it As New ItemSelect With {.Desde = a, .FinExpr = b, .Hasta = b, .Nombre = ""}
        If b <= a Then Return it
        Dim ult = t(b - 1)
        If ult.EsSimbolo("*") Then
            it.Nombre = Nothing
        ElseIf b - a >= 3 AndAlso t(b - 2).Es("AS") Then
            it.Nombre = ult.Texto : it.FinExpr = b - 2
        ElseIf b - a >= 2 AndAlso (ult.Clase = Tok.Nombre OrElse (ult.Clase = Tok.Palabra AndAlso Not NoAlias.Contains(ult.Texto))) AndAlso
                Not t(b - 2).EsSimbolo(".") AndAlso (t(b - 2).Clase <> Tok.Simbolo OrElse t(b - 2).EsSimbolo(")")) AndAlso
                Not (t(b - 2).Clase = Tok.Palabra AndAlso NoAlias.Contains(t(b - 2).Texto)) Then
            it.Nombre = ult.Texto : it.FinExpr = b - 1 : it.AliasImplicito = b - 1
        Else
            ' a column as written, (column), or an expression without a name
            Dim x = a, y = b
            While t(x).EsSimbolo("(") AndAlso Cierre(t, x) = y - 1
                x += 1 : y -= 1
            End While
            Dim columna = (y - x) Mod 2 = 1
            For j As Integer = x To y - 1
                If If((j - x) Mod 2 = 0, Not t(j).EsNombre, Not t(j).EsSimbolo(".")) Then columna = False
            Next
            If columna AndAlso (t(y - 1).Clase = Tok.Nombre OrElse Not NoAlias.Contains(t(y - 1).Texto)) Then it.Nombre = t(y - 1).Texto.ToUpperInvariant()
        End If
        Return it
    End Function

    ' Indexes of the SELECT of each branch of a statement's top-level UNION / EXCEPT / INTERSECT, and where each ends.
    Public Function Ramas(ByVal t As List(Of Token)) As List(Of Integer())
        Dim l As New List(Of Integer())
        Dim prof = 0
        For j As Integer = 0 To t.Count - 1
            If t(j).EsSimbolo("(") Then prof += 1
            If t(j).EsSimbolo(")") Then prof -= 1
            If prof <> 0 Then Continue For
            If t(j).Es("SELECT") AndAlso (j = 0 OrElse t(j - 1).Es("UNION", "ALL", "EXCEPT", "INTERSECT")) Then l.Add({j, t.Count})
            If l.Count > 0 AndAlso t(j).Es("UNION", "EXCEPT", "INTERSECT", "ORDER") AndAlso l(l.Count - 1)(1) = t.Count Then l(l.Count - 1)(1) = j
        Next
        Return l
    End Function

    ' PostgreSQL type for the T-SQL type written at t(i); leaves i after it. porDefecto: length of a
    ' VARCHAR written without one (1 in declarations, 30 in CAST/CONVERT). cadena: whether it is a string type.
    Public Function Tipo(ByVal t As List(Of Token), ByRef i As Integer, ByVal porDefecto As Integer, ByRef cadena As Boolean) As String
        Dim nombre = Sig(t, i).Texto.ToUpperInvariant()
        i += 1
        If (nombre = "CHARACTER" OrElse nombre = "CHAR") AndAlso Sig(t, i).Es("VARYING") Then
            nombre = "VARCHAR" : i += 1
        ElseIf nombre = "DOUBLE" AndAlso Sig(t, i).Es("PRECISION") Then
            nombre = "FLOAT" : i += 1
        End If
        Dim args As New List(Of String)
        If Sig(t, i).EsSimbolo("(") Then
            Dim c = Cierre(t, i)
            For j As Integer = i + 1 To c - 1
                If Not t(j).EsSimbolo(",") Then args.Add(t(j).Texto.ToUpperInvariant())
            Next
            i = c + 1
        End If
        Dim largo = If(args.Count > 0, args(0), porDefecto.ToString())
        cadena = False
        Select Case nombre
            Case "INT", "INTEGER" : Return "integer"
            Case "BIGINT" : Return "bigint"
            ' PostgreSQL has no one-byte integer, so tinyint becomes smallint here and accepts
            ' negative values and values above 255, both of which SQL Server's tinyint rejects.
            Case "SMALLINT", "TINYINT" : Return "smallint"
            Case "BIT" : Return "boolean"
            Case "NUMERIC", "DECIMAL", "DEC" : Return "numeric(" & If(args.Count > 0, args(0), "18") & "," & If(args.Count > 1, args(1), "0") & ")"
            Case "FLOAT" : Return If(args.Count > 0 AndAlso Val(args(0)) <= 24, "real", "double precision")
            Case "REAL" : Return "real"
            Case "MONEY" : Return "numeric(19,4)"
            Case "SMALLMONEY" : Return "numeric(10,4)"
            ' timestamp(3) rounds to whole milliseconds, whereas SQL Server's datetime rounds to
            ' steps of .000, .003 and .007 seconds, so stored fractions can differ in the last
            ' digit.
            Case "DATETIME" : Return "timestamp(3)"
            Case "SMALLDATETIME" : Return "timestamp(0)"
            ' PostgreSQL's timestamp and time keep microseconds, while SQL Server's datetime2 and
            ' time keep up to 100-nanosecond units, so the seventh fractional digit is lost.
            Case "DATETIME2" : Return "timestamp"
            Case "DATE" : Return "date"
            Case "TIME" : Return "time"
            Case "UNIQUEIDENTIFIER" : Return "uuid"
            Case "BINARY", "VARBINARY", "IMAGE" : Return "bytea"
        End Select
        cadena = True
        Select Case nombre
            Case "CHAR", "NCHAR", "CHARACTER" : Return "char(" & If(args.Count > 0, args(0), "1") & ")"
            Case "VARCHAR", "NVARCHAR" : Return If(largo = "MAX", "text", "varchar(" & largo & ")")
            Case "SYSNAME" : Return "varchar(128)"
            Case "TEXT", "NTEXT" : Return "text"
        End Select
        ' Types not listed above, such as datetimeoffset, xml or sql_variant, raise error 2715
        ' here, although SQL Server knows them.
        Throw New ErrorSql(2715, "Column, parameter, or variable: Cannot find data type " & nombre & ".")
    End Function

    ' A string as a PostgreSQL literal. Dates as es-PY writes them ("15/12/2026 10:30:00 p. m.")
    ' get AM/PM, which PostgreSQL's date input reads. A blank string is typed text, so that where a
    ' date is wanted it goes through the casts and operators of Preparacion (tsql.fecha: 1900-01-01)
    ' instead of PostgreSQL's date input, which rejects it.
    Public Function Literal(ByVal s As String) As String
        If s.Trim(" "c) = "" Then Return "CAST('" & s & "' AS text)"
        Dim m = System.Text.RegularExpressions.Regex.Match(s, "^(\s*\d{1,2}/\d{1,2}/\d{4}\s+\d{1,2}:\d{2}(:\d{2})?)\s*([ap])\.\s?m\.(\s*)$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then s = m.Groups(1).Value & " " & m.Groups(3).Value.ToUpperInvariant() & "M" & m.Groups(4).Value
        Return "'" & s.Replace("'", "''") & "'"
    End Function
End Module

' Writes the tokens of one statement as PostgreSQL.
Friend Class Traductor
    ' Words PostgreSQL reserves and T-SQL does not: written quoted when used as names.
    Private Shared ReadOnly SoloPg As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "ANALYSE", "ANALYZE", "ARRAY", "ASYMMETRIC", "BOTH", "CONCURRENTLY", "DEFERRABLE", "DO", "FREEZE", "ILIKE", "INITIALLY",
        "ISNULL", "LATERAL", "LEADING", "LIMIT", "LOCALTIME", "LOCALTIMESTAMP", "NOTNULL", "OFFSET", "ONLY", "OVERLAPS",
        "PLACING", "RETURNING", "SIMILAR", "SYMMETRIC", "TABLESAMPLE", "TRAILING", "VARIADIC", "VERBOSE", "WINDOW"}

    Private ReadOnly t As List(Of Token)
    Private ReadOnly variable As Func(Of String, String)
    Private sb As StringBuilder
    Public ReadOnly Reemplazos As New Dictionary(Of Integer, String)   ' token index -> text written instead
    Public Omitir As HashSet(Of String)                                ' words left out (CREATE TABLE)

    ' variable: the literal for "@name" (throws when not declared).
    Public Sub New(ByVal toks As List(Of Token), ByVal variable As Func(Of String, String))
        t = toks
        Me.variable = variable
    End Sub

    Public Function Escribir() As String
        Return Escribir(0, t.Count)
    End Function

    Public Function Escribir(ByVal desde As Integer, ByVal hasta As Integer) As String
        Dim previo = sb
        sb = New StringBuilder
        Try
            Rango(desde, hasta)
            Return sb.ToString()
        Finally
            sb = previo
        End Try
    End Function

    Private Sub Poner(ByVal s As String)
        If sb.Length > 0 AndAlso s <> "," AndAlso s <> ")" AndAlso s <> "." Then
            Dim u = sb(sb.Length - 1)
            If u <> "("c AndAlso u <> "."c Then sb.Append(" "c)
        End If
        sb.Append(s)
    End Sub

    Private Sub Rango(ByVal desde As Integer, ByVal hasta As Integer)
        Dim i = desde
        While i < hasta
            Dim k = t(i)
            If Reemplazos.ContainsKey(i) Then
                Poner(Reemplazos(i)) : i += 1
                Continue While
            End If
            If k.EsNombre AndAlso k.Texto.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso Sig(t, i + 1).EsSimbolo(".") Then
                i += 2      ' dbo.X: the tables are in PostgreSQL's public schema
                Continue While
            End If
            Select Case k.Clase
                Case Tok.Cadena : Poner(Literal(k.Texto))
                Case Tok.Numero : Poner(k.Texto)
                Case Tok.Nombre : Poner(Citado(k.Texto))
                Case Tok.Variable : Poner(variable(k.Texto))
                Case Tok.Simbolo
                    Select Case k.Texto
                        Case "!=" : Poner("<>")
                        Case "!<" : Poner(">=")
                        Case "!>" : Poner("<=")
                        Case Else : Poner(k.Texto)
                    End Select
                Case Tok.Palabra
                    If Omitir IsNot Nothing AndAlso Omitir.Contains(k.Texto) Then
                    ElseIf k.Es("ORDER") AndAlso Sig(t, i + 1).Es("BY") Then
                        i = Orden(i + 2, hasta) - 1
                    ElseIf k.Es("LIKE") Then
                        ' PostgreSQL 15 has no LIKE under the case-insensitive collation: ILIKE under a deterministic one.
                        Dim f = FinPrimario(i + 1)
                        ' Under ILIKE, bracket sets such as [a-c] in the pattern match only the
                        ' literal characters and a backslash acts as the escape character, whereas
                        ' SQL Server's LIKE reads brackets as character sets and gives backslash
                        ' no special meaning.
                        Poner("ILIKE")
                        Rango(i + 1, f)
                        Poner("COLLATE ""und-x-icu""")
                        i = f - 1
                    ElseIf i + 1 < hasta AndAlso t(i + 1).EsSimbolo("(") AndAlso Cierre(t, i + 1) < hasta AndAlso (k.Es("ISNULL") OrElse Not SoloPg.Contains(k.Texto)) Then
                        Dim c = Cierre(t, i + 1)
                        Funcion(i, c)
                        i = c
                    ElseIf SoloPg.Contains(k.Texto) Then
                        Poner(Citado(k.Texto))
                    Else
                        Poner(k.Texto)
                    End If
            End Select
            i += 1
        End While
    End Sub

    Public Shared Function Citado(ByVal nombre As String) As String
        Return """" & nombre.ToLowerInvariant().Replace("""", """""") & """"
    End Function

    ' End (exclusive) of the operand that starts at t(i).
    Private Function FinPrimario(ByVal i As Integer) As Integer
        Dim k = Sig(t, i)
        If k.EsSimbolo("(") Then Return Cierre(t, i) + 1
        If k.EsSimbolo("-") OrElse k.EsSimbolo("+") Then Return FinPrimario(i + 1)
        If k.Clase = Tok.Palabra AndAlso Sig(t, i + 1).EsSimbolo("(") Then Return Cierre(t, i + 1) + 1
        If k.EsNombre Then
            While Sig(t, i + 1).EsSimbolo(".") AndAlso Sig(t, i + 2).EsNombre
                i += 2
            End While
        End If
        Return i + 1
    End Function

    ' ORDER BY list starting at t(i): SQL Server sorts NULL first, PostgreSQL last. Returns where the list ends.
    Private Function Orden(ByVal i As Integer, ByVal hasta As Integer) As Integer
        Dim fin = i, prof = 0
        While fin < hasta
            If t(fin).EsSimbolo("(") Then prof += 1
            If t(fin).EsSimbolo(")") Then prof -= 1
            If prof < 0 OrElse (prof = 0 AndAlso (t(fin).EsSimbolo(";") OrElse t(fin).Es("FOR", "OPTION", "OFFSET", "UNION"))) Then Exit While
            fin += 1
        End While
        Poner("ORDER BY")
        Dim primero = True
        For Each a As Integer() In Argumentos(i, fin)
            If Not primero Then Poner(",")
            primero = False
            Dim desc = a(1) > a(0) AndAlso t(a(1) - 1).Es("DESC")
            Dim f = If(a(1) > a(0) AndAlso t(a(1) - 1).Es("ASC", "DESC"), a(1) - 1, a(1))
            Rango(a(0), f)
            Poner(If(desc, "DESC NULLS LAST", "NULLS FIRST"))
        Next
        Return fin
    End Function

    ' Arguments of the call whose "(" is t(a - 1) and ")" is t(c): token ranges split at top-level commas.
    Private Function Argumentos(ByVal a As Integer, ByVal c As Integer) As List(Of Integer())
        Dim l As New List(Of Integer())
        Dim prof = 0, desde = a
        For j As Integer = a To c - 1
            If t(j).EsSimbolo("(") Then prof += 1
            If t(j).EsSimbolo(")") Then prof -= 1
            If prof = 0 AndAlso t(j).EsSimbolo(",") Then
                l.Add({desde, j}) : desde = j + 1
            End If
        Next
        l.Add({desde, c})
        Return l
    End Function

    ' A call: name at t(i), "(" at t(i + 1), ")" at t(c).
    Private Sub Funcion(ByVal i As Integer, ByVal c As Integer)
        Dim nombre = t(i).Texto.ToUpperInvariant()
        Select Case nombre
            Case "CAST"
                ' CAST(x AS type)
                Dim comoEn = -1, prof = 0
                For j As Integer = i + 2 To c - 1
                    If t(j).EsSimbolo("(") Then prof += 1
                    If t(j).EsSimbolo(")") Then prof -= 1
                    If prof = 0 AndAlso t(j).Es("AS") Then
                        comoEn = j
                        Exit For
                    End If
                Next
                If comoEn < 0 Then Throw New ErrorSql(102, "Incorrect syntax near 'CAST'.")
                Convertir(comoEn + 1, {i + 2, comoEn}, Nothing)
            Case "CONVERT"
                ' CONVERT(type, x [, style])
                Dim args = Argumentos(i + 2, c)
                If args.Count < 2 Then Throw New ErrorSql(102, "Incorrect syntax near 'CONVERT'.")
                Convertir(args(0)(0), args(1), If(args.Count > 2, args(2), Nothing))
            Case "DATEDIFF", "DATEADD", "DATEPART"
                ' the date part is a word in T-SQL: a string for the functions Preparacion creates
                Poner(nombre.ToLowerInvariant() & "(")
                Poner("'" & t(i + 2).Texto.ToLowerInvariant() & "'")
                Rango(i + 3, c)
                Poner(")")
            Case "COUNT"
                ' SQL Server's COUNT is an int
                Poner("CAST(count(")
                Rango(i + 2, c)
                Poner(") AS integer)")
            Case Else
                Poner(nombre.ToLowerInvariant() & "(")
                Rango(i + 2, c)
                Poner(")")
        End Select
    End Sub

    ' CAST / CONVERT: type written at t(iTipo), value tokens, style tokens or Nothing.
    Private Sub Convertir(ByVal iTipo As Integer, ByVal valor As Integer(), ByVal estilo As Integer())
        Dim cadena As Boolean
        Dim j = iTipo
        Dim pg = Tipo(t, j, 30, cadena)
        Poner("CAST(")
        If cadena Then
            ' numbers and dates become text the way SQL Server writes them
            Poner("tsql.txt(")
            Rango(valor(0), valor(1))
            If estilo IsNot Nothing Then
                Poner(",")
                Rango(estilo(0), estilo(1))
            End If
            Poner(")")
        Else
            Rango(valor(0), valor(1))
        End If
        Poner("AS " & pg & ")")
    End Sub

    ' CREATE TABLE name (columns and constraints) [ON [PRIMARY]]: types mapped, string columns under tsql.ci.
    Public Function CrearTabla() As String
        sb = New StringBuilder
        Omitir = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"CLUSTERED", "NONCLUSTERED", "ASC", "DESC"}
        Dim abre = 2
        While abre < t.Count AndAlso Not t(abre).EsSimbolo("(")
            abre += 1
        End While
        Dim c = Cierre(t, abre)
        Rango(0, abre)
        Poner("(")
        Dim primero = True
        For Each a As Integer() In Argumentos(abre + 1, c)
            If Not primero Then Poner(",")
            primero = False
            If t(a(0)).Es("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK") Then
                Rango(a(0), a(1))
            Else
                Rango(a(0), a(0) + 1)
                Dim cadena As Boolean
                Dim j = a(0) + 1
                Poner(Tipo(t, j, 1, cadena))
                If cadena Then Poner("COLLATE tsql.ci")
                Rango(j, a(1))
            End If
        Next
        Poner(")")
        Return sb.ToString()
    End Function
End Class
