Option Strict Off
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' Data access for bank debits (cheques) in DEBITOS and their payment-order lines in
''' ORDENPAGOCHEQUE. It also covers manual and automatic bank reconciliation of debits and deposits,
''' and balance lookups on payment orders. Methods open their own connection with BD.ABD.Abrir and
''' close it with Cerrar; drDetalle instead leaves closing to its reader. Each write runs in a named
''' transaction and records one audit row before committing. The fields sql, cnn, cmd, dr, da, ds,
''' myTrans and i are reused by every method, so calls on one instance must not overlap.
''' </summary>
Public Class SentDebitos
    ''' <summary>
    ''' Holds the statement text being built; each method overwrites it before use.
    ''' </summary>
    Dim sql As String
    Dim sentfuncion As New Funcion.Funcion
    Dim auditoria As New VelneLin.Auditoria
    ''' <summary>
    ''' Created once and reused. Conciliar, Desconciliar, ConciliacionAutomatica and Anular reassign
    ''' its Connection and Transaction each time, while the Saldo, Ds and dr methods replace it with
    ''' a new command, so no method may rely on text or parameters left in it.
    ''' </summary>
    Dim cmd As New SqlCommand
    Dim ds As DataSet
    ''' <summary>
    ''' dr is shared by Insertar, Modificar, the Saldo methods and drDetalle. The reader a method
    ''' opens must be closed before the same connection runs another command.
    ''' </summary>
    Dim dr, dar As SqlDataReader
    Dim da As SqlDataAdapter
    Dim cnn As SqlConnection
    ''' <summary>
    ''' Transaction of the write method now running; each Rollback passes the same name that
    ''' BeginTransaction received.
    ''' </summary>
    Dim myTrans As SqlTransaction
    ''' <summary>
    ''' DsConciliar, DsDesconciliar and DsValidar each assign a new DataTable here, so a table
    ''' returned by an earlier call is not changed by a later one.
    ''' </summary>
    Dim dtCodigo As DataTable
    ''' <summary>
    ''' Loop counter of Conciliar, Desconciliar and ConciliacionAutomatica.
    ''' </summary>
    Dim i As Integer

    Dim strFecha As String
    ''' <summary>
    ''' The es-PY culture used by the write methods to format Now and parse it back.
    ''' </summary>
    Dim formato As New System.Globalization.CultureInfo("es-PY", True)
    Dim fecha As Date
    Dim b As DateTime
    ''' <summary>
    ''' DsDetalle and DsOrdenes fill this table and both return the same instance. Each call clears
    ''' its rows and refills it, which changes any table a caller got earlier. Fill adds columns the
    ''' table lacks, so after both have run it carries the columns of both queries.
    ''' </summary>
    Dim detordenpago As New DataTable("DETALLE")
    Dim detOrdenes As New DataTable("DETALLE")

    ''' <summary>
    ''' Inserts one debit, one ORDENPAGOCHEQUE line per row of detordenpago, and the audit row, all
    ''' in the transaction "DebitosInsertar". Returns True once committed, or False after any error,
    ''' which is shown and rolled back. detordenpago rows need the columns IMPORTE, IMPORTEPAGO and
    ''' nrorden. When impchq is 1 the same batch also advances the matching CHEQUERA row.
    ''' </summary>
    Function Insertar(ByVal Codbanco As Long, ByVal numcuenta As String, ByVal numboleta As Long, ByVal CodtipoDebito As Long, ByVal FECHA As String, ByVal Importe As String, ByVal numcedula As String, ByVal nombre As String, ByVal apellido As String, ByVal autorizado As String, ByVal CIAutorizado As String, ByVal nombrebene As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codusuario As Integer, ByVal codempresa As Integer, ByVal tipocheque As Integer, ByVal fechavencimiento As String, ByVal debitado As Integer, ByVal detordenpago As DataTable, ByVal codmoneda As String, ByVal codsucursal As Long, ByVal impchq As Long) As Boolean
        Dim CodDebito As Long
        cnn = New SqlConnection
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        Dim sqlCommand As SqlCommand = cnn.CreateCommand
        ' The new code is one more than the value Maximo returns for codDebito in Debitos. It is
        ' taken before the transaction starts, and the debit and every line written below share
        ' it.
        CodDebito = sentfuncion.Maximo("codDebito", "Debitos") + 1
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        ' Abrir must hand back an open connection, since BeginTransaction is called on it
        ' directly. The name given here is the one the Catch passes to Rollback.
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosInsertar")
        sqlCommand.Connection = cnn
        ' A command on a connection with a pending transaction must carry that transaction, so
        ' every statement below reuses this one command.
        sqlCommand.Transaction = myTrans
        Try
            sql = ""
            If impchq = 1 Then
                ' One batch. @NUMERO is the next number of the CHEQUERA row for company, account,
                ' cheque type and bank, and isnull turns a null ULTIMONUMERO into 1; for example,
                ' 1500 gives 1501. The debit is then inserted with ANULADO 0 and FECGRA from the
                ' server clock, and the CHEQUERA row receives @NUMERO. If no CHEQUERA row matches,
                ' @NUMERO is null and the UPDATE changes nothing.
                sql = "DECLARE @NUMERO numeric(9) " & _
                "set @NUMERO = (SELECT isnull(D.ULTIMONUMERO+1,1) AS ULTIMO FROM CHEQUERA D " & _
                "WHERE D.codempresa = " & codempresa & " And D.NUMCUENTA = @NUMCUENTA " & _
                "AND D.CODTIPOCHEQUE = " & tipocheque & " AND D.CODBANCO = " & Codbanco & ") " & _
                "INSERT INTO DEBITOS (CODDEBITO, NUMCUENTA, CODBANCO, CODTIPODEBITO, NUMBOLETA, FECHA, IMPORTE, NUMCEDULA, NOMBRE, APELLIDO, AUTORIZADO, CIAUTORIZADO,  NOMBREBENE, COTIZACION1, COTIZACION2, CODUSUARIO, CODEMPRESA, FECGRA, CODTIPOCHEQUE, FECHAVENCIMIENTO, DEBITADO, ANULADO) " & _
                " VALUES ( " & CodDebito & " , @NUMCUENTA, " & Codbanco & " , " & CodtipoDebito & " , " & numboleta & ", @FECHA, @IMPORTE, @NUMCEDULA, @NOMBRE, @APELLIDO, @AUTORIZADO, @CIAUTORIZADO, @NOMBREBENE,  @COTIZACION1, @COTIZACION2, " & codusuario & ", " & codempresa & ", GETDATE (), " & tipocheque & _
                ",   @FECHAVENCIMIENTO, " & debitado & ", 0)" & _
                "UPDATE CHEQUERA SET ULTIMONUMERO =  @numero WHERE CODTIPOCHEQUE = " & tipocheque & " AND CODEMPRESA = " & codempresa & _
                " AND NUMCUENTA = @NUMCUENTA AND CODBANCO = " & Codbanco & ""
            Else
                ' The same debit insert, leaving CHEQUERA untouched.
                sql = "DECLARE @NUMERO numeric(9) " & _
                "set @NUMERO = (SELECT isnull(D.ULTIMONUMERO+1,1) AS ULTIMO FROM CHEQUERA D " & _
                "WHERE D.codempresa = " & codempresa & " And D.NUMCUENTA = @NUMCUENTA " & _
                "AND D.CODTIPOCHEQUE = " & tipocheque & " AND D.CODBANCO = " & Codbanco & ") " & _
                "INSERT INTO DEBITOS (CODDEBITO, NUMCUENTA, CODBANCO, CODTIPODEBITO, NUMBOLETA, FECHA, IMPORTE, NUMCEDULA, NOMBRE, APELLIDO, AUTORIZADO, CIAUTORIZADO,  NOMBREBENE, COTIZACION1, COTIZACION2, CODUSUARIO, CODEMPRESA, FECGRA, CODTIPOCHEQUE, FECHAVENCIMIENTO, DEBITADO, ANULADO) " & _
                " VALUES ( " & CodDebito & " , @NUMCUENTA, " & Codbanco & " , " & CodtipoDebito & " , " & numboleta & ", @FECHA, @IMPORTE, @NUMCEDULA, @NOMBRE, @APELLIDO, @AUTORIZADO, @CIAUTORIZADO, @NOMBREBENE,  @COTIZACION1, @COTIZACION2, " & codusuario & ", " & codempresa & ", GETDATE (), " & tipocheque & _
                ",  @FECHAVENCIMIENTO, " & debitado & ", 0)"
            End If

            ' Text values go in as parameters, while codes and numbers are written into the
            ' statement text. If(x, "") sends an empty string for Nothing, because AddWithValue
            ' with a Nothing value leaves the parameter without a value and SQL Server then
            ' reports it as not supplied.
            sqlCommand.Parameters.AddWithValue("@NUMCUENTA", If(numcuenta, ""))
            sqlCommand.Parameters.AddWithValue("@NUMCEDULA", If(numcedula, ""))
            sqlCommand.Parameters.AddWithValue("@NOMBRE", If(nombre, ""))
            sqlCommand.Parameters.AddWithValue("@APELLIDO", If(apellido, ""))
            sqlCommand.Parameters.AddWithValue("@AUTORIZADO", If(autorizado, ""))
            sqlCommand.Parameters.AddWithValue("@CIAUTORIZADO", If(CIAutorizado, ""))
            sqlCommand.Parameters.AddWithValue("@NOMBREBENE", If(nombrebene, ""))
            sqlCommand.Parameters.AddWithValue("@FECHA", If(FECHA, ""))
            sqlCommand.Parameters.AddWithValue("@IMPORTE", If(Importe, ""))
            sqlCommand.Parameters.AddWithValue("@COTIZACION1", If(cotizacion1, ""))
            sqlCommand.Parameters.AddWithValue("@COTIZACION2", If(cotizacion2, ""))
            sqlCommand.Parameters.AddWithValue("@FECHAVENCIMIENTO", If(fechavencimiento, ""))
            sqlCommand.CommandText = sql
            ' Runs the whole batch, so with impchq = 1 the insert and the CHEQUERA update stand or
            ' fall with the rest of the transaction.
            sqlCommand.ExecuteNonQuery()
            ' Cleared so the loop can add @COTIZACION1, @COTIZACION2 and @IMPORTE again without
            ' clashing names.
            sqlCommand.Parameters.Clear()

            Dim codafectada As Long
            For k As Integer = 0 To detordenpago.Rows.Count - 1
                ' Amounts arrive as text with "." for thousands and "," for decimals, and are
                ' rewritten in the form SQL Server reads. For example, "1.234.567,50" loses its
                ' dots to become "1234567,50", then the comma turns into a point, giving
                ' "1234567.50".
                Dim Importe1 As String = detordenpago.Rows(k).Item("IMPORTE")
                Importe1 = Importe1.Replace(".", "")
                Importe1 = Importe1.Replace(",", ".")
                Dim Importepago As String = detordenpago.Rows(k).Item("IMPORTEPAGO")
                Importepago = Importepago.Replace(".", "")
                Importepago = Importepago.Replace(",", ".")


                sql = ""
                ' The line code is the highest CODAFECTADA plus one, read inside the same
                ' transaction, so lines inserted by earlier passes of this loop count. With a
                ' current maximum of 40, two rows get 41 and 42.
                sql = "SELECT MAX(CODAFECTADA)AS MAXAFECTADA FROM ORDENPAGOCHEQUE"
                sqlCommand.CommandText = sql
                dr = sqlCommand.ExecuteReader
                ' If the read or the addition fails, as when MAX yields NULL on an empty table,
                ' the empty Catch leaves codafectada as it was, and the Finally turns a 0 into 1.
                ' The reader is closed there on every path, because unless the connection allows
                ' multiple active result sets, the INSERT cannot run while it is open.
                Try
                    dr.Read()
                    codafectada = dr("MAXAFECTADA") + 1
                Catch
                Finally
                    dr.Close()
                    If codafectada = 0 Then
                        codafectada = 1
                    End If
                End Try

                sql = ""
                sql = "INSERT INTO ORDENPAGOCHEQUE(CODAFECTADA, CODDEBITO, NROORDEN, " & _
                "CODEMPRESA, CODMONEDA, COTIZACION1, COTIZACION2, IMPORTE, IMPORTEPAGO) " & _
                "VALUES (" & codafectada & ", " & CodDebito & ", @NROORDEN, " & codempresa & ", @CODMONEDA, @COTIZACION1, @COTIZACION2, @IMPORTE, @IMPORTEPAGO)"
                ' nrorden is passed as the row holds it; the amounts use the rewritten strings
                ' above.
                sqlCommand.Parameters.AddWithValue("@NROORDEN", detordenpago.Rows(k).Item("nrorden"))
                sqlCommand.Parameters.AddWithValue("@CODMONEDA", If(codmoneda, ""))
                sqlCommand.Parameters.AddWithValue("@COTIZACION1", If(cotizacion1, ""))
                sqlCommand.Parameters.AddWithValue("@COTIZACION2", If(cotizacion2, ""))
                sqlCommand.Parameters.AddWithValue("@IMPORTE", If(Importe1, ""))
                sqlCommand.Parameters.AddWithValue("@IMPORTEPAGO", If(Importepago, ""))
                sqlCommand.CommandText = sql
                sqlCommand.ExecuteNonQuery()
                ' Cleared so the next pass can add the same parameter names again.
                sqlCommand.Parameters.Clear()
            Next

            ' The audit call receives the transactional command before Commit, with branch, debit
            ' type, cheque type, bank and currency descriptions looked up through
            ' Descripcion_Tabla. The row count of detordenpago is followed by the flags 1, 0, 0;
            ' Modificar passes 0, 1, 0 and Eliminar 0, 0, 1.
            auditoria.InsertarMovimiento("Carga de Cheques", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, CStr(codempresa)), _
                                                       "Tipo Débito = " & sentfuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", CodtipoDebito, codempresa) & _
                                                       " Beneficiario = " & nombrebene & " Tipo de Cheque = " & sentfuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", tipocheque, codempresa), _
                                                       CStr(numboleta) & " Cuenta = " & numcuenta & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Codbanco, codempresa) & " Fecha Vencimiento = " & fechavencimiento, _
                                                       sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda, codempresa), cotizacion1, cotizacion2, FECHA, FECHA, "", Importe, detordenpago.Rows.Count, 1, 0, 0, codusuario, codempresa, sqlCommand)

            myTrans.Commit()
            Return True

        Catch ex As Exception
            ' Any failure, including one in the audit call, is shown and rolled back. The method
            ' returns False whether or not the rollback itself succeeds.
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
            ' Runs on every path, including after the Return statements above.
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Deletes a debit with its ORDENPAGOCHEQUE lines and writes the audit row, in the transaction
    ''' "DebitosEliminar". Only valor_de_la_clave_primaria and CODEMPRESA select rows; the other
    ''' arguments only fill the audit text, and detordenpago is used just for its row count. Returns
    ''' True when committed, or False after a shown error.
    ''' </summary>
    Public Function Eliminar(ByVal valor_de_la_clave_primaria As Long, ByVal tipocheque As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal importe As String, ByVal codsucursal As Long, ByVal numboleta As String, ByVal codtipodebito As Long, ByVal nombrebene As String, ByVal codmoneda As Long, ByVal fecha As String, ByVal fechavencimiento As String, ByVal detordenpago As DataTable, ByVal numcuenta As String, ByVal codbanco As Long, ByVal codusuario As Long, ByVal CODEMPRESA As Integer) As Boolean
        cnn = New SqlConnection
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        Dim sqlCommand As SqlCommand = cnn.CreateCommand
        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosEliminar")
        sqlCommand.Connection = cnn
        sqlCommand.Transaction = myTrans
        Try
            sql = ""
            ' The lines are deleted first, so no ORDENPAGOCHEQUE row is left pointing at a debit
            ' that no longer exists.
            sql = "DELETE FROM OrdenPagoCheque WHERE codDebito = " & valor_de_la_clave_primaria & ""
            sqlCommand.CommandText = sql
            sqlCommand.ExecuteNonQuery()

            sql = ""
            sql = "DELETE FROM Debitos WHERE codDebito = " & valor_de_la_clave_primaria & _
                  " AND CODEMPRESA = " & CODEMPRESA & ""
            sqlCommand.CommandText = sql
            sqlCommand.ExecuteNonQuery()

            ' Same audit layout as Insertar, but with the flags 0, 0, 1 after the row count.
            auditoria.InsertarMovimiento("Carga de Cheques", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, CODEMPRESA), _
                                                       "Tipo Débito = " & sentfuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", codtipodebito, CODEMPRESA) & _
                                                       " Beneficiario = " & nombrebene & " Tipo de Cheque = " & sentfuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", tipocheque, CODEMPRESA), _
                                                       numboleta & " Cuenta = " & numcuenta & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", codbanco, CODEMPRESA) & " Fecha Vencimiento = " & fechavencimiento, _
                                                       sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda, CODEMPRESA), cotizacion1, cotizacion2, fecha, fecha, "", importe, detordenpago.Rows.Count, 0, 0, 1, codusuario, CODEMPRESA, sqlCommand)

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
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Updates a debit, replaces its ORDENPAGOCHEQUE lines with the rows of detordenpago, then
    ''' audits, in the transaction "DebitosModificar". The UPDATE leaves NUMCUENTA, CODBANCO,
    ''' NUMBOLETA, FECHA, IMPORTE and both rates as stored. Those arguments only reach the audit
    ''' text and, for the rates, the rebuilt lines. Returns True when committed, or False after a
    ''' shown error.
    ''' </summary>
    Function Modificar(ByVal Codbanco As Long, ByVal Coddebito As Long, ByVal numcuenta As String, ByVal numBoleta As String, ByVal CodTipoDebito As Long, ByVal fecha As String, ByVal importe As String, ByVal numcedula As String, ByVal nombre As String, ByVal apellido As String, ByVal autorizado As String, ByVal ciautorizado As String, ByVal nombrebene As String, ByVal cotizacion1 As String, ByVal cotizacion2 As String, ByVal codusuario As Long, ByVal codempresa As Long, ByVal tipocheque As Long, ByVal fechavencimiento As String, ByVal debitado As Integer, ByVal codmoneda As Long, ByVal codsucursal As Long, ByVal detordenpago As DataTable) As Boolean
        cnn = New SqlConnection

        Dim bd As New BD.ABD
        cnn = bd.Abrir
        Dim sqlCommand As SqlCommand = cnn.CreateCommand

        b = Date.Parse(Now.ToString(formato), formato)
        strFecha = b
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DebitosModificar")
        sqlCommand.Connection = cnn
        sqlCommand.Transaction = myTrans
        Try
            sql = ""
            ' FECGRA is reset to the server clock on every change; the row is found by code and
            ' company.
            sql = " UPDATE DEBITOS SET  CODUSUARIO = " & codusuario & ",  CODEMPRESA= " & codempresa & ", " & _
                  " CODTIPODEBITO = " & CodTipoDebito & ",  NUMCEDULA = @NUMCEDULA,  NOMBRE = @NOMBRE,  APELLIDO = @APELLIDO," & _
                  "  AUTORIZADO = @AUTORIZADO," & _
                  "  CIAUTORIZADO = @CIAUTORIZADO, " & _
                  " NOMBREBENE = @NOMBREBENE, " & _
                  " FECGRA = GETDATE (), " & _
                  " CODTIPOCHEQUE= " & tipocheque & ",  " & _
                  "FECHAVENCIMIENTO= @FECHAVENCIMIENTO, " & _
                  " DEBITADO = " & debitado & " " & _
                  " WHERE CODDEBITO = " & Coddebito & " AND CODEMPRESA = " & codempresa & " "

            sqlCommand.Parameters.AddWithValue("@NUMCEDULA", If(numcedula, ""))
            sqlCommand.Parameters.AddWithValue("@NOMBRE", If(nombre, ""))
            sqlCommand.Parameters.AddWithValue("@APELLIDO", If(apellido, ""))
            sqlCommand.Parameters.AddWithValue("@AUTORIZADO", If(autorizado, ""))
            sqlCommand.Parameters.AddWithValue("@CIAUTORIZADO", If(ciautorizado, ""))
            sqlCommand.Parameters.AddWithValue("@NOMBREBENE", If(nombrebene, ""))
            sqlCommand.Parameters.AddWithValue("@FECHAVENCIMIENTO", If(fechavencimiento, ""))
            sqlCommand.CommandText = sql
            sqlCommand.ExecuteNonQuery()
            ' Cleared before the DELETE and the loop, which add their own parameters.
            sqlCommand.Parameters.Clear()

            sql = ""
            ' Every line of the debit is deleted and rebuilt from detordenpago, so a row missing
            ' from the table means a line removed. An empty table leaves the debit with no lines.
            sql = "DELETE FROM ORDENPAGOCHEQUE WHERE CODDEBITO = " & Coddebito & ""
            sqlCommand.CommandText = sql
            sqlCommand.ExecuteNonQuery()

            Dim codafectada As Long
            For k As Integer = 0 To detordenpago.Rows.Count - 1
                sql = ""
                ' Same rewrite as in Insertar: "1.234.567,50" becomes "1234567.50".
                Dim Importe1 As String = detordenpago.Rows(k).Item("IMPORTE")
                Importe1 = Importe1.Replace(".", "")
                Importe1 = Importe1.Replace(",", ".")
                Dim Importepago As String = detordenpago.Rows(k).Item("IMPORTEPAGO")
                Importepago = Importepago.Replace(".", "")
                Importepago = Importepago.Replace(",", ".")

                Dim sql1 As String = ""
                ' Same numbering as in Insertar: the maximum read inside the transaction plus one,
                ' falling back to 1 when the read or addition fails on the first pass.
                sql1 = "SELECT MAX(CODAFECTADA)AS MAXAFECTADA FROM ORDENPAGOCHEQUE"
                sqlCommand.CommandText = sql1
                dr = sqlCommand.ExecuteReader
                Try
                    dr.Read()
                    codafectada = dr("MAXAFECTADA") + 1
                Catch
                Finally
                    dr.Close()
                    If codafectada = 0 Then
                        codafectada = 1
                    End If
                End Try

                ' Unlike Insertar, codmoneda is a Long here and is written into the text rather
                ' than passed as a parameter.
                sql = "INSERT INTO ORDENPAGOCHEQUE(CODAFECTADA, CODDEBITO, NROORDEN, " & _
                "CODEMPRESA, CODMONEDA, COTIZACION1, COTIZACION2, IMPORTE, IMPORTEPAGO) " & _
                "VALUES (" & codafectada & ", " & Coddebito & ", @NROORDEN, " & codempresa & ", " & codmoneda & ", @COTIZACION1, @COTIZACION2, @IMPORTE, @IMPORTEPAGO)"
                sqlCommand.Parameters.AddWithValue("@NROORDEN", detordenpago.Rows(k).Item("nrorden"))
                sqlCommand.Parameters.AddWithValue("@COTIZACION1", If(cotizacion1, ""))
                sqlCommand.Parameters.AddWithValue("@COTIZACION2", If(cotizacion2, ""))
                sqlCommand.Parameters.AddWithValue("@IMPORTE", If(Importe1, ""))
                sqlCommand.Parameters.AddWithValue("@IMPORTEPAGO", If(Importepago, ""))
                sqlCommand.CommandText = sql
                sqlCommand.ExecuteNonQuery()
                sqlCommand.Parameters.Clear()
            Next

            ' Same audit layout as Insertar, with the flags 0, 1, 0 after the row count.
            auditoria.InsertarMovimiento("Carga de Cheques", sentfuncion.Descripcion_Tabla("DESSUCURSAL", "SUCURSAL", "CODSUCURSAL", codsucursal, codempresa), _
                                 "Tipo Débito = " & sentfuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", CodTipoDebito, codempresa) & _
                                 " Beneficiario = " & nombrebene & " Tipo de Cheque = " & sentfuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", tipocheque, codempresa), _
                                numBoleta & " Cuenta = " & numcuenta & " Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Codbanco, codempresa) & " Fecha Vencimiento = " & fechavencimiento, _
                                sentfuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", codmoneda, codempresa), cotizacion1, cotizacion2, fecha, fecha, "", importe, detordenpago.Rows.Count, 0, 1, 0, codusuario, codempresa, sqlCommand)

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
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Lists each debit code of the company with its bank code and bank number, joined on CODBANCO.
    ''' Errors are shown and not rethrown; the ds field is returned in either case.
    ''' </summary>
    Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        da = New SqlDataAdapter
        Try
            sql = "SELECT RTRIM(D.CODDEBITO) As CODDEBITO, D.CODBANCO, RTRIM(B.NUMBANCO) AS NUMBANCO FROM Debitos D, BANCO B " & _
                   "WHERE D.CODEMPRESA = " & cod_empresa & " AND D.CODBANCO=B.CODBANCO"
            da = New SqlDataAdapter(sql, cnn)
            ds = New DataSet
            da.Fill(ds)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            bd.Cerrar(cnn)
        End Try
        Return ds
    End Function

    Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As String, ByVal codigo_empresa As Long) As DataSet
        cnn = New SqlConnection
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        da = New SqlDataAdapter
        sql = ""
        ' Style 103 returns dates as dd/mm/yyyy text, with '' for a missing expiry or
        ' reconciliation date, and IMPRIMECHEQUE and ANULADO default to 0. Bank and currency come
        ' from the account matched by NUMCUENTA. All joins except UBICACIONCHEQUE are inner, so a
        ' debit lacking any of those rows returns an empty result. A debit without a location
        ' still appears, with null location columns.
        sql = "SELECT RTRIM(D.CODBANCO) AS CODBANCO, RTRIM(B.NUMBANCO)AS NUMBANCO, " & _
                      " RTRIM(D.NUMCUENTA) AS NUMCUENTA, RTRIM(CB.DESCRIPCION)AS DESCRIPCION, " & _
                      " RTRIM(D.CODTIPODEBITO) AS CODTIPODEBITO, " & _
                      " RTRIM(TD.DESTIPODEBITO) AS DESTIPODEBITO, RTRIM(TD.NUMTIPODEBITO) AS NUMTIPODEBITO, " & _
                      " RTRIM(D.NUMBOLETA) AS NUMBOLETA, " & _
                      " CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, (D.IMPORTE) AS IMPORTE, " & _
                      " RTRIM(D.NUMCEDULA) AS NUMCEDULA, RTRIM(D.NOMBRE) AS NOMBRE, " & _
                      "ISNULL(CONVERT(VARCHAR(10), " & _
                      " D.FECHAVENCIMIENTO,103),'') AS FECHAVENCIMIENTO, " & _
                      " RTRIM(D.APELLIDO) AS APELLIDO, RTRIM(D.AUTORIZADO) AS AUTORIZADO, " & _
                      " RTRIM(D.CIAUTORIZADO)AS CIAUTORIZADO, RTRIM(D.NOMBREBENE) AS NOMBREBENE, " & _
                      " RTRIM(B.CODBANCO) AS CODBANCO, RTRIM(B.DESBANCO) AS DESBANCO, " & _
                      "(D.COTIZACION1) AS COTIZACION1, (D.COTIZACION2) AS COTIZACION2, " & _
                      " RTRIM(M.CODMONEDA) AS CODMONEDA, RTRIM(M.DESMONEDA) AS DESMONEDA, " & _
                      " RTRIM(D.CODTIPOCHEQUE) AS CODTIPOCHEQUE, RTRIM(DT.DESTIPOCHEQUE) AS DESTIPOCHEQUE, " & _
                      " RTRIM(DT.NUMTIPOCHEQUE) AS NUMTIPOCHEQUE, ISNULL(TD.IMPRIMECHEQUE,0) AS IMPRIMECHEQUE,  " & _
                      " ISNULL(CONVERT(VARCHAR(10),D.FECHACONCILIACION,103),'') AS FECHACONCILIACION, " & _
                      " ISNULL(D.ANULADO,0) AS ANULADO, " & _
                      " RTRIM(D.CODUBICACION) AS CODUBICACION, RTRIM(U.NUMUBICACION) AS NUMUBICACION, RTRIM(U.DESUBICACION) AS DESUBICACION " & _
                      " FROM TIPOCHEQUE DT, " & _
                      " DEBITOS D LEFT JOIN UBICACIONCHEQUE U ON U.CODUBICACION = D.CODUBICACION, TIPODEBITO TD, CUENTABANCARIA CB, BANCO B, MONEDA M  " & _
                      " WHERE CODDEBITO = @CODDEBITO AND D.CODEMPRESA = " & codigo_empresa & _
                      "  AND D.CODTIPOCHEQUE = DT.CODTIPOCHEQUE AND D.CODTIPODEBITO = TD.CODTIPODEBITO AND D.NUMCUENTA = CB.NUMCUENTA  " & _
                      " AND B.CODBANCO = CB.CODBANCO AND M.CODMONEDA = CB.CODMONEDA "

        da = New SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@CODDEBITO", If(codigo_de_busqueda, ""))
        ds = New DataSet
        da.Fill(ds)
        bd.Cerrar(cnn)
        Return ds
    End Function

    ''' <summary>
    ''' Returns the amount already paid on order Nro_Orden by the company's cheque lines other than
    ''' those of codDebito. It counts only debits whose NUMBOLETA does not appear in CHEQUEEMITIDO.
    ''' Passing the debit being edited as codDebito keeps its own lines out of the sum.
    ''' </summary>
    Public Function SaldoOrdenPagoCheque(ByVal Nro_Orden As Long, ByVal codDebito As Long, ByVal empCodigo As Long) As String
        cnn = New SqlConnection
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        ' SUM skips NULLs, so IMPORTEPAGO is summed whenever at least one line has it, and IMPORTE
        ' only when every IMPORTEPAGO is NULL. For example, lines with IMPORTEPAGO 100 and NULL
        ' give 100. Two lines with NULL IMPORTEPAGO and IMPORTE 70 and 30 also give 100.
        sql = " SELECT CASE WHEN SUM(C.IMPORTEPAGO) IS NULL " & _
              " THEN SUM(C.IMPORTE) " & _
              " ELSE ISNULL(SUM(C.IMPORTEPAGO),0) END AS CRED " & _
              " FROM ORDENPAGOCHEQUE C, DEBITOS D, ORDENPAGO OP " & _
              " WHERE C.CODDEBITO = D.CODDEBITO " & _
              " AND C.NROORDEN = OP.NROORDEN " & _
              " AND C.NROORDEN = " & Nro_Orden & _
              "   AND C.CODEMPRESA = " & empCodigo & " " & _
              " AND C.CODDEBITO <> " & codDebito & " " & _
              " AND (SELECT COUNT(CE.NUMEROCHEQUE) " & _
              " FROM CHEQUEEMITIDO  CE " & _
              " WHERE CE.NUMEROCHEQUE = D.NUMBOLETA ) = 0 " & _
              " GROUP BY C.NROORDEN "

        cmd = New SqlCommand(sql, cnn)
        dr = cmd.ExecuteReader()
        Try
            ' GROUP BY yields no row when no line matches, and that case returns "0"; otherwise
            ' the first row's CRED comes back converted to String. After a shown error the
            ' function reaches its end without Return and gives Nothing. The Finally closes the
            ' reader and the connection after either Return.
            If dr.HasRows Then
                While dr.Read
                    Return dr("CRED")
                End While
            Else
                Return "0"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Returns the sum of IMPORTEIVA over the PAGORETENFACTURA rows of purchase Codcompra, as text.
    ''' It returns "0" when there are none, since GROUP BY then yields no row, and Nothing after a
    ''' shown error. Only IVA counts here, whereas SaldoPagoRetenFacturaNUEVO adds IMPORTERENTA.
    ''' </summary>
    Public Function SaldoPagoRetenFactura(ByVal Codcompra As Long, ByVal empCodigo As Long) As String
        cnn = New SqlConnection
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        sql = "SELECT ISNULL(SUM(P.IMPORTEIVA),0) AS CRED" & _
            " FROM PAGORETENFACTURA P" & _
            " WHERE P.CODCOMPRA = " & Codcompra & _
            " GROUP BY P.CODCOMPRA"
        cmd = New SqlCommand(sql, cnn)
        dr = cmd.ExecuteReader()
        Try
            If dr.HasRows Then
                While dr.Read
                    Return dr("CRED")
                End While
            Else
                Return "0"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Balance of payment order Nro_Orden when its purchase is not paid in instalments (the debit
    ''' form reads the instalment balance of FACTURAPAGAR itself when MODALIDADPAGO is 1): the amount
    ''' of the order. "0" when the order does not exist.
    ''' </summary>
    Public Function SaldoFacturaNUEVO(ByVal Nro_Orden As Long, ByVal empCodigo As Long) As String
        cnn = New SqlConnection
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        sql = "SELECT ISNULL(SUM(OP.IMPORTE),0) AS CRED" & _
            " FROM ORDENPAGO OP" & _
            " WHERE OP.NROORDEN = @NROORDEN" & _
            " AND OP.CODEMPRESA = @CODEMPRESA" & _
            " GROUP BY OP.NROORDEN"
        ' Order and company go in as parameters. GROUP BY makes a missing order return no row
        ' rather than a 0, and the HasRows test turns that into "0".
        cmd = New SqlCommand(sql, cnn)
        cmd.Parameters.AddWithValue("@NROORDEN", Nro_Orden)
        cmd.Parameters.AddWithValue("@CODEMPRESA", empCodigo)
        dr = cmd.ExecuteReader()
        Try
            If dr.HasRows Then
                While dr.Read
                    Return dr("CRED")
                End While
            Else
                Return "0"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' SaldoPagoRetenFactura for a payment order instead of a purchase: the retentions (IVA and
    ''' renta) already paid on the invoice of the order's purchase. "0" when there are none.
    ''' </summary>
    Public Function SaldoPagoRetenFacturaNUEVO(ByVal Nro_Orden As Long, ByVal empCodigo As Long) As String
        cnn = New SqlConnection
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        ' Each retention row adds IVA and renta with nulls as 0, so a row with IVA 50 and no renta
        ' counts 50. Retentions are reached through the order's CODCOMPRA; with none, the join and
        ' GROUP BY yield no row and the method returns "0".
        sql = "SELECT ISNULL(SUM(ISNULL(P.IMPORTEIVA,0) + ISNULL(P.IMPORTERENTA,0)),0) AS CRED" & _
            " FROM PAGORETENFACTURA P" & _
            " INNER JOIN ORDENPAGO OP ON P.CODCOMPRA = OP.CODCOMPRA" & _
            " WHERE OP.NROORDEN = @NROORDEN" & _
            " AND OP.CODEMPRESA = @CODEMPRESA" & _
            " GROUP BY OP.NROORDEN"
        cmd = New SqlCommand(sql, cnn)
        cmd.Parameters.AddWithValue("@NROORDEN", Nro_Orden)
        cmd.Parameters.AddWithValue("@CODEMPRESA", empCodigo)
        dr = cmd.ExecuteReader()
        Try
            If dr.HasRows Then
                While dr.Read
                    Return dr("CRED")
                End While
            Else
                Return "0"
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr.Close()
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Returns a reader over the payment-order lines of debit Codigo_Busqueda, with each line's
    ''' amount and the order's supplier. It is opened with CloseConnection, so the caller must close
    ''' the reader, which also closes the connection. The result has two columns named NROORDEN.
    ''' </summary>
    Public Function drDetalle(ByVal Codigo_Busqueda As Long) As SqlDataReader
        Dim bd As New BD.ABD
        bd = New BD.ABD
        cnn = bd.Abrir
        sql = ""
        sql = "SELECT OP.NROORDEN, OP.IMPORTE, O.NROORDEN, O.CODPROVEEDOR, P.NUMPROVEEDOR, " & _
              "RTRIM(P.APELLIDO)+', '+ RTRIM(P.NOMBRE) AS DESPRO " & _
              "FROM ORDENPAGOCHEQUE OP, ORDENPAGO O, PROVEEDOR P " & _
              "WHERE OP.NROORDEN = O.NROORDEN AND OP.CODEMPRESA = O.CODEMPRESA AND O.CODPROVEEDOR = P.CODPROVEEDOR AND OP.CODDEBITO = " & Codigo_Busqueda & " "

        Try
            cmd = New SqlCommand(sql, cnn)
            dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Return dr
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Loads the lines of debit Codigo_Busqueda into the shared detordenpago table. Each line
    ''' carries the supplier number and "surname, name", the order's currency number ('' when not
    ''' found), IMPORTEPAGO defaulting to 0, and IMPORTE.
    ''' </summary>
    Public Function DsDetalle(ByVal Codigo_Busqueda As Long) As DataTable
        ' Fill appends rows, so clearing first keeps lines of an earlier debit out of the result.
        detordenpago.Rows.Clear()
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        sql = "SELECT P.NUMPROVEEDOR AS NUMPROVEEDOR, O.CODPROVEEDOR AS CODPROVEEDOR, " & _
              "RTRIM(P.APELLIDO)+', '+ RTRIM(P.NOMBRE) AS DESPROVEEDOR, " & _
              " OP.NROORDEN AS NROORDEN,  " & _
              "ISNULL((SELECT NUMMONEDA FROM MONEDA WHERE CODMONEDA = O.CODMONEDA),'') AS NUMMONEDA, " & _
              " ISNULL(OP.IMPORTEPAGO,0) AS IMPORTEPAGO, " & _
              " OP.IMPORTE AS IMPORTE" & _
              " FROM ORDENPAGOCHEQUE OP, ORDENPAGO O, PROVEEDOR P" & _
              " WHERE OP.NROORDEN = O.NROORDEN AND OP.CODEMPRESA = O.CODEMPRESA AND O.CODPROVEEDOR = P.CODPROVEEDOR AND OP.CODDEBITO = " & Codigo_Busqueda & " "

        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(detordenpago)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            bd.Cerrar(cnn)
        End Try
        Return detordenpago
    End Function

    ''' <summary>
    ''' Returns the company's debits that are neither reconciled nor annulled, with descriptions.
    ''' condicion is appended to the WHERE as written, so it must begin with AND and may use the
    ''' aliases D, CB, TD, TC, B and M. An empty condicion leaves only the base filter.
    ''' </summary>
    Public Function DsConciliar(ByVal condicion As String, ByVal codempresa As Long) As DataTable
        dtCodigo = New DataTable
        dtCodigo.Rows.Clear()
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        ' CONCILIADO is a constant 0 column. The last column has no alias, so the filled table
        ' gives it a generated name instead of ANULADO. The account must also belong to the
        ' company.
        sql = " SELECT D.CODDEBITO AS CODDEBITO, RTRIM(B.DESBANCO) AS BANCO, " & _
                " RTRIM(D.NUMCUENTA) AS NUMCUENTA, " & _
                " RTRIM(TD.DESTIPODEBITO) AS TIPODEBITO, RTRIM(TC.DESTIPOCHEQUE) AS TIPOCHEQUE, " & _
                " D.NUMBOLETA AS NUMBOLETA, CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, D.IMPORTE AS IMPORTE, " & _
                " RTRIM(D.NOMBREBENE) AS NOMBREBENE, RTRIM(M.DESMONEDA) AS MONEDA, " & _
                " CONVERT(VARCHAR(10), FECHAVENCIMIENTO,103) AS VENCIMIENTO, " & _
                " 0 AS CONCILIADO, ISNULL(D.ANULADO,0) " & _
                " FROM DEBITOS D " & _
                " INNER JOIN CUENTABANCARIA CB ON D.NUMCUENTA = CB.NUMCUENTA " & _
                " INNER JOIN TIPODEBITO TD ON D.CODTIPODEBITO = TD.CODTIPODEBITO " & _
                " INNER JOIN TIPOCHEQUE TC ON D.CODTIPOCHEQUE = TC.CODTIPOCHEQUE " & _
                " INNER JOIN BANCO B ON D.CODBANCO = B.CODBANCO " & _
                " INNER JOIN MONEDA M ON CB.CODMONEDA = M.CODMONEDA " & _
                " WHERE D.CODEMPRESA = " & codempresa & " AND CB.CODEMPRESA = " & codempresa & _
                " AND FECHACONCILIACION IS NULL AND ISNULL(D.ANULADO,0) <> 1 " & condicion & " "
        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            bd.Cerrar(cnn)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' For each row of detalle whose CONCILIAR is True, sets FECHACONCILIACION from that row's
    ''' FECHACONCILIACION1, matched by CODDEBITO. The updates run as one batch in
    ''' "ConciliarDebitos", followed by the audit with the count. The fecha argument only reaches
    ''' the audit text.
    ''' </summary>
    Public Function Conciliar(ByVal fecha As String, ByVal detalle As DataTable, ByVal banco As String, _
                              ByVal cuenta As String, ByVal hastafecha As String, ByVal codUsuario As Long, _
                              ByVal codEmpresa As Long) As Boolean
        Dim cont As Integer
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "ConciliarDebitos")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            ' cmd is shared and may still carry parameters from an earlier call, so they are
            ' cleared before any are added.
            cmd.Parameters.Clear()
            For i = 0 To detalle.Rows.Count - 1
                If detalle.Rows(i).Item("CONCILIAR") = True Then
                    ' One UPDATE per checked row, with the row index appended to its parameter
                    ' names so they stay unique in the batch. For example, if rows 0 and 2 are
                    ' checked, the batch uses @FECHACONCILIACION0, @CODDEBITO0,
                    ' @FECHACONCILIACION2 and @CODDEBITO2.
                    sql = sql & "UPDATE DEBITOS " & _
                            " SET FECHACONCILIACION = @FECHACONCILIACION" & i & " " & _
                            " WHERE CODDEBITO = @CODDEBITO" & i & " " & _
                            " AND CODEMPRESA = " & codEmpresa & " "
                    cmd.Parameters.AddWithValue("@FECHACONCILIACION" & i, detalle.Rows(i).Item("FECHACONCILIACION1"))
                    cmd.Parameters.AddWithValue("@CODDEBITO" & i, detalle.Rows(i).Item("CODDEBITO"))
                    cont = cont + 1
                End If
            Next
            cmd.CommandText = sql
            ' All the UPDATEs go to the server as one batch and run in order inside the
            ' transaction.
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            ' cont, the number of checked rows, is the audit count, followed by the flags 1, 0, 0.
            auditoria.InsertarMovimiento("Conciliación de Débitos", _
                                         "", _
                                         "Banco = " & banco & " Cuenta = " & cuenta, _
                                         "", _
                                         "", _
                                         "", _
                                         "", _
                                         "Hasta Fecha = " & hastafecha, _
                                         "Fecha Conciliación = " & fecha, _
                                         "", _
                                         "", _
                                         cont, _
                                         1, 0, 0, codUsuario, codEmpresa, _
                                         cmd)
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
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Returns the company's debits that already have FECHACONCILIACION, with that date as
    ''' dd/mm/yyyy text. Unlike DsConciliar, it filters neither annulled debits nor the account's
    ''' company. condicion is appended with a leading AND, as there.
    ''' </summary>
    Public Function DsDesconciliar(ByVal condicion As String, ByVal codempresa As Long) As DataTable
        dtCodigo = New DataTable
        dtCodigo.Rows.Clear()
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        sql = " SELECT D.CODDEBITO AS CODDEBITO, RTRIM(B.DESBANCO) AS BANCO, " & _
                " RTRIM(D.NUMCUENTA) AS NUMCUENTA, " & _
                " RTRIM(TD.DESTIPODEBITO) AS TIPODEBITO, RTRIM(TC.DESTIPOCHEQUE) AS TIPOCHEQUE, " & _
                " D.NUMBOLETA AS NUMBOLETA, CONVERT(VARCHAR(10),D.FECHA,103) AS FECHA, D.IMPORTE AS IMPORTE, " & _
                " RTRIM(D.NOMBREBENE) AS NOMBREBENE, RTRIM(M.DESMONEDA) AS MONEDA, " & _
                " CONVERT(VARCHAR(10), FECHAVENCIMIENTO,103) AS VENCIMIENTO, " & _
                " CONVERT (VARCHAR(10), FECHACONCILIACION, 103) AS FECHACONCILIACION, 0 AS CONCILIADO " & _
                " FROM DEBITOS D " & _
                " INNER JOIN CUENTABANCARIA CB ON D.NUMCUENTA = CB.NUMCUENTA " & _
                " INNER JOIN TIPODEBITO TD ON D.CODTIPODEBITO = TD.CODTIPODEBITO " & _
                " INNER JOIN TIPOCHEQUE TC ON D.CODTIPOCHEQUE = TC.CODTIPOCHEQUE " & _
                " INNER JOIN BANCO B ON D.CODBANCO = B.CODBANCO " & _
                " INNER JOIN MONEDA M ON CB.CODMONEDA = M.CODMONEDA " & _
                " WHERE D.CODEMPRESA = " & codempresa & " AND FECHACONCILIACION IS NOT NULL  " & condicion & " "
        Try
            cmd = New SqlCommand(sql, cnn)
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            bd.Cerrar(cnn)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' Clears FECHACONCILIACION on each row of detalle whose CONCILIAR is True, matched by
    ''' CODDEBITO. The updates run as one batch in "DesconciliarDebitos", followed by the audit with
    ''' the count.
    ''' </summary>
    Public Function Desconciliar(ByVal detalle As DataTable, ByVal banco As String, _
                                 ByVal cuenta As String, ByVal hastafecha As String, _
                                 ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        Dim cont As Integer
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "DesconciliarDebitos")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            sql = ""
            cmd.Parameters.Clear()
            For i = 0 To detalle.Rows.Count - 1
                If detalle.Rows(i).Item("CONCILIAR") = True Then
                    ' The row index suffixes the parameter name, as in Conciliar, so each UPDATE
                    ' in the batch has its own @CODDEBITO.
                    sql = sql & "UPDATE DEBITOS " & _
                            " SET FECHACONCILIACION = NULL " & _
                            " WHERE CODDEBITO = @CODDEBITO" & i & " " & _
                            " AND CODEMPRESA = " & codEmpresa & " "
                    cmd.Parameters.AddWithValue("@CODDEBITO" & i, detalle.Rows(i).Item("CODDEBITO"))
                    cont = cont + 1
                End If
            Next
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            cmd.Parameters.Clear()
            auditoria.InsertarMovimiento("Desconciliación de Débitos", _
                                         "", _
                                         "Banco = " & banco & " Cuenta = " & cuenta, _
                                         "", _
                                         "", _
                                         "", _
                                         "", _
                                         "Hasta Fecha = " & hastafecha, _
                                         "", _
                                         "", _
                                         "", _
                                         cont, _
                                         1, 0, 0, codUsuario, codEmpresa, _
                                         cmd)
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
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Statements imported for the bank and account (IMPORTARDATOS) that still have lines not
    ''' matched by the automatic reconciliation (IMPORTARDATOSDETALLE.REALIZADO null). No rows means
    ''' there is nothing to reconcile.
    ''' </summary>
    Public Function DsValidar(ByVal codBanco As Long, ByVal numCuenta As String) As DataTable
        dtCodigo = New DataTable
        dtCodigo.Rows.Clear()
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        ' NUMCUENTA is compared trimmed on both sides, so a stored "12345   " matches "12345".
        ' EXISTS keeps a statement while at least one of its lines has REALIZADO null.
        sql = " SELECT I.CODOPERACION AS CODOPERACION, RTRIM(I.NUMOPERACION) AS NUMOPERACION, " & _
                " CONVERT(VARCHAR(10), I.FECHA, 103) AS FECHA " & _
                " FROM IMPORTARDATOS I " & _
                " WHERE I.CODBANCO = @CODBANCO AND RTRIM(I.NUMCUENTA) = @NUMCUENTA " & _
                " AND EXISTS (SELECT ID.CODOPERACION FROM IMPORTARDATOSDETALLE ID " & _
                " WHERE ID.CODOPERACION = I.CODOPERACION AND ID.REALIZADO IS NULL) "
        Try
            cmd = New SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@CODBANCO", codBanco)
            cmd.Parameters.AddWithValue("@NUMCUENTA", RTrim(If(numCuenta, "")))
            da = New SqlDataAdapter(cmd)
            da.Fill(dtCodigo)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            bd.Cerrar(cnn)
        End Try
        Return dtCodigo
    End Function

    ''' <summary>
    ''' Automatic reconciliation of debits against the statement imported for the bank, account and
    ''' date fecha. A debit of condicion (alias D) that is not annulled is matched by a line of that
    ''' statement not yet matched (REALIZADO null) whose COMPROBANTENRO is its cheque number and whose
    ''' IMPORTED is its amount. Each match gets FECHACONCILIACION = fecha and its
    ''' line REALIZADO = 1, with one audit row, in one transaction. False when nothing matched.
    ''' </summary>
    Public Function ConciliarDebitos_Automatico(ByVal fecha As String, ByVal codBanco As Long, ByVal cuenta As String, _
                                                ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                                                ByVal condicion As String, ByVal nroOperacion As String) As Boolean
        sql = ""
        ' Pairs come from a cross join restricted to the statement of this bank, account and date.
        ' @FECHA is text that SQL Server casts to DATETIME, so it must be in a form the server's
        ' date settings read. NUMBOLETA is cast to VARCHAR(18) for comparison with the trimmed
        ' COMPROBANTENRO, so cheque 1501 matches a line "1501  " when IMPORTED equals IMPORTE.
        ' Lines with IMPORTED 0 or less never match. condicion is appended with a leading AND on
        ' alias D.
        sql = " SELECT D.CODDEBITO AS CODDEBITO, ID.CODOPERACION AS CODOPERACION, ID.LINEANUMERO AS LINEANUMERO " & _
                " FROM DEBITOS D, IMPORTARDATOSDETALLE ID " & _
                " WHERE D.CODEMPRESA = @CODEMPRESA " & _
                " AND ID.CODOPERACION IN (SELECT I.CODOPERACION FROM IMPORTARDATOS I " & _
                " WHERE I.CODBANCO = @CODBANCO AND RTRIM(I.NUMCUENTA) = @NUMCUENTA AND I.FECHA = CAST(@FECHA AS DATETIME)) " & _
                " AND ID.REALIZADO IS NULL AND ID.IMPORTED > 0 " & _
                " AND RTRIM(ID.COMPROBANTENRO) = CAST(D.NUMBOLETA AS VARCHAR(18)) " & _
                " AND ID.IMPORTED = D.IMPORTE " & _
                " AND ISNULL(D.ANULADO,0) <> 1 " & condicion & " "
        ' The pairs query needs all four parameters. fecha is also passed as fechaConciliacion,
        ' never Nothing here, so every matched debit receives it.
        Return ConciliacionAutomatica("ConciliarDebitosAutomatico", sql, _
                                      New SqlParameter() {New SqlParameter("@CODEMPRESA", codEmpresa), _
                                                          New SqlParameter("@CODBANCO", codBanco), _
                                                          New SqlParameter("@NUMCUENTA", RTrim(If(cuenta, ""))), _
                                                          New SqlParameter("@FECHA", If(fecha, ""))}, _
                                      "CODDEBITO", _
                                      "UPDATE DEBITOS SET FECHACONCILIACION = @FECHACONCILIACION " & _
                                      " WHERE CODDEBITO = @CODDEBITO AND CODEMPRESA = @CODEMPRESA ", _
                                      If(fecha, ""), _
                                      "UPDATE IMPORTARDATOSDETALLE SET REALIZADO = 1 " & _
                                      " WHERE CODOPERACION = @CODOPERACION AND LINEANUMERO = @LINEANUMERO ", _
                                      "Conciliación Automática de Débitos", If(nroOperacion, ""), _
                                      fecha, codBanco, cuenta, hastafecha, codUsuario, codEmpresa)
    End Function

    ''' <summary>
    ''' Automatic reconciliation of deposits (CREDITOS) against the statement of condicionid (a
    ''' condition on IMPORTARDATOS). A deposit of condicion (alias C) is matched by a line not yet
    ''' matched (REALIZADO null) whose COMPROBANTENRO is its deposit number and whose IMPORTEC is its
    ''' cheque plus cash amount. A deposit number used by another deposit of condicionduplicado
    ''' (alias C1) is left for manual reconciliation. Each match gets FECHACONCILIACION = fecha and its
    ''' line REALIZADO = 1, with one audit row, in one transaction. False when nothing matched.
    ''' </summary>
    Public Function ConciliarCreditos_Automatico(ByVal fecha As String, ByVal codBanco As Long, ByVal cuenta As String, _
                                                 ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                                                 ByVal condicion As String, ByVal condicionid As String, _
                                                 ByVal condicionduplicado As String, ByVal nroOperacion As String) As Boolean
        sql = ""
        ' condicionid is the entire WHERE of the IMPORTARDATOS subquery, and condicionduplicado
        ' opens the WHERE of the C1 subquery, so both are full conditions without a leading AND;
        ' condicion starts with AND. The amount test adds cheques and cash with nulls as 0, so
        ' IMPORTE 200 and EFECTIVO 50 match a line with IMPORTEC 250. Only @CODEMPRESA is a
        ' parameter; codBanco and cuenta reach only the audit text.
        sql = " SELECT C.CODCREDITO AS CODCREDITO, ID.CODOPERACION AS CODOPERACION, ID.LINEANUMERO AS LINEANUMERO " & _
                " FROM CREDITOS C, IMPORTARDATOSDETALLE ID " & _
                " WHERE C.CODEMPRESA = @CODEMPRESA " & _
                " AND ID.CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE " & condicionid & ") " & _
                " AND ID.REALIZADO IS NULL AND ID.IMPORTEC > 0 " & _
                " AND RTRIM(ID.COMPROBANTENRO) = CAST(C.NUMDEPOSITO AS VARCHAR(18)) " & _
                " AND ID.IMPORTEC = ISNULL(C.IMPORTE,0) + ISNULL(C.EFECTIVO,0) " & _
                " AND NOT EXISTS (SELECT C1.CODCREDITO FROM CREDITOS C1 WHERE " & condicionduplicado & _
                " AND C1.CODEMPRESA = @CODEMPRESA AND C1.NUMDEPOSITO = C.NUMDEPOSITO AND C1.CODCREDITO <> C.CODCREDITO) " & _
                condicion & " "
        Return ConciliacionAutomatica("ConciliarDepositosAutomatico", sql, _
                                      New SqlParameter() {New SqlParameter("@CODEMPRESA", codEmpresa)}, _
                                      "CODCREDITO", _
                                      "UPDATE CREDITOS SET FECHACONCILIACION = @FECHACONCILIACION " & _
                                      " WHERE CODCREDITO = @CODCREDITO AND CODEMPRESA = @CODEMPRESA ", _
                                      If(fecha, ""), _
                                      "UPDATE IMPORTARDATOSDETALLE SET REALIZADO = 1 " & _
                                      " WHERE CODOPERACION = @CODOPERACION AND LINEANUMERO = @LINEANUMERO ", _
                                      "Conciliación Automática de Depósitos", If(nroOperacion, ""), _
                                      fecha, codBanco, cuenta, hastafecha, codUsuario, codEmpresa)
    End Function

    ''' <summary>
    ''' Undoes ConciliarDebitos_Automatico for the statement of condicionid: every debit of condicion
    ''' (alias D) paired, by cheque number and amount, with a line of that statement already matched
    ''' (REALIZADO = 1) loses its FECHACONCILIACION and the line goes back to REALIZADO null, with
    ''' one audit row, in one transaction. False when nothing was released.
    ''' </summary>
    Public Function DesConciliarDebitos_Automatico(ByVal fecha As String, ByVal codBanco As Long, ByVal cuenta As String, _
                                                   ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                                                   ByVal condicion As String, ByVal condicionid As String) As Boolean
        sql = ""
        ' Same pairing as ConciliarDebitos_Automatico, but on lines already at REALIZADO = 1. The
        ' debit's FECHACONCILIACION is not compared, so a debit matching a marked line by number
        ' and amount is released whatever date it holds.
        sql = " SELECT D.CODDEBITO AS CODDEBITO, ID.CODOPERACION AS CODOPERACION, ID.LINEANUMERO AS LINEANUMERO " & _
                " FROM DEBITOS D, IMPORTARDATOSDETALLE ID " & _
                " WHERE D.CODEMPRESA = @CODEMPRESA " & _
                " AND ID.CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE " & condicionid & ") " & _
                " AND ID.REALIZADO = 1 AND ID.IMPORTED > 0 " & _
                " AND RTRIM(ID.COMPROBANTENRO) = CAST(D.NUMBOLETA AS VARCHAR(18)) " & _
                " AND ID.IMPORTED = D.IMPORTE " & _
                " AND ISNULL(D.ANULADO,0) <> 1 " & condicion & " "
        ' Passing Nothing as fechaConciliacion keeps @FECHACONCILIACION off the command, since
        ' these UPDATEs set NULL and take no date.
        Return ConciliacionAutomatica("DesconciliarDebitosAutomatico", sql, _
                                      New SqlParameter() {New SqlParameter("@CODEMPRESA", codEmpresa)}, _
                                      "CODDEBITO", _
                                      "UPDATE DEBITOS SET FECHACONCILIACION = NULL " & _
                                      " WHERE CODDEBITO = @CODDEBITO AND CODEMPRESA = @CODEMPRESA ", _
                                      Nothing, _
                                      "UPDATE IMPORTARDATOSDETALLE SET REALIZADO = NULL " & _
                                      " WHERE CODOPERACION = @CODOPERACION AND LINEANUMERO = @LINEANUMERO ", _
                                      "Desconciliación Automática de Débitos", "", _
                                      fecha, codBanco, cuenta, hastafecha, codUsuario, codEmpresa)
    End Function

    ''' <summary>
    ''' Undoes ConciliarCreditos_Automatico for the statement of condicionid: every deposit of
    ''' condicion (alias C; its unqualified REALIZADO is the statement line's) paired, by deposit
    ''' number and amount, with a line of that statement already matched (REALIZADO = 1) loses its
    ''' FECHACONCILIACION and the line goes back to REALIZADO null, with one audit row, in one
    ''' transaction. False when nothing was released.
    ''' </summary>
    Public Function DesConciliarCreditos_Automatico(ByVal fecha As String, ByVal codBanco As Long, ByVal cuenta As String, _
                                                    ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long, _
                                                    ByVal condicion As String, ByVal condicionid As String) As Boolean
        sql = ""
        ' Pairs by deposit number and cheque-plus-cash amount, as ConciliarCreditos_Automatico
        ' does, but on lines at REALIZADO = 1 and without the duplicate-number test.
        sql = " SELECT C.CODCREDITO AS CODCREDITO, ID.CODOPERACION AS CODOPERACION, ID.LINEANUMERO AS LINEANUMERO " & _
                " FROM CREDITOS C, IMPORTARDATOSDETALLE ID " & _
                " WHERE C.CODEMPRESA = @CODEMPRESA " & _
                " AND ID.CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE " & condicionid & ") " & _
                " AND ID.REALIZADO = 1 AND ID.IMPORTEC > 0 " & _
                " AND RTRIM(ID.COMPROBANTENRO) = CAST(C.NUMDEPOSITO AS VARCHAR(18)) " & _
                " AND ID.IMPORTEC = ISNULL(C.IMPORTE,0) + ISNULL(C.EFECTIVO,0) " & _
                condicion & " "
        Return ConciliacionAutomatica("DesconciliarDepositosAutomatico", sql, _
                                      New SqlParameter() {New SqlParameter("@CODEMPRESA", codEmpresa)}, _
                                      "CODCREDITO", _
                                      "UPDATE CREDITOS SET FECHACONCILIACION = NULL " & _
                                      " WHERE CODCREDITO = @CODCREDITO AND CODEMPRESA = @CODEMPRESA ", _
                                      Nothing, _
                                      "UPDATE IMPORTARDATOSDETALLE SET REALIZADO = NULL " & _
                                      " WHERE CODOPERACION = @CODOPERACION AND LINEANUMERO = @LINEANUMERO ", _
                                      "Desconciliación Automática de Depósitos", "", _
                                      fecha, codBanco, cuenta, hastafecha, codUsuario, codEmpresa)
    End Function

    ''' <summary>
    ''' The body of the four automatic (des)reconciliations, in the transaction named transaccion:
    ''' the pairs of sqlPares with its parametros (columns campo, the debit's or deposit's code, and
    ''' CODOPERACION, LINEANUMERO, the statement line's); for each, sqlMovimiento on the debit or
    ''' deposit (@campo, @CODEMPRESA and, unless fechaConciliacion is Nothing, @FECHACONCILIACION) and
    ''' sqlDetalle on the line (@CODOPERACION, @LINEANUMERO); then one audit row movimiento for the
    ''' bank and account with nroOperacion and the count. False, rolled back, when there is no pair
    ''' or on an error (shown).
    ''' </summary>
    Private Function ConciliacionAutomatica(ByVal transaccion As String, ByVal sqlPares As String, ByVal parametros As SqlParameter(), _
                                            ByVal campo As String, ByVal sqlMovimiento As String, ByVal fechaConciliacion As String, _
                                            ByVal sqlDetalle As String, ByVal movimiento As String, ByVal nroOperacion As String, _
                                            ByVal fecha As String, ByVal codBanco As Long, ByVal cuenta As String, _
                                            ByVal hastafecha As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        Dim cont As Integer
        ' dtPares is filled before any update, so the pairs are fixed from the state at the start
        ' of the transaction, and the updates do not change which rows are processed.
        Dim dtPares As New DataTable
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, transaccion)
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            cmd.CommandText = sqlPares
            cmd.Parameters.Clear()
            ' The caller's parameter objects are attached for the pairs query and removed right
            ' after the fill. A SqlParameter can belong to only one collection at a time, and the
            ' updates add their own parameters.
            cmd.Parameters.AddRange(parametros)
            da = New SqlDataAdapter(cmd)
            ' The adapter runs cmd with its Transaction set, so the pairs are read inside the
            ' transaction.
            da.Fill(dtPares)
            cmd.Parameters.Clear()

            ' With no pairs nothing was written, so the transaction is rolled back and False
            ' returned; the Finally still closes the connection.
            If dtPares.Rows.Count = 0 Then
                myTrans.Rollback(transaccion)
                Return False
            End If

            For i = 0 To dtPares.Rows.Count - 1
                ' For each pair, the code column named by campo feeds the parameter of the same
                ' name: campo "CODDEBITO" gives @CODDEBITO, matching sqlMovimiento. @CODEMPRESA is
                ' added on every pass.
                cmd.CommandText = sqlMovimiento
                If Not fechaConciliacion Is Nothing Then
                    cmd.Parameters.AddWithValue("@FECHACONCILIACION", fechaConciliacion)
                End If
                cmd.Parameters.AddWithValue("@" & campo, dtPares.Rows(i).Item(campo))
                cmd.Parameters.AddWithValue("@CODEMPRESA", codEmpresa)
                cmd.ExecuteNonQuery()
                cmd.Parameters.Clear()

                ' The pair's statement line is then marked or released through sqlDetalle, using
                ' its CODOPERACION and LINEANUMERO.
                cmd.CommandText = sqlDetalle
                cmd.Parameters.AddWithValue("@CODOPERACION", dtPares.Rows(i).Item("CODOPERACION"))
                cmd.Parameters.AddWithValue("@LINEANUMERO", dtPares.Rows(i).Item("LINEANUMERO"))
                cmd.ExecuteNonQuery()
                cmd.Parameters.Clear()
                ' cont ends equal to the number of pairs and becomes the audit count.
                cont = cont + 1
            Next

            ' The bank is shown by the description looked up from codBanco; cuenta, nroOperacion,
            ' hastafecha and fecha go in as text, with the flags 1, 0, 0.
            auditoria.InsertarMovimiento(movimiento, _
                                         "", _
                                         "Banco = " & sentfuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", codBanco, codEmpresa) & " Cuenta = " & cuenta, _
                                         nroOperacion, _
                                         "", _
                                         "", _
                                         "", _
                                         "Hasta Fecha = " & hastafecha, _
                                         "Fecha Conciliación = " & fecha, _
                                         "", _
                                         "", _
                                         cont, _
                                         1, 0, 0, codUsuario, codEmpresa, _
                                         cmd)
            myTrans.Commit()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Try
                myTrans.Rollback(transaccion)
            Catch
                If Not myTrans.Connection Is Nothing Then
                    Return False
                End If
            End Try
            Return False
        Finally
            bd.Cerrar(cnn)
        End Try
    End Function

    ''' <summary>
    ''' Loads into the shared detordenpago table the payment orders of a supplier, currency and
    ''' company that still owe money at date fecha. Each row carries NROORDEN, CODMONEDA, CODCOMPRA
    ''' and the balance IMPORTE.
    ''' </summary>
    Public Function DsOrdenes(ByVal codProveedor As Long, ByVal codMoneda As Long, ByVal codEmpresa As Long, ByVal fecha As String) As DataTable
        detordenpago.Rows.Clear()
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        sql = ""
        ' The balance is the SALDOCUOTA of the purchase's FACTURAPAGAR instalments due on or
        ' before @FECHA, minus the IMPORTEPAGO already on cheque lines of the order. For example,
        ' instalments of 300 and 200 with 350 paid give 150. With 500 paid, the HAVING drops the
        ' order, since it keeps only balances above 0. The other columns are wrapped in MAX
        ' because of the grouping by NROORDEN.
        sql = " SELECT MAX(OP.NROORDEN) AS NROORDEN, MAX(OP.CODMONEDA) AS CODMONEDA, MAX(C.CODCOMPRA) AS CODCOMPRA, " & _
                " ISNULL((SELECT SUM(SALDOCUOTA) FROM FACTURAPAGAR WHERE CODCOMPRA = MAX(C.CODCOMPRA) AND FECHAVCTO <= CAST(@FECHA AS DATETIME)),0) " & _
                " - ISNULL((SELECT SUM(IMPORTEPAGO) FROM ORDENPAGOCHEQUE WHERE NROORDEN = OP.NROORDEN),0) AS IMPORTE " & _
                " FROM ORDENPAGO OP " & _
                " INNER JOIN COMPRAS C ON OP.CODCOMPRA = C.CODCOMPRA " & _
                " WHERE OP.CODEMPRESA = " & codEmpresa & " AND OP.CODPROVEEDOR  = " & codProveedor & _
                "  AND OP.CODMONEDA = " & codMoneda & " " & _
                "  GROUP BY OP.NROORDEN " & _
                " HAVING ISNULL((SELECT SUM(SALDOCUOTA) FROM FACTURAPAGAR WHERE CODCOMPRA = MAX(C.CODCOMPRA) AND FECHAVCTO <= CAST(@FECHA AS DATETIME)),0) " & _
                " - ISNULL((SELECT SUM(IMPORTEPAGO) FROM ORDENPAGOCHEQUE WHERE NROORDEN = OP.NROORDEN),0) > 0 "
        Try
            cmd = New SqlCommand(sql, cnn)
            ' @FECHA is text that SQL Server casts to DATETIME, so it must be in a form the
            ' server's date settings read.
            cmd.Parameters.AddWithValue("@FECHA", If(fecha, ""))
            da = New SqlDataAdapter(cmd)
            da.Fill(detordenpago)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            bd.Cerrar(cnn)
        End Try
        Return detordenpago
    End Function

    ''' <summary>
    ''' Deletes a debit's ORDENPAGOCHEQUE lines and marks it ANULADO = 1, in the transaction
    ''' "AnularCheque", then audits with today's date; the row stays in DEBITOS. The string
    ''' arguments only fill the audit text. Returns True when committed, or False after a shown
    ''' error.
    ''' </summary>
    Public Function Anular(ByVal codigo As Long, ByVal nroCheque As String, ByVal banco As String, _
                           ByVal cuenta As String, ByVal beneficiario As String, ByVal importe As String, _
                           ByVal vencimiento As String, ByVal moneda As String, ByVal cotizacion1 As String, _
                           ByVal cotizacion2 As String, ByVal codUsuario As Long, ByVal codEmpresa As Long) As Boolean
        Dim bd As New BD.ABD
        cnn = bd.Abrir
        myTrans = cnn.BeginTransaction(IsolationLevel.ReadCommitted, "AnularCheque")
        cmd.Connection = cnn
        cmd.Transaction = myTrans
        Try
            ' An annulled cheque pays no payment order: its lines go, as in SentTransferencia.Anular.
            cmd.CommandText = "DELETE FROM ORDENPAGOCHEQUE WHERE CODDEBITO = @CODDEBITO"
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@CODDEBITO", codigo)
            cmd.ExecuteNonQuery()
            ' Leaves cmd without parameters before it runs the UPDATE, whose code and company are
            ' written into the text, and before it is handed to the audit.
            cmd.Parameters.Clear()

            sql = ""
            sql = "UPDATE DEBITOS " & _
                    " SET ANULADO = 1 " & _
                    " WHERE CODDEBITO = " & codigo & " " & _
                    " AND CODEMPRESA = " & codEmpresa & " "
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
            ' Count 0 and flags 0, 1, 0, the same flags Modificar passes.
            auditoria.InsertarMovimiento("Anular Cheque", _
                                         "", _
                                         "Banco = " & banco & " Cuenta = " & cuenta, _
                                         nroCheque, _
                                         moneda, _
                                         cotizacion1, _
                                         cotizacion2, _
                                         "Vencimiento = " & vencimiento, _
                                         Today.ToShortDateString, _
                                         "", _
                                         importe, _
                                         0, 0, 1, 0, codUsuario, codEmpresa, cmd)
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
            bd.Cerrar(cnn)
        End Try
    End Function

End Class
