Imports Xunit
Imports Funcion

' The text rules that the cheque prints and the reports rest on.
Public Class CadenasTests
    <Fact>
    Public Sub NumeroaLetras_escribe_el_importe_en_palabras()
        ' The cases cover zero, CIEN at exactly 100 against CIENTO from 101, the short VEINTIUN
        ' before MIL, UN MILLON against plural MILLONES, and a thousand millions.
        Assert.Equal("CERO", Cadenas.NumeroaLetras(0))
        Assert.Equal("UNO", Cadenas.NumeroaLetras(1))
        Assert.Equal("CIEN", Cadenas.NumeroaLetras(100))
        Assert.Equal("CIENTO UNO", Cadenas.NumeroaLetras(101))
        Assert.Equal("VEINTIUN MIL TREINTA Y UNO", Cadenas.NumeroaLetras(21031))
        Assert.Equal("CIEN MIL", Cadenas.NumeroaLetras(100000))
        Assert.Equal("UN MILLON QUINIENTOS MIL", Cadenas.NumeroaLetras(1500000))
        Assert.Equal("DOS MILLONES SETECIENTOS NOVENTA Y NUEVE MIL NOVECIENTOS DIECISEIS", Cadenas.NumeroaLetras(2799916))
        Assert.Equal("MIL MILLONES", Cadenas.NumeroaLetras(1000000000D))
        ' A fraction is written after CON as hundredths: 150.5 becomes 50/100, and the whole part
        ' is written in words as usual.
        Assert.Equal("CIENTO CINCUENTA CON 50/100", Cadenas.NumeroaLetras(150.5D))
    End Sub

    <Fact>
    Public Sub Truncar_deja_los_primeros_caracteres()
        ' Keeps the first 10 characters, so the time part is dropped. A shorter string comes back
        ' unchanged, and Nothing gives an empty string rather than an exception.
        Assert.Equal("15/12/2026", Cadenas.Truncar("15/12/2026 10:30:00", 10))
        Assert.Equal("15/12", Cadenas.Truncar("15/12", 10))
        Assert.Equal("", Cadenas.Truncar(Nothing, 10))
    End Sub

    <Fact>
    Public Sub Replicate_rellena_y_no_falla_con_cero_o_menos()
        ' A count of zero or less gives an empty string instead of failing.
        Assert.Equal("---", Cadenas.Replicate("-", 3))
        Assert.Equal("", Cadenas.Replicate("*", 0))
        Assert.Equal("", Cadenas.Replicate("*", -2))
    End Sub

    <Fact>
    Public Sub Reemplazar_y_AllTrim()
        ' Turns a comma decimal separator into a dot. An empty input stays empty.
        Assert.Equal("1234.50", Cadenas.Reemplazar("1234,50", ",", "."))
        Assert.Equal("", Cadenas.Reemplazar("", ",", "."))
        Assert.Equal("CH 001", Cadenas.AllTrim("  CH 001  "))
    End Sub
End Class
