Imports System.Data.SqlClient
Imports BD.ABD
Imports System.Windows.Forms
Imports TxtMoneda.TxtMoneda
Imports Funcion.Cadenas

Partial Public Class Informes

    ''' <summary>
    ''' Fills Detalle with one row per cheque on one account whose number lies between NroCheque and
    ''' NroCheque1, both included, for the company and cheque type tcheque; annulled debits and
    ''' debit types whose IMPRIMECHEQUE is not 1 are left out, and rows come ordered by cheque
    ''' number.
    ''' </summary>
    Public Function ImpChequePorRangoCheque(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                                      ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal NroCheque As String, _
                                      ByVal NroCheque1 As String, ByVal Banco As String, ByVal NroCuenta As String, ByVal candecimal As Long, ByVal tcheque As String) As DataSet

        Dim filadet As DataRow

        Dim ds As New DataSet
        ' Direccion must name an XML file whose schema defines the Detalle table with every column
        ' written below; ReadXml loads it before the database is touched.
        ds.ReadXml(Direccion)

        ' The connection is opened outside the Try, so an error while opening is not caught here
        ' and no Finally runs for it.
        cnn = ser.Abrir
        sql = ""

        ' NUMBOLETA is compared with the two bounds sent as string parameters, so the range
        ' follows the column's own comparison rules; the concept subquery yields an empty string
        ' when no payment order is linked.
        Me.sql = " SELECT rtrim(isnull(d.autorizado,'')) as autorizado,RTRIM(D.CODEMPRESA) AS CODEMPRESA, RTRIM(D.CODBANCO) AS CODBANCO, RTRIM(D.NUMCUENTA) AS NUMCUENTA, RTRIM(D.NUMBOLETA) AS NUMBOLETA,  " & _
                 " D.IMPORTE, RTRIM(D.NOMBREBENE) AS NOMBRE, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO, 103) AS FECHAVENCIMIENTO, CONVERT(VARCHAR(10), D.FECHA, 103) AS FECHA,  " & _
                 " ISNULL((SELECT MAX(RTRIM (OP.CONCEPTO)) FROM ORDENPAGO OP, ORDENPAGOCHEQUE OPC  " & _
                 " WHERE  OPC.NROORDEN=OP.NROORDEN AND D.CODDEBITO=OPC.CODDEBITO),'') AS CONCEPTO " & _
                 " FROM DEBITOS D, TIPODEBITO TD WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODEMPRESA = " & EmpCodigo & " AND D.NUMCUENTA = @NroCuenta AND D.NUMBOLETA >= @NroCheque" & _
                 " AND D.NUMBOLETA <= @NroCheque1 AND D.CODTIPODEBITO = TD.CODTIPODEBITO AND TD.IMPRIMECHEQUE = 1 AND D.CODTIPOCHEQUE= @tcheque order by d.numboleta"

        Try

            cmd = New SqlCommand(sql, cnn)
            ' TextoParametro turns a Nothing argument into an empty string, so each of these
            ' parameters carries a value.
            cmd.Parameters.Add(New SqlParameter("@NroCuenta", TextoParametro(NroCuenta)))
            cmd.Parameters.Add(New SqlParameter("@NroCheque", TextoParametro(NroCheque)))
            cmd.Parameters.Add(New SqlParameter("@NroCheque1", TextoParametro(NroCheque1)))
            ' tcheque must be numeric text, because CLng throws on anything else before
            ' ExecuteReader runs; the outer Finally then closes the connection.
            cmd.Parameters.Add(New SqlParameter("@tcheque", CLng(tcheque)))
            dar = cmd.ExecuteReader

            Try

                Dim cont As Long = 0
                Dim diferido As String
                Dim fecha As String
                Dim fechavenci As String
                Dim ano As String
                Dim mes As String
                Dim numero As Long
                Dim numletras As String
                Dim lon1 As Long
                Dim lon2 As String
                Dim lon3 As Long
                Dim lon4 As String
                Dim diferido1 As String

                ' Each row read becomes one Detalle row; an empty range returns the DataSet with
                ' Detalle empty, and no Cabecera row is written by this method.
                While dar.Read()

                    filadet = ds.Tables("Detalle").NewRow

                    fechavenci = textofecha(Me.dar("fechavencimiento"))
                    ' fecha holds the padded month name of the issue date and ends up in campo17.
                    fecha = textofecha(Me.dar("fecha"))
                    filadet("campo10") = Me.dar("autorizado")
                    ' campo20 and campo6 take the cheque number from each row, because the range
                    ' yields many numbers rather than the one passed in.
                    filadet("campo20") = Me.dar("numboleta")
                    ' The issue day is written without padding, while the month below is padded to
                    ' two digits.
                    filadet("campo13") = CDate(Me.dar("fecha")).Day
                    mes = CStr(CDate(Me.dar("fecha")).Month)
                    ' A two-character month, 10 to 12, is written as it is; any other month gets a
                    ' leading zero, so 7 prints as 07.
                    If Len(mes) = 2 Then
                        filadet("campo14") = CDate(Me.dar("fecha")).Month
                    Else
                        diferido1 = CStr(CDate(Me.dar("fecha")).Month)
                        diferido1 = "0" & diferido1
                        filadet("campo14") = diferido1
                    End If
                    ' Substring(2, 2) keeps the last two digits of the four-digit year, so 2025
                    ' becomes 25.
                    ano = CStr(CDate(Me.dar("fecha")).Year)
                    ano = ano.Substring(2, 2)
                    filadet("campo15") = ano
                    filadet("campo18") = Me.dar("concepto")
                    ' fechavenci is replaced by the due date's padded month name, which is the
                    ' value that reaches Campo1.
                    fechavenci = textofechavencimiento(Me.dar("fechavencimiento"))
                    ' The due day goes to campo7 unpadded; the due month is zero-padded only for
                    ' campo8.
                    filadet("campo7") = CDate(Me.dar("fechavencimiento")).Day
                    ano = CStr(CDate(Me.dar("fechavencimiento")).Year)
                    ano = ano.Substring(2, 2)
                    mes = CStr(CDate(Me.dar("fechavencimiento")).Month)
                    If Len(mes) = 1 Then
                        mes = "0" & mes
                    End If
                    ' campo8 joins the due month and the two-digit year with a run of spaces wider
                    ' than the one ImpPorRangoChequeDife uses; campo9 repeats the year on its own.
                    filadet("campo8") = mes & "              " & ano
                    filadet("campo9") = ano

                    filadet("Campo1") = fechavenci
                    filadet("campo17") = fecha
                    ' Fecha2 gets the issue date as a short date string in the current culture,
                    ' whereas ImpPorRangoChequeDife puts the due date's dd/mm/yyyy text there.
                    filadet("Fecha2") = CDate(Me.dar("FECHA")).ToShortDateString
                    diferido = Trim(Me.dar("nombre"))
                    ' Names shorter than 62 characters are padded with dashes to exactly 62;
                    ' longer names are kept whole.
                    If Len(diferido) < 62 Then
                        diferido = diferido & Replicate("-", 62 - diferido.Length)
                    End If
                    filadet("Campo2") = Me.dar("nombre")
                    filadet("campo2") = diferido
                    filadet("campo6") = Me.dar("numboleta")
                    filadet("Fecha1") = Me.dar("fecha")
                    filadet("Campo18") = CDate(Me.dar("FECHAVENCIMIENTO")).ToShortDateString
                    filadet("Campo19") = "Asunciòn"
                    Dim sal1 As Decimal
                    sal1 = CDec(Me.dar("IMPORTE"))
                    ' The words are split at character 65, and each part is trimmed and then
                    ' padded to 66 characters: a 100-character text leaves 35 on Campo4, which
                    ' gets 65 - 34 = 31 dashes.
                    numletras = NumeroaLetras(CDec(Me.dar("IMPORTE")))
                    If Len(numletras) > 65 Then
                        filadet("Campo3") = numletras.Substring(0, 65)
                        filadet("Campo4") = numletras.Substring(65, Len(numletras) - 65)
                        lon1 = Len(Trim(filadet("Campo4"))) - 1
                        lon2 = Trim(filadet("Campo4"))
                        lon2 = lon2 & Replicate("-", 65 - lon1)
                        filadet("Campo4") = lon2
                    Else
                        filadet("Campo3") = numletras
                        filadet("Campo4") = ""
                        lon3 = Len(Trim(filadet("Campo3"))) - 1
                        lon4 = Trim(filadet("Campo3"))
                        lon4 = lon4 & Replicate("-", 65 - lon3)
                        filadet("Campo3") = lon4
                    End If

                    ' tm is a new TxtMoneda for each row, and sal becomes the length of the
                    ' figures placed in Campo5.
                    Dim tm As New TxtMoneda.TxtMoneda
                    Dim sal As Long
                    tm.TxtMonedaDecimales = candecimal
                    tm.Text = Me.dar("Importe")
                    tm.TextoSQL(tm.Text)

                    ' With candecimal 0 the last character of tm.Text is dropped, so a
                    ' 10-character text leaves 9.
                    If candecimal = 0 Then
                        sal = Len(tm.Text) - 1
                        filadet("Campo5") = tm.Text.Substring(0, sal)
                    Else
                        sal = Len(tm.Text)
                        filadet("Campo5") = tm.Text
                    End If

                    ' Unlike ImpCheque, stars are added only after the figures, bringing a shorter
                    ' amount up to 14 characters: a 9-character amount gets 5 stars.
                    If sal < 14 Then
                        filadet("Campo5") = filadet("Campo5") & Replicate("*", 14 - sal)
                    End If

                    ds.Tables("Detalle").Rows.Add(filadet)

                    cont = cont + 1


                End While

            Catch ex As Exception
                ' The exception is rethrown as it was, after the Finally below has closed the
                ' reader and connection.
                Throw
            Finally
                Me.dar.Close()

                Me.cnn.Close()
                Me.ser.Cerrar(cnn)

            End Try

        Finally
            ' This runs even when CLng or ExecuteReader failed and the inner Finally never ran;
            ' SqlConnection.Close does nothing when the connection is already closed.
            Me.cnn.Close()
        End Try

        ' Reached only when no exception escaped.
        Return ds

    End Function
    ''' <summary>
    ''' Same selection, order and per-row layout as ImpChequePorRangoCheque, except that the query
    ''' has no autorizado column so campo10 stays unset, the issue and due months are not
    ''' zero-padded, and fecha2 gets the due date text.
    ''' </summary>
    Public Function ImpPorRangoChequeDife(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                                          ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal NroCheque As String, _
                                          ByVal NroCheque1 As String, ByVal Banco As String, ByVal NroCuenta As String, ByVal candecimal As Long, ByVal tcheque As String) As DataSet

        Dim filadet As DataRow

        Dim ds As New DataSet
        ds.ReadXml(Direccion)

        cnn = ser.Abrir
        sql = ""

        ' autorizado is not selected here, so reading that column from dar in this method would
        ' throw.
        Me.sql = " SELECT RTRIM(D.CODEMPRESA) AS CODEMPRESA, RTRIM(D.CODBANCO) AS CODBANCO, RTRIM(D.NUMCUENTA) AS NUMCUENTA, RTRIM(D.NUMBOLETA) AS NUMBOLETA,  " & _
                 " D.IMPORTE, RTRIM(D.NOMBREBENE) AS NOMBRE, CONVERT(VARCHAR(10),D.FECHAVENCIMIENTO, 103) AS FECHAVENCIMIENTO, CONVERT(VARCHAR(10), D.FECHA, 103) AS FECHA,  " & _
                 " ISNULL((SELECT MAX(RTRIM (OP.CONCEPTO)) FROM ORDENPAGO OP, ORDENPAGOCHEQUE OPC  " & _
                 " WHERE  OPC.NROORDEN=OP.NROORDEN AND D.CODDEBITO=OPC.CODDEBITO),'') AS CONCEPTO " & _
                 " FROM DEBITOS D, TIPODEBITO TD WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODEMPRESA = " & EmpCodigo & " AND D.NUMCUENTA = @NroCuenta AND D.NUMBOLETA >= @NroCheque" & _
                 " AND D.NUMBOLETA <= @NroCheque1 AND D.CODTIPODEBITO = TD.CODTIPODEBITO AND TD.IMPRIMECHEQUE = 1 AND D.CODTIPOCHEQUE= @tcheque order by d.numboleta"

        Try

            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.Add(New SqlParameter("@NroCuenta", TextoParametro(NroCuenta)))
            cmd.Parameters.Add(New SqlParameter("@NroCheque", TextoParametro(NroCheque)))
            cmd.Parameters.Add(New SqlParameter("@NroCheque1", TextoParametro(NroCheque1)))
            cmd.Parameters.Add(New SqlParameter("@tcheque", CLng(tcheque)))
            dar = cmd.ExecuteReader

            Try

                Dim cont As Long = 0
                Dim diferido As String
                Dim fecha As String
                Dim fechavenci As String
                Dim ano As String
                Dim mes As String
                Dim numero As Long
                Dim numletras As String
                Dim lon1 As Long
                Dim lon2 As String
                Dim lon3 As Long
                Dim lon4 As String


                ' One Detalle row per cheque in the range, in cheque-number order.
                While dar.Read()

                    filadet = ds.Tables("Detalle").NewRow

                    fechavenci = textofecha(Me.dar("fechavencimiento"))
                    fecha = textofecha(Me.dar("fecha"))
                    filadet("campo20") = Me.dar("numboleta")
                    filadet("campo13") = CDate(Me.dar("fecha")).Day
                    ' The issue month is written as a plain number, so March prints as 3.
                    filadet("campo14") = CDate(Me.dar("fecha")).Month
                    ano = CStr(CDate(Me.dar("fecha")).Year)
                    ano = ano.Substring(2, 2)
                    filadet("campo15") = ano
                    filadet("campo18") = Me.dar("concepto")
                    fechavenci = textofechavencimiento(Me.dar("fechavencimiento"))
                    ' Due day and month are also unpadded, and campo8 separates the month from the
                    ' two-digit year with a run of spaces, as in 3, spaces, 25.
                    filadet("campo7") = CDate(Me.dar("fechavencimiento")).Day
                    ano = CStr(CDate(Me.dar("fechavencimiento")).Year)
                    ano = ano.Substring(2, 2)
                    mes = CStr(CDate(Me.dar("fechavencimiento")).Month)
                    filadet("campo8") = mes & "            " & ano
                    filadet("campo9") = ano

                    filadet("Campo1") = fechavenci
                    filadet("campo17") = fecha
                    ' fecha2 receives the due date as the dd/mm/yyyy text produced by the query.
                    filadet("fecha2") = Me.dar("fechavencimiento")
                    diferido = Trim(Me.dar("nombre"))

                    If Len(diferido) < 62 Then
                        diferido = diferido & Replicate("-", 62 - diferido.Length)
                    End If

                    filadet("Campo2") = Me.dar("nombre")
                    filadet("campo2") = diferido
                    filadet("campo6") = Me.dar("numboleta")
                    filadet("Fecha1") = Me.dar("fecha")
                    filadet("Campo18") = CDate(Me.dar("FECHAVENCIMIENTO")).ToShortDateString
                    filadet("Campo19") = "Asunciòn"

                    Dim sal1 As Decimal
                    sal1 = CDec(Me.dar("IMPORTE"))
                    ' Words and figures are laid out exactly as in ImpChequePorRangoCheque, with
                    ' stars trailing the figures up to 14 characters.
                    numletras = NumeroaLetras(CDec(Me.dar("IMPORTE")))
                    If Len(numletras) > 65 Then
                        filadet("Campo3") = numletras.Substring(0, 65)
                        filadet("Campo4") = numletras.Substring(65, Len(numletras) - 65)
                        lon1 = Len(Trim(filadet("Campo4"))) - 1
                        lon2 = Trim(filadet("Campo4"))
                        lon2 = lon2 & Replicate("-", 65 - lon1)
                        filadet("Campo4") = lon2
                    Else
                        filadet("Campo3") = numletras
                        filadet("Campo4") = ""
                        lon3 = Len(Trim(filadet("Campo3"))) - 1
                        lon4 = Trim(filadet("Campo3"))
                        lon4 = lon4 & Replicate("-", 65 - lon3)
                        filadet("Campo3") = lon4
                    End If
                    Dim sal As Long
                    Dim tm As New TxtMoneda.TxtMoneda
                    tm.TxtMonedaDecimales = candecimal
                    tm.Text = Me.dar("Importe")
                    tm.TextoSQL(tm.Text)
                    If candecimal = 0 Then
                        sal = Len(tm.Text) - 1
                        filadet("Campo5") = tm.Text.Substring(0, sal)
                    Else
                        sal = Len(tm.Text)
                        filadet("Campo5") = tm.Text
                    End If

                    ' An amount text of 14 characters or more is left without stars.
                    If sal < 14 Then
                        filadet("Campo5") = filadet("Campo5") & Replicate("*", 14 - sal)
                    End If

                    ds.Tables("Detalle").Rows.Add(filadet)

                    cont = cont + 1


                End While

            Catch ex As Exception
                Throw
            Finally
                ' The reader is closed before the connection, and both closes run on success and
                ' on error alike.
                Me.dar.Close()

                Me.cnn.Close()
                Me.ser.Cerrar(cnn)

            End Try

        Finally
            ' Also closes the connection when the query failed before the reader existed.
            Me.cnn.Close()
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Returns the Spanish month name of fecha padded with spaces to nine characters, the length of
    ''' Setiembre, so every month has the same width.
    ''' </summary>
    Public Function textofecha(ByRef fecha As Date) As String

        ' Dim mes(12) gives indexes 0 to 12, and Month returns 1 to 12, so index 0 is never read
        ' and every result comes from the table below.
        Dim mes(12) As String

        mes(1) = "Enero    "
        mes(2) = "Febrero  "
        mes(3) = "Marzo    "
        mes(4) = "Abril    "
        mes(5) = "Mayo     "
        mes(6) = "Junio    "
        mes(7) = "Julio    "
        mes(8) = "Agosto   "
        mes(9) = "Setiembre"
        mes(10) = "Octubre  "
        mes(11) = "Noviembre"
        mes(12) = "Diciembre"

        ' For 14/03/2025, Month gives 3 and the result is Marzo followed by four spaces.
        Dim palabra As String = mes(Month(fecha))

        Return palabra

    End Function

    ''' <summary>
    ''' Holds the same month table as textofecha and returns the same name for any date; callers use
    ''' it for both the issue date and the due date.
    ''' </summary>
    Public Function textofechavencimiento(ByRef fecha As Date) As String

        Dim mes(12) As String

        mes(1) = "Enero    "
        mes(2) = "Febrero  "
        mes(3) = "Marzo    "
        mes(4) = "Abril    "
        mes(5) = "Mayo     "
        mes(6) = "Junio    "
        mes(7) = "Julio    "
        mes(8) = "Agosto   "
        mes(9) = "Setiembre"
        mes(10) = "Octubre  "
        mes(11) = "Noviembre"
        mes(12) = "Diciembre"

        Dim palabra As String = mes(Month(fecha))

        Return palabra

    End Function

    ''' <summary>
    ''' Lists the company's systems, optionally limited to a range of system numbers, and adds a
    ''' Cabecera row with the company name and the number of rows listed.
    ''' </summary>
    Public Function InfSistemas(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                                ByVal SucCodigo As Long, ByVal SucDescripcion As String, Optional ByVal desdecodigo As String = "", _
                                Optional ByVal hastacodigo As String = "", Optional ByVal menu As Long = 0) As DataSet

        Dim filadet As DataRow
        Dim filacab As DataRow

        Dim ds As New DataSet
        ds.ReadXml(Direccion)

        cnn = ser.Abrir
        sql = ""

        ' Grouping by NUMSISTEMAS returns one row per system number, and the other columns are the
        ' MAX of each group, so when a number has several rows the values shown may come from
        ' different rows.
        sql = "SELECT MAX(RTRIM(S.NUMSISTEMAS)) AS NUMSISTEMAS, MAX(RTRIM(S.DESSISTEMAS)) AS DESSISTEMAS, " & _
                "MAX(RTRIM(S.FECGRA)) AS FECGRA, MAX(RTRIM(U.DESUSUARIO)) AS DESUSUARIO " & _
                "FROM SISTEMAS S, USUARIO U WHERE S.CODEMPRESA = " & EmpCodigo & " AND S.CODUSUARIO = U.CODUSUARIO"

        ' Only menu = 1 adds the range; any other value lists every system of the company. The
        ' parameters are added below under the same test, and the two tests must stay in step
        ' because the query names them.
        If menu = 1 Then
            Me.sql = Me.sql & " AND S.NUMSISTEMAS >= @desdecodigo AND S.NUMSISTEMAS <= @hastacodigo"
        End If

        ' GROUP BY and ORDER BY are appended after the optional range, since they must follow the
        ' whole WHERE clause.
        Me.sql = Me.sql & " GROUP BY NUMSISTEMAS ORDER BY S.NUMSISTEMAS"

        Try

            cmd = New SqlCommand(sql, cnn)
            If menu = 1 Then
                cmd.Parameters.Add(New SqlParameter("@desdecodigo", TextoParametro(desdecodigo)))
                cmd.Parameters.Add(New SqlParameter("@hastacodigo", TextoParametro(hastacodigo)))
            End If
            dar = cmd.ExecuteReader

            Try

                Dim cont As Long = 0

                ' An exception while reading or filling rows is caught and dropped, so the method
                ' returns the rows added up to that point, and Cabecera gets no row if the failure
                ' came before it.
                While dar.Read()

                    filadet = ds.Tables("Detalle").NewRow

                    filadet("Campo1") = Me.dar("NUMSISTEMAS")
                    filadet("Campo2") = Me.dar("DESSISTEMAS")
                    ' FECGRA goes to Campo4 and the user to Campo5; Campo3 is not written.
                    filadet("Campo4") = Me.dar("FECGRA")
                    filadet("Campo5") = Me.dar("DESUSUARIO")

                    ds.Tables("Detalle").Rows.Add(filadet)

                    cont = cont + 1

                End While

                filacab = ds.Tables("Cabecera").NewRow

                filacab("Campo1") = EmpDescripcion
                ' Numero1 is the number of Detalle rows added, 0 when no system matches.
                filacab("Numero1") = cont

                ds.Tables("Cabecera").Rows.Add(filacab)

            Catch ex As Exception

            Finally
                Me.dar.Close()

                Me.ser.Cerrar(cnn)
                Me.ser.Cerrar(cnn)

            End Try

        Finally
            ' Closes the connection whether or not the inner block finished normally.
            Me.cnn.Close()
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Lists the company's non-annulled cheques linked to payment orders, with the supplier name,
    ''' filtered further by the SQL text in condiciones, and converts each amount into the report
    ''' currency codMoneda.
    ''' </summary>
    Public Function InfChequesXProveedor(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
                                        ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Proveedor1 As String, _
                                        ByVal Proveedor2 As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, _
                                        ByVal condiciones As String, ByVal Prov1 As String, ByVal Prov2 As String, ByVal lab1 As String, _
                                        ByVal lab2 As String, ByVal codMoneda As String, ByVal DesMoneda As String, ByVal numMoneda As String, _
                                        ByVal cotizacion As String, ByVal candecimales As Integer) As DataSet

        Dim filadet As DataRow
        Dim filacab As DataRow

        Dim ds As New DataSet
        ds.ReadXml(Direccion)

        cnn = ser.Abrir
        ' condiciones is inserted as SQL text right after the company filter and before GROUP BY,
        ' so it must be empty or begin with a connector such as AND.
        sql = ""

        ' Grouping by NUMBOLETA gives one row per cheque number; ORDENFECHA keeps the date as a
        ' datetime so the ORDER BY is chronological, while sorting the dd/mm/yyyy FECHA text would
        ' put 15/01 after 02/03.
        sql = " SELECT MAX(CONVERT (VARCHAR(10),D.FECHA,103)) AS FECHA, " & _
        " CAST(MAX(D.FECHA) AS DATETIME) AS ORDENFECHA, " & _
        " MAX(D.NUMBOLETA) AS NUMBOLETA, " & _
        " MAX(D.CODBANCO) AS CODBANCO, RTRIM(MAX(BN.DESBANCO)) AS DESBANCO, MAX(D.NUMCUENTA) AS NUMCUENTA, " & _
        " CONVERT(VARCHAR(10),MAX(D.FECHAVENCIMIENTO),103) AS FECHAVENCIMIENTO, RTRIM (MAX(M.DESMONEDA)) AS DESMONEDA, " & _
        " MAX(D.IMPORTE) AS IMPORTE, MAX(D.IMPORTE * D.COTIZACION1) AS IMPORTEMONEDA, MAX(CB.CODMONEDA) AS CODMONEDA, " & _
        " RTRIM (MAX(PRO.NOMBRE)) + ' ' + RTRIM (MAX(PRO.APELLIDO)) AS PROVEEDOR " & _
        " FROM DEBITOS D, ORDENPAGOCHEQUE OP, ORDENPAGO P, " & _
        " BANCO BN, CUENTABANCARIA CB, MONEDA M,PROVEEDOR PRO " & _
        " WHERE ISNULL(D.ANULADO,0) = 0 AND D.CODDEBITO = OP.CODDEBITO AND P.NROORDEN = OP.NROORDEN " & _
        " AND P.CODEMPRESA = OP.CODEMPRESA AND D.CODBANCO = BN.CODBANCO " & _
        " AND D.NUMCUENTA = CB.NUMCUENTA AND M.CODMONEDA = CB.CODMONEDA " & _
        " AND P.CODPROVEEDOR = PRO.CODPROVEEDOR " & _
        " AND CB.CODBANCO = BN.CODBANCO " & _
        " AND D.CODEMPRESA =  " & EmpCodigo & " " & condiciones & _
        "  GROUP BY D.NUMBOLETA ORDER BY ORDENFECHA "

        Try

            cmd = New SqlCommand(sql, cnn)
            ' If the query fails here, the Catch below does not apply; only the outer Finally
            ' runs, and the exception reaches the caller.
            dar = cmd.ExecuteReader

            Try

                Dim cont As Long = 0
                Dim TOTAL As Decimal = 0
                Dim TOTALTEMP As Decimal = 0
                Dim TOTALTEMP2 As Decimal = 0
                Dim cantreg As Integer = 0

                While dar.Read()

                    filadet = ds.Tables("Detalle").NewRow

                    TOTALTEMP2 = 0
                    TOTALTEMP = 0

                    filadet("Campo1") = Me.dar("FECHA")
                    filadet("Campo2") = Me.dar("NUMBOLETA")
                    filadet("Campo3") = Me.dar("DESBANCO")
                    filadet("Campo4") = Me.dar("NUMCUENTA")
                    filadet("Campo5") = Me.dar("FECHAVENCIMIENTO")
                    filadet("Campo6") = Me.dar("DESMONEDA")
                    filadet("Campo7") = Me.dar("PROVEEDOR")
                    ' Numero4 keeps the amount in the account's own currency.
                    filadet("Numero4") = Me.dar("IMPORTE")

                    ' When the account currency equals codMoneda the amount is only rounded;
                    ' otherwise IMPORTE times COTIZACION1 is divided by cotizacion, so 700000 with
                    ' a cotizacion of 7000 and candecimales 2 gives 100.
                    If codMoneda = Me.dar("CODMONEDA") Then

                        filadet("Numero5") = Math.Round(Me.dar("IMPORTE"), candecimales)
                    Else
                        filadet("Numero5") = Math.Round(Me.dar("IMPORTEMONEDA") / cotizacion, candecimales)
                    End If

                    ds.Tables("Detalle").Rows.Add(filadet)

                    cont = cont + 1

                End While

                ' The header is added after the loop, so Numero1 holds the final count of Detalle
                ' rows.
                filacab = ds.Tables("Cabecera").NewRow

                filacab("Campo1") = EmpDescripcion
                filacab("Numero1") = cont
                ' Campo14 holds the date the report is produced, in the current culture's short
                ' format.
                filacab("Campo14") = Now.ToShortDateString
                ' An empty Prov1 or Prov2 shows as Primero or Ultimo, marking an open end of the
                ' supplier range.
                If Prov1 = "" Then
                    filacab("Campo2") = "Primero"
                Else
                    filacab("Campo2") = Prov1
                End If
                If Prov2 = "" Then
                    filacab("Campo3") = "Ultimo"
                Else
                    filacab("Campo3") = Prov2
                End If
                filacab("campo4") = lab1
                filacab("campo5") = lab2
                ' The date range, currency description and currency number are copied as given and
                ' are not checked against the rows.
                filacab("campo6") = RangoFecha1
                filacab("campo7") = RangoFecha2

                filacab("Campo9") = DesMoneda
                filacab("Campo8") = numMoneda

                ds.Tables("Cabecera").Rows.Add(filacab)

            Catch ex As Exception

                ' Any exception in reading or filling is shown in a message box and not rethrown,
                ' so the caller still gets the DataSet with the rows added before it.
                MsgBox(ex.ToString)

            Finally

                Me.dar.Close()

                Me.cnn.Close()
                Me.ser.Cerrar(cnn)

            End Try

        Finally
            ' Runs even when the query failed before the reader was opened.
            Me.cnn.Close()
        End Try

        Return ds

    End Function

    ''' <summary>
    ''' Maps Nothing to an empty string and returns every other value unchanged, including an empty
    ''' string, so parameters built from it never hold Nothing.
    ''' </summary>
    Private Function TextoParametro(ByVal valor As String) As String

        If valor Is Nothing Then
            Return ""
        End If

        Return valor

    End Function

End Class
