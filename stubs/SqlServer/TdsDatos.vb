' SQL Server stand-in: TDS data types. Reads the parameter values SqlClient sends in an RPC
' and chooses/writes the wire types of result columns (MS-TDS 2.2.5.4 - 2.2.5.5).
Imports System.Data.SqlTypes
Imports System.Globalization
Imports System.IO
Imports System.Text

' Reads a request's bytes (little-endian).
Public Class TdsLector
    Public d As Byte()
    Public pos As Integer

    Public Sub New(ByVal datos As Byte(), ByVal inicio As Integer)
        d = datos
        pos = inicio
    End Sub

    Public Function B() As Byte
        pos += 1
        Return d(pos - 1)
    End Function

    Public Function U2() As Integer
        pos += 2
        Return BitConverter.ToUInt16(d, pos - 2)
    End Function

    Public Function I4() As Integer
        pos += 4
        Return BitConverter.ToInt32(d, pos - 4)
    End Function

    Public Function Bytes(ByVal n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Buffer.BlockCopy(d, pos, r, 0, n)
        pos += n
        Return r
    End Function

    Public Function Texto(ByVal caracteres As Integer) As String
        Return Encoding.Unicode.GetString(Bytes(caracteres * 2))
    End Function

    ' PLP value: total length, then chunks up to a zero-length one; Nothing for NULL.
    Public Function Plp() As Byte()
        Dim total = BitConverter.ToInt64(d, pos)
        pos += 8
        If total = -1 Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim n = I4()
            If n = 0 Then Exit Do
            ms.Write(d, pos, n)
            pos += n
        Loop
        Return ms.ToArray()
    End Function
End Class

' Wire type of one result column.
Public Class TdsColumna
    Public Nombre As String
    Public Tipo As Byte          ' TDS type: &H26 INTN, &H68 BITN, &H6A DECIMALN, &H6D FLTN, &H6F DATETIMN,
                                 ' &H2A DATETIME2N, &H29 TIMEN, &H24 GUID, &HE7 NVARCHAR, &HA5 BIGVARBINARY
    Public Largo As Integer      ' TYPE_INFO length; &HFFFF = (MAX), sent as PLP
    Public Precision As Byte
    Public Escala As Byte
End Class

Public Module TdsDatos
    ' SQL_Latin1_General_CP1_CI_AS (LCID 0x0409, CI/AI-off/WI/KI flags, sort id 52): code page 1252.
    Public ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)
    Private ReadOnly MinDatetime As New DateTime(1753, 1, 1)
    Private ReadOnly MaxDatetime As New DateTime(9999, 12, 31, 23, 59, 59, 997)

    ' One RPC parameter value: TYPE_INFO then the value; NULL gives DBNull.Value.
    Public Function LeerValor(ByVal l As TdsLector) As Object
        Dim tipo = l.B()
        Dim v As Byte()
        Select Case tipo
            Case &H24, &H26, &H68, &H6D, &H6E, &H6F      ' GUID, INTN, BITN, FLTN, MONEYN, DATETIMN
                l.B()
                v = l.Bytes(l.B())
                If v.Length = 0 Then Return DBNull.Value
                Return Fijo(tipo, v)
            Case &H6A, &H6C                              ' DECIMALN, NUMERICN
                l.B()
                l.B()
                Dim escala = l.B()
                v = l.Bytes(l.B())
                If v.Length = 0 Then Return DBNull.Value
                Array.Resize(v, 17)
                Return New Decimal(BitConverter.ToInt32(v, 1), BitConverter.ToInt32(v, 5), BitConverter.ToInt32(v, 9), v(0) = 0, escala)
            Case &H28                                    ' DATEN
                v = l.Bytes(l.B())
                If v.Length = 0 Then Return DBNull.Value
                Return New DateTime(Entero(v, 0, 3) * TimeSpan.TicksPerDay)
            Case &H29, &H2A, &H2B                        ' TIMEN, DATETIME2N, DATETIMEOFFSETN
                Dim escala = l.B()
                v = l.Bytes(l.B())
                If v.Length = 0 Then Return DBNull.Value
                Dim nh = If(escala <= 2, 3, If(escala <= 4, 4, 5))
                Dim hora = Entero(v, 0, nh) * CLng(Math.Pow(10, 7 - escala))
                If tipo = &H29 Then Return New TimeSpan(hora)
                Dim utc = Entero(v, nh, 3) * TimeSpan.TicksPerDay + hora
                If tipo = &H2A Then Return New DateTime(utc)
                Return New DateTimeOffset(utc, TimeSpan.Zero)   ' the instant, in UTC (Npgsql takes no other offset)
            Case &HA5, &HAD, &HA7, &HAF, &HE7, &HEF      ' (VAR)BINARY, (VAR)CHAR, N(VAR)CHAR
                Dim max = l.U2()
                ' The five skipped bytes are the parameter's collation, so char and varchar values
                ' below are always decoded as code page 1252, whereas SQL Server reads them in the
                ' code page of the collation the client sent.
                If tipo <> &HA5 AndAlso tipo <> &HAD Then l.Bytes(5)
                If max = &HFFFF Then
                    v = l.Plp()
                Else
                    Dim n = l.U2()
                    v = If(n = &HFFFF, Nothing, l.Bytes(n))
                End If
                If v Is Nothing Then Return DBNull.Value
                If tipo = &HE7 OrElse tipo = &HEF Then Return Encoding.Unicode.GetString(v)
                If tipo = &HA7 OrElse tipo = &HAF Then Return Ansi.GetString(v)
                Return v
            Case Else
                ' Any other parameter type, such as xml, sql_variant or a table-valued parameter,
                ' fails here with error 50000, although SQL Server accepts those types as RPC
                ' parameters.
                Throw New ErrorSql(50000, "TDS parameter type 0x" & tipo.ToString("X2") & " is not supported.")
        End Select
    End Function

    Private Function Fijo(ByVal tipo As Byte, ByVal v As Byte()) As Object
        Select Case tipo
            Case &H24
                Return New Guid(v)
            Case &H26
                Select Case v.Length
                    Case 1 : Return v(0)
                    Case 2 : Return BitConverter.ToInt16(v, 0)
                    Case 4 : Return BitConverter.ToInt32(v, 0)
                    Case Else : Return BitConverter.ToInt64(v, 0)
                End Select
            Case &H68
                Return v(0) <> 0
            Case &H6D
                If v.Length = 4 Then Return BitConverter.ToSingle(v, 0)
                Return BitConverter.ToDouble(v, 0)
            Case &H6E                                    ' money: (high int, low uint) in 1/10000
                If v.Length = 4 Then Return BitConverter.ToInt32(v, 0) / 10000D
                Return ((CLng(BitConverter.ToInt32(v, 0)) << 32) Or BitConverter.ToUInt32(v, 4)) / 10000D
            Case Else                                    ' datetime / smalldatetime
                If v.Length = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                Return New SqlDateTime(BitConverter.ToInt32(v, 0), BitConverter.ToInt32(v, 4)).Value
        End Select
    End Function

    ' Unsigned little-endian integer of n bytes.
    Private Function Entero(ByVal v As Byte(), ByVal desde As Integer, ByVal n As Integer) As Long
        Dim r As Long = 0
        For i = n - 1 To 0 Step -1
            r = (r << 8) Or v(desde + i)
        Next
        Return r
    End Function

    ' Wire types for a result's columns, from Columna.Tipo and the values themselves.
    Public Function Describir(ByVal res As Resultado) As List(Of TdsColumna)
        Dim lista As New List(Of TdsColumna)
        For i = 0 To res.Columnas.Count - 1
            Dim col = res.Columnas(i)
            Dim c As New TdsColumna With {.Nombre = col.Nombre, .Tipo = &H26}
            Dim t = col.Tipo
            If t Is GetType(Byte) Then
                c.Largo = 1
            ElseIf t Is GetType(Int16) Then
                c.Largo = 2
            ElseIf t Is GetType(Int32) Then
                c.Largo = 4
            ElseIf t Is GetType(Int64) Then
                c.Largo = 8
            ElseIf t Is GetType(Boolean) Then
                c.Tipo = &H68 : c.Largo = 1
            ElseIf t Is GetType(Double) Then
                c.Tipo = &H6D : c.Largo = 8
            ElseIf t Is GetType(Single) Then
                c.Tipo = &H6D : c.Largo = 4
            ElseIf t Is GetType(Guid) Then
                c.Tipo = &H24 : c.Largo = 16
            ElseIf t Is GetType(TimeSpan) Then
                c.Tipo = &H29 : c.Escala = 7
            ElseIf t Is GetType(DateTime) Then
                ' SQL Server datetime; datetime2(7) when a value is outside its range (1753-9999)
                c.Tipo = &H6F : c.Largo = 8
                For Each f In res.Filas
                    If TypeOf f(i) Is DateTime AndAlso (CDate(f(i)) < MinDatetime OrElse CDate(f(i)) > MaxDatetime) Then c.Tipo = &H2A : c.Escala = 7
                Next
            ElseIf t Is GetType(Decimal) Then
                ' declared precision/scale (38 and the values' largest scale when unknown), widened so every value fits exactly
                Dim escala = If(col.Precision > 0, CInt(col.Escala), 0)
                Dim enteros = 1
                For Each f In res.Filas
                    If TypeOf f(i) Is Decimal Then
                        escala = Math.Max(escala, (Decimal.GetBits(CDec(f(i)))(3) >> 16) And &HFF)
                        enteros = Math.Max(enteros, Math.Truncate(Math.Abs(CDec(f(i)))).ToString(CultureInfo.InvariantCulture).Length)
                    End If
                Next
                escala = Math.Min(28, escala)
                Dim prec = Math.Min(38, Math.Max(If(col.Precision > 0, CInt(col.Precision), 38), enteros + escala))
                c.Tipo = &H6A : c.Precision = prec : c.Escala = escala
                c.Largo = If(prec <= 9, 5, If(prec <= 19, 9, If(prec <= 28, 13, 17)))
            ElseIf t Is GetType(Byte()) Then
                c.Tipo = &HA5 : c.Largo = 8000
                For Each f In res.Filas
                    If TypeOf f(i) Is Byte() AndAlso CType(f(i), Byte()).Length > 8000 Then c.Largo = &HFFFF
                Next
            Else
                ' strings and anything else (sent as its text): nvarchar(declared length), nvarchar(4000), or nvarchar(max)
                c.Tipo = &HE7
                Dim largo = 0
                For Each f In res.Filas
                    If Not IsDBNull(f(i)) Then largo = Math.Max(largo, Texto(f(i)).Length)
                Next
                If largo > 4000 Then
                    c.Largo = &HFFFF
                ElseIf col.Largo > 0 AndAlso col.Largo <= 4000 AndAlso largo <= col.Largo Then
                    c.Largo = col.Largo * 2
                Else
                    c.Largo = 8000
                End If
            End If
            lista.Add(c)
        Next
        Return lista
    End Function

    Private Function Texto(ByVal v As Object) As String
        If TypeOf v Is String Then Return v
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Public Sub EscribirColMetadata(ByVal w As BinaryWriter, ByVal cols As List(Of TdsColumna))
        w.Write(CByte(&H81))
        w.Write(CUShort(cols.Count))
        For Each c In cols
            w.Write(0)                   ' user type
            ' Every result column is flagged nullable, whereas SQL Server sends each column's
            ' actual nullability in these flags.
            w.Write(CUShort(1))          ' flags: nullable
            w.Write(c.Tipo)
            Select Case c.Tipo
                Case &H6A
                    w.Write(CByte(c.Largo))
                    w.Write(c.Precision)
                    w.Write(c.Escala)
                Case &H29, &H2A
                    w.Write(c.Escala)
                Case &HE7
                    w.Write(CUShort(c.Largo))
                    ' Every nvarchar column carries this one collation, whereas SQL Server sends
                    ' the collation of each column or expression.
                    w.Write(Collation)
                Case &HA5
                    w.Write(CUShort(c.Largo))
                Case Else
                    w.Write(CByte(c.Largo))
            End Select
            EscribirBVarchar(w, c.Nombre)
        Next
    End Sub

    Public Sub EscribirFila(ByVal w As BinaryWriter, ByVal cols As List(Of TdsColumna), ByVal fila As Object())
        w.Write(CByte(&HD1))
        For i = 0 To cols.Count - 1
            Dim c = cols(i)
            Dim v = fila(i)
            If v Is Nothing OrElse IsDBNull(v) Then
                If c.Largo = &HFFFF Then
                    w.Write(-1L)
                ElseIf c.Tipo = &HE7 OrElse c.Tipo = &HA5 Then
                    w.Write(CUShort(&HFFFF))
                Else
                    w.Write(CByte(0))
                End If
                Continue For
            End If
            Select Case c.Tipo
                Case &H26
                    w.Write(CByte(c.Largo))
                    Select Case c.Largo
                        Case 1 : w.Write(Convert.ToByte(v))
                        Case 2 : w.Write(Convert.ToInt16(v))
                        Case 4 : w.Write(Convert.ToInt32(v))
                        Case Else : w.Write(Convert.ToInt64(v))
                    End Select
                Case &H68
                    w.Write(CByte(1))
                    w.Write(CByte(If(Convert.ToBoolean(v), 1, 0)))
                Case &H6D
                    w.Write(CByte(c.Largo))
                    If c.Largo = 4 Then w.Write(Convert.ToSingle(v)) Else w.Write(Convert.ToDouble(v))
                Case &H24
                    w.Write(CByte(16))
                    w.Write(CType(v, Guid).ToByteArray())
                Case &H6F
                    Dim s As New SqlDateTime(Convert.ToDateTime(v))
                    w.Write(CByte(8))
                    w.Write(s.DayTicks)
                    w.Write(s.TimeTicks)
                Case &H2A
                    Dim f = Convert.ToDateTime(v)
                    w.Write(CByte(8))
                    EscribirEntero(w, f.TimeOfDay.Ticks, 5)
                    EscribirEntero(w, f.Ticks \ TimeSpan.TicksPerDay, 3)
                Case &H29
                    w.Write(CByte(5))
                    EscribirEntero(w, CType(v, TimeSpan).Ticks, 5)
                Case &H6A
                    ' adding a zero of the column's scale brings the value to that scale, exactly
                    Dim bits = Decimal.GetBits(Convert.ToDecimal(v) + New Decimal(0, 0, 0, False, c.Escala))
                    w.Write(CByte(c.Largo))
                    w.Write(CByte(If(bits(3) < 0, 0, 1)))
                    Dim m(15) As Byte
                    For k = 0 To 2
                        BitConverter.GetBytes(bits(k)).CopyTo(m, k * 4)
                    Next
                    w.Write(m, 0, c.Largo - 1)
                Case &HE7, &HA5
                    Dim b As Byte() = If(c.Tipo = &HA5, v, Encoding.Unicode.GetBytes(Texto(v)))
                    If c.Largo = &HFFFF Then
                        w.Write(CLng(b.Length))
                        If b.Length > 0 Then w.Write(b.Length) : w.Write(b)
                        w.Write(0)
                    Else
                        w.Write(CUShort(b.Length))
                        w.Write(b)
                    End If
            End Select
        Next
    End Sub

    Private Sub EscribirEntero(ByVal w As BinaryWriter, ByVal valor As Long, ByVal n As Integer)
        w.Write(BitConverter.GetBytes(valor), 0, n)
    End Sub

    ' B_VARCHAR: length in characters (one byte), then UCS-2.
    Public Sub EscribirBVarchar(ByVal w As BinaryWriter, ByVal s As String)
        If s Is Nothing Then s = ""
        If s.Length > 255 Then s = s.Substring(0, 255)
        w.Write(CByte(s.Length))
        w.Write(Encoding.Unicode.GetBytes(s))
    End Sub
End Module
