Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' "Conciliación de Depósitos": the deposits of an account not yet reconciled up to a date are
' listed; a click on one marks it and, answering Yes, asks its reconciliation date; Procesar,
' confirmed, saves it. Company 79: bank B3021, account 3021-01, deposits 30211 and 30212.
Public Class ConciliacionCreditosTests
    Inherits ContestaMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Borrar()
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 79 DELETE FROM CREDITOS WHERE CODEMPRESA = 79 " &
            "DELETE FROM TIPOCREDITO WHERE CODEMPRESA = 79 DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 79 DELETE FROM BANCO WHERE CODEMPRESA = 79"))
    End Sub

    ''' <summary>
    ''' Reads the grid's rows from its DataSource; an unbound grid gives an empty array instead of
    ''' failing.
    ''' </summary>
    Private Function Lineas(ByVal ventana As Form) As DataRow()
        Dim tabla = CType(Control(Of DataGrid)(ventana, "dgDetalle").DataSource, DataTable)
        Return If(tabla Is Nothing, {}, tabla.Rows.Cast(Of DataRow)().ToArray())
    End Function

    <Fact>
    Public Sub El_deposito_marcado_queda_conciliado_en_la_fecha_ingresada()
        Borrar()
        Principal.EmpCodigo = 79
        Principal.UsuCodigo = 1
        Dim ventana As New ConciliacionCreditos
        Try
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (3021, 'B3021', 'BANCO 3021', 79) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('3021-01', 'CUENTA 3021', 3021, 1, 79) " &
                "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, NUMTIPOCREDITO, DESTIPOCREDITO, CODEMPRESA) VALUES (3021, 'DEP', 'DEPOSITO 3021', 79) " &
                "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, CODMONEDA, CODTIPOCREDITO, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO) " &
                "VALUES (3021, 79, 3021, '3021-01', 1, 3021, 30211, '10/12/2026', 400000, 100000) " &
                "INSERT INTO CREDITOS (CODCREDITO, CODEMPRESA, CODBANCO, NUMCUENTA, CODMONEDA, CODTIPOCREDITO, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO) " &
                "VALUES (3022, 79, 3021, '3021-01', 1, 3021, 30212, '11/12/2026', 0, 750000)"))
            ventana.Show()
            Escribir(ventana, "TextBox1", "B3021")
            Escribir(ventana, "TextBox2", "3021-01")
            Caja(ventana, "TextBox4").Text = "05/01/2027"
            ' The date 31/12/2026 covers both deposits, dated 10/12 and 11/12, so both are listed.
            Escribir(ventana, "TextBox3", "31/12/2026")
            ' The query sets no order, so the deposits are found by number.
            Assert.Equal({"30211", "30212"}, Lineas(ventana).Select(Function(r) CStr(r("NUMBOLETA"))).OrderBy(Function(n) n))
            ' This is deposit 30211's index in the grid's current order, since the query sets no
            ' order.
            Dim fila = Array.FindIndex(Lineas(ventana), Function(r) CStr(r("NUMBOLETA")) = "30211")
            ' A click on deposit 30211; its date is typed as the box asks it (ddmmyyyy).
            Dim grilla = Control(Of DataGrid)(ventana, "dgDetalle")
            ' Clicks the centre of a row's first cell by calling the protected OnMouseUp through
            ' reflection, with \ as integer division. It then answers the "Asignar Fecha
            ' Conciliacion" form, picked by its title, by typing into its single TextBox and
            ' clicking its AcceptButton. It returns how many such forms were answered.
            Dim marcar = Function(linea As Integer)
                             Dim celda = grilla.GetCellBounds(linea, 0)
                             Dim clic As New MouseEventArgs(MouseButtons.Left, 1, celda.X + celda.Width \ 2, celda.Y + celda.Height \ 2, 0)
                             Return Respondiendo(Of Form)(Sub(pregunta)
                                                             pregunta.Controls.OfType(Of TextBox)().Single().Text = "31122026"
                                                             pregunta.AcceptButton.PerformClick()
                                                         End Sub,
                                                         Sub() GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grilla, {clic}),
                                                         Function(d) d.Text = "Asignar Fecha Conciliacion")
                         End Function
            Assert.Equal(1, marcar(fila))
            ' The question asked before the date box is the one message collected.
            Assert.Equal({"¿Desea Actualizar Fecha de Conciliacion ?"}, Mensajes)
            ' The mark shows 31122026 as 31/12/2026 in FECHACONCILIACION1 before anything is
            ' saved.
            Assert.Equal("31/12/2026", Lineas(ventana)(fila)("FECHACONCILIACION1"))
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdGrabar")))
            Assert.Equal("Proceso realizado correctamente", Aviso(ventana))
            ' After saving, the list holds only 30212; deposit 30211 now has a date and drops out.
            Assert.Equal("30212", CStr(Assert.Single(Lineas(ventana))("NUMBOLETA")))
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM CREDITOS WHERE CODCREDITO = 3021 AND FECHACONCILIACION = '31/12/2026'"))
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM CREDITOS WHERE CODCREDITO = 3022 AND FECHACONCILIACION IS NULL"))
            ' One audit row names the bank description and the account, with DETALLE "1".
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 79 AND MOVIMIENTO = 'Conciliación de Depósitos' " &
                "AND COMPROBANTE = 'Banco = BANCO 3021 Cuenta = 3021-01' AND DETALLE = '1'"))
            ' Marked, then Cancelar: Procesar has nothing left to send.
            Assert.Equal(1, marcar(0))
            Pulsar(ventana, "cmdCancelar")
            ' With the mark cancelled, no confirm is shown and zero are answered.
            Assert.Equal(0, Respondiendo(Of frmMensaje)(Contestar(True), Sub() Pulsar(ventana, "cmdGrabar")))
            Assert.Equal("No Existen Depositos a Conciliar", Aviso(ventana))
            ' Deposit 30212 still has no date after Cancelar.
            Assert.Equal("1", f.ExecuteScalar("SELECT COUNT(*) FROM CREDITOS WHERE CODCREDITO = 3022 AND FECHACONCILIACION IS NULL"))
            ' Each of the two marks added one question.
            Assert.Equal(2, Mensajes.Count)
        Finally
            ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
