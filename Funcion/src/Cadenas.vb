' Text helpers that the data classes, the reports and the cheque prints share.
Public Class Cadenas
    ''' <summary>
    ''' Indexed directly by values 0 to 29, so 21 gives "VEINTIUN" in one lookup; the empty entry at
    ''' 0 lets a zero part add nothing.
    ''' </summary>
    Private Shared ReadOnly Unidades() As String = {"", "UN", "DOS", "TRES", "CUATRO", "CINCO", "SEIS", "SIETE", "OCHO", "NUEVE", _
        "DIEZ", "ONCE", "DOCE", "TRECE", "CATORCE", "QUINCE", "DIECISEIS", "DIECISIETE", "DIECIOCHO", "DIECINUEVE", _
        "VEINTE", "VEINTIUN", "VEINTIDOS", "VEINTITRES", "VEINTICUATRO", "VEINTICINCO", "VEINTISEIS", "VEINTISIETE", "VEINTIOCHO", "VEINTINUEVE"}
    ''' <summary>
    ''' Indexed by the tens digit; entries 0 to 2 stay empty because Centena takes every value below
    ''' 30 from Unidades.
    ''' </summary>
    Private Shared ReadOnly Decenas() As String = {"", "", "", "TREINTA", "CUARENTA", "CINCUENTA", "SESENTA", "SETENTA", "OCHENTA", "NOVENTA"}
    ''' <summary>
    ''' Index 1 is "CIENTO"; an exact 100 never reaches this table, since Centena returns "CIEN"
    ''' first.
    ''' </summary>
    Private Shared ReadOnly Centenas() As String = {"", "CIENTO", "DOSCIENTOS", "TRESCIENTOS", "CUATROCIENTOS", "QUINIENTOS", "SEISCIENTOS", "SETECIENTOS", "OCHOCIENTOS", "NOVECIENTOS"}

    Public Shared Function Reemplazar(ByVal texto As String, ByVal buscar As String, ByVal reemplazo As String) As String
        If texto = "" Then
            Return ""
        End If
        Return texto.Replace(buscar, reemplazo)
    End Function

    ''' <summary>
    ''' StrDup repeats only the first character of caracter, so Replicate("ab", 3) gives "aaa"; a
    ''' zero or negative count returns "" before StrDup is reached.
    ''' </summary>
    Public Shared Function Replicate(ByVal caracter As String, ByVal veces As Integer) As String
        If veces <= 0 Then
            Return ""
        End If
        Return StrDup(veces, caracter)
    End Function

    ' The first "largo" characters: a date read as "dd/mm/yyyy hh:mm:ss" keeps "dd/mm/yyyy".
    Public Shared Function Truncar(ByVal texto As String, ByVal largo As Integer) As String
        If texto Is Nothing Then
            Return ""
        End If
        If texto.Length <= largo Then
            Return texto
        End If
        Return texto.Substring(0, largo)
    End Function

    Public Shared Function AllTrim(ByVal texto As String) As String
        If texto Is Nothing Then
            Return ""
        End If
        Return texto.Trim
    End Function

    ' An amount in words, as the cheques print it: 1500000 gives "UN MILLON QUINIENTOS MIL",
    ' 21001 gives "VEINTIUN MIL UNO" and 150.5 gives "CIENTO CINCUENTA CON 50/100".
    Public Shared Function NumeroaLetras(ByVal numero As Decimal) As String
        Dim entero As Decimal = Decimal.Truncate(Math.Abs(numero))
        ' Cents are rounded with Decimal.Round's default to-even rule, so 0.125 gives 12.5 and
        ' then 12.
        Dim centavos As Integer = CInt(Decimal.Round((Math.Abs(numero) - entero) * 100))
        Dim texto As String
        If entero = 0 Then
            texto = "CERO"
        Else
            texto = Letras(entero)
            ' Only a trailing "UN" becomes "UNO": 21 ends as "VEINTIUNO", while 21000 stays
            ' "VEINTIUN MIL".
            If texto.EndsWith("UN") Then texto = texto & "O"
        End If
        ' The sign comes from the original value, so -0.5 prints "MENOS CERO CON 50/100".
        If numero < 0 Then texto = "MENOS " & texto
        If centavos > 0 Then texto = texto & " CON " & Format(centavos, "00") & "/100"
        Return texto
    End Function

    ' Words for a whole number above zero; a final one stays "UN" (the caller makes it "UNO").
    Private Shared Function Letras(ByVal numero As Decimal) As String
        ' Millions recurse into Letras: 2500000 gives "DOS MILLONES" and leaves 500000 for the
        ' thousands and units below.
        Dim millones As Decimal = Decimal.Truncate(numero / 1000000D)
        Dim resto As Integer = CInt(numero - millones * 1000000D)
        Dim partes As New List(Of String)
        If millones = 1 Then
            partes.Add("UN MILLON")
        ElseIf millones > 1 Then
            partes.Add(Letras(millones) & " MILLONES")
        End If
        Dim miles As Integer = resto \ 1000
        ' One thousand is written "MIL" alone; 21000 goes through Centena(21) and gives "VEINTIUN
        ' MIL".
        If miles = 1 Then
            partes.Add("MIL")
        ElseIf miles > 1 Then
            partes.Add(Centena(miles) & " MIL")
        End If
        If resto Mod 1000 > 0 Then partes.Add(Centena(resto Mod 1000))
        Return String.Join(" ", partes.ToArray)
    End Function

    Private Shared Function Centena(ByVal numero As Integer) As String
        Dim c As Integer = numero \ 100
        Dim r As Integer = numero Mod 100
        Dim texto As String = ""
        If numero = 100 Then Return "CIEN"
        If c > 0 Then texto = Centenas(c)
        If r > 0 Then
            If texto <> "" Then texto = texto & " "
            ' Values 1 to 29 are single words; from 30 the tens word joins the unit with " Y ", so
            ' 45 gives "CUARENTA Y CINCO".
            If r < 30 Then
                texto = texto & Unidades(r)
            Else
                texto = texto & Decenas(r \ 10)
                If r Mod 10 > 0 Then texto = texto & " Y " & Unidades(r Mod 10)
            End If
        End If
        Return texto
    End Function
End Class
