Imports System.Windows.Forms
Imports Xunit

' "Desconciliación de Depósitos": the deposits of an account reconciled in a date range are listed;
' the one searched by its number is marked and Procesar, confirmed, leaves it unreconciled. Company
' 79: bank B3011, account 3011-01, deposits 30111 and 30112 reconciled on 31/12/2026.
Public Class DesconciliacionCreditosTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Borrar()
        ' Audit rows go along with the rest of company 79's data, and rows that refer to others
        ' are deleted before those they refer to.
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 79 DELETE FROM CREDITOS WHERE CODEMPRESA = 79 " &
            "DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 79 DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 79 DELETE FROM BANCO WHERE CODEMPRESA = 79"))
    End Sub

    ''' <summary>
    ''' Returns the grid's rows, or an empty array when the grid has no DataTable yet, so callers
    ''' can still count the rows or call Single.
    ''' </summary>
    Private Function Lineas(ByVal ventana As Form) As DataRow()
        Dim tabla = CType(Control(Of DataGrid)(ventana, "dgDetalle").DataSource, DataTable)
        Return If(tabla Is Nothing, {}, tabla.Rows.Cast(Of DataRow)().ToArray())
    End Function

    <Fact>
    Public Sub El_deposito_buscado_queda_sin_conciliar()
        Borrar()
        Principal.EmpCodigo = 79
        Principal.UsuCodigo = 1
        ' Created before Try so that Finally can always close it.
        Dim ventana As New DesconciliacionCreditos
        Try
            ' Both deposits belong to the account and are reconciled at the end of the range.
            ' 30111 holds 400.000 in cheques plus 100.000 in cash; 30112 holds only 750.000 in
            ' cash.
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (3011, 'B3011', 'BANCO 3011', 79) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('3011-01', 'CUENTA 3011', 3011, 1, 79) " &
                "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (3011, 'DEP', 'DEPOSITO 3011', 79) " &
                "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, CODMONEDA, CODTIPOCREDITO, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO, FECHACONCILIACION) " &
                "VALUES (3011, 79, 3011, '3011-01', 1, 3011, 30111, '10/12/2026', 400000, 100000, '31/12/2026') " &
                "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, CODMONEDA, CODTIPOCREDITO, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO, FECHACONCILIACION) " &
                "VALUES (3012, 79, 3011, '3011-01', 1, 3011, 30112, '11/12/2026', 0, 750000, '31/12/2026')"))
            ventana.Show()
            ' Bank, account, from-date and to-date are each typed and left, and the grid is read
            ' only after the last one.
            Escribir(ventana, "TextBox1", "B3011")
            Escribir(ventana, "TextBox2", "3011-01")
            Escribir(ventana, "TextBox5", "01/12/2026")
            Escribir(ventana, "TextBox3", "31/12/2026")
            ' The rows are sorted because the grid's order is not what is tested.
            Assert.Equal({"30111", "30112"}, Lineas(ventana).Select(Function(r) CStr(r("NUMBOLETA"))).OrderBy(Function(n) n))
            ' Busqueda de Comprobante: the number typed and Enter.
            Caja(ventana, "TextBox4").Text = "30111"
            ' Enter in the search box marks the deposit whose number was typed.
            Tecla(ventana, "TextBox4", ChrW(13))
            ' Exactly one confirmation appears, and it is answered Yes.
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdGrabar")))
            Assert.Equal("Proceso realizado correctamente", Aviso(ventana))
            ' Processing reloads the grid, and only the unmarked deposit is still listed.
            Assert.Equal("30112", CStr(Assert.Single(Lineas(ventana))("NUMBOLETA")))
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM CREDITOS WHERE CODCREDITO = 3011 AND FECHACONCILIACION IS NULL"))
            ' The unmarked deposit keeps its reconciliation date.
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM CREDITOS WHERE CODCREDITO = 3012 AND FECHACONCILIACION = '31/12/2026'"))
            ' One audit row for the process, naming the bank's description and the account.
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 79 AND MOVIMIENTO = 'Desconciliación de Depósitos' " &
                "AND COMPROBANTE = 'Banco = BANCO 3011 Cuenta = 3011-01' AND DETALLE = '1'"))
            ' Marked, then Cancelar: Procesar has nothing left to send.
            Caja(ventana, "TextBox4").Text = "30112"
            Tecla(ventana, "TextBox4", ChrW(13))
            ' Focus moves to the button first, as a click would move it, before Cancelar runs.
            Control(Of Button)(ventana, "cmdCancelar").Focus()
            Pulsar(ventana, "cmdCancelar")
            ' With nothing marked, no confirmation opens, so zero dialogs are answered and 30112
            ' stays reconciled.
            Assert.Equal(0, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdGrabar")))
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM CREDITOS WHERE CODCREDITO = 3012 AND FECHACONCILIACION = '31/12/2026'"))
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
