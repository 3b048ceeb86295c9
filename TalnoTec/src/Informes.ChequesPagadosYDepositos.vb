Imports System.Data.SqlClient
Imports sentAdecuacion.ConSeguridadGeneral

Partial Public Class Informes
#Region "REPORTES"
#Region "CHEQUES EMITIDOS PENDIENTES DE COBRO"

    ''' <summary>
    ''' Lists the company's cheques that were not voided, whose debit type prints a cheque, and that
    ''' were reconciled in a later calendar month than they were issued. One detail row is written
    ''' per cheque, plus one header row. DATEDIFF counts month boundaries, so a cheque issued 31/01
    ''' and reconciled 01/02 gives 1 and is listed, while one issued and reconciled in the same
    ''' month gives 0 and is left out.
    ''' </summary>
    Function InfChequesPagadoSgteMes(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
        ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Banco As String, _
        ByVal Cuenta As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal codMoneda As Long, ByVal cotizacion As String, _
        ByVal condiciones As String, ByVal candecimales As Integer, ByVal desMoneda As String, ByVal desCuenta As String) As DataSet
        Dim dts As New DataSet
        Dim dr As DataRow
        Dim cont As Long
        ' The XML at Direccion must define the Detalle and Cabecera tables with the Campo and
        ' Numero columns written below.
        dts.ReadXml(Direccion)
        ' cnn, cmd, dar and sql are shared class fields, so the reader and connection opened here
        ' are closed in the Finally below.
        cnn = ser.Abrir

        sql = ""
        ' condiciones is appended as raw SQL right after the company filter, so it must be empty
        ' or begin with AND. CODMONEDA comes from the cheque's bank account and is 0 when no
        ' account matches, which sends the row to the conversion branch.
        sql = " SELECT  CONVERT(VARCHAR(10), D.FECHA, 103) AS FECHAEMISION, " _
            & " RTRIM(D.NUMBOLETA) AS NUMEROCHEQUE, " _
            & " RTRIM(D.NOMBREBENE) AS BENEFICIARIO, " _
            & " D.IMPORTE AS IMPORTE, " _
            & " (D.IMPORTE * D.COTIZACION1) AS IMPORTEINFORME, " _
            & " D.COTIZACION1, " _
            & " CONVERT(VARCHAR(10), D.FECHACONCILIACION, 103) AS FECHACONCILIACION, " _
            & " ISNULL((SELECT CODMONEDA FROM CUENTABANCARIA  WHERE NUMCUENTA = D.NUMCUENTA AND CODBANCO = D.CODBANCO),0) AS CODMONEDA " _
            & " FROM DEBITOS D, TIPODEBITO TD " _
            & " WHERE ISNULL(D.ANULADO,0) = 0 " _
            & " AND D.CODTIPODEBITO = TD.CODTIPODEBITO " _
            & " AND TD.IMPRIMECHEQUE = 1 " _
            & " AND D.CODEMPRESA = " & EmpCodigo & " " & condiciones _
            & "  AND D.FECHACONCILIACION IS NOT NULL " _
            & " AND DATEDIFF(MONTH, D.FECHA, D.FECHACONCILIACION) > 0 " _
            & " ORDER BY D.FECHA, D.NUMBOLETA "

        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader
            Try
                cont = 0
                Dim total As Decimal = 0
                While dar.Read
                    dr = dts.Tables("Detalle").NewRow
                    dr("Campo1") = dar("FECHAEMISION")
                    dr("Campo2") = dar("NUMEROCHEQUE")
                    dr("Campo3") = dar("BENEFICIARIO")
                    ' When the account's currency is the requested one, the amount is used as is.
                    ' Otherwise it is converted through COTIZACION1 and divided by cotizacion. For
                    ' example, IMPORTE 100 with COTIZACION1 50 and cotizacion "25" gives 200.
                    If codMoneda = dar("CODMONEDA") Then
                        dr("Numero1") = Math.Round(dar("IMPORTE"), candecimales)
                        ' Each row is rounded before it is added, so the total equals the sum of
                        ' the printed Numero1 values.
                        total = total + Math.Round(dar("IMPORTE"), candecimales)
                    Else
                        dr("Numero1") = Math.Round(dar("IMPORTEINFORME") / cotizacion, candecimales)
                        total = total + Math.Round(dar("IMPORTEINFORME") / cotizacion, candecimales)
                    End If

                    dr("Campo4") = dar("FECHACONCILIACION")
                    ' Numero2 holds the cumulative total up to and including this cheque.
                    dr("Numero2") = total
                    dts.Tables("Detalle").Rows.Add(dr)
                    cont = cont + 1
                End While

                ' A single header row is written after the loop. Numero1 is the number of detail
                ' rows, which is 0 when nothing matched.
                dr = dts.Tables("Cabecera").NewRow
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = cont
                dr("Campo2") = Banco
                dr("Campo3") = Cuenta
                dr("Campo4") = desCuenta
                dr("Campo14") = RangoFecha1
                dr("Campo15") = RangoFecha2
                dr("Campo5") = desMoneda
                dts.Tables("Cabecera").Rows.Add(dr)

            Catch ex As Exception
                ' A failure inside the loop only shows a message, and the dataset is still
                ' returned with whatever rows were added before it.
                MsgBox(ex.Message)
            Finally
                ' The reader and connection are closed whether or not the loop failed.
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try

        Catch ex As Exception
            MsgBox(ex.Message)
            ' This path is reached when the command or reader could not be created. The connection
            ' is closed here only if it is still open.
            If cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return dts
    End Function


#End Region
#Region "DEPOSITOS REALIZADOS"
    ''' <summary>
    ''' Lists the company's deposits, joined to their bank, credit type and currency, and sorted by
    ''' account, then credit-type description, then date. condiciones follows the same raw AND rule
    ''' as above.
    ''' </summary>
    Function InfDepositosRealizados(ByVal Direccion As String, ByVal EmpCodigo As Long, ByVal EmpDescripcion As String, _
        ByVal SucCodigo As Long, ByVal SucDescripcion As String, ByVal Banco As String, _
        ByVal Cuenta As String, ByVal Cuenta1 As String, ByVal RangoFecha1 As String, ByVal RangoFecha2 As String, ByVal cotizacion As String, _
        ByVal codMoneda As Long, ByVal nummoneda As String, ByVal desmoneda As String, ByVal candecimales As Integer, _
        ByVal condiciones As String, ByVal descuenta1 As String, ByVal descuenta2 As String) As DataSet
        Dim dts As New DataSet
        Dim dr As DataRow
        Dim contar As Long
        Dim bandera As Integer

        dts.ReadXml(Direccion)
        cnn = ser.Abrir


        sql = ""
        sql = " SELECT CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, C.CODBANCO, " _
            & " B.NUMBANCO, RTRIM(B.DESBANCO) AS DESCRIPCION, C.NUMDEPOSITO, C.IMPORTE AS IMPORTE, " _
            & " (C.IMPORTE * COTIZACION1) AS IMPORTEINFORME, C.EFECTIVO AS EFECTIVO, " _
            & " (C.EFECTIVO * COTIZACION1) AS EFECTIVOINFORME, " _
            & " C.NUMCUENTA, " _
            & " C.CODTIPOCREDITO, RTRIM(E.DESTIPOCREDITO)AS DESCRIP, C.CODMONEDA, " _
            & " RTRIM(M.DESMONEDA) AS DESMONEDA, RTRIM(C.DETALLE) AS DET " _
            & " FROM CREDITOS C, BANCO B , TIPOCREDITO E, MONEDA M " _
            & " WHERE C.CODMONEDA = M.CODMONEDA AND C.CODBANCO = B.CODBANCO " _
            & " AND C.CODTIPOCREDITO = E.CODTIPOCREDITO " _
            & " AND C.CODEMPRESA = " & EmpCodigo & " " & condiciones _
            & "  ORDER BY C.NUMCUENTA, E.DESTIPOCREDITO, CONVERT(DATETIME,FECHA,103) "

        Try
            cmd = New SqlCommand(sql, cnn)
            dar = cmd.ExecuteReader

            Try
                Dim desBanco, numBanco As String
                contar = 0
                While dar.Read
                    desBanco = dar("DESCRIPCION")
                    numBanco = dar("NUMBANCO")
                    dr = dts.Tables("Detalle").NewRow
                    dr("Campo1") = dar("FECHA")
                    dr("Campo2") = dar("NUMDEPOSITO")
                    ' Numero1 and Numero2 keep the deposit's amounts in its own currency. Only
                    ' Numero3 is expressed in the requested currency.
                    dr("Numero1") = dar("IMPORTE")
                    dr("Numero2") = dar("EFECTIVO")
                    ' Numero3 is the other amount plus the cash amount. In a foreign currency each
                    ' part is converted separately before rounding, so IMPORTE 100 and EFECTIVO 20
                    ' at COTIZACION1 50 and cotizacion "25" give 240.
                    If codMoneda = dar("CODMONEDA") Then
                        dr("Numero3") = Math.Round(dar("EFECTIVO") + dar("IMPORTE"), candecimales)
                    Else
                        dr("Numero3") = Math.Round((dar("EFECTIVOINFORME") / cotizacion) + (dar("IMPORTEINFORME") / cotizacion), candecimales)
                    End If

                    dr("Campo3") = dar("CODTIPOCREDITO")
                    dr("Campo4") = dar("DESCRIP")
                    dr("Campo5") = dar("NUMCUENTA")
                    dr("Campo6") = dar("DESMONEDA")

                    dr("Campo10") = dar("DESCRIPCION")
                    dr("Campo11") = dar("DET")

                    dts.Tables("Detalle").Rows.Add(dr)
                    contar = contar + 1
                End While

                ' One header row carries both account descriptions, the currency and the date
                ' range. Numero1 is the deposit count.
                dr = dts.Tables("Cabecera").NewRow
                dr("Campo1") = EmpDescripcion
                dr("Numero1") = contar
                dr("Campo14") = RangoFecha1
                dr("Campo15") = RangoFecha2
                dr("Campo6") = Cuenta
                dr("Campo7") = descuenta1
                dr("Campo8") = Cuenta1
                dr("Campo9") = descuenta2
                dr("Campo5") = desmoneda
                dr("Campo11") = nummoneda
                dr("Campo13") = Banco
                dts.Tables("Cabecera").Rows.Add(dr)

            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                dar.Close()
                cnn.Close()
                ser.Cerrar(cnn)
            End Try
        Finally
            ' With no Catch on this outer block, an error from the command or reader reaches the
            ' caller after this cleanup. The state check avoids closing a connection the inner
            ' Finally already closed.
            If cnn.State <> ConnectionState.Closed Then
                cnn.Close()
                ser.Cerrar(cnn)
            End If
        End Try

        Return dts
    End Function
#End Region
#End Region
End Class
