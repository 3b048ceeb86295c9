Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports BD.ABD
Imports System.globalization
Imports VelneLin.Auditoria
Imports Funcion.Funcion

''' <summary>
''' Holds the data access for transfers, cheque reconciliation and related lookups. A transfer is
''' stored as one Creditos row and one Debitos row linked through CODCREDITO. Most methods get a
''' connection from a new BD.ABD, build SQL text with numeric keys concatenated and string values
''' bound as parameters, and hand the connection back through Cerrar in a Finally block. Each write
''' method runs in a named transaction and passes the same command to auditoria.InsertarMovimiento
''' before committing, so the audit call works inside that transaction.
''' </summary>
Public Class SentTransferencia
    ''' <summary>
    ''' sql, cnn, cmd, dr, da, ds, dtCodigo and myTrans are instance fields that many methods
    ''' overwrite on every call, so two overlapping calls on one instance would replace each other's
    ''' command, connection or transaction.
    ''' </summary>
    Private sql As String
    Private sentfuncion As New Funcion.Funcion
    Private auditoria As New VelneLin.Auditoria
    ''' <summary>
    ''' Conciliar, Desconciliar, Anular, ModificarUbicacion and AutorizarReimpresion reuse this
    ''' command and point its Connection and Transaction at the current call. The reader and lookup
    ''' methods replace it with a new SqlCommand, so whatever was bound before is dropped.
    ''' </summary>
    Private cmd As New SqlCommand
    Private ds As DataSet
    Private ser As New BD.ABD
    Private dr As SqlDataReader
    Private dar As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    ''' <summary>
    ''' Shared by the transactional methods and checked again in MarcaImpresion's handler.
    ''' AutorizarReimpresion declares its own local of the same name, which hides this field.
    ''' </summary>
    Private myTrans As SqlTransaction
    Private dtCodigo As DataTable
    Private i As Integer
    Private strFecha As String
    ''' <summary>
    ''' Used to round-trip Now through text into b. The general "G" format carries no fractional
    ''' seconds, so a time of 14:05:33.750 comes back as 14:05:33. The SQL in this class stamps
    ''' FECGRA with GETDATE() on the server and does not use this value.
    ''' </summary>
    Private formato As Globalization.CultureInfo = New CultureInfo("es-PY", True)
    Private fecha As Date
    Private b As Date
    ''' <summary>
    ''' Filled by DsDetalle and DsOrdenes, which clear only its rows before filling. The columns
    ''' stay, so after both have run the table carries the columns of both queries, and each query
    ''' leaves the other's columns null. Callers receive this same object, so the next fill empties
    ''' the table they hold. Insertar, Eliminar and Modificar pass its current row count to the
    ''' audit.
    ''' </summary>
    Private detordenpago As New DataTable("DETALLE")
    Private detOrdenes As New DataTable("DETALLE")

    ''' <summary>
    ''' Sets ESTADOIMPRESION to 1 on the debit that matches the company, account and cheque number.
    ''' AutorizarReimpresion sets it back to 0. The method returns True once the statement runs,
    ''' even if no row matched, because the affected-row count is not checked.
    ''' </summary>
    Public Function MarcaImpresion(ByVal NroCuenta As String, ByVal NroCheque As String, ByVal EmpCodigo As Long) As Boolean
        cnn = New SqlClient.SqlConnection()
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        Try
            sql = ""
            ' EmpCodigo is a Long, so concatenating it puts only digits into the text. The account
            ' and cheque number go in as parameters.
            sql = "UPDATE DEBITOS SET ESTADOIMPRESION = 1 WHERE CODEMPRESA = " & EmpCodigo & " AND NUMCUENTA = @NroCuenta AND NUMBOLETA = @NroCheque"
            cmd.CommandText = sql
            ' A space is appended to the account, so "1234" is sent as "1234 ". SQL Server ignores
            ' trailing spaces when comparing strings with =, so the padded value still matches a
            ' stored "1234".
            cmd.Parameters.AddWithValue("@NroCuenta", NroCuenta & " ")
            ' A parameter whose Value is Nothing counts as not supplied and the command fails.
            ' Coalescing to "" keeps the parameter defined. The same pattern is used throughout
            ' the class.
            cmd.Parameters.AddWithValue("@NroCheque", If(NroCheque, ""))
            cmd.ExecuteNonQuery()
            Return True
        Catch ex As Exception
            ' Every error is shown to the user and reported to the caller only as False.
            MsgBox(ex.ToString)
            Try
                ' The update runs in no transaction; only one still open is rolled back.
                If myTrans IsNot Nothing AndAlso myTrans.Connection IsNot Nothing Then myTrans.Rollback("DebitosInsertar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs after both Return True and Return False, so the connection is handed back on
            ' every path that reaches the Try.
            objcnn.Cerrar(cnn)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes a transfer as one batch: a Creditos row, then a Debitos row whose CODCREDITO points
    ''' at that credit. The audit movement follows, and all of it is committed together. Amounts,
    ''' rates and dates arrive as strings and are bound as text, so the server converts them to the
    ''' column types. Any conversion error rolls back the whole transfer.
    ''' </summary>
    Public Function Insertar(ByVal Codbanco_debito As Long, ByVal numcuenta_debito As String, ByVal Codtipo_Debito As Long, _
                             ByVal Codtipocheque_Debito As Long, ByVal codmoneda_debito As String, ByVal cotizacion1_DEBITO As String, _
                             ByVal codbanco_credito As Long, ByVal numcuenta_credito As String, ByVal codmoneda_credito As String, _
                             ByVal codtipocredito_credito As Long, ByVal Nrotransferencia As String, ByVal fecha As String, _
                             ByVal importe As String, ByVal importe_calculado As String, ByVal codusuario As Integer, _
                             ByVal codempresa As Integer, ByVal codsucursal As Long, ByVal Cotizacion_SECUNDARIA As String, _
                             ByVal Cotizacion1_CREDITO As String, ByVal nrotransfe_destino As String) As Boolean
        cnn = New SqlClient.SqlConnection()
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        ' Both new keys are the value Maximo returns plus one: if Maximo returns 41, the debit
        ' gets 42. They are read before the transaction starts, so the inserts depend on no other
        ' writer taking the same numbers in between.
        Dim maximo As Long = sentfuncion.Maximo("codDebito", "Debitos") + 1
        Dim maximocr As Long = sentfuncion.Maximo("codcredito", "Creditos") + 1
        ' Written into the debit's DEBITADO column, so a new transfer debit always starts at 0.
        Dim estadoConci As Integer = 0
        Dim estadoNotaCredito As Integer = 0
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b

        ' The name given here is the one passed to Rollback below. Rolling back with the
        ' transaction's own name undoes everything done under it.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosInsertar")

        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try

            sql = ""
            ' The credit row stores 0 in importe, puts importe_calculado in efectivo, leaves
            ' numcedula NULL and uses @fecha for both fecha and FechaVenta. Its key maximocr is
            ' reused below as the debit's CODCREDITO.
            sql = " INSERT INTO Creditos (CodCredito, numcuenta, codmoneda, " & _
            "codtipocredito, numdeposito, fecha, FechaVenta, " & _
            "numcedula, importe, efectivo,  cotizacion1, " & _
            "cotizacion2, CODUSUARIO, codempresa, FECGRA, codbanco)  " & _
            "VALUES ( " & _
            maximocr & " , " & _
            "@numcuenta_credito, " & _
            "@codmoneda_credito , " & _
            codtipocredito_credito & _
            ", @nrotransfe_destino, " & _
            "@fecha, " & _
            " @fecha, " & _
            "NULL, 0, @importe_calculado,  " & _
            "@Cotizacion1_CREDITO, " & _
            "@Cotizacion_SECUNDARIA, " & _
            codusuario & " ," & _
            codempresa & ", " & _
            "GETDATE (), " & codbanco_credito & ")"

            sql = sql & "/*DECLARE @NUMERO numeric(9) " & _
            " set @NUMERO = (SELECT  isnull(D.ULTIMONUMERO+1,1) AS ULTIMO " & _
            " FROM CHEQUERA D WHERE D.codempresa = " & codempresa & _
            "  And D.NUMCUENTA = @numcuenta_debito " & _
            " AND D.CODTIPOCHEQUE = " & Codtipocheque_Debito & " AND D.CODBANCO = " & Codbanco_debito & ")*/  " & _
                    "INSERT INTO DEBITOS (CODDEBITO, NUMCUENTA, CODBANCO, " & _
                                "CODTIPODEBITO, NUMBOLETA, FECHA, IMPORTE, NUMCEDULA, NOMBRE, APELLIDO, " & _
                                "AUTORIZADO, CIAUTORIZADO,  " & _
                                "NOMBREBENE, COTIZACION1, COTIZACION2, CODUSUARIO, CODEMPRESA, FECGRA, " & _
                                "CODTIPOCHEQUE, FECHAVENCIMIENTO, DEBITADO, ANULADO, CODCREDITO)  " & _
                                "VALUES ( " & _
                                        maximo & " , " & _
                                        "@numcuenta_debito, " & _
                                        Codbanco_debito & " , " & _
                                        Codtipo_Debito & " , " & _
                                        "@Nrotransferencia, " & _
                                        "@fecha, " & _
                                        "@importe,  NULL ,  NULL, " & _
                                        "NULL, NULL, NULL, '',  " & _
                                        "@cotizacion1_DEBITO, " & _
                                        "@Cotizacion_SECUNDARIA, " & _
                                        codusuario & ", " & _
                                        codempresa & ", " & _
                                        "GETDATE (), " & _
                                        Codtipocheque_Debito & ", " & _
                                        "  @fecha, " & _
                                        estadoConci & ", 0,  " & _
                                        maximocr & ")/*UPDATE CHEQUERA SET ULTIMONUMERO =  @numero " & _
                                        " WHERE CODTIPOCHEQUE = " & Codtipocheque_Debito & _
                                        " AND CODEMPRESA = " & codempresa & "  AND NUMCUENTA = @numcuenta_debito" & _
                                        " AND CODBANCO = " & Codbanco_debito & " */"

            cmd.CommandText = sql
            ' Each name is bound once even though @fecha and @numcuenta_debito appear several
            ' times in the batch. Every occurrence reads the same value.
            cmd.Parameters.AddWithValue("@numcuenta_credito", If(numcuenta_credito, ""))
            cmd.Parameters.AddWithValue("@nrotransfe_destino", If(nrotransfe_destino, ""))
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@numcuenta_debito", If(numcuenta_debito, ""))
            cmd.Parameters.AddWithValue("@Nrotransferencia", If(Nrotransferencia, ""))
            cmd.Parameters.AddWithValue("@codmoneda_credito", If(codmoneda_credito, ""))
            cmd.Parameters.AddWithValue("@importe_calculado", If(importe_calculado, ""))
            cmd.Parameters.AddWithValue("@Cotizacion1_CREDITO", If(Cotizacion1_CREDITO, ""))
            cmd.Parameters.AddWithValue("@Cotizacion_SECUNDARIA", If(Cotizacion_SECUNDARIA, ""))
            cmd.Parameters.AddWithValue("@importe", If(importe, ""))
            cmd.Parameters.AddWithValue("@cotizacion1_DEBITO", If(cotizacion1_DEBITO, ""))
            cmd.ExecuteNonQuery()
            ' The audit call gets this command still tied to the open connection and transaction,
            ' with no parameters left from the inserts.
            cmd.Parameters.Clear()

            ' Bank, branch, debit type, cheque type and currency are passed as descriptions looked
            ' up through Descripcion_Tabla. The three flag arguments before codusuario are 1,0,0
            ' here, 0,1,0 in Modificar and 0,0,1 in Eliminar.
            auditoria.InsertarMovimiento("Transferencia", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, codempresa), _
                "Tipo Débito = " & sentfuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", Codtipo_Debito, codempresa) & _
                " Tipo de Cheque = " & sentfuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", Codtipocheque_Debito, codempresa), _
                Nrotransferencia, sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda_debito, codempresa), _
                Cotizacion1_CREDITO, Cotizacion_SECUNDARIA, fecha, fecha, _
                " Cuenta = " & numcuenta_debito & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Codbanco_debito, codempresa), _
                importe, detordenpago.Rows.Count, 1, 0, 0, codusuario, codempresa, cmd)

            ' The commit is reached only when both inserts and the audit call succeed. Any
            ' exception before it goes to the handler, which rolls everything back.
            myTrans.Commit()
            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("DebitosInsertar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs after the commit or the rollback, so the connection is returned in both cases.
            objcnn.Cerrar(cnn)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Removes a transfer by its credit key. With a key of 42 it deletes every Debitos row whose
    ''' CODCREDITO is 42, then the Creditos row 42, both limited to the company. The audit is then
    ''' written, and all of it commits or rolls back together. The remaining parameters are used
    ''' only for the audit text.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Long, ByVal Codbanco_debito As Long, ByVal numcuenta_debito As String, _
                             ByVal Codtipo_Debito As Long, ByVal Codtipocheque_Debito As Long, ByVal codmoneda_debito As String, _
                             ByVal cotizacion1_DEBITO As String, ByVal codbanco_credito As Long, ByVal numcuenta_credito As String, _
                             ByVal codmoneda_credito As String, ByVal codtipocredito_credito As Long, _
                             ByVal Nrotransferencia As String, ByVal fecha As String, ByVal importe As String, _
                             ByVal importe_calculado As String, ByVal codusuario As Integer, ByVal codempresa As Integer, _
                             ByVal codsucursal As Long, ByVal Cotizacion_SECUNDARIA As String, _
                             ByVal Cotizacion1_CREDITO As String) As Boolean
        cnn = New SqlClient.SqlConnection()
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosEliminar")

        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' Debits go first so no debit is left pointing at a credit that has already been
            ' deleted.
            sql = "DELETE FROM Debitos WHERE codCredito = " & valor_de_la_clave_primaria & " AND CODEMPRESA = " & codempresa & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            ' The key is written here as a quoted literal, unlike the debit delete above.
            sql = " DELETE FROM CREDITOS WHERE CODCREDITO = '" & valor_de_la_clave_primaria & "' AND CODEMPRESA = " & codempresa & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            auditoria.InsertarMovimiento("Transferencia", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, codempresa), _
                "Tipo Débito = " & sentfuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", Codtipo_Debito, codempresa) & _
                " Tipo de Cheque = " & sentfuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", Codtipocheque_Debito, codempresa), _
                Nrotransferencia & _
                " Cuenta = " & numcuenta_debito & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", codbanco_credito, codempresa) & _
                " Fecha Vencimiento = " & fecha, _
                sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda_credito, codempresa), _
                Cotizacion1_CREDITO, Cotizacion_SECUNDARIA, fecha, fecha, "", _
                importe, detordenpago.Rows.Count, 0, 0, 1, codusuario, codempresa, cmd)

            myTrans.Commit()
            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("DebitosEliminar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            objcnn.Cerrar(cnn)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Overwrites both halves of an existing transfer, found by CODCREDITO = codigo, using two
    ''' UPDATE statements in one batch. Neither key is changed, so the debit-to-credit link stays as
    ''' it was. Matching no rows raises no error, so the method still returns True.
    ''' </summary>
    Public Function Modificar(ByVal Codbanco_debito As Long, ByVal numcuenta_debito As String, ByVal Codtipo_Debito As Long, ByVal Codtipocheque_Debito As Long, ByVal codmoneda_debito As String, ByVal cotizacion1_DEBITO As String, ByVal codbanco_credito As Long, ByVal numcuenta_credito As String, ByVal codmoneda_credito As String, ByVal codtipocredito_credito As Long, ByVal Nrotransferencia As String, ByVal fecha As String, ByVal importe As String, ByVal importe_calculado As String, ByVal codusuario As Integer, ByVal codempresa As Integer, ByVal codsucursal As Long, ByVal Cotizacion_SECUNDARIA As String, ByVal Cotizacion1_CREDITO As String, ByVal codigo As Long, ByVal nrotransfe_destino As String) As Boolean
        cnn = New SqlClient.SqlConnection()
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        Dim cmd As SqlCommand = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosModificar")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try

            sql = ""
            ' The debit's FECHA and FECHAVENCIMIENTO both take @fecha, matching how Insertar
            ' writes a new transfer.
            sql = " UPDATE DEBITOS" & _
                " SET  CODBANCO = " & Codbanco_debito & "," & _
                " CODUSUARIO = " & codusuario & "," & _
                " CODEMPRESA= " & codempresa & "," & _
                " NUMCUENTA = @numcuenta_debito," & _
                " NUMBOLETA = @Nrotransferencia ," & _
                " CODTIPODEBITO = " & Codtipo_Debito & "," & _
                " FECHA = @fecha," & _
                " IMPORTE = @importe," & _
                " COTIZACION1 = @cotizacion1_DEBITO," & _
                " COTIZACION2 = @Cotizacion_SECUNDARIA," & _
                " FECGRA = GETDATE ()," & _
                " CODTIPOCHEQUE= " & Codtipocheque_Debito & "," & _
                " FECHAVENCIMIENTO= @fecha" & _
                " WHERE CODCREDITO = " & codigo & " AND CODEMPRESA = " & codempresa & " "
            ' Appended to the debit UPDATE so one round trip runs both. As in Insertar, the
            ' credit's importe is forced to 0, efectivo takes importe_calculado and Fechaventa
            ' repeats @fecha.
            sql = sql & " UPDATE Creditos" & _
            " SET CODUSUARIO='" & codusuario & "', CODEMPRESA= " & codempresa & "," & _
            " numcuenta= @numcuenta_credito, " & _
            " codmoneda = @codmoneda_credito," & _
            " codbanco = " & codbanco_credito & ", " & _
            "codtipocredito= " & codtipocredito_credito & _
            ", numdeposito = @nrotransfe_destino , " & _
            "Fecha =@fecha, " & _
            "importe = 0, " & _
            "efectivo = @importe_calculado, " & _
            " cotizacion1= @Cotizacion1_CREDITO" & _
            ", cotizacion2= @Cotizacion_SECUNDARIA" & _
            ", FECGRA = GETDATE (), " & _
            " Fechaventa = @fecha" & _
            " WHERE CODCREDITO = " & codigo & " AND CODEMPRESA = " & codempresa & ""

            cmd.CommandText = sql
            cmd.Parameters.AddWithValue("@numcuenta_debito", If(numcuenta_debito, ""))
            cmd.Parameters.AddWithValue("@Nrotransferencia", If(Nrotransferencia, ""))
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.Parameters.AddWithValue("@numcuenta_credito", If(numcuenta_credito, ""))
            cmd.Parameters.AddWithValue("@nrotransfe_destino", If(nrotransfe_destino, ""))
            cmd.Parameters.AddWithValue("@importe", If(importe, ""))
            cmd.Parameters.AddWithValue("@cotizacion1_DEBITO", If(cotizacion1_DEBITO, ""))
            cmd.Parameters.AddWithValue("@Cotizacion_SECUNDARIA", If(Cotizacion_SECUNDARIA, ""))
            cmd.Parameters.AddWithValue("@codmoneda_credito", If(codmoneda_credito, ""))
            cmd.Parameters.AddWithValue("@importe_calculado", If(importe_calculado, ""))
            cmd.Parameters.AddWithValue("@Cotizacion1_CREDITO", If(Cotizacion1_CREDITO, ""))
            cmd.ExecuteNonQuery()
            ' Cleared so the audit call receives the transaction-bound command without the update
            ' parameters.
            cmd.Parameters.Clear()

            ' The bank description here comes from Codbanco_debito, and the currency from
            ' codmoneda_debito.
            auditoria.InsertarMovimiento("Transferencia", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, codempresa), _
                "Tipo Débito = " & sentfuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", Codtipo_Debito, codempresa) & _
                " Tipo de Cheque = " & sentfuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", Codtipocheque_Debito, codempresa), _
                Nrotransferencia & _
                " Cuenta = " & numcuenta_debito & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Codbanco_debito, codempresa) & _
                " Fecha Vencimiento = " & fecha, _
                sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda_debito, codempresa), _
                Cotizacion1_CREDITO, Cotizacion_SECUNDARIA, fecha, fecha, "", _
                importe, detordenpago.Rows.Count, 0, 1, 0, codusuario, codempresa, cmd)

            myTrans.Commit()
            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("DebitosModificar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            objcnn.Cerrar(cnn)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lists the company's debits that carry a CODCREDITO, which are the debit halves of transfers,
    ''' with their bank number from BANCO. The result is stored in the ds field and returned. A
    ''' failure during Fill is only shown to the user, so the caller then gets an empty or partly
    ''' filled DataSet instead of an exception.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlClient.SqlConnection()
        Dim obj As New BD.ABD
        cnn = obj.Abrir
        da = New SqlDataAdapter
        Try
            sql = "SELECT RTRIM(D.CODCREDITO) As CODCREDITO, D.CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO " & _
            "FROM Debitos D, BANCO B " & _
            "WHERE D.CODEMPRESA = " & cod_empresa & _
            " AND D.CODBANCO=B.CODBANCO AND D.CODCREDITO IS NOT NULL "
            da = New SqlDataAdapter(sql, cnn)
            ds = New DataSet
            da.Fill(ds)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            obj.Cerrar(cnn)
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Returns the debit and credit halves of one transfer, found by CODCREDITO. Dates are
    ''' formatted dd/mm/yyyy through CONVERT style 103. The credit is LEFT JOINed, but the INNER
    ''' JOIN on C.NUMCUENTA that follows drops any debit whose credit row is missing, so only
    ''' complete pairs come back. Some aliases appear twice, and Fill names the second copy with a
    ''' numeric suffix, such as NUMDEPOSITO_CREDITO1.
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlClient.SqlConnection()
        Dim obj As New BD.ABD
        cnn = obj.Abrir
        da = New SqlDataAdapter
        sql = ""
        sql = " SELECT ISNULL(D.CODDEBITO, 0) AS CODDEBITO, ISNULL(RTRIM(D.CODBANCO), 0) AS CODBANCO_DEBITO, ISNULL(RTRIM(B.CODBANCO), 0) AS CODBANCO, ISNULL(RTRIM(B.DESBANCO), '') AS DESBANCO_DEBITO, " & vbCrLf & _
        " ISNULL(RTRIM(B.NUMBANCO), '') AS NUMBANCO_DEBITO,  ISNULL(RTRIM(D.NUMCUENTA), '') AS NUMCUENTA_DEBITO, " & vbCrLf & _
        " ISNULL(RTRIM(CB.DESCRIPCION), '') AS DESCRIPCION_DEBITO,  RTRIM(D.CODTIPODEBITO) AS CODTIPODEBITO_DEBITO,  " & vbCrLf & _
        " RTRIM(TD.DESTIPODEBITO) AS DESTIPODEBITO_DEBITO, RTRIM(TD.NUMTIPODEBITO) AS NUMTIPODEBITO,  " & vbCrLf & _
        " RTRIM(D.NUMBOLETA) AS NUMBOLETA_DEBITO,  CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA_DEBITO, " & vbCrLf & _
        " (D.IMPORTE) AS IMPORTE_DEBITO,  ISNULL(CONVERT(VARCHAR(10),  D.FECHAVENCIMIENTO,103),'') AS FECHAVENCIMIENTO,  " & vbCrLf & _
        " (D.COTIZACION1) AS COTIZACION1_DEBITO, (D.COTIZACION2) AS COTIZACION2_DEBITO,  " & vbCrLf & _
        " RTRIM(M.CODMONEDA) AS CODMONEDA_DEBITO ,RTRIM(M.DESMONEDA) AS DESMONEDA_DEBITO, RTRIM(M.NUMMONEDA) AS NUMMONEDA_DEBITO, " & vbCrLf & _
        " D.CODTIPOCHEQUE AS CODTIPOCHEQUE_DEBITO, RTRIM(DT.DESTIPOCHEQUE) AS DESTIPOCHEQUE_DEBITO,  RTRIM(DT.NUMTIPOCHEQUE) AS NUMTIPOCHEQUE_DEBITO,  " & vbCrLf & _
        " --creditos " & vbCrLf & _
        " ISNULL(C.CODCREDITO, 0) AS CODCREDITO, ISNULL(C.NUMDEPOSITO, 0) AS NUMDEPOSITO_CREDITO, rtrim(C.CODBANCO) AS CODBANCO_CREDITO, RTRIM(BC.NUMBANCO) AS NUMBANCO_CREDITO, RTRIM(BC.DESBANCO) AS DESBANCO_CREDITO, " & vbCrLf & _
        " rtrim(C.NUMCUENTA) AS NUMCUENTA_CREDITO, rtrim(CC.DESCRIPCION)AS DESCRIPCION_CREDITO, " & vbCrLf & _
        " rtrim(MC.CODMONEDA) AS CODMONEDA_CREDITO, rtrim(MC.DESMONEDA) AS DESMONEDA_CREDITO, " & vbCrLf & _
        " rtrim(MC.NUMMONEDA) AS NUMMONEDA_CREDITO, rtrim(C.CODTIPOCREDITO) as CODTIPOCREDITO_CREDITO, " & vbCrLf & _
        " rtrim(TC.DESTIPOCREDITO) AS DESTIPOCREDITO_CREDITO, rtrim(TC.NUMTIPOCREDITO) AS NUMTIPOCREDITO_CREDITO, " & vbCrLf & _
        " rtrim(C.NUMDEPOSITO) as NUMDEPOSITO_CREDITO, rtrim(BC.CODBANCO) AS CODBANCO_CREDITO, " & vbCrLf & _
        " rtrim(BC.DESBANCO) AS DESBANCO_CREDITO, CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA_CREDITO, " & vbCrLf & _
        " (C.IMPORTE) AS IMPORTE_CREDITO, (C.EFECTIVO) AS EFECTIVO_CREDITO, " & vbCrLf & _
        " (C.COTIZACION1) AS COTIZACION1_CREDITO, (C.COTIZACION2) AS COTIZACION2_CREDITO,  " & vbCrLf & _
        " isnull(CONVERT(VARCHAR(10),C.FECHAVENTA,103),'') AS FECHAVENTA_CREDITO " & vbCrLf & _
        " FROM  DEBITOS D " & vbCrLf & _
        " LEFT OUTER JOIN CREDITOS C ON D.CODCREDITO = C.CODCREDITO " & vbCrLf & _
        " LEFT OUTER JOIN TIPOCREDITO TC ON C.CODTIPOCREDITO = TC.CODTIPOCREDITO " & vbCrLf & _
        " INNER JOIN TIPOCHEQUE DT on D.CODTIPOCHEQUE = DT.CODTIPOCHEQUE   " & vbCrLf & _
        " INNER JOIN TIPODEBITO TD on D.CODTIPODEBITO = TD.CODTIPODEBITO   " & vbCrLf & _
        " INNER JOIN CUENTABANCARIA CC ON C.NUMCUENTA = CC.NUMCUENTA /*PEDRO 11/10/2017 PARA CREDITOS */ " & vbCrLf & _
        " INNER JOIN BANCO BC ON CC.CODBANCO = BC.CODBANCO  /*PEDRO 11/10/2017 PARA CREDITOS */  " & vbCrLf & _
        " INNER JOIN MONEDA MC ON CC.CODMONEDA = MC.CODMONEDA" & vbTab & "/*PEDRO 11/10/2017 PARA CREDITOS */  " & vbCrLf & _
        " INNER JOIN CUENTABANCARIA CB on D.NUMCUENTA = CB.NUMCUENTA    " & vbCrLf & _
        " INNER JOIN BANCO B on B.CODBANCO = CB.CODBANCO   " & vbCrLf & _
        " INNER JOIN MONEDA M on M.CODMONEDA = CB.CODMONEDA   " & vbCrLf & _
        " WHERE D.CODCREDITO = @codigo_de_busqueda AND D.CODEMPRESA = " & codigo_empresa & " "

        da = New SqlDataAdapter(sql, cnn)
        ' The search code is bound as text and compared with D.CODCREDITO, so the server converts
        ' it.
        da.SelectCommand.Parameters.AddWithValue("@codigo_de_busqueda", If(codigo_de_busqueda, ""))
        ds = New DataSet
        da.Fill(ds)
        obj.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Totals the other cheques on a payment order, excluding codDebito, whose debit's NUMBOLETA is
    ''' found in CHEQUEEMITIDO for the same bank. If every IMPORTEPAGO is null it sums IMPORTE. With
    ''' IMPORTE 100 and 50 and no IMPORTEPAGO, the result is 150. If one row has IMPORTEPAGO 80, SUM
    ''' skips the null and the result is 80. No matching rows gives "0".
    ''' </summary>
    Public Function OrdenPagoChequeConfirmados(ByVal Nro_Orden As Long, ByVal codDebito As Long, ByVal empCodigo As Long) As String
        cnn = New SqlClient.SqlConnection()
        Dim obj As New BD.ABD
        cnn = obj.Abrir
        sql = ""
        sql = " SELECT CASE WHEN SUM(C.IMPORTEPAGO) IS NULL  " & _
        "THEN SUM(C.IMPORTE)  " & _
        "ELSE ISNULL(SUM(C.IMPORTEPAGO),0) END AS CRED  " & _
        "FROM ORDENPAGOCHEQUE C, DEBITOS D, ORDENPAGO OP  " & _
        "WHERE C.CODDEBITO = D.CODDEBITO  " & _
        "AND C.NROORDEN = OP.NROORDEN  " & _
        "AND C.NROORDEN = " & Nro_Orden & " " & _
        "  AND C.CODEMPRESA = " & empCodigo & " " & _
        " AND C.CODDEBITO <> " & codDebito & " " & _
        " AND (SELECT COUNT(CE.NUMEROCHEQUE)  " & _
        "FROM CHEQUEEMITIDO  CE  " & _
        "WHERE CE.NUMEROCHEQUE = D.NUMBOLETA AND CE.CODBANCO = D.CODBANCO ) > 0  " & _
        "GROUP BY C.NROORDEN "

        cmd = New SqlCommand(sql, cnn)
        dr = cmd.ExecuteReader
        Try
            If dr.HasRows Then
                Do While dr.Read
                    ' GROUP BY on a single order yields at most one row, so the first row read is
                    ' the whole answer. The value is converted to a String using the current
                    ' culture. After a caught exception the function ends without a Return and
                    ' gives Nothing.
                    Return dr("CRED")
                Loop
            Else
                Return "0"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
            obj.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Same total as OrdenPagoChequeConfirmados, but only for cheques whose number is not yet in
    ''' CHEQUEEMITIDO (count = 0). The two methods together split the order's other cheques into
    ''' emitted and pending.
    ''' </summary>
    Public Function SaldoOrdenPagoCheque(ByVal Nro_Orden As Long, ByVal codDebito As Long, ByVal empCodigo As Long) As String
        cnn = New SqlClient.SqlConnection()
        Dim obj As New BD.ABD
        cnn = obj.Abrir
        sql = ""
        sql = " SELECT CASE WHEN SUM(C.IMPORTEPAGO) IS NULL  " & _
        "THEN SUM(C.IMPORTE)  " & _
        "ELSE ISNULL(SUM(C.IMPORTEPAGO),0) END AS CRED  " & _
        "FROM ORDENPAGOCHEQUE C, DEBITOS D, ORDENPAGO OP  " & _
        "WHERE C.CODDEBITO = D.CODDEBITO  " & _
        "AND C.NROORDEN = OP.NROORDEN  " & _
        "AND C.NROORDEN = " & Nro_Orden & " " & _
        "  AND C.CODEMPRESA = " & empCodigo & " " & _
        " AND C.CODDEBITO <> " & codDebito & " " & _
        " AND (SELECT COUNT(CE.NUMEROCHEQUE)  " & _
        "FROM CHEQUEEMITIDO  CE  " & _
        "WHERE CE.NUMEROCHEQUE = D.NUMBOLETA AND CE.CODBANCO = D.CODBANCO ) = 0  " & _
        "GROUP BY C.NROORDEN "

        cmd = New SqlCommand(sql, cnn)
        dr = cmd.ExecuteReader
        Try
            If dr.HasRows Then
                Do While dr.Read
                    Return dr("CRED")
                Loop
            Else
                Return "0"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
            obj.Cerrar(cnn)
        End Try
    End Function

    Public Function SaldoPagoRetenFactura(ByVal Codcompra As Long, ByVal empCodigo As Long, ByVal fecha As String) As String
        cnn = New SqlClient.SqlConnection()
        Dim obj As New BD.ABD
        cnn = obj.Abrir
        sql = ""
        sql = " SELECT ISNULL(SUM(P.IMPORTEIVA+P.IMPORTERENTA),0) AS CRED " & _
        " FROM PAGORETENFACTURA P " & _
        " INNER JOIN PAGORETENCION PR ON P.CODRETEN = PR.CODRETEN " & _
        " WHERE P.CODCOMPRA =  " & Codcompra & " " & _
        " AND PR.FECHA =  " & _
        " (SELECT MAX(R.FECHA) FROM PAGORETENCION R" & _
        " INNER JOIN PAGORETENFACTURA RF ON R.CODRETEN = RF.CODRETEN " & _
        " WHERE RF.CODCOMPRA = P.CODCOMPRA AND R.FECHA < = @fecha)  " & _
        "GROUP BY P.CODCOMPRA "

        cmd = New SqlCommand(sql, cnn)
        ' The date is bound as a string, so the server's date settings decide how it is read.
        cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
        dr = cmd.ExecuteReader
        Try
            If dr.HasRows Then
                Do While dr.Read
                    Return dr("CRED")
                Loop
            Else
                Return "0"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
            obj.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Returns an open reader over the payment orders paid by one debit, with the provider shown as
    ''' "APELLIDO, NOMBRE". CloseConnection ties the connection's life to the reader, so the caller
    ''' must close the reader to release it.
    ''' </summary>
    Public Function drDetalle(ByVal Codigo_Busqueda As Long) As SqlDataReader
        Dim objcnn As New BD.ABD
        objcnn = New BD.ABD
        cnn = objcnn.Abrir
        sql = ""
        sql = "SELECT OP.NROORDEN, OP.IMPORTE, O.NROORDEN, O.CODPROVEEDOR, P.NUMPROVEEDOR, " & _
                "RTRIM(P.APELLIDO)+', '+ RTRIM(P.NOMBRE) AS DESPRO " & _
                "FROM ORDENPAGOCHEQUE OP, ORDENPAGO O, PROVEEDOR P " & _
                "WHERE OP.NROORDEN = O.NROORDEN AND " & _
                "OP.CODEMPRESA = O.CODEMPRESA AND " & _
                "O.CODPROVEEDOR = P.CODPROVEEDOR AND " & _
                "OP.CODDEBITO = " & Codigo_Busqueda & " "
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Loads the payment orders tied to one debit into the shared detordenpago table. IMPORTEPAGO
    ''' defaults to 0, and NUMMONEDA defaults to '' when the order's currency is not found.
    ''' </summary>
    Public Function DsDetalle(ByVal Codigo_Busqueda As Long) As DataTable
        detordenpago.Rows.Clear()
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        sql = ""
        sql = "SELECT P.NUMPROVEEDOR AS NUMPROVEEDOR, O.CODPROVEEDOR AS CODPROVEEDOR, RTRIM(P.APELLIDO)+', '+ RTRIM(P.NOMBRE) AS DESPROVEEDOR, " & _
        " OP.NROORDEN AS NROORDEN, " & _
        " ISNULL((SELECT NUMMONEDA FROM MONEDA WHERE CODMONEDA = O.CODMONEDA),'') AS NUMMONEDA, " & _
        " ISNULL(OP.IMPORTEPAGO,0) AS IMPORTEPAGO, " & _
        " OP.IMPORTE AS IMPORTE " & _
        "FROM ORDENPAGOCHEQUE OP, ORDENPAGO O, PROVEEDOR P " & _
        "WHERE OP.NROORDEN = O.NROORDEN AND " & _
        "OP.CODEMPRESA = O.CODEMPRESA AND " & _
        "O.CODPROVEEDOR = P.CODPROVEEDOR AND " & _
        "OP.CODDEBITO = " & Codigo_Busqueda & " "
        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(detordenpago)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            objcnn.Cerrar(cnn)
        End Try

        Return detordenpago
    End Function

#Region "Conciliación"
    ''' <summary>
    ''' Lists the company's debits that are not yet reconciled and not voided, with a constant
    ''' CONCILIADO of 0 for the grid. condicion is appended directly after "D.ANULADO = 0", so it
    ''' must be empty or begin with its own AND. Rows are ordered by due date, read back from the
    ''' dd/mm/yyyy text as datetime. dtCodigo is replaced on each call, so a table returned earlier
    ''' is not emptied.
    ''' </summary>
    Public Function DsConciliar(ByVal condicion As String, ByVal codempresa As Long) As DataTable
        dtCodigo = New DataTable
        dtCodigo.Rows.Clear()
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        sql = ""
        sql = " SELECT D.CODDEBITO AS CODDEBITO, RTRIM(B.DESBANCO) AS BANCO, " & _
        " RTRIM(D.NUMCUENTA) AS NUMCUENTA, " & _
        " RTRIM(TD.DESTIPODEBITO) AS TIPODEBITO, RTRIM(TC.DESTIPOCHEQUE) AS TIPOCHEQUE, " & _
        " D.NUMBOLETA AS NUMBOLETA, CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, D.IMPORTE AS IMPORTE, " & _
        " RTRIM(D.NOMBREBENE) AS NOMBREBENE, RTRIM(M.DESMONEDA) AS MONEDA, " & _
        " CONVERT(VARCHAR(10), FECHAVENCIMIENTO,103) AS VENCIMIENTO, " & _
        " 0 AS CONCILIADO " & _
        " FROM DEBITOS D " & _
        " INNER JOIN CUENTABANCARIA CB ON D.NUMCUENTA = CB.NUMCUENTA " & _
        " INNER JOIN TIPODEBITO TD ON D.CODTIPODEBITO = TD.CODTIPODEBITO " & _
        " INNER JOIN TIPOCHEQUE TC ON D.CODTIPOCHEQUE = TC.CODTIPOCHEQUE " & _
        " INNER JOIN BANCO B ON D.CODBANCO = B.CODBANCO " & _
        " INNER JOIN MONEDA M ON CB.CODMONEDA = M.CODMONEDA " & _
        " WHERE D.CODEMPRESA = " & codempresa & " AND FECHACONCILIACION IS NULL AND D.ANULADO = 0 " & condicion & " " & _
        " ORDER BY CONVERT(datetime,FECHAVENCIMIENTO ,103)"
        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            objcnn.Cerrar(cnn)
        End Try
        Return dtCodigo
    End Function

    Public Function Conciliar(ByVal fecha As String, ByVal detalle As DataTable, ByVal banco As String, ByVal cuenta As String, ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        Dim contCheck As Integer
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ConciliarDebitos")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            For i = 0 To detalle.Rows.Count - 1
                If detalle.Rows(i)("CONCILIAR") = True Then

                    sql = sql & _
                    "UPDATE DEBITOS " & _
                    " SET FECHACONCILIACION = @fecha " & _
                    " WHERE CODDEBITO = " & detalle.Rows(i)("CODDEBITO") & " " & _
                    " AND CODEMPRESA = " & codEmpresa & " "
                    contCheck = contCheck + 1

                End If
            Next
            cmd.CommandText = sql
            ' The shared command may still hold parameters from an earlier call, so they are
            ' removed before @fecha is bound.
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            ' The audit gets the number of debits that were updated, plus the bank, account and
            ' date range as text.
            auditoria.InsertarMovimiento("Conciliación de Débitos", "", _
                "Banco = " & banco & " Cuenta = " & cuenta, _
                "", "", "", "", _
            "Hasta Fecha = " & hastafecha, _
            "Fecha Conciliación = " & fecha, "", "", _
            contCheck, 1, 0, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ConciliarDebitos")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            objcnn.Cerrar(cnn)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lists the company's reconciled debits, whether voided or not, since there is no ANULADO
    ''' filter here. FECHAORDEN casts the due date to datetime for sorting, and CONCILIADO comes
    ''' back as 0 for the caller to set.
    ''' </summary>
    Public Function DsDesconciliar(ByVal condicion As String, ByVal codempresa As Long) As DataTable
        dtCodigo = New DataTable
        dtCodigo.Rows.Clear()
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        sql = ""
        sql = " SELECT D.CODDEBITO AS CODDEBITO, RTRIM(B.DESBANCO) AS BANCO, " & _
        " RTRIM(D.NUMCUENTA) AS NUMCUENTA, CAST(D.FECHAVENCIMIENTO AS DATETIME) AS FECHAORDEN, " & _
        " RTRIM(TD.DESTIPODEBITO) AS TIPODEBITO, RTRIM(TC.DESTIPOCHEQUE) AS TIPOCHEQUE, " & _
        " D.NUMBOLETA AS NUMBOLETA, CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, D.IMPORTE AS IMPORTE, " & _
        " RTRIM(D.NOMBREBENE) AS NOMBREBENE, RTRIM(M.DESMONEDA) AS MONEDA, " & _
        " CONVERT(VARCHAR(10), FECHAVENCIMIENTO,103) AS VENCIMIENTO, " & _
        " CONVERT (VARCHAR(10), FECHACONCILIACION, 103) AS FECHACONCILIACION," & _
        " 0 AS CONCILIADO " & _
        " FROM DEBITOS D " & _
        " INNER JOIN CUENTABANCARIA CB ON D.NUMCUENTA = CB.NUMCUENTA " & _
        " INNER JOIN TIPODEBITO TD ON D.CODTIPODEBITO = TD.CODTIPODEBITO " & _
        " INNER JOIN TIPOCHEQUE TC ON D.CODTIPOCHEQUE = TC.CODTIPOCHEQUE " & _
        " INNER JOIN BANCO B ON D.CODBANCO = B.CODBANCO " & _
        " INNER JOIN MONEDA M ON CB.CODMONEDA = M.CODMONEDA " & _
        " WHERE D.CODEMPRESA = " & codempresa & " AND FECHACONCILIACION IS NOT NULL  " & condicion & _
        " ORDER BY FECHAORDEN"
        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            objcnn.Cerrar(cnn)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' Clears FECHACONCILIACION on each row whose CONCILIADO column equals 1, joining the UPDATEs
    ''' into one batch and auditing the count. As in Conciliar, an empty selection leaves the
    ''' command text empty, so ExecuteNonQuery throws and the method returns False after a rollback.
    ''' </summary>
    Public Function Desconciliar(ByVal detalle As DataTable, ByVal banco As String, ByVal cuenta As String, ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        Dim contCheck As Integer
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DesconciliarDebitos")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            For i = 0 To detalle.Rows.Count - 1
                If detalle.Rows(i)("CONCILIADO") = 1 Then
                    sql = sql & _
                    "UPDATE DEBITOS " & _
                    " SET FECHACONCILIACION = NULL " & _
                    " WHERE CODDEBITO = " & detalle.Rows(i)("CODDEBITO") & " " & _
                    " AND CODEMPRESA = " & codEmpresa & " "
                    contCheck = contCheck + 1
                End If
            Next
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            auditoria.InsertarMovimiento("Desconciliación de Débitos", "", _
                "Banco = " & banco & " Cuenta = " & cuenta, _
                "", "", "", "", _
            "Hasta Fecha = " & hastafecha, _
            "", "", "", _
            contCheck, 1, 0, 0, codUsuario, codEmpresa, cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("DesconciliarDebitos")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            objcnn.Cerrar(cnn)
        End Try
        Return False
    End Function
#End Region

    'DATASET DE LAS ORDENES DE PAGO POR PROVEEDOR
    Public Function DsOrdenes(ByVal codProveedor As Long, ByVal codMoneda As Long, ByVal codEmpresa As Long, ByVal fecha As String) As DataTable
        ' Clears only the rows. The columns from any earlier DsDetalle fill stay in the table.
        detordenpago.Rows.Clear()
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        sql = ""
        ' The first part covers orders tied to a purchase. Their balance is the SALDOCUOTA due on
        ' or before @fecha, minus IMPORTEPAGO already on cheques. Instalments of 300 due by @fecha
        ' and 200 after, with 100 paid, give 200. The second part covers orders with no CODCOMPRA,
        ' which the INNER JOIN above leaves out: MAX(IMPORTE) minus what has been paid. HAVING
        ' keeps only positive balances, so fully paid orders do not appear.
        sql = " SELECT MAX(OP.NROORDEN) AS NROORDEN, MAX(OP.CODMONEDA) AS CODMONEDA, MAX(C.CODCOMPRA) AS CODCOMPRA, " & _
        " ISNULL((SELECT SUM(SALDOCUOTA) FROM FACTURAPAGAR WHERE CODCOMPRA = MAX(C.CODCOMPRA) AND FECHAVCTO <= CAST(@fecha AS DATETIME)),0) " & _
        " - ISNULL((SELECT SUM(IMPORTEPAGO) FROM ORDENPAGOCHEQUE WHERE NROORDEN = OP.NROORDEN),0) AS IMPORTE " & _
        " FROM ORDENPAGO OP " & _
        " INNER JOIN COMPRAS C ON OP.CODCOMPRA = C.CODCOMPRA " & _
        " WHERE OP.CODEMPRESA = " & codEmpresa & " AND OP.CODPROVEEDOR  = " & codProveedor & _
        " AND OP.CODMONEDA = " & codMoneda & " " & _
        "  GROUP BY OP.NROORDEN " & _
        " HAVING ISNULL((SELECT SUM(SALDOCUOTA) FROM FACTURAPAGAR WHERE CODCOMPRA = MAX(C.CODCOMPRA) AND FECHAVCTO <= CAST(@fecha AS DATETIME)),0) " & _
        " - ISNULL((SELECT SUM(IMPORTEPAGO) FROM ORDENPAGOCHEQUE WHERE NROORDEN = OP.NROORDEN),0) > 0 " & _
        " UNION ALL " & _
        "SELECT MAX(OP.NROORDEN) AS NROORDEN, MAX(OP.CODMONEDA) AS CODMONEDA, 0 AS CODCOMPRA, " & _
        " MAX(OP.IMPORTE) " & _
        " - ISNULL((SELECT SUM(IMPORTEPAGO) FROM ORDENPAGOCHEQUE WHERE NROORDEN = OP.NROORDEN),0) AS IMPORTE " & _
        " FROM ORDENPAGO OP " & _
        " WHERE OP.CODEMPRESA = " & codEmpresa & " " & _
        " AND OP.CODPROVEEDOR  = " & codProveedor & _
        " AND OP.CODMONEDA = " & codMoneda & " " & _
        "  AND OP.CODCOMPRA IS NULL " & _
        " GROUP BY OP.NROORDEN " & _
        " HAVING MAX(OP.IMPORTE) " & _
        " - ISNULL((SELECT SUM(IMPORTEPAGO) FROM ORDENPAGOCHEQUE WHERE NROORDEN = OP.NROORDEN),0) > 0 "

        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@fecha", If(fecha, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(detordenpago)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            objcnn.Cerrar(cnn)
        End Try

        Return detordenpago
    End Function

    ''' <summary>
    ''' Voids a cheque. It first deletes its OrdenPagoCheque links, which lowers the paid sums that
    ''' DsOrdenes subtracts and so reopens those order balances. It then sets ANULADO = 1, which
    ''' hides the debit from DsConciliar. The audit records today's date, and everything commits or
    ''' rolls back together.
    ''' </summary>
    Public Function Anular(ByVal codigo As Long, ByVal nroCheque As String, ByVal banco As String, ByVal cuenta As String, ByVal beneficiario As String, ByVal importe As String, ByVal vencimiento As String, ByVal moneda As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "AnularCheque")

        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            sql = "DELETE FROM OrdenPagoCheque WHERE codDebito = " & codigo & ""
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            sql = ""
            sql = "UPDATE DEBITOS " & _
                " SET ANULADO = 1 " & _
                " WHERE CODDEBITO = " & codigo & _
                "  AND CODEMPRESA = " & codEmpresa & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            auditoria.InsertarMovimiento("Anular Cheque", "", _
                "Banco = " & banco & " Cuenta = " & cuenta, _
                nroCheque, moneda, cotizacion1, cotizacion2, _
            "Vencimiento = " & vencimiento, Today.ToShortDateString, "", _
            importe, 0, 0, 1, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("AnularCheque")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            objcnn.Cerrar(cnn)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Changes only codubicacion on one debit, inside its own transaction with an audit entry. The
    ''' other arguments are used only to describe the change in the audit.
    ''' </summary>
    Public Function ModificarUbicacion(ByVal codigo As Long, ByVal nroCheque As String, ByVal banco As String, ByVal cuenta As String, ByVal beneficiario As String, ByVal importe As String, ByVal vencimiento As String, ByVal moneda As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, ByVal CodUbicacion As String) As Boolean
        Dim objcnn As New BD.ABD
        cnn = objcnn.Abrir
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ModificaUbicacionCheque")

        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try

            sql = ""
            sql = "UPDATE DEBITOS " & _
                " SET codubicacion = @CodUbicacion " & _
                " WHERE CODDEBITO = " & codigo & _
                "  AND CODEMPRESA = " & codEmpresa & " "
            cmd.CommandText = sql
            ' Cleared before binding, because the shared command may carry parameters from an
            ' earlier call, and cleared again afterwards for the audit call.
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CodUbicacion", If(CodUbicacion, ""))
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()

            auditoria.InsertarMovimiento("Modifica Ubicacion de Cheque", "", _
                "Banco = " & banco & " Cuenta = " & cuenta, _
                nroCheque, moneda, cotizacion1, cotizacion2, _
            "Vencimiento = " & vencimiento, Today.ToShortDateString, "", _
            importe, 0, 0, 1, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ModificaUbicacionCheque")
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            objcnn.Cerrar(cnn)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sets ESTADOIMPRESION back to 0 for one debit, matched by CODDEBITO alone. This reverses
    ''' MarcaImpresion. Unlike the other write methods it writes no audit entry and shows no message
    ''' on failure. The handler does not return, so a failure reaches the final Return False.
    ''' </summary>
    Public Function AutorizarReimpresion(ByVal cod_debito As Long, ByVal cod_sucursal As Long, ByVal codcomprobante As Long, ByVal codempresa As Long, ByVal codusuario As Long) As Boolean
        Dim obj As New BD.ABD
        Dim estadoImpresion As Integer
        Dim myTrans As SqlTransaction
        cnn = obj.Abrir
        estadoImpresion = 0

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "AutorizarReimpresion")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            ' The 0 is written as a quoted literal, '0'.
            sql = "UPDATE DEBITOS SET ESTADOIMPRESION = '" & estadoImpresion & "' WHERE CODDEBITO = " & cod_debito & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            myTrans.Commit()
            Return True
        Catch ex As Exception
            Try
                myTrans.Rollback("AutorizarReimpresion")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
        Finally
            obj.Cerrar(cnn)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns an open reader with the latest exchange rate of each of the company's currencies,
    ''' dated dd/mm/yyyy. A currency with no COTIZACION row is left out by the join. Several rows
    ''' sharing the latest date are all returned. The caller must close the reader, which also
    ''' closes the connection through CloseConnection.
    ''' </summary>
    Public Function RecorrerCotizacion(ByVal codigo_empresa As Long) As SqlDataReader
        Dim objcnn As New BD.ABD
        objcnn = New BD.ABD
        cnn = objcnn.Abrir
        sql = ""
        sql = ""
        sql = "SELECT RTRIM(M.DESMONEDA) AS DESMONEDA, ISNULL(C.FACTORCOBRO, 0) AS FACTORCOBRO, " & _
        "ISNULL(C.FACTORVENTA, 0) AS FACTORVENTA, ISNULL(CONVERT(VARCHAR(10), C.FECHAMOVIMIENTO, 103), '') AS FECHA " & _
        "FROM MONEDA M, COTIZACION C " & _
        "WHERE(M.CODMONEDA = C.CODMONEDA) AND M.CODEMPRESA = " & codigo_empresa & " AND " & _
        "C.FECHAMOVIMIENTO = (SELECT MAX(CO.FECHAMOVIMIENTO) FROM COTIZACION CO WHERE CO.CODMONEDA = M.CODMONEDA)"
        Try
            cmd = New SqlClient.SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try
    End Function

End Class
