Imports System.Data.SqlClient

Partial Public Class Informes
#Region " Informes Administrativo "
    ''' <summary>
    ''' Fills the chequebook list in the report DataSet: one Detalle row per chequebook of the
    ''' company, and one Cabecera row with the company name and the row count.
    ''' </summary>
    Public Function InfChequera(ByVal Direccion As String, ByVal EmpCodigo As Int64, ByVal EmpDescripcion As String, _
                                ByVal SucCodigo As Int64, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", Optional ByVal hastacodigo As String = "", Optional ByVal menu As Int64 = 0) As DataSet
        ' dato is reused for every Detalle row and then for the single Cabecera row; each NewRow
        ' call returns a fresh row, so no values carry over from one row to the next.
        Dim dato As DataRow
        Dim ds As New DataSet
        ' The XML file at Direccion supplies the tables and columns that are filled below; it must
        ' define Detalle and Cabecera with the Campo and Numero columns used here.
        ds.ReadXml(Direccion)
        ' The connection is opened before the Try, so a failure to open reaches the caller instead
        ' of being handled here.
        cnn = ser.Abrir
        ' cnn, cmd, dar, sql and ser are not declared in these methods but are class-level fields,
        ' so each report call overwrites them and two reports must not run at the same time on one
        ' instance.
        sql = ""
        ' Each chequebook is joined to its cheque type, its bank account, that account's bank and
        ' the user stored on the chequebook; the ORDER BY uses the CODBANCO and NUMCUENTA aliases,
        ' so rows of one bank come together and are sorted by account within it.
        sql = "SELECT C.CODTIPOCHEQUE, RTRIM(B.CODBANCO) AS CODBANCO, RTRIM(C.NUMCUENTA) AS NUMCUENTA," _
        & " RTRIM(TC.NUMTIPOCHEQUE) AS NUMTIPOCHEQUE, RTRIM(TC.DESTIPOCHEQUE) AS DESTIPOCHEQUE," _
        & " RTRIM(CB.DESCRIPCION) AS DESCRIPCION, RTRIM(B.DESBANCO) AS DESBANCO," _
        & "RTRIM(C.RANGO1) AS RANGO1, RTRIM(C.RANGO2) AS RANGO2, rtrim(U.DESUSUARIO) AS DESUSUARIO, RTRIM(C.ULTIMONUMERO) AS ULTIMONUMERO" _
        & " FROM CHEQUERA C, TIPOCHEQUE TC, CUENTABANCARIA CB, BANCO B, USUARIO U" _
        & " WHERE C.CODTIPOCHEQUE = TC.CODTIPOCHEQUE And CB.CODBANCO = B.CODBANCO And U.CODUSUARIO = C.CODUSUARIO And CB.NUMCUENTA = C.NUMCUENTA" _
        & " And C.CODEMPRESA = '" & CLng(EmpCodigo) & "' ORDER BY CODBANCO, NUMCUENTA"
        Try
            cmd = New SqlCommand(sql, cnn)
            ' If ExecuteReader throws, the inner Try has not begun, so only the outer Finally
            ' runs, closes the connection and lets the exception reach the caller.
            dar = cmd.ExecuteReader
            Try
                Dim cuenta As Int64 = 0
                Do While dar.Read
                    ' Each field is written by column name into the schema read from Direccion; a
                    ' name missing there makes the assignment throw, which ends the loop and is
                    ' passed on by the Catch below.
                    dato = ds.Tables("Detalle").NewRow
                    ' Campo1 to Campo9 receive, in order, the account, cheque type number and
                    ' name, account description, bank, the two range limits, last number used and
                    ' user.
                    dato.Item("Campo1") = dar.Item("NUMCUENTA")
                    dato.Item("Campo2") = dar.Item("NUMTIPOCHEQUE")
                    dato.Item("Campo3") = dar.Item("DESTIPOCHEQUE")
                    dato.Item("Campo4") = dar.Item("DESCRIPCION")
                    dato.Item("Campo5") = dar.Item("DESBANCO")
                    dato.Item("Campo6") = dar.Item("RANGO1")
                    dato.Item("Campo7") = dar.Item("RANGO2")
                    dato.Item("Campo8") = dar.Item("ULTIMONUMERO")
                    dato.Item("Campo9") = dar.Item("DESUSUARIO")
                    ds.Tables("Detalle").Rows.Add(dato)
                    cuenta += 1
                Loop
                ' The header is added only after every row has been read, so Numero1 equals the
                ' number of Detalle rows; for five chequebooks it is 5.
                dato = ds.Tables("Cabecera").NewRow
                dato.Item("Campo1") = EmpDescripcion
                dato.Item("Numero1") = cuenta
                ds.Tables("Cabecera").Rows.Add(dato)
            Catch
                ' The bare Throw passes the original exception on unchanged, and the Finally below
                ' still closes the reader and connection first.
                Throw
            Finally
                ' The reader is closed before its connection, and ser.Cerrar then receives the
                ' connection already closed.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ' After a normal run the inner Finally has already closed cnn, so this test is false
            ' and Close is not repeated; it acts only when the inner Try never started.
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try
        ' Reached only when no exception escaped; an empty query result still returns the DataSet
        ' with its Cabecera row and Numero1 = 0.
        Return (ds)
	End Function
	''' <summary>
	''' Fills the Detalle table with the data of a single cheque for printing: dates, payee, amount
	''' in words split over two lines, and amount in figures.
	''' </summary>
	Public Function ImpCheque(ByVal Direccion As String, ByVal EmpCodigo As Int64, ByVal EmpDescripcion As String, _
			ByVal SucCodigo As Int64, ByVal SucDescripcion As String, ByVal NroCheque As String, _
			ByVal Banco As String, ByVal NroCuenta As String, ByVal candecimal As Int64) As DataSet
        Dim dato As DataRow
        Dim ds As New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        ' The query selects one company's debits for a single account and cheque number; CONCEPTO
        ' is the largest trimmed concept among the payment orders linked to the debit through
        ' ORDENPAGOCHEQUE, or an empty string when there is none.
        sql = ""
        ' Style 103 returns the dates as dd/mm/yyyy text, which the CDate calls below read back
        ' with the current culture, so that culture must read the day first.
        sql = " SELECT rtrim(isnull(d.autorizado,'')) as autorizado, RTRIM(D.CODEMPRESA) AS CODEMPRESA, RTRIM(D.CODBANCO) AS CODBANCO, RTRIM(D.NUMCUENTA) AS NUMCUENTA, " _
        & "RTRIM(D.NUMBOLETA) AS NUMBOLETA,  " _
        & " D.IMPORTE, RTRIM(D.NOMBREBENE) AS NOMBRE, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, " _
        & "  ISNULL((SELECT MAX(RTRIM (OP.CONCEPTO)) FROM ORDENPAGO OP, ORDENPAGOCHEQUE OPC   " _
        & "WHERE  OPC.NROORDEN=OP.NROORDEN AND D.CODDEBITO=OPC.CODDEBITO),'') AS CONCEPTO " _
        & " FROM DEBITOS D WHERE CODEMPRESA = " & EmpCodigo & " AND D.NUMCUENTA = @NumCuenta" _
        & " AND D.NUMBOLETA = @NumBoleta"
        Dim textomoneda As String
        Dim oTxtMoneda As TxtMoneda.TxtMoneda
        Dim dnumero As String
        Dim nimporte As Decimal
        Dim num As Int64
        Dim nextrae As Int64
        Dim restoinforme As String
        Dim sresto As Int64
        Dim resto As String
        Try
            cmd = New SqlCommand(sql, cnn)
            ' A Nothing NroCuenta becomes a single space, since & treats Nothing as an empty
            ' string; SQL Server's = comparison ignores trailing spaces, so the added space does
            ' not change which accounts match.
            cmd.Parameters.AddWithValue("@NumCuenta", NroCuenta & " ")
            ' A Nothing cheque number is sent as an empty string, so the parameter always carries
            ' a value.
            cmd.Parameters.AddWithValue("@NumBoleta", If(NroCheque, ""))
            dar = cmd.ExecuteReader
            Try
                Dim totalnumeros As Int64 = 0
                ' Each debit that matches company, account and number becomes one Detalle row;
                ' when none matches, Detalle stays empty and the DataSet is still returned.
                Do While dar.Read
                    dato = ds.Tables("Detalle").NewRow
                    ' textofv holds the padded month name of FECHA, the issue date, even though
                    ' the helper called is textofechavencimiento; it fills both campo14 and
                    ' Campo1.
                    Dim textofv As String = textofechavencimiento(CDate(dar.Item("fecha")))
                    dato.Item("campo10") = dar.Item("autorizado")
                    dato.Item("campo20") = NroCheque
                    ' campo13, campo14 and campo15 carry the issue date as day, month name and
                    ' four-digit year, so 05/03/2024 gives 5, Marzo padded to nine characters, and
                    ' 2024.
                    dato.Item("campo13") = CDate(dar.Item("fecha")).Day
                    dato.Item("campo14") = textofv
                    dato.Item("campo15") = CDate(dar.Item("fecha")).Year
                    dato.Item("campo18") = dar.Item("concepto")
                    dato.Item("fecha2") = dar.Item("fechavencimiento")
                    ' The due date follows the same pattern in campo7, campo8 and campo9, and its
                    ' month name is also stored in campo17.
                    Dim textovencimiento As String = textofecha(CDate(dar.Item("fechavencimiento")))
                    dato.Item("campo7") = CDate(dar.Item("fechavencimiento")).Day
                    dato.Item("campo8") = textovencimiento
                    dato.Item("campo9") = CDate(dar.Item("fechavencimiento")).Year
                    dato.Item("Campo1") = textofv
                    dato.Item("campo17") = textovencimiento
                    ' Trim removes spaces on both sides before the length is measured; names of 62
                    ' characters or more are kept at full length with no dashes.
                    textomoneda = Trim(dar.Item("nombre"))
                    ' The payee is padded with dashes to 62 characters; a 20-character name gets
                    ' 42 dashes.
                    If Len(textomoneda) < 62 Then
                        textomoneda += Funcion.Cadenas.Replicate("-", 62 - textomoneda.Length)
                    End If
                    dato.Item("Campo2") = dar.Item("nombre")
                    dato.Item("campo2") = textomoneda
                    dato.Item("fecha1") = dar.Item("fecha")
                    dato.Item("campo18") = CDate(dar.Item("FECHAVENCIMIENTO")).ToShortDateString
                    ' Campo19 is a fixed place name; ImpChequePorRangoCheque and
                    ' ImpPorRangoChequeDife write a different one.
                    dato.Item("Campo19") = "Concepcion"
                    nimporte = dar.Item("IMPORTE")
                    ' The amount in words comes from Funcion.Cadenas.NumeroaLetras, and only its
                    ' length decides how it is split between Campo3 and Campo4.
                    textomoneda = Funcion.Cadenas.NumeroaLetras(dar.Item("IMPORTE"))
                    ' Amounts in words longer than 65 characters continue on Campo4 from character
                    ' 66 onward.
                    If Len(textomoneda) > 65 Then
                        ' The split is by position, not at a space: for a 90-character text Campo3
                        ' keeps characters 1 to 65 and Campo4 receives the last 25.
                        dato.Item("Campo3") = textomoneda.Substring(0, 65)
                        dato.Item("Campo4") = textomoneda.Substring(65, Len(textomoneda) - 65)
                        nextrae = Len(Trim(dato.Item("Campo4"))) - 1
                        restoinforme = Trim(dato.Item("Campo4"))
                        ' The padding makes the trimmed text 66 characters long: a 10-character
                        ' remainder gets 65 - 9 = 56 dashes.
                        restoinforme += Funcion.Cadenas.Replicate("-", 65 - nextrae)
                        dato.Item("Campo4") = restoinforme
                    Else
                        dato.Item("Campo3") = textomoneda
                        dato.Item("Campo4") = ""
                        ' The same 66-character rule applies here; 40 characters of words get 26
                        ' dashes, and Campo4 stays empty.
                        sresto = Len(Trim(dato.Item("Campo3"))) - 1
                        resto = Trim(dato.Item("Campo3"))
                        resto += Funcion.Cadenas.Replicate("-", 65 - sresto)
                        dato.Item("Campo3") = resto
                    End If
                    ' A new TxtMoneda is made for each row, and the figures printed are whatever
                    ' its Text holds after TxtMonedaDecimales is set to candecimal and TextoSQL
                    ' has been called.
                    oTxtMoneda = New TxtMoneda.TxtMoneda
                    oTxtMoneda.TxtMonedaDecimales = candecimal
                    oTxtMoneda.Text = dar.Item("Importe")
                    oTxtMoneda.TextoSQL(oTxtMoneda.Text)
                    ' With no decimals, the last character of the formatted text is dropped before
                    ' printing.
                    If candecimal = 0 Then
                        ' num is the number of characters kept: for a 10-character Text with
                        ' candecimal 0, num is 9 and the first nine characters are printed.
                        num = Len(oTxtMoneda.Text) - 1
                        dnumero = oTxtMoneda.Text.Substring(0, num)
                    Else
                        num = Len(oTxtMoneda.Text)
                        dnumero = oTxtMoneda.Text
                    End If
                    ' Figures of 14 characters or more are printed without any stars.
                    If num < 14 Then
                        ' Stars go on both sides of the figures; a 9-character amount gets 11 - 9
                        ' = 2 leading stars and three trailing stars.
                        dnumero = Funcion.Cadenas.Replicate("*", 11 - num) & dnumero & "***"
                    End If
                    dato.Item("Campo5") = dnumero
                    ' The row is added only after every field is set, so an exception part way
                    ' through leaves that row out of Detalle.
                    ds.Tables("Detalle").Rows.Add(dato)
                    totalnumeros = totalnumeros + 1
                Loop
            Catch
                Throw
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ' Closes the connection only when the reader was never opened, for example when the
            ' query fails in ExecuteReader.
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try
        ' The DataSet is returned only on success; any exception from the query or from filling
        ' the rows reaches the caller.
        Return (ds)
    End Function
    ''' <summary>
    ''' Same as ImpCheque, but for post-dated cheques: day and month are written as two digits and
    ''' the year as two digits.
    ''' </summary>
    Public Function ImpChequeDife(ByVal Direccion As String, ByVal EmpCodigo As Int64, ByVal EmpDescripcion As String, _
            ByVal SucCodigo As Int64, ByVal SucDescripcion As String, ByVal NroCheque As String, _
            ByVal Banco As String, ByVal NroCuenta As String, ByVal candecimal As Int64) As DataSet
        ' Apart from the layout of dates and stars, this method repeats ImpCheque step by step, so
        ' a change to the shared steps must be copied to both.
        Dim dato As DataRow
        Dim ds As New DataSet
        ds.ReadXml(Direccion)
        cnn = ser.Abrir
        sql = ""
        ' The query is the same as ImpCheque's: one company's debit for one account and cheque
        ' number, with both dates as dd/mm/yyyy text and the payment-order concept.
        sql = " SELECT rtrim(isnull(d.autorizado,'')) as autorizado, RTRIM(D.CODEMPRESA) AS CODEMPRESA, RTRIM(D.CODBANCO) AS CODBANCO, RTRIM(D.NUMCUENTA) AS NUMCUENTA, " _
        & "RTRIM(D.NUMBOLETA) AS NUMBOLETA,  " _
        & " D.IMPORTE, RTRIM(D.NOMBREBENE) AS NOMBRE, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO,103) AS FECHAVENCIMIENTO, CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, " _
        & "  ISNULL((SELECT MAX(RTRIM (OP.CONCEPTO)) FROM ORDENPAGO OP, ORDENPAGOCHEQUE OPC   " _
        & "WHERE  OPC.NROORDEN=OP.NROORDEN AND D.CODDEBITO=OPC.CODDEBITO),'') AS CONCEPTO " _
        & " FROM DEBITOS D WHERE CODEMPRESA = " & EmpCodigo & " AND D.NUMCUENTA = @NumCuenta" _
        & " AND D.NUMBOLETA = @NumBoleta"
        Dim textomoneda As String
        Dim oTxtMoneda As TxtMoneda.TxtMoneda
        Dim dnumero As String
        Dim num As Int64
        Dim nimporte As Decimal
        Dim dia As String
        Dim dia2 As String
        Dim mes As String
        Dim mes2 As String
        Dim diav As String
        Dim mesv As String
        Dim ano As String
        Dim nextrae As Int64
        Dim restoinforme As String
        Dim sresto As Int64
        Dim resto As String
        Try
            cmd = New SqlCommand(sql, cnn)
            ' NroCuenta gets the same trailing space as in ImpCheque, and a Nothing NroCheque is
            ' again sent as an empty string.
            cmd.Parameters.AddWithValue("@NumCuenta", NroCuenta & " ")
            cmd.Parameters.AddWithValue("@NumBoleta", If(NroCheque, ""))
            dar = cmd.ExecuteReader
            Try
                Dim totalnumeros As Int64 = 0
                Do While dar.Read
                    dato = ds.Tables("Detalle").NewRow
                    Dim textofv As String = textofechavencimiento(CDate(dar.Item("fecha")))
                    dato.Item("campo10") = dar.Item("autorizado")
                    dato.Item("campo20") = NroCheque
                    ' dia is the day converted to text, so Len counts its digits: days 1 to 9 have
                    ' one digit and are the ones that get the zero.
                    dia = CDate(dar.Item("fecha")).Day
                    ' A one-digit day gets a leading zero, so the 5th prints as "05".
                    If Len(dia) <> 1 Then
                        dato.Item("campo13") = CDate(dar.Item("fecha")).Day
                    Else
                        dia2 = CDate(dar.Item("fecha")).Day
                        dia2 = "0" & dia2
                        dato.Item("campo13") = dia2
                    End If
                    ' The issue month gets the same zero padding in campo14, so March prints as 03
                    ' instead of as a month name.
                    mes = CDate(dar.Item("fecha")).Month
                    If Len(mes) <> 1 Then
                        dato.Item("campo14") = CDate(dar.Item("fecha")).Month
                    Else
                        mes2 = CDate(dar.Item("fecha")).Month
                        mes2 = "0" & mes2
                        dato.Item("campo14") = mes2
                    End If
                    ano = CStr(CDate(dar.Item("fecha")).Year)
                    ' Keeps the last two digits of a four-digit year, so 2024 gives "24".
                    ano = ano.Substring(2, 2)
                    dato.Item("campo15") = ano
                    dato.Item("campo18") = dar.Item("concepto")
                    dato.Item("fecha2") = dar.Item("fechavencimiento")
                    Dim textovencimiento As String = textofecha(CDate(dar.Item("fechavencimiento")))
                    ' The due day is padded the same way into campo7, and the due month is padded
                    ' into mesv and printed together with the year in campo8 rather than as a
                    ' name.
                    diav = CDate(dar.Item("fechavencimiento")).Day
                    If Len(diav) <> 1 Then
                        dato.Item("campo7") = CDate(dar.Item("fechavencimiento")).Day
                    Else
                        dia2 = CDate(dar.Item("fechavencimiento")).Day
                        dia2 = "0" & dia2
                        dato.Item("campo7") = dia2
                    End If
                    ano = CStr(CDate(dar.Item("fechavencimiento")).Year)
                    ano = ano.Substring(2, 2)
                    mesv = CDate(dar.Item("fechavencimiento")).Month
                    If Len(mesv) = 1 Then
                        mesv = "0" & mesv
                    End If
                    ' Month and two-digit year are joined by twelve spaces; March 2024 gives "03
                    ' 24".
                    dato.Item("campo8") = mesv & "            " & ano
                    ' campo9 holds the two-digit year of the due date, while campo15 above holds
                    ' that of the issue date.
                    dato.Item("campo9") = ano
                    ' Campo1 and campo17 still receive the padded month names of the issue date
                    ' and the due date, respectively.
                    dato.Item("Campo1") = textofv
                    dato.Item("campo17") = textovencimiento
                    textomoneda = Trim(dar.Item("nombre"))
                    If Len(textomoneda) < 62 Then
                        textomoneda += Funcion.Cadenas.Replicate("-", 62 - textomoneda.Length)
                    End If
                    dato.Item("Campo2") = dar.Item("nombre")
                    dato.Item("campo2") = textomoneda
                    dato.Item("fecha1") = dar.Item("fecha")
                    dato.Item("campo18") = CDate(dar.Item("FECHAVENCIMIENTO")).ToShortDateString
                    dato.Item("Campo19") = "Concepcion"
                    nimporte = dar.Item("IMPORTE")
                    textomoneda = Funcion.Cadenas.NumeroaLetras(dar.Item("IMPORTE"))
                    ' The amount in words is split and dash-padded exactly as in ImpCheque, with
                    ' 65 characters on Campo3 and the rest on Campo4.
                    If Len(textomoneda) > 65 Then
                        dato.Item("Campo3") = textomoneda.Substring(0, 65)
                        dato.Item("Campo4") = textomoneda.Substring(65, Len(textomoneda) - 65)
                        nextrae = Len(Trim(dato.Item("Campo4"))) - 1
                        restoinforme = Trim(dato.Item("Campo4"))
                        restoinforme += Funcion.Cadenas.Replicate("-", 65 - nextrae)
                        dato.Item("Campo4") = restoinforme
                    Else
                        dato.Item("Campo3") = textomoneda
                        dato.Item("Campo4") = ""
                        sresto = Len(Trim(dato.Item("Campo3"))) - 1
                        resto = Trim(dato.Item("Campo3"))
                        resto += Funcion.Cadenas.Replicate("-", 65 - sresto)
                        dato.Item("Campo3") = resto
                    End If
                    oTxtMoneda = New TxtMoneda.TxtMoneda
                    oTxtMoneda.TxtMonedaDecimales = candecimal
                    oTxtMoneda.Text = dar.Item("Importe")
                    oTxtMoneda.TextoSQL(oTxtMoneda.Text)
                    ' With candecimal 0 the last character of the formatted text is dropped;
                    ' otherwise the whole text is kept, and its full length sets the star count.
                    If candecimal = 0 Then
                        num = Len(oTxtMoneda.Text) - 1
                        dnumero = oTxtMoneda.Text.Substring(0, num)
                    Else
                        num = Len(oTxtMoneda.Text)
                        dnumero = oTxtMoneda.Text
                    End If
                    If num < 14 Then
                        ' A 9-character amount gets 14 - 9 = 5 leading stars and three trailing
                        ' stars.
                        dnumero = Funcion.Cadenas.Replicate("*", 14 - num) & dnumero & "***"
                    End If
                    dato.Item("Campo5") = dnumero
                    ds.Tables("Detalle").Rows.Add(dato)
                    totalnumeros = totalnumeros + 1
                Loop
            Catch
                Throw
            Finally
                ' The reader is closed first, then the connection; these closes run whether the
                ' loop ends normally or by an exception.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ' Closes the connection only when the reader was never opened, because otherwise the
            ' inner Finally has already closed it.
            If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try
        ' The DataSet read from Direccion is returned with the rows added to it.
        Return (ds)
	End Function
#End Region
End Class
