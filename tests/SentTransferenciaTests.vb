Imports Xunit

' Transfers and a cheque's life (SentTransferencia) as Transferencias and CambioUbiCheque call
' them, between two accounts of their own (banks 1321 and 1322).
Public Class SentTransferenciaTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly transferencias As New SentTransferencia.SentTransferencia

    ''' <summary>
    ''' Limpiar runs first so each seed starts with no rows left by an earlier run. One batch then
    ''' seeds two banks, 1321 and 1322, each with one account in currency 1. It also seeds a debit
    ''' type that does not print cheques (IMPRIMECHEQUE 0), a cheque type, a credit type, cheque
    ''' location 1321, a supplier, and payment order 1321 for 5000, which the cheque test pays.
    ''' </summary>
    Private Sub Sembrar()
        Limpiar()
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1321, 'B1321', 'BANCO 1321', 1) " & _
            "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (1322, 'B1322', 'BANCO 1322', 1) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1321, 1, 1, '1321-01', 'ORIGEN 1321') " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (1322, 1, 1, '1322-01', 'DESTINO 1322') " & _
            "INSERT INTO TIPODEBITO (CODTIPODEBITO, CODEMPRESA, DESTIPODEBITO, NUMTIPODEBITO, IMPRIMECHEQUE) VALUES (1321, 1, 'TRANSFERENCIA 1321', 'D1321', 0) " & _
            "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, CODEMPRESA, DESTIPOCHEQUE, NUMTIPOCHEQUE) VALUES (1321, 1, 'AL DIA 1321', 'C1321') " & _
            "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, CODEMPRESA, DESTIPOCREDITO, NUMTIPOCREDITO) VALUES (1321, 1, 'TRANSFERENCIA 1321', 'R1321') " & _
            "INSERT INTO UBICACIONCHEQUE (CODUBICACION, CODEMPRESA, DESUBICACION, NUMUBICACION) VALUES (1321, 1, 'CAJA FUERTE', 'U1321') " & _
            "INSERT INTO PROVEEDOR (CODPROVEEDOR, CODEMPRESA, NUMPROVEEDOR, NOMBRE, APELLIDO) VALUES (1321, 1, 'P1321', 'PROVEEDOR', 'DOS') " & _
            "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CODMONEDA, IMPORTE, FECORDEN) VALUES (1321, 1, 1321, 1, 5000, '01/12/2026')"))
    End Sub

    ''' <summary>
    ''' Movements, audit rows whose COMPROBANTE contains 1321, and order 1321's cheque link are
    ''' deleted before the reference rows they point at. Every test calls this in Finally, so the
    ''' rows go even when an assertion fails.
    ''' </summary>
    Private Sub Limpiar()
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE COMPROBANTE LIKE '%1321%' " & _
            "DELETE FROM ORDENPAGOCHEQUE WHERE NROORDEN = 1321 " & _
            "DELETE FROM DEBITOS WHERE CODBANCO IN (1321, 1322) " & _
            "DELETE FROM CREDITOS WHERE CODBANCO IN (1321, 1322) " & _
            "DELETE FROM BANCO WHERE CODBANCO IN (1321, 1322) " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO IN (1321, 1322) " & _
            "DELETE FROM TIPODEBITO WHERE CODTIPODEBITO = 1321 " & _
            "DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE = 1321 " & _
            "DELETE FROM TIPOCREDITO WHERE CODTIPOCREDITO = 1321 " & _
            "DELETE FROM UBICACIONCHEQUE WHERE CODUBICACION = 1321 " & _
            "DELETE FROM PROVEEDOR WHERE CODPROVEEDOR = 1321 " & _
            "DELETE FROM ORDENPAGO WHERE NROORDEN = 1321"))
    End Sub

    ' Transferencias' Grabar: from 1321-01 to 1322-01, both in guaraníes, with the dollar rate
    ' that Grabar reads from COTIZACION.
    Private Function Transferir(ByVal numero As String, ByVal importe As String, ByVal destino As String) As Boolean
        ' The first importe is the debit's amount and the second the credit's cash, so one value
        ' moves 250000 out of 1321-01 and into 1322-01. numero becomes the debit's NUMBOLETA
        ' (queried as 9001 below). destino becomes the credit's NUMDEPOSITO_CREDITO (9002).
        Return transferencias.Insertar(1321, "1321-01", 1321, 1321, "1", "1", 1322, "1322-01", "1", 1321, numero, "15/12/2026", importe, importe, 1, 1, 1, "7300", "1", destino)
    End Function

    ''' <summary>
    ''' One transfer writes a debit in bank 1321 and a credit in bank 1322. The debit row stores
    ''' CODCREDITO, and that credit code is the key the listing, detail, Modificar and Eliminar all
    ''' use for the pair.
    ''' </summary>
    <Fact>
    Public Sub Transferencia_debita_una_cuenta_y_acredita_otra_se_modifica_y_se_borra()
        Sembrar()
        Try
            Assert.True(Transferir("9001", "250000", "9002"))
            ' Reading CODCREDITO from the debit found by its slip number ties the two rows
            ' together without knowing the generated code.
            Dim cod = f.ExecuteScalar("SELECT CODCREDITO FROM DEBITOS WHERE CODBANCO = 1321 AND NUMBOLETA = 9001")
            ' Each CODCREDITO is turned to text because cod comes back from ExecuteScalar and
            ' Contains compares by equality.
            Assert.Contains(cod, transferencias.DsRecorrerCodigo(1).Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("CODCREDITO"))))
            ' The detail row joins both sides: _DEBITO columns come from account 1321-01 and
            ' _CREDITO columns from 1322-01.
            Dim fila = transferencias.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)
            Assert.Equal("1321-01", fila("NUMCUENTA_DEBITO"))
            Assert.Equal(250000D, CDec(fila("IMPORTE_DEBITO")))
            Assert.Equal("1322-01", fila("NUMCUENTA_CREDITO"))
            Assert.Equal(250000D, CDec(fila("EFECTIVO_CREDITO")))
            Assert.Equal("9002", CStr(fila("NUMDEPOSITO_CREDITO")))
            Assert.Equal("15/12/2026", fila("FECHA_CREDITO"))

            ' Modificar takes Insertar's arguments, then the credit code as Long to pick the
            ' transfer, then the new deposit number. Amounts, date and deposit number all change
            ' together on both sides, as the reads below show.
            Assert.True(transferencias.Modificar(1321, "1321-01", 1321, 1321, "1", "1", 1322, "1322-01", "1", 1321, "9001", "16/12/2026", "300000", "300000", 1, 1, 1, "7300", "1", CLng(cod), "9003"))
            fila = transferencias.DsRecorrerDescripcion(cod, 1).Tables(0).Rows(0)
            Assert.Equal(300000D, CDec(fila("IMPORTE_DEBITO")))
            Assert.Equal(300000D, CDec(fila("EFECTIVO_CREDITO")))
            Assert.Equal("9003", CStr(fila("NUMDEPOSITO_CREDITO")))
            Assert.Equal("16/12/2026", fila("FECHA_DEBITO"))

            ' Eliminar also starts from the credit code. Afterwards neither the debit in 1321 nor
            ' the credit in 1322 is left.
            Assert.True(transferencias.Eliminar(CLng(cod), 1321, "1321-01", 1321, 1321, "1", "1", 1322, "1322-01", "1", 1321, "9001", "16/12/2026", "300000", "300000", 1, 1, 1, "7300", "1"))
            Assert.Equal("0", f.CONTADOR("CODDEBITO", "DEBITOS", "CODBANCO = 1321"))
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOS", "CODBANCO = 1322"))
            ' LIKE '9001%' matches audit numbers that begin with the slip number. The round must
            ' leave exactly one insert, one modify and one delete row.
            Dim auditoria = "MOVIMIENTO = 'Transferencia' AND NUMERO LIKE '9001%' AND USUARIO = 'admin' AND "
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "INSERTAR = 1"))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "MODIFICAR = 1"))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", auditoria & "ELIMINAR = 1"))
            ' Mensajes, inherited from CierraMensajes, must stay empty through the whole round.
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    ''' <summary>
    ''' "doscientos" is passed as the debit's amount, so Insertar returns False after the credit has
    ''' already been written.
    ''' </summary>
    <Fact>
    Public Sub Transferencia_cuyo_debito_falla_no_deja_el_credito_ni_auditoria()
        Sembrar()
        Try
            ' The credit is written first; the debit's amount then fails.
            Assert.False(transferencias.Insertar(1321, "1321-01", 1321, 1321, "1", "1", 1322, "1322-01", "1", 1321, "9004", "15/12/2026", "doscientos", "200000", 1, 1, 1, "7300", "1", "9005"))
            ' The failure raises exactly one message. The next two counts show that the credit
            ' written first and any audit row were both undone with it.
            Assert.Single(Mensajes)
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOS", "CODBANCO = 1322"))
            Assert.Equal("0", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Transferencia' AND NUMERO LIKE '9004%'"))
        Finally
            Limpiar()
        End Try
    End Sub

    ''' <summary>
    ''' The cheque is issued through SentDebitos, paying order 1321 from a one-row grid. It is then
    ''' moved, marked printed and annulled through SentTransferencia.
    ''' </summary>
    <Fact>
    Public Sub Cheque_cambia_de_ubicacion_y_al_anularse_libera_su_orden_de_pago()
        Sembrar()
        Try
            ' The table mirrors the payment-order grid: order number, amount paid and order
            ' amount, with amounts as text in the grid's thousand-separated form ("5.000").
            Dim ordenes As New DataTable
            For Each columna In {"NRORDEN", "IMPORTEPAGO", "IMPORTE"}
                ordenes.Columns.Add(columna)
            Next
            ordenes.Rows.Add("1321", "5.000", "5.000")
            Assert.True(New SentDebitos.SentDebitos().Insertar(1321, "1321-01", 9101, 1321, "15/12/2026", "5000", "", "", "", "", "", "PROVEEDOR DOS", _
                                                               "1", "1", 1, 1, 1321, "15/12/2026", 0, ordenes, "1", 1, 0))
            ' CLng lets the cheque's code go into the SQL strings and into the Long parameters
            ' below.
            Dim cod = CLng(f.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE CODBANCO = 1321 AND NUMBOLETA = 9101"))

            ' CambioUbiCheque.
            Assert.True(transferencias.ModificarUbicacion(cod, "9101", "BANCO 1321", "1321-01", "PROVEEDOR DOS", "5000", "15/12/2026", "GUARANIES", "1", "1", 1, 1, "1321"))
            ' The last argument of ModificarUbicacion, "1321", is the seeded location, and it
            ' lands in DEBITOS.CODUBICACION.
            Assert.Equal("1321", f.ExecuteScalar("SELECT CODUBICACION FROM DEBITOS WHERE CODDEBITO = " & cod))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Modifica Ubicacion de Cheque' AND NUMERO = '9101'"))
            ' Marked as printed.
            Assert.True(transferencias.MarcaImpresion("1321-01", "9101", 1))
            ' MarcaImpresion finds the cheque by account number and cheque number, not by its
            ' code, and sets ESTADOIMPRESION to 1.
            Assert.Equal("1", f.ExecuteScalar("SELECT ESTADOIMPRESION FROM DEBITOS WHERE CODDEBITO = " & cod))

            ' Order 1321 reads 5000, the cheque's amount, before the cheque is annulled. It reads
            ' "0" afterwards, which is how the test sees the order freed.
            Assert.Equal(5000D, CDec(transferencias.SaldoOrdenPagoCheque(1321, 0, 1)))
            Assert.True(transferencias.Anular(cod, "9101", "BANCO 1321", "1321-01", "PROVEEDOR DOS", "5000", "15/12/2026", "GUARANIES", "1", "1", 1, 1))
            Assert.Equal("1", f.ExecuteScalar("SELECT ANULADO FROM DEBITOS WHERE CODDEBITO = " & cod))
            Assert.Equal("0", transferencias.SaldoOrdenPagoCheque(1321, 0, 1))
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Anular Cheque' AND NUMERO = '9101'"))
            Assert.Empty(Mensajes)
        Finally
            ' Limpiar also removes the debit issued by SentDebitos and its ORDENPAGOCHEQUE link.
            Limpiar()
        End Try
    End Sub
End Class
