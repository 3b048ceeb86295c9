Imports BD
Imports System.Data.SqlClient
Imports Funcion
Imports VelneLin
Imports System.Globalization

''' <summary>
''' Data access for bank deposits held in CREDITOS, together with their cheque links
''' (CREDITOSCHEQUE), banknote breakdown (DESGLOSEBILLETE, DESGLOSEBILLETEDETALLE,
''' DESGLOSEBILLETEDET), linked cash egreso and reconciliation date. Each public method opens its
''' own connection through ABD.Abrir and closes it with Cerrar in a Finally block. The fields below
''' (cnn, myTrans, sql, da, ds, cmd, the DataTables) are reassigned by every call, so two calls
''' overlapping on one instance would share and overwrite them.
''' </summary>
Public Class SentCreditos
    Private sql As String
    ''' <summary>
    ''' Used for the next CODCREDITO (Maximo) and for turning codes into descriptions
    ''' (Descripcion_Tabla) in the audit text of each write method.
    ''' </summary>
    Private sentfuncion As New Funcion.Funcion
    ''' <summary>
    ''' Every write method gives InsertarMovimiento the same command that carries its open
    ''' transaction, just before Commit, so the audit write is the last step of each save.
    ''' </summary>
    Private auditoria As New Auditoria

    ''' <summary>
    ''' Conciliar and Desconciliar never create cmd; they only rebind it to a new connection and
    ''' transaction. So one of the query methods that assigns cmd (DsConciliar, DsDesconciliar,
    ''' DsRecorrerCheque, the DsRecorrerDatosCheque pair or DsRecorrerBilletes) must have run on
    ''' this instance first.
    ''' </summary>
    Private cmd As SqlCommand
    Private ds As DataSet
    Private dr As SqlDataReader
    Private da As SqlDataAdapter
    Private cnn As SqlConnection
    Private myTrans As SqlTransaction
    Private strFecha As String
    Private formato As New CultureInfo("es-PY", True)
    Private fecha, b As DateTime

    ''' <summary>
    ''' DsConciliar replaces dtCodigo with a new table on each call, so a table returned earlier
    ''' keeps its old rows; dtCodigoD works the same way for DsDesconciliar.
    ''' </summary>
    Private dtCodigo As New DataTable
    Private dtCodigoD As New DataTable
    Private i As Integer

    ''' <summary>
    ''' These tables are not replaced: their Ds methods clear the rows and refill the same instance,
    ''' so a caller still holding an earlier result sees it refilled. DsRecorrerDatosCheque and
    ''' DsRecorrerDatosChequeSinDepositar both fill dtDatosCheque.
    ''' </summary>
    Private dtCheques As New DataTable("CHEQUES")
    Private dtDatosCheque As New DataTable("DATOSCHEQUE")

    ''' <summary>
    ''' Filled by DsRecorrerBilletes with CODDESGLOSE, CODBILLETE, CANTIDAD and VALOR, the columns
    ''' that Insertar and Modificar read from their own dtBilletes parameter, which hides this field
    ''' inside those methods.
    ''' </summary>
    Private dtBilletes As New DataTable("BILLETES")

    ' The date and amount (cheques and cash) of a deposit's cash egreso, as the deposit now holds them.
    Private Const FechaEImporteDelEgreso As String = " FECHA = C.FECHA, IMPORTE = C.IMPORTE + C.EFECTIVO FROM CREDITOS C WHERE EGRESO.CODEGRESO = @CODEGRESO AND C.CODCREDITO = @CODCREDITO"

    ''' <summary>
    ''' Saves a deposit with its cheques and banknotes. Given the cash box (numerocaja), it also
    ''' records the deposit's cash egreso (EGRESO, type 'DEPOSITO DE RECAUDACIONES') and keeps its
    ''' number in CREDITOS.CODEGRESO, in the same transaction.
    ''' </summary>
    Public Function Insertar(ByVal numcuenta As String, ByVal FechaVenta As String, ByVal CodMoneda As Long, ByVal CodBanco As Long, ByVal CodTipoCredito As Long, ByVal numdeposito As Long, ByVal FECHA As String, ByVal numcedula As String, ByVal Importe As String, ByVal efectivo As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codusuario As Integer, ByVal codempresa As Integer, ByVal detalle As String, ByVal codsucursal As Long, ByVal dtDetalle As DataTable, ByVal dtBilletes As DataTable, Optional ByVal numerocaja As String = Nothing, Optional ByVal descobrador As String = Nothing, Optional ByVal genera As Boolean = False, Optional ByVal saldo As String = "") As Boolean
        Dim codcredito As Long
        Dim i As Integer
        cnn = New SqlConnection
        Dim conexion As New ABD
        cnn = conexion.Abrir
        Dim Comando As SqlCommand
        Comando = cnn.CreateCommand
        ' The new key is the current maximum plus one, read before the transaction starts: with a
        ' maximum of 57 the deposit gets 58. The same number is concatenated into every later
        ' statement of this method.
        codcredito = sentfuncion.Maximo("codcredito", "Creditos") + 1

        b = Now()
        strFecha = b

        ' The transaction name is passed again to Rollback. Every statement below runs through
        ' Comando, which is bound to this transaction, so the deposit, egreso, cheques, breakdown
        ' and audit row are committed or rolled back together.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CreditosInsertar")
        Comando.Connection = cnn
        Comando.Transaction = myTrans

        Try
            ' If(x, "") turns Nothing into an empty string for AddWithValue. These parameters stay
            ' on Comando until the Clear before the audit call, so later batches in this method
            ' can still use them. The banknote batch reuses @EFECTIVO this way.
            Comando.Parameters.AddWithValue("@NUMCUENTA", If(numcuenta, ""))
            Comando.Parameters.AddWithValue("@FECHA", If(FECHA, ""))
            Comando.Parameters.AddWithValue("@FECHAVENTA", If(FechaVenta, ""))
            Comando.Parameters.AddWithValue("@NUMCEDULA", If(numcedula, ""))
            ' Amounts and exchange rates go in as the text the caller gives; SQL Server converts
            ' them to the column types when the INSERT runs.
            Comando.Parameters.AddWithValue("@IMPORTE", Importe)
            Comando.Parameters.AddWithValue("@EFECTIVO", efectivo)
            Comando.Parameters.AddWithValue("@COTIZACION1", cotizacion1)
            Comando.Parameters.AddWithValue("@COTIZACION2", cotizacion2)
            Comando.Parameters.AddWithValue("@DETALLE", If(detalle, ""))

            sql = ""
            ' Numeric arguments are concatenated as literals, while values passed as strings go in
            ' as parameters. The VALUES list is left open here and completed by one of the two
            ' branches below.
            sql = "INSERT INTO CREDITOS (CODCREDITO, NUMCUENTA, CODMONEDA, CODTIPOCREDITO, " & _
                "NUMDEPOSITO, FECHA, FECHAVENTA, NUMCEDULA, IMPORTE, EFECTIVO, COTIZACION1, " & _
                "COTIZACION2, CODUSUARIO, CODEMPRESA, FECGRA, CODBANCO, DETALLE) " & _
                " VALUES ( " & codcredito & " , @NUMCUENTA, " & CodMoneda & " , " & _
                CodTipoCredito & ", " & numdeposito & ", @FECHA,"

            ' In VB, Nothing compares equal to "", so both a Nothing and an empty FechaVenta take
            ' the NULL branch. @FECHAVENTA is still defined at the top, but in that case no
            ' statement uses it.
            If FechaVenta <> "" Then
                sql = sql & "@FECHAVENTA, @NUMCEDULA, " & _
                    "@IMPORTE, @EFECTIVO,  @COTIZACION1, @COTIZACION2" & _
                    ", " & codusuario & " ," & codempresa & ", GETDATE (), " & CodBanco & ", @DETALLE)"
            Else
                sql = sql & "NULL, @NUMCEDULA, @IMPORTE, @EFECTIVO,  @COTIZACION1" & _
                    ", @COTIZACION2, " & codusuario & " ," & codempresa & ", GETDATE (), " & CodBanco & _
                    ", @DETALLE)"

            End If

            Comando.CommandText = sql
            Comando.ExecuteNonQuery()

            'EGRESO DE LA CAJA POR EL DEPOSITO
            If Not numerocaja Is Nothing Then
                ' With deposit 1234, box "3", cashier "X" and saldo "S" the text becomes "EGRESO
                ' GENERADO DEL DEPOSITO NRO. 1234 DE LA CAJA 3 POR EL CAJERO X S". Only a Nothing
                ' box skips this block; an empty string still creates an egreso.
                Dim textoEgreso As String = "EGRESO GENERADO DEL DEPOSITO NRO. " & numdeposito & " DE LA CAJA " & numerocaja & " POR EL CAJERO " & descobrador
                If saldo <> "" Then textoEgreso = textoEgreso & " " & saldo
                Comando.Parameters.AddWithValue("@CODCREDITO", codcredito)
                Comando.Parameters.AddWithValue("@CODEMPRESA", codempresa)
                Comando.Parameters.AddWithValue("@CODSUCURSAL", codsucursal)
                Comando.Parameters.AddWithValue("@CODUSUARIO", codusuario)
                Comando.Parameters.AddWithValue("@NUMEROCAJA", numerocaja)
                Comando.Parameters.AddWithValue("@DESTIPOEGRESO", "DEPOSITO DE RECAUDACIONES")
                Comando.Parameters.AddWithValue("@TEXTOEGRESO", textoEgreso)
                ' The batch takes the next CODEGRESO (MAX + 1, or 1 on an empty table) and copies
                ' FECHA, CODMONEDA and IMPORTE + EFECTIVO from the CREDITOS row inserted just
                ' above, so it must run after that INSERT. For example, 500000 + 200000 gives
                ' 700000. The type and box are looked up by description and number within the
                ' company; a lookup with no match gives NULL. The last UPDATE writes the egreso
                ' number back to CREDITOS, which is what DsRecorrerCodigoGeneraEgreso filters on.
                Comando.CommandText = "DECLARE @CODEGRESO NUMERIC(18) SET @CODEGRESO = (SELECT ISNULL(MAX(CODEGRESO),0) + 1 FROM EGRESO) " & _
                    " INSERT INTO EGRESO (CODEGRESO, CODEMPRESA, CODSUCURSAL, CODTIPOEGRESO, NUMCAJA, FECHA, CODMONEDA, IMPORTE, DETALLE, CODUSUARIO, FECGRA) " & _
                    " SELECT @CODEGRESO, @CODEMPRESA, @CODSUCURSAL, (SELECT MAX(CODTIPOEGRESO) FROM TIPOEGRESO WHERE DESTIPOEGRESO = @DESTIPOEGRESO AND CODEMPRESA = @CODEMPRESA), " & _
                    " (SELECT MAX(NUMCAJA) FROM CAJA WHERE NUMEROCAJA = @NUMEROCAJA AND CODEMPRESA = @CODEMPRESA), FECHA, CODMONEDA, IMPORTE + EFECTIVO, @TEXTOEGRESO, @CODUSUARIO, GETDATE() " & _
                    " FROM CREDITOS WHERE CODCREDITO = @CODCREDITO " & _
                    " UPDATE CREDITOS SET CODEGRESO = @CODEGRESO WHERE CODCREDITO = @CODCREDITO"
                Comando.ExecuteNonQuery()
            End If

            'GUARDA CHEQUES QUE FORMAN PARTE DEL CREDITO
            For i = 0 To dtDetalle.Rows.Count - 1
                ' Each cheque row is a separate batch, and CODAFECTADA is recomputed inside the
                ' transaction each time, so successive rows get consecutive codes. The parameter
                ' names carry the row index (@CODBANCO0, @CODBANCO1, …) because parameters pile up
                ' on Comando and each name must be unique.
                sql = " DECLARE @CODAFECTADA NUMERIC(18) SET @CODAFECTADA = (SELECT ISNULL(MAX(CODAFECTADA),0) FROM CREDITOSCHEQUE)  + 1 INSERT INTO CREDITOSCHEQUE(CODAFECTADA, CODCREDITO, CODBANCO, NUMCHEQUE) VALUES (@CODAFECTADA, " & codcredito & ", @CODBANCO" & i & ", @NUMCHEQUE" & i & ") "
                Comando.Parameters.AddWithValue("@CODBANCO" & i, dtDetalle.Rows(i).Item("CODBANCO"))
                Comando.Parameters.AddWithValue("@NUMCHEQUE" & i, dtDetalle.Rows(i).Item("NUMCHEQUE").ToString)
                Comando.CommandText = sql
                Comando.ExecuteNonQuery()
            Next

            ' Lets the breakdown statements start from an empty batch.
            sql = "" 'BUSCAR EL ULTIMO CODIGO DEL DESGLOSE.

            ' Without banknote rows no breakdown is written. Otherwise the batch creates the
            ' header, one per-currency total row holding @EFECTIVO, and returns the new code
            ' through the trailing SELECT.
            If dtBilletes.Rows.Count > 0 Then
                sql = sql & "DECLARE @CODDESGLOSE NUMERIC(9)  SET @CODDESGLOSE = (SELECT ISNULL(MAX(CODDESGLOSE),0) + 1 FROM DESGLOSEBILLETE) " & _
            " INSERT INTO DESGLOSEBILLETE (CODDESGLOSE, CODCREDITO, CODEMPRESA, CODUSUARIO, FECGRA) " & _
            " VALUES(@CODDESGLOSE, " & codcredito & ", " & codempresa & ", " & codusuario & ", GETDATE()) " & _
            " INSERT INTO DESGLOSEBILLETEDETALLE (CODDESGLOSE, CODMONEDA, IMPORTE)  VALUES(@CODDESGLOSE, " & CodMoneda & ", @EFECTIVO )  SELECT @CODDESGLOSE  AS CODDESGLOSE "

                Comando.CommandText = sql

                ' ExecuteReader is needed to read the SELECT @CODDESGLOSE result. The reader keeps
                ' the connection busy until dr.Close below, so the banknote INSERTs are executed
                ' only after it is closed.
                dr = Comando.ExecuteReader()
                Dim codDesglose As Long
                ' The batch returns one row; the loop keeps the value of the last row read.
                While dr.Read()
                    codDesglose = dr("CODDESGLOSE")
                End While
                sql = ""
                Dim valor As String
                For i = 0 To dtBilletes.Rows.Count - 1
                    ' VALOR arrives as text with dots for thousands and a comma for decimals:
                    ' "1.234,50" loses its dots to become "1234,50" and then becomes "1234.50",
                    ' the form SQL Server converts to a number.
                    valor = dtBilletes.Rows(i).Item("VALOR")
                    valor = valor.Replace(".", "")
                    valor = valor.Replace(",", ".")
                    ' Every banknote INSERT is appended to one batch and sent in a single
                    ' ExecuteNonQuery after the loop; the row index keeps the parameter names
                    ' distinct.
                    sql = sql & "INSERT INTO DESGLOSEBILLETEDET(CODDESGLOSE, CODMONEDA, CODBILLETE, CANTIDAD, IMPORTE) " & _
                    " VALUES (" & codDesglose & ", " & CodMoneda & ", @CODBILLETE" & i & ",  " & _
                    "@CANTIDAD" & i & ", @VALOR" & i & "  )"
                    Comando.Parameters.AddWithValue("@CODBILLETE" & i, dtBilletes.Rows(i).Item("CODBILLETE"))
                    Comando.Parameters.AddWithValue("@CANTIDAD" & i, dtBilletes.Rows(i).Item("CANTIDAD"))
                    Comando.Parameters.AddWithValue("@VALOR" & i, valor)
                Next
                dr.Close()
                Comando.CommandText = sql
                Comando.ExecuteNonQuery()
            End If

            ' Removes every parameter added above, so the audit call gets the command with no
            ' leftovers.
            Comando.Parameters.Clear()

            'pasamos a auditar
            auditoria.InsertarMovimiento("Depósitos", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, codempresa), "Tipo Crédito = " & sentfuncion.Descripcion_Tabla("DESTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", CodTipoCredito, codempresa) & " Detalle = " & detalle, numdeposito & " Cuenta = " & numcuenta & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", CodBanco, codempresa), sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", CodMoneda, codempresa), cotizacion1, cotizacion2, FECHA, FECHA, "", "Importe Cheque = " & Importe & " Importe efectivo = " & efectivo, 0, 1, 0, 0, codusuario, codempresa, Comando)

            ' Commit comes only after the audit, so a failure in any step, the audit included,
            ' leaves nothing written.
            myTrans.Commit()
            Return True

        Catch ex As Exception
            ' The full exception text is shown before rolling back. Whether or not Rollback itself
            ' throws, the method returns False.
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("CreditosInsertar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            ' Runs on every path, including after Return True, so the connection is always handed
            ' back to Cerrar.
            conexion.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Deletes a deposit and everything hanging from it in one batch and one transaction, then
    ''' writes the audit row. Unlike the other write methods, errors are not shown; they only make
    ''' it return False.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As String, ByVal codsucursal As Long, ByVal codtipocredito As Long, ByVal numdeposito As Long, ByVal detalle As String, ByVal codmoneda As Long, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal numcuenta As String, ByVal importe As String, ByVal efectivo As String, ByVal codbanco As Long, ByVal fechamovimiento As String, ByVal codusuario As Long, ByVal CODEMPRESA As Integer) As Boolean
        cnn = New SqlConnection
        Dim conexion As New ABD
        cnn = conexion.Abrir
        Dim Comando As SqlCommand
        Comando = cnn.CreateCommand

        b = Now()
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CreditosEliminar")
        Comando.Connection = cnn
        Comando.Transaction = myTrans

        Try
            ' The key is trimmed and passed as text; SQL Server converts it when comparing with
            ' CODCREDITO.
            Comando.Parameters.AddWithValue("@CODCREDITO", valor_de_la_clave_primaria.Trim)

            sql = ""
            ' Children go first: cheque links, both breakdown detail tables (located through the
            ' header), then the header. The "=" subqueries expect at most one DESGLOSEBILLETE per
            ' deposit; more than one raises an error and everything rolls back. With none, they
            ' match nothing and delete nothing.
            sql = " DELETE FROM CREDITOSCHEQUE WHERE CODCREDITO = @CODCREDITO" & _
                "  DELETE FROM DESGLOSEBILLETEDET WHERE CODDESGLOSE = (SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE CODCREDITO =  @CODCREDITO )  DELETE FROM DESGLOSEBILLETEDETALLE WHERE CODDESGLOSE = (SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE CODCREDITO =  @CODCREDITO )  DELETE FROM DESGLOSEBILLETE WHERE CODCREDITO =  @CODCREDITO"

            ' Only this last DELETE is also limited by company; the child deletes above go by
            ' CODCREDITO alone.
            sql = sql & "  DELETE FROM CREDITOS WHERE CODCREDITO = @CODCREDITO AND CODEMPRESA = " & CODEMPRESA & ""

            Comando.CommandText = sql
            Comando.ExecuteNonQuery()

            ' The four numeric audit arguments are 0,1,0,0 in Insertar, 0,0,1,0 in Modificar and
            ' ModificarDeposito, and 0,0,0,1 here; Conciliar and Desconciliar pass the row count
            ' first, then 1,0,0.
            Comando.Parameters.Clear()

            'pasamos a auditar el movimiento.
            auditoria.InsertarMovimiento("Depósitos", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, CODEMPRESA), "Tipo Crédito = " & sentfuncion.Descripcion_Tabla("DESTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", codtipocredito, CODEMPRESA) & " Detalle = " & detalle, numdeposito & " Cuenta = " & numcuenta & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", codbanco, CODEMPRESA), sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda, CODEMPRESA), cotizacion1, cotizacion2, fechamovimiento, fechamovimiento, "", "Importe Cheque = " & importe & " Importe efectivo = " & efectivo, 0, 0, 0, 1, codusuario, CODEMPRESA, Comando)

            myTrans.Commit()
            Return True

        Catch ex As Exception
            Try
                myTrans.Rollback("CreditosEliminar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            conexion.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Modifies a deposit, its cheques and banknotes. Given its cash egreso (ID_Transaccion), it
    ''' also updates that egreso's text, cash box, type, date and amount, in the same transaction.
    ''' </summary>
    Public Function Modificar(ByVal CodCredito As Long, ByVal FechaVenta As String, ByVal numcuenta As String, ByVal codmoneda As Long, ByVal codbanco As Long, ByVal codtipocredito As Long, ByVal numdeposito As Long, ByVal fecha As String, ByVal numcedula As String, ByVal importe As String, ByVal efectivo As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codusuario As Long, ByVal codempresa As Long, ByVal detalle As String, ByVal codsucursal As Long, ByVal dtDetalle As DataTable, ByVal dtBilletes As DataTable, Optional ByVal ID_Transaccion As Int64 = 0, Optional ByVal genera As Boolean = False, Optional ByVal mensajeEgreso As String = "", Optional ByVal numCaja As String = "", Optional ByVal codTipoEgreso As String = "") As Boolean
        ' Rewrites a deposit in one transaction: updates the CREDITOS row, replaces all its cheque
        ' links, rewrites or removes the banknote breakdown, optionally refreshes its egreso, then
        ' audits.
        cnn = New SqlConnection
        Dim conexion As New ABD
        cnn = conexion.Abrir
        Dim Comando As SqlCommand
        Comando = cnn.CreateCommand
        Dim codDesglose As Long
        Dim i As Integer

        b = Now()
        strFecha = b

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CreditosModificar")
        Comando.Connection = cnn
        Comando.Transaction = myTrans

        Try
            Comando.Parameters.AddWithValue("@NUMCUENTA", If(numcuenta, ""))
            Comando.Parameters.AddWithValue("@FECHA", If(fecha, ""))
            Comando.Parameters.AddWithValue("@FECHAVENTA", If(FechaVenta, ""))
            Comando.Parameters.AddWithValue("@NUMCEDULA", If(numcedula, ""))
            Comando.Parameters.AddWithValue("@IMPORTE", importe)
            Comando.Parameters.AddWithValue("@EFECTIVO", efectivo)
            Comando.Parameters.AddWithValue("@COTIZACION1", cotizacion1)
            Comando.Parameters.AddWithValue("@COTIZACION2", cotizacion2)
            Comando.Parameters.AddWithValue("@DETALLE", If(detalle, ""))

            sql = ""
            ' CODUSUARIO is written as a quoted literal and the other codes as bare numbers. The
            ' text is left ending in a comma for the FECHAVENTA branch below to close.
            sql = "UPDATE Creditos SET CODUSUARIO='" & codusuario & "', CODEMPRESA= " & codempresa & _
                ", numcuenta= @NUMCUENTA, codmoneda = " & codmoneda & ", codbanco = " & codbanco & _
                ", codtipocredito= " & codtipocredito & ", numdeposito = " & numdeposito & _
                " , Fecha =@FECHA, numcedula = @NUMCEDULA, importe = @IMPORTE" & _
                ", efectivo = @EFECTIVO, cotizacion1= @COTIZACION1, cotizacion2= " & _
                "@COTIZACION2, FECGRA = GETDATE (), DETALLE = @DETALLE,"

            ' As in Insertar, a Nothing or empty FechaVenta stores NULL.
            If FechaVenta <> "" Then
                sql = sql & "Fechaventa = @FECHAVENTA WHERE CODCREDITO = " & CodCredito & " AND CODEMPRESA = " & codempresa & ""
            Else
                sql = sql & "Fechaventa = NULL WHERE CODCREDITO = " & CodCredito & " AND CODEMPRESA = " & codempresa & ""
            End If

            ' All cheque links of the deposit are removed here, in the same batch as the UPDATE,
            ' and the loop below inserts again only what dtDetalle holds. So dtDetalle must carry
            ' the full cheque list, and an empty table leaves the deposit with no cheques.
            sql = sql & " DELETE FROM CREDITOSCHEQUE WHERE CODCREDITO = " & CodCredito & " "
            Comando.CommandText = sql
            Comando.ExecuteNonQuery()

            'EGRESO DE LA CAJA POR EL DEPOSITO
            If ID_Transaccion <> 0 Then
                ' ID_Transaccion 0 means there is no egreso to touch. The UPDATE runs after the
                ' CREDITOS UPDATE above, so the FECHA and IMPORTE + EFECTIVO it copies are the new
                ' ones. The box and type are stored as given, not looked up by description as in
                ' Insertar, and empty strings become NULL.
                Comando.Parameters.AddWithValue("@CODCREDITO", CodCredito)
                Comando.Parameters.AddWithValue("@CODEGRESO", ID_Transaccion)
                Comando.Parameters.AddWithValue("@TEXTOEGRESO", If(mensajeEgreso, ""))
                Comando.Parameters.AddWithValue("@NUMCAJA", If(String.IsNullOrEmpty(numCaja), DBNull.Value, CObj(numCaja)))
                Comando.Parameters.AddWithValue("@CODTIPOEGRESO", If(String.IsNullOrEmpty(codTipoEgreso), DBNull.Value, CObj(codTipoEgreso)))
                ' FechaEImporteDelEgreso starts with a space and holds the rest of an UPDATE …
                ' FROM CREDITOS C, so the statement reads "… CODTIPOEGRESO = @CODTIPOEGRESO, FECHA
                ' = C.FECHA, IMPORTE = C.IMPORTE + C.EFECTIVO FROM CREDITOS C WHERE …". If either
                ' code matches no row, nothing is updated and no error is raised.
                Comando.CommandText = "UPDATE EGRESO SET DETALLE = @TEXTOEGRESO, NUMCAJA = @NUMCAJA, CODTIPOEGRESO = @CODTIPOEGRESO," & FechaEImporteDelEgreso
                Comando.ExecuteNonQuery()
            End If

            'GUARDA CHEQUES QUE FORMAN PARTE DEL CREDITO
            For i = 0 To dtDetalle.Rows.Count - 1
                sql = ""
                ' Same per-row insert as in Insertar. Parameters from the earlier statements
                ' remain on Comando, which is why the names carry the row index.
                sql = " DECLARE @CODAFECTADA NUMERIC(18) SET @CODAFECTADA = (SELECT ISNULL(MAX(CODAFECTADA),0) FROM CREDITOSCHEQUE)  + 1 INSERT INTO CREDITOSCHEQUE(CODAFECTADA, CODCREDITO, CODBANCO, NUMCHEQUE) VALUES (@CODAFECTADA, " & CodCredito & ", @CODBANCO" & i & ", @NUMCHEQUE" & i & ")"
                Comando.Parameters.AddWithValue("@CODBANCO" & i, dtDetalle.Rows(i).Item("CODBANCO"))
                Comando.Parameters.AddWithValue("@NUMCHEQUE" & i, dtDetalle.Rows(i).Item("NUMCHEQUE").ToString)
                Comando.CommandText = sql
                Comando.ExecuteNonQuery()
            Next

            If dtBilletes.Rows.Count > 0 Then
                sql = ""
                ' The first row's CODDESGLOSE decides the path. Rows loaded by DsRecorrerBilletes
                ' carry the stored code, so the existing breakdown is reused. A 0 means the rows
                ' have no breakdown yet, so a new header and total row are created and the new
                ' code is read back.
                If dtBilletes.Rows(0).Item("CODDESGLOSE") = 0 Then
                    sql = "DECLARE @CODDESGLOSE NUMERIC(9)  SET @CODDESGLOSE = (SELECT ISNULL(MAX(CODDESGLOSE),0) + 1 FROM DESGLOSEBILLETE) " & _
                " INSERT INTO DESGLOSEBILLETE (CODDESGLOSE, CODCREDITO, CODEMPRESA, CODUSUARIO, FECGRA)  VALUES(@CODDESGLOSE, " & CodCredito & ", " & codempresa & ", " & codusuario & ", GETDATE()) " & _
                " INSERT INTO DESGLOSEBILLETEDETALLE (CODDESGLOSE, CODMONEDA, IMPORTE)  VALUES(@CODDESGLOSE, " & codmoneda & ", @EFECTIVO )  SELECT @CODDESGLOSE  AS CODDESGLOSE "

                    Comando.CommandText = sql

                    ' The reader must be closed (as below) before Comando can run another
                    ' statement on this connection.
                    dr = Comando.ExecuteReader()

                    While dr.Read()
                        codDesglose = dr("CODDESGLOSE")
                    End While
                    dr.Close()
                    ' Clears the text so the banknote INSERTs start a fresh batch; in the other
                    ' branch they are appended after the DELETEs instead.
                    sql = ""
                Else
                    ' The existing header row is kept as it is; only its detail rows and
                    ' per-currency total are deleted and written again, in the same batch as the
                    ' banknote INSERTs.
                    codDesglose = dtBilletes.Rows(0).Item("CODDESGLOSE")
                    sql = "DELETE FROM DESGLOSEBILLETEDET WHERE CODDESGLOSE = " & codDesglose & _
                    " DELETE FROM DESGLOSEBILLETEDETALLE WHERE CODDESGLOSE = " & codDesglose & _
                    " INSERT INTO DESGLOSEBILLETEDETALLE (CODDESGLOSE, CODMONEDA, IMPORTE) VALUES(" & _
                    codDesglose & ", " & codmoneda & ", @EFECTIVO )"
                End If

                Dim valor As String
                For i = 0 To dtBilletes.Rows.Count - 1
                    ' Same conversion as in Insertar: "1.234,50" becomes "1234.50".
                    valor = dtBilletes.Rows(i).Item("VALOR")
                    valor = valor.Replace(".", "")
                    valor = valor.Replace(",", ".")

                    sql = sql & "INSERT INTO DESGLOSEBILLETEDET(CODDESGLOSE, CODMONEDA, CODBILLETE, CANTIDAD, IMPORTE)  VALUES (" & codDesglose & " , " & codmoneda & ", @CODBILLETE" & i & ",  " & _
                        "@CANTIDAD" & i & ", @VALOR" & i & "  )"
                    Comando.Parameters.AddWithValue("@CODBILLETE" & i, dtBilletes.Rows(i).Item("CODBILLETE"))
                    Comando.Parameters.AddWithValue("@CANTIDAD" & i, dtBilletes.Rows(i).Item("CANTIDAD"))
                    Comando.Parameters.AddWithValue("@VALOR" & i, valor)
                Next
                Comando.CommandText = sql
                Comando.ExecuteNonQuery()
            Else
                ' No banknote rows means the deposit's whole breakdown is removed, details before
                ' the header. The "=" subqueries expect at most one header per deposit; more than
                ' one raises an error and the whole modification rolls back.
                sql = " DELETE FROM DESGLOSEBILLETEDET WHERE CODDESGLOSE = (SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE CODCREDITO = " & _
                    CodCredito & ") DELETE FROM DESGLOSEBILLETEDETALLE WHERE CODDESGLOSE = (SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE CODCREDITO = " & _
                    CodCredito & ") DELETE FROM DESGLOSEBILLETE WHERE CODDESGLOSE = (SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE CODCREDITO = " & _
                    CodCredito & ") "
                Comando.CommandText = sql
                Comando.ExecuteNonQuery()
            End If

            ' Leaves the command without the deposit's parameters before it is handed to the audit
            ' call.
            Comando.Parameters.Clear()

            'pasamos a auditar el movimiento.
            auditoria.InsertarMovimiento("Depósitos", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, codempresa), "Tipo Crédito = " & sentfuncion.Descripcion_Tabla("DESTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", codtipocredito, codempresa) & " Detalle = " & detalle, numdeposito & " Cuenta = " & numcuenta & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", codbanco, codempresa), sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda, codempresa), cotizacion1, cotizacion2, fecha, fecha, "", "Importe Cheque = " & importe & " Importe efectivo = " & efectivo, 0, 0, 1, 0, codusuario, codempresa, Comando)

            myTrans.Commit()
            Return True

        Catch ex As Exception
            ' Only the message is shown here, not the full exception as in Insertar; the return
            ' value is False either way.
            MsgBox(ex.Message)
            Try
                myTrans.Rollback("CreditosModificar")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            conexion.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Modificar for a deposit that is part of a collection (DEPOSITORECIBIDO): only the CREDITOS
    ''' row changes, and the date and amount of its cash egreso ID_Transaccion; its cheques
    ''' (CREDITOSCHEQUE) and banknote breakdown (DESGLOSEBILLETE*) stay as the collection left them.
    ''' One audit row, in the same transaction.
    ''' </summary>
    Public Function ModificarDeposito(ByVal CodCredito As Long, ByVal FechaVenta As String, ByVal numcuenta As String, ByVal codmoneda As Long, ByVal codbanco As Long, ByVal codtipocredito As Long, ByVal numdeposito As Long, ByVal fecha As String, ByVal numcedula As String, ByVal importe As String, ByVal efectivo As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codusuario As Long, ByVal codempresa As Long, ByVal detalle As String, ByVal codsucursal As Long, ByVal ID_Transaccion As Int64, ByVal genera As Boolean) As Boolean
        ' Every value goes in as a parameter, and both UPDATEs run in one batch inside the
        ' transaction.
        cnn = New SqlConnection
        Dim conexion As New ABD
        cnn = conexion.Abrir
        Dim Comando As SqlCommand
        Comando = cnn.CreateCommand

        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "CreditosModificarDeposito")
        Comando.Connection = cnn
        Comando.Transaction = myTrans

        Try
            Comando.Parameters.AddWithValue("@CODCREDITO", CodCredito)
            Comando.Parameters.AddWithValue("@CODEMPRESA", codempresa)
            Comando.Parameters.AddWithValue("@CODUSUARIO", codusuario)
            Comando.Parameters.AddWithValue("@NUMCUENTA", If(numcuenta, ""))
            Comando.Parameters.AddWithValue("@CODMONEDA", codmoneda)
            Comando.Parameters.AddWithValue("@CODBANCO", codbanco)
            Comando.Parameters.AddWithValue("@CODTIPOCREDITO", codtipocredito)
            Comando.Parameters.AddWithValue("@NUMDEPOSITO", numdeposito)
            Comando.Parameters.AddWithValue("@FECHA", If(fecha, ""))
            Comando.Parameters.AddWithValue("@NUMCEDULA", If(numcedula, ""))
            Comando.Parameters.AddWithValue("@IMPORTE", importe)
            Comando.Parameters.AddWithValue("@EFECTIVO", efectivo)
            Comando.Parameters.AddWithValue("@COTIZACION1", cotizacion1)
            Comando.Parameters.AddWithValue("@COTIZACION2", cotizacion2)
            Comando.Parameters.AddWithValue("@DETALLE", If(detalle, ""))

            sql = ""
            sql = "UPDATE CREDITOS SET CODUSUARIO = @CODUSUARIO, NUMCUENTA = @NUMCUENTA, CODMONEDA = @CODMONEDA, " & _
                "CODBANCO = @CODBANCO, CODTIPOCREDITO = @CODTIPOCREDITO, NUMDEPOSITO = @NUMDEPOSITO, " & _
                "FECHA = @FECHA, NUMCEDULA = @NUMCEDULA, IMPORTE = @IMPORTE, EFECTIVO = @EFECTIVO, " & _
                "COTIZACION1 = @COTIZACION1, COTIZACION2 = @COTIZACION2, FECGRA = GETDATE (), DETALLE = @DETALLE, "

            ' @FECHAVENTA is added only when the text uses it; an empty or Nothing FechaVenta
            ' stores NULL.
            If FechaVenta <> "" Then
                Comando.Parameters.AddWithValue("@FECHAVENTA", FechaVenta)
                sql = sql & "FECHAVENTA = @FECHAVENTA "
            Else
                sql = sql & "FECHAVENTA = NULL "
            End If
            sql = sql & "WHERE CODCREDITO = @CODCREDITO AND CODEMPRESA = @CODEMPRESA"
            ' There is no zero check here, unlike Modificar: with ID_Transaccion 0, the EGRESO
            ' UPDATE matches only an egreso whose code is 0.
            Comando.Parameters.AddWithValue("@CODEGRESO", ID_Transaccion)
            ' Appended after the CREDITOS UPDATE in the same batch, so the egreso copies the new
            ' values: IMPORTE 300000 and EFECTIVO 150000 give an egreso amount of 450000.
            sql = sql & " UPDATE EGRESO SET" & FechaEImporteDelEgreso

            Comando.CommandText = sql
            Comando.ExecuteNonQuery()

            Comando.Parameters.Clear()

            'pasamos a auditar el movimiento.
            auditoria.InsertarMovimiento("Depósitos", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, codempresa), "Tipo Crédito = " & sentfuncion.Descripcion_Tabla("DESTIPOCREDITO", "TIPOCREDITO", "CODTIPOCREDITO", codtipocredito, codempresa) & " Detalle = " & detalle, numdeposito & " Cuenta = " & numcuenta & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", codbanco, codempresa), sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda, codempresa), cotizacion1, cotizacion2, fecha, fecha, "", "Importe Cheque = " & importe & " Importe efectivo = " & efectivo, 0, 0, 1, 0, codusuario, codempresa, Comando)

            myTrans.Commit()
            Return True

        Catch ex As Exception
            MsgBox(ex.Message)
            Try
                myTrans.Rollback("CreditosModificarDeposito")
            Catch ex2 As SqlException
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            conexion.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Lists deposit codes with their bank for the company, leaving out rows whose trimmed account
    ''' number is '99'. There is no Catch, so a query error reaches the caller, but Finally still
    ''' closes the connection. The DataSet returned is the shared ds field, replaced on each call.
    ''' </summary>
    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet

        cnn = New SqlConnection
        Dim conexion As New ABD
        cnn = conexion.Abrir
        da = New SqlDataAdapter

        sql = ""
        sql = "SELECT RTRIM(C.CODCREDITO) AS CODCREDITO, C.CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO " & _
        " FROM CREDITOS C, BANCO B  WHERE C.CODEMPRESA = " & cod_empresa & " " & _
        " AND C.CODBANCO = B.CODBANCO  AND RTRIM(C.NUMCUENTA) <> '99' "
        'ADAPTACION DEL COMANDO SQL
        da = New SqlDataAdapter(sql, cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            conexion.Cerrar(cnn)
        End Try

        Return ds

    End Function
    ''' <summary>
    ''' DsRecorrerCodigo limited to the deposits that generated a cash egreso (CODEGRESO set), the
    ''' ones the deposit-with-egreso screen browses and searches.
    ''' </summary>
    Public Function DsRecorrerCodigoGeneraEgreso(ByVal cod_empresa As Long) As DataSet

        ' Same list as DsRecorrerCodigo, but a failure is shown in a message box and an empty
        ' DataSet is returned instead of the exception.
        cnn = New SqlConnection
        Dim conexion As New ABD
        cnn = conexion.Abrir
        da = New SqlDataAdapter

        sql = ""
        sql = "SELECT RTRIM(C.CODCREDITO) AS CODCREDITO, C.CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO " & _
        " FROM CREDITOS C, BANCO B  WHERE C.CODEMPRESA = @CODEMPRESA " & _
        " AND C.CODBANCO = B.CODBANCO  AND RTRIM(C.NUMCUENTA) <> '99' AND C.CODEGRESO IS NOT NULL "
        ds = New DataSet
        Try
            da = New SqlDataAdapter(sql, cnn)
            ' The company goes in as a parameter here, where DsRecorrerCodigo concatenates it.
            da.SelectCommand.Parameters.AddWithValue("@CODEMPRESA", cod_empresa)
            da.Fill(ds)
        Catch excepcion As Exception
            MsgBox(excepcion.ToString)
        Finally
            conexion.Cerrar(cnn)
        End Try

        Return ds

    End Function
    ''' <summary>
    ''' Returns one deposit with descriptions, dates as dd/mm/yyyy text (style 103), and an empty
    ''' string for missing reconciliation or sale dates. The bank comes from the deposit's account
    ''' (CB.CODBANCO). CODBANCO is selected twice, and a DataAdapter renames the second column of a
    ''' repeated name (CODBANCO1).
    ''' </summary>
    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim conexion As New ABD
        cnn = conexion.Abrir
        da = New SqlDataAdapter

        sql = ""
        sql = "SELECT rtrim(C.DETALLE) AS DETALLE, rtrim(C.CODBANCO) AS CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO, rtrim(C.NUMCUENTA) AS NUMCUENTA, rtrim(CB.DESCRIPCION)AS DESCRIPCION, rtrim(M.CODMONEDA) AS CODMONEDA, rtrim(M.DESMONEDA) AS DESMONEDA, rtrim(M.NUMMONEDA) AS NUMMONEDA, " & _
           " rtrim(C.CODTIPOCREDITO) as CODTIPOCREDITO, rtrim(TC.DESTIPOCREDITO) AS DESTIPOCREDITO, rtrim(TC.NUMTIPOCREDITO) AS NUMTIPOCREDITO," & _
           " rtrim(C.NUMDEPOSITO) as NUMDEPOSITO, rtrim(B.CODBANCO) AS CODBANCO, " & _
           " rtrim(B.DESBANCO) AS DESBANCO, CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, rtrim(C.NUMCEDULA) AS NUMCEDULA, (C.IMPORTE) AS IMPORTE, (C.EFECTIVO) AS EFECTIVO, " & _
           " (C.COTIZACION1) AS COTIZACION1, (C.COTIZACION2) AS COTIZACION2, isnull(CONVERT(VARCHAR(10),C.FECHACONCILIACION,103),'') AS FECHACONCILIACION, isnull(CONVERT(VARCHAR(10),C.FECHAVENTA,103),'') AS FECHAVENTA " & _
           " FROM Creditos C, TipoCredito TC, CuentaBancaria CB, Moneda M, Banco B  WHERE CodCredito = @CODCREDITO AND C.CODEMPRESA = " & codigo_empresa & _
           " AND C.CODtipocredito = TC.CODTipoCredito  AND C.CODMONEDA = M.CODMONEDA AND C.NUMCUENTA = CB.NUMCUENTA" & _
           " AND CB.CODBANCO = B.CODBANCO"

        da = New SqlDataAdapter(sql, cnn)
        ' The search code is sent as text, with Nothing turned into an empty string.
        da.SelectCommand.Parameters.AddWithValue("@CODCREDITO", If(codigo_de_busqueda, ""))
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            conexion.Cerrar(cnn)
        End Try

        Return ds
    End Function

    ''' <summary>
    ''' Lists the company's deposits that are not yet reconciled, for a grid. condicion is appended
    ''' right after the WHERE filters, so it must start with AND or be empty. CONCILIADO is a
    ''' constant 0 column for the grid's check box, and the currency shown is the account's, not the
    ''' deposit's.
    ''' </summary>
    Public Function DsConciliar(ByVal condicion As String, ByVal codempresa As Long) As DataTable
        dtCodigo = New DataTable
        dtCodigo.Rows.Clear()

        Dim conexion As New ABD
        cnn = conexion.Abrir()

        sql = ""
        sql = " SELECT C.CODCREDITO AS CODCREDITO, RTRIM(B.DESBANCO) AS BANCO, " & _
            " RTRIM(TC.DESTIPOCREDITO) AS TIPOCREDITO,  C.NUMDEPOSITO AS NUMDEPOSITO, CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, " & _
            " C.IMPORTE AS IMPORTECHEQUE, C.EFECTIVO AS IMPORTEEFECTIVO, " & _
            " RTRIM(C.DETALLE) AS DETALLE, RTRIM(M.DESMONEDA) AS MONEDA, 0 AS CONCILIADO " & _
            " FROM CREDITOS C " & _
            " INNER JOIN CUENTABANCARIA CB ON C.NUMCUENTA = CB.NUMCUENTA " & _
            " INNER JOIN TIPOCREDITO TC ON C.CODTIPOCREDITO = TC.CODTIPOCREDITO " & _
            " INNER JOIN BANCO B ON C.CODBANCO = B.CODBANCO " & _
            " INNER JOIN MONEDA M ON CB.CODMONEDA = M.CODMONEDA " & _
            " WHERE C.CODEMPRESA = " & codempresa & " AND FECHACONCILIACION IS NULL " & _
            condicion & " "

        Try
            ' Assigning cmd here is what lets Conciliar run later on the same instance.
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch excepcion As Exception
            MsgBox(excepcion.ToString)
        Finally
            conexion.Cerrar(cnn)
        End Try
        Return dtCodigo
    End Function
    ''' <summary>
    ''' Writes a reconciliation date on every row of detalle whose CONCILIAR column is True, all in
    ''' one batch and one transaction, then audits the count. Each row's date comes from its
    ''' FECHACONCILIACION1 column; the fecha argument appears only in the audit text.
    ''' </summary>
    Public Function Conciliar(ByVal fecha As String, ByVal detalle As DataTable, ByVal banco As String, ByVal cuenta As String, ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        Dim registrosModificados As Integer
        Dim conexion As New ABD

        cnn = conexion.Abrir()
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ConciliarDepositos")
        ' cmd is reused from an earlier query method and only rebound to this connection and
        ' transaction.
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            cmd.Parameters.Clear()
            'TECNICA PARA RECORRER UN GRID
            For i = 0 To detalle.Rows.Count - 1
                'PREGUNTAMOS SI EL CHECKBOX SE ENCUENTRA TILDADO, SI LO ESTA SIGNIFICA QUE DEBE INSERTAR
                If detalle.Rows(i).Item("CONCILIAR") = True Then
                    ' The loop counter is the class field i. The row index keeps the parameter
                    ' names distinct: with rows 2 and 5 checked, the batch holds two UPDATEs using
                    ' @CODCREDITO2 and @CODCREDITO5, and registrosModificados ends at 2.
                    sql = sql & "UPDATE CREDITOS " & _
                    " SET FECHACONCILIACION = @FECHACONCILIACION" & i & " " & _
                    " WHERE CODCREDITO = @CODCREDITO" & i & " " & _
                    " AND CODEMPRESA = " & codEmpresa & " "
                    cmd.Parameters.AddWithValue("@FECHACONCILIACION" & i, detalle.Rows(i).Item("FECHACONCILIACION1"))
                    cmd.Parameters.AddWithValue("@CODCREDITO" & i, detalle.Rows(i).Item("CODCREDITO"))
                    registrosModificados = registrosModificados + 1
                End If
            Next
            cmd.CommandText = sql
            ' If no row is checked, sql is still empty and ExecuteNonQuery throws; the Catch then
            ' shows the error, rolls back and returns False.
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()

            auditoria.InsertarMovimiento("Conciliación de Depósitos", "", "Banco = " & banco & " Cuenta = " & cuenta, "", "", "", "", "Hasta Fecha = " & hastafecha, "Fecha Conciliación = " & fecha, "", "", registrosModificados, 1, 0, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("ConciliarDepositos")
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False

        Finally
            conexion.Cerrar(cnn)
        End Try
    End Function
    ''' <summary>
    ''' Same grid query as DsConciliar, but for reconciled deposits, with their reconciliation date
    ''' added as dd/mm/yyyy text; condicion follows the same rules.
    ''' </summary>
    Public Function DsDesconciliar(ByVal condicion As String, ByVal codempresa As Long) As DataTable
        dtCodigoD = New DataTable
        dtCodigoD.Rows.Clear()

        Dim conexion As New ABD
        cnn = conexion.Abrir()

        sql = ""
        sql = " SELECT C.CODCREDITO AS CODCREDITO, RTRIM(B.DESBANCO) AS BANCO, " & _
            " RTRIM(TC.DESTIPOCREDITO) AS TIPOCREDITO,  C.NUMDEPOSITO AS NUMDEPOSITO, CONVERT(VARCHAR(10),C.FECHA,103) AS FECHA, " & _
            " C.IMPORTE AS IMPORTECHEQUE, C.EFECTIVO AS IMPORTEEFECTIVO, " & _
            " RTRIM(C.DETALLE) AS DETALLE, RTRIM(M.DESMONEDA) AS MONEDA, 0 AS CONCILIADO, " & _
            " CONVERT(VARCHAR(10), FECHACONCILIACION, 103) AS FECHACONCILIACION" & _
            " FROM CREDITOS C " & _
            " INNER JOIN CUENTABANCARIA CB ON C.NUMCUENTA = CB.NUMCUENTA " & _
            " INNER JOIN TIPOCREDITO TC ON C.CODTIPOCREDITO = TC.CODTIPOCREDITO " & _
            " INNER JOIN BANCO B ON C.CODBANCO = B.CODBANCO " & _
            " INNER JOIN MONEDA M ON CB.CODMONEDA = M.CODMONEDA " & _
            " WHERE C.CODEMPRESA = " & codempresa & " AND FECHACONCILIACION IS NOT NULL " & _
            condicion & " "

        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigoD)
        Catch excepcion As Exception
            MsgBox(excepcion.ToString)
        Finally
            conexion.Cerrar(cnn)
        End Try
        Return dtCodigoD
    End Function
    ''' <summary>
    ''' Reverses Conciliar: every checked row gets FECHACONCILIACION set to NULL, in one batch and
    ''' one transaction, followed by an audit row carrying the count.
    ''' </summary>
    Public Function Desconciliar(ByVal detalle As DataTable, ByVal banco As String, ByVal cuenta As String, ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        Dim registrosModificados As Integer
        Dim conexion As New ABD

        cnn = conexion.Abrir()
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DesconciliarDepositos")
        cmd.Connection = cnn
        cmd.Transaction = myTrans

        Try
            sql = ""
            cmd.Parameters.Clear()
            'TECNICA PARA RECORRER UN GRID
            For i = 0 To detalle.Rows.Count - 1
                'PREGUNTAMOS SI EL CHECKBOX SE ENCUENTRA TILDADO, SI LO ESTA SIGNIFICA QUE DEBE INSERTAR
                If detalle.Rows(i).Item("CONCILIAR") = True Then
                    ' As in Conciliar, only the deposit code is indexed; with no row checked the
                    ' empty batch throws and the method returns False.
                    sql = sql & "UPDATE CREDITOS " & _
                    " SET FECHACONCILIACION = NULL " & _
                    " WHERE CODCREDITO = @CODCREDITO" & i & " " & _
                    " AND CODEMPRESA = " & codEmpresa & " "
                    cmd.Parameters.AddWithValue("@CODCREDITO" & i, detalle.Rows(i).Item("CODCREDITO"))
                    registrosModificados = registrosModificados + 1
                End If
            Next
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()

            cmd.Parameters.Clear()

            auditoria.InsertarMovimiento("Desconciliación de Depósitos", "", "Banco = " & banco & " Cuenta = " & cuenta, "", "", "", "", "Hasta Fecha = " & hastafecha, "", "", "", registrosModificados, 1, 0, 0, codUsuario, codEmpresa, cmd)

            myTrans.Commit()
            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback("DesconciliarDepositos")
            Catch ex2 As Exception
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False

        Finally
            conexion.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Lists the cheques linked to a deposit from both received-cheque tables, matched through
    ''' CREDITOSCHEQUE on cheque number and bank. CODCHEQUE tells the source: 1 for CHEQUERECIBIDO,
    ''' 2 for CAJACHEQUESRECIBIDOS. UNION ALL keeps both rows when a cheque is in both tables.
    ''' </summary>
    Public Function DsRecorrerCheque(ByVal CodCredito As Long) As DataTable
        dtCheques.Rows.Clear()

        Dim conexion As New ABD
        cnn = conexion.Abrir()

        sql = ""
        sql = " SELECT 1 AS CODCHEQUE, CHR.CODBANCO AS CODBANCO, " & _
            " RTRIM(B.DESBANCO) AS DESBANCO, " & _
            " RTRIM(CHR.NUMCHEQUE) AS NUMCHEQUE, RTRIM(CHR.LIBRADOR) AS LIBRADOR, " & _
            " CONVERT(VARCHAR, CHR.FECHAVCTO, 103) AS VENCIMIENTO, " & _
            " CHR.IMPORTE AS IMPORTE " & _
            " FROM CHEQUERECIBIDO CHR " & _
            " INNER JOIN BANCO B ON CHR.CODBANCO = B.CODBANCO " & _
            " INNER JOIN CREDITOSCHEQUE CRE ON CHR.NUMCHEQUE = CRE.NUMCHEQUE AND CHR.CODBANCO = CRE.CODBANCO " & _
            " WHERE CRE.CODCREDITO = " & CodCredito & " " & _
            " UNION ALL " & _
            " SELECT 2 AS CODCHEQUE, CHR.CODBANCO AS CODBANCO, " & _
            " RTRIM(B.DESBANCO) AS DESBANCO, " & _
            " RTRIM(CHR.NUMCHEQUE) AS NUMCHEQUE, RTRIM(CHR.LIBRADOR) AS LIBRADOR, " & _
            " CONVERT(VARCHAR, CHR.FECHAVCTO, 103) AS VENCIMIENTO, " & _
            " CHR.IMPORTE AS IMPORTE " & _
            " FROM CAJACHEQUESRECIBIDOS CHR " & _
            " INNER JOIN CREDITOSCHEQUE CRE ON CHR.NUMCHEQUE = CRE.NUMCHEQUE AND CHR.CODBANCO = CRE.CODBANCO " & _
            " INNER JOIN BANCO B ON CHR.CODBANCO = B.CODBANCO " & _
            " WHERE CRE.CODCREDITO = " & CodCredito & " "

        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCheques)
            Dim fila As Long
            fila = dtCheques.Rows.Count

        Catch excepcion As Exception
            MsgBox(excepcion.ToString)
        Finally
            conexion.Cerrar(cnn)
        End Try
        Return dtCheques
    End Function
    ''' <summary>
    ''' Finds one cheque by bank and trimmed number in both tables. It returns the cheque if its
    ''' state number is '0' and no deposit links it yet, or if its state number is '2'. An empty
    ''' result means the cheque is not available under these rules.
    ''' </summary>
    Public Function DsRecorrerDatosCheque(ByVal CodBanco As Long, ByVal numCheque As String) As DataTable
        dtDatosCheque.Rows.Clear()

        Dim conexion As New ABD
        cnn = conexion.Abrir()

        sql = ""
        sql = " SELECT 1 AS CODCHEQUE, CHR.CODBANCO AS CODBANCO, " & _
            " RTRIM(B.DESBANCO) AS DESBANCO, " & _
            " RTRIM(CHR.NUMCHEQUE) AS NUMCHEQUE, RTRIM(CHR.LIBRADOR) AS LIBRADOR, " & _
            " CONVERT(VARCHAR, CHR.FECHAVCTO, 103) AS VENCIMIENTO, " & _
            " CHR.IMPORTE AS IMPORTE " & _
            " FROM CHEQUERECIBIDO CHR " & _
            " INNER JOIN BANCO B ON CHR.CODBANCO = B.CODBANCO " & _
            " INNER JOIN ESTADOCHEQUE ECH ON CHR.CODESTADO = ECH.CODESTADO " & _
            " WHERE RTRIM(CHR.NUMCHEQUE) = @NUMCHEQUE AND CHR.CODBANCO = " & CodBanco & " " & _
            "  AND ((ECH.NUMESTADO = '0' AND CHR.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH " & _
            " WHERE CHR.CODBANCO = CH.CODBANCO AND CHR.NUMCHEQUE = CH.NUMCHEQUE)) OR ECH.NUMESTADO = '2') " & _
            " UNION ALL " & _
            " SELECT 2 AS CODCHEQUE, CHR.CODBANCO AS CODBANCO, " & _
            " RTRIM(B.DESBANCO) AS DESBANCO, " & _
            " RTRIM(CHR.NUMCHEQUE) AS NUMCHEQUE, RTRIM(CHR.LIBRADOR) AS LIBRADOR, " & _
            " CONVERT(VARCHAR, CHR.FECHAVCTO, 103) AS VENCIMIENTO, " & _
            " CHR.IMPORTE AS IMPORTE " & _
            " FROM CAJACHEQUESRECIBIDOS CHR " & _
            " INNER JOIN BANCO B ON CHR.CODBANCO = B.CODBANCO " & _
            " INNER JOIN ESTADOCHEQUE ECH ON CHR.CODESTADO = ECH.CODESTADO " & _
            " WHERE RTRIM(CHR.NUMCHEQUE) =  @NUMCHEQUE AND CHR.CODBANCO = " & CodBanco & " " & _
            " AND ((ECH.NUMESTADO = '0' AND CHR.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH " & _
            " WHERE CHR.CODBANCO = CH.CODBANCO AND CHR.NUMCHEQUE = CH.NUMCHEQUE)) OR ECH.NUMESTADO = '2') "

        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@NUMCHEQUE", If(numCheque, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDatosCheque)

        Catch excepcion As Exception
            MsgBox(excepcion.ToString)
        Finally
            conexion.Cerrar(cnn)
        End Try
        Return dtDatosCheque
    End Function
    ''' <summary>
    ''' Same availability filter over all the company's cheques. condiciones is appended to both
    ''' halves of the UNION, so it must start with AND and use only aliases that exist in both (CHR,
    ''' B, ECH). The results fill the same dtDatosCheque as DsRecorrerDatosCheque.
    ''' </summary>
    Public Function DsRecorrerDatosChequeSinDepositar(ByVal codEmpresa As Long, ByVal condiciones As String) As DataTable
        dtDatosCheque.Rows.Clear()

        Dim conexion As New ABD
        cnn = conexion.Abrir()

        sql = ""
        sql = " SELECT 1 AS CODCHEQUE, CHR.CODBANCO AS CODBANCO, " & _
            " RTRIM(B.DESBANCO) AS DESBANCO, " & _
            " RTRIM(CHR.NUMCHEQUE) AS NUMCHEQUE, RTRIM(CHR.LIBRADOR) AS LIBRADOR, " & _
            " CONVERT(VARCHAR, CHR.FECHAVCTO, 103) AS VENCIMIENTO, " & _
            " CHR.IMPORTE AS IMPORTE " & _
            " FROM CHEQUERECIBIDO CHR " & _
            " INNER JOIN BANCO B ON CHR.CODBANCO = B.CODBANCO " & _
            " INNER JOIN ESTADOCHEQUE ECH ON CHR.CODESTADO = ECH.CODESTADO " & _
            " WHERE CHR.CODEMPRESA = " & codEmpresa & " " & _
            " AND ((ECH.NUMESTADO = '0' AND CHR.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH " & _
            " WHERE CHR.CODBANCO = CH.CODBANCO AND CHR.NUMCHEQUE = CH.NUMCHEQUE)) OR ECH.NUMESTADO = '2') " & _
            condiciones & " " & _
            " UNION ALL " & _
            " SELECT 2 AS CODCHEQUE, CHR.CODBANCO AS CODBANCO, " & _
            " RTRIM(B.DESBANCO) AS DESBANCO, " & _
            " RTRIM(CHR.NUMCHEQUE) AS NUMCHEQUE, RTRIM(CHR.LIBRADOR) AS LIBRADOR, " & _
            " CONVERT(VARCHAR, CHR.FECHAVCTO, 103) AS VENCIMIENTO, " & _
            " CHR.IMPORTE AS IMPORTE " & _
            " FROM CAJACHEQUESRECIBIDOS CHR " & _
            " INNER JOIN BANCO B ON CHR.CODBANCO = B.CODBANCO " & _
            " INNER JOIN ESTADOCHEQUE ECH ON CHR.CODESTADO = ECH.CODESTADO " & _
            " WHERE CHR.CODEMPRESA = " & codEmpresa & " " & _
            " AND ((ECH.NUMESTADO = '0' AND CHR.NUMCHEQUE NOT IN (SELECT CH.NUMCHEQUE FROM CREDITOSCHEQUE CH " & _
            " WHERE CHR.CODBANCO = CH.CODBANCO AND CHR.NUMCHEQUE = CH.NUMCHEQUE)) OR ECH.NUMESTADO = '2') " & _
            condiciones & " "

        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtDatosCheque)

        Catch excepcion As Exception
            MsgBox(excepcion.ToString)
        Finally
            conexion.Cerrar(cnn)
        End Try
        Return dtDatosCheque
    End Function
    ''' <summary>
    ''' Returns the deposit's banknote lines, highest value first: VALOR is the unit value and
    ''' IMPORTE is value times quantity, so 3 notes of 100000 give 300000. Only lines whose currency
    ''' has a matching DESGLOSEBILLETEDETALLE row are returned. CODDESGLOSE is returned so Modificar
    ''' can reuse the existing breakdown.
    ''' </summary>
    Public Function DsRecorrerBilletes(ByVal CodCredito As Long) As DataTable
        dtBilletes.Rows.Clear()

        Dim conexion As New ABD
        cnn = conexion.Abrir()

        sql = ""
        sql = " SELECT DD.CODDESGLOSE AS CODDESGLOSE, DD.CODBILLETE AS CODBILLETE, RTRIM(B.DESBILLETE) AS BILLETE, " & _
            " DD.CANTIDAD AS CANTIDAD, DD.IMPORTE AS VALOR, DD.IMPORTE * DD.CANTIDAD AS IMPORTE " & _
            " FROM DESGLOSEBILLETEDET DD " & _
            " INNER JOIN DESGLOSEBILLETEDETALLE DB ON DD.CODDESGLOSE = DB.CODDESGLOSE AND DD.CODMONEDA = DB.CODMONEDA " & _
            " INNER JOIN DESGLOSEBILLETE D ON D.CODDESGLOSE = DB.CODDESGLOSE " & _
            " INNER JOIN BILLETES B ON DD.CODBILLETE = B.CODBILLETE " & _
            " WHERE D.CODCREDITO = " & CodCredito & " " & _
            " ORDER BY DD.IMPORTE DESC "

        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtBilletes)
            Dim fila As Long
            fila = dtBilletes.Rows.Count

        Catch excepcion As Exception
            MsgBox(excepcion.ToString)
        Finally
            conexion.Cerrar(cnn)
        End Try
        Return dtBilletes
    End Function
End Class
