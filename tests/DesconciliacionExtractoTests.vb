Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' Desconciliación de Extracto: the deposits that the automatic reconciliation matched with the
' lines of an imported statement are unreconciled line by line, on a bank, account, deposit type
' and statement of their own (codes 2701, company 87).
Public Class DesconciliacionExtractoTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    Private Sub Limpiar()
        ' The audit match on 2701 catches the Comprobante text that names BANCO 2701. Detail lines
        ' are deleted before IMPORTARDATOS because the subquery needs those header rows to find
        ' them.
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE COMPROBANTE LIKE '%2701%' " & _
            "DELETE FROM IMPORTARDATOSDETALLE WHERE CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 2701) " & _
            "DELETE FROM IMPORTARDATOS WHERE CODBANCO = 2701 " & _
            "DELETE FROM CREDITOS WHERE CODBANCO = 2701 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 2701 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 2701 " & _
            "DELETE FROM TIPOCREDITO WHERE CODTIPOCREDITO = 2701"))
    End Sub

    ' Two deposits, a statement imported as PlanillaOrdenTrabajoExcel2 saves it (Orden.Insertar)
    ' with a line for each, and ConciliacionAutomatica's pass that matches them.
    Private Sub Sembrar()
        Limpiar()
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2701, 'B2701', 'BANCO 2701', 87) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (2701, 87, 1, '2701-01', 'CUENTA 2701') " & _
            "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, CODEMPRESA, DESTIPOCREDITO, NUMTIPOCREDITO) VALUES (2701, 87, 'DEPOSITO 2701', 'R2701') " & _
            "INSERT INTO CREDITOS (CODCREDITO, CODBANCO, CODEMPRESA, CODMONEDA, CODTIPOCREDITO, NUMCUENTA, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO, DETALLE) " & _
            "VALUES (2701, 2701, 87, 1, 2701, '2701-01', 27011, '10/12/2026', 1000000, 500000, 'CAJA 2701') " & _
            "INSERT INTO CREDITOS (CODCREDITO, CODBANCO, CODEMPRESA, CODMONEDA, CODTIPOCREDITO, NUMCUENTA, NUMDEPOSITO, FECHA, IMPORTE, EFECTIVO, DETALLE) " & _
            "VALUES (2702, 2701, 87, 1, 2701, '2701-01', 27012, '11/12/2026', 0, 750000, 'CAJA 2702')"))
        ' fecha_mov is typed as Date. The other columns are added by name alone, so they are
        ' strings and the amounts go in as text.
        Dim lineas As New DataTable
        lineas.Columns.Add("fecha_mov", GetType(Date))
        For Each columna In {"comprobante", "tipo_mov", "importeC", "importeD"}
            lineas.Columns.Add(columna)
        Next
        ' VB date literals read month/day/year. Each line's credit equals its deposit's cheques
        ' plus cash: 1.000.000 + 500.000 = 1.500.000 for 27011, and 0 + 750.000 for 27012.
        lineas.Rows.Add(#12/12/2026#, "27011", "DEPOSITO", "1500000", "")
        lineas.Rows.Add(#12/14/2026#, "27012", "DEPOSITO", "750000", "")
        Assert.True(New SentOTFennobex.Orden().Insertar(87, 1, 2701, "2701-01", "OP2701", "31/12/2026", lineas))
        ' Run with the same bank, account, range and operation name the statement was saved under,
        ' so that both deposits and both lines end up matched.
        Assert.True(New SentDebitos.SentDebitos().ConciliarCreditos_Automatico("31/12/2026", 2701, "2701-01", "31/12/2026", 1, 87, _
            " AND C.CODBANCO = 2701 AND C.NUMCUENTA = '2701-01' AND C.FECHA BETWEEN '01/12/2026' AND '31/12/2026' AND C.FECHACONCILIACION IS NULL ", _
            "CODBANCO = 2701 AND NUMCUENTA = '2701-01' AND FECHA = '31/12/2026' ", _
            " C1.CODBANCO = 2701 AND C1.NUMCUENTA = '2701-01' AND C1.FECHA BETWEEN '01/12/2026' AND '31/12/2026'", "OP2701"))
        ' Both deposits being reconciled is the starting state that each test depends on.
        Assert.Equal("2", f.CONTADOR("CODCREDITO", "CREDITOS", "CODBANCO = 2701 AND FECHACONCILIACION IS NOT NULL"))
    End Sub

    Private Shared Function Hijo(ByVal ventana As Form, ByVal nombre As String) As Control
        ' Also searches nested containers; index 0 throws if no control has that name.
        Return ventana.Controls.Find(nombre, True)(0)
    End Function

    ' Types into a box and leaves it, which runs its Validated handler.
    Private Shared Sub Escribir(ByVal ventana As Form, ByVal nombre As String, ByVal texto As String)
        Dim caja = Hijo(ventana, nombre)
        caja.Text = texto
        ' OnValidated is protected, so reflection raises the Validated event without moving focus.
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(caja, {EventArgs.Empty})
    End Sub

    ' The search and dates as the user fills them; leaving Hasta Fecha loads the grid.
    Private Shared Function Abrir() As DesconciliacionExtracto
        Principal.EmpCodigo = 87
        Principal.UsuCodigo = 1
        Dim ventana As New DesconciliacionExtracto
        ventana.Show()
        Escribir(ventana, "TextBox1", "B2701")
        Escribir(ventana, "TextBox2", "2701-01")
        ' The two other dates are set without validation. Only leaving TextBox3 runs the handler
        ' that fills the grid, so that box goes last.
        Hijo(ventana, "TextBox6").Text = "01/12/2026"
        Hijo(ventana, "TextBox4").Text = "15/01/2027"
        Escribir(ventana, "TextBox3", "31/12/2026")
        Return ventana
    End Function

    ' Presses Procesar; a frmMensaje it opens is answered Sí (Enter). Returns its question.
    Private Shared Function Procesar(ByVal ventana As Form) As String
        ' Stays Nothing when no dialog opens, which the test with no marked lines relies on.
        Dim pregunta As String = Nothing
        Respondiendo(Of frmMensaje)(Sub(dialogo)
                                        pregunta = Hijo(dialogo, "lblMensaje").Text
                                        ' Contestar(True) returns a handler, which is applied here
                                        ' to the dialog.
                                        Contestar(True)(dialogo)
                                    End Sub, Sub() CType(Hijo(ventana, "cmdGrabar"), Button).PerformClick())
        Return pregunta
    End Function

    Private Shared Function Lineas(ByVal ventana As Form) As DataTable
        Return CType(CType(Hijo(ventana, "dgDetalle"), DataGrid).DataSource, DataTable)
    End Function

    <Fact>
    Public Sub La_linea_marcada_y_su_deposito_vuelven_a_quedar_sin_conciliar_con_su_auditoria()
        Sembrar()
        Try
            Using ventana = Abrir()
                Dim grilla = Lineas(ventana)
                ' Both matched lines are listed, 27011 first.
                Assert.Equal({"27011", "27012"}, grilla.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("COMPROBANTENRO"))))
                Assert.Equal("DEPOSITO 2701", grilla.Rows(0)("TIPOCREDITO"))
                Assert.Equal("GUARANIES", grilla.Rows(0)("MONEDA"))
                ' Each line shows the reconciliation date that the automatic pass wrote.
                Assert.Equal("31/12/2026", grilla.Rows(0)("FECHACONCILIACION1"))
                ' The voucher searched (Busqueda Comprobante, Enter) marks its line.
                Dim busqueda = Hijo(ventana, "TextBox5")
                busqueda.Text = "27011"
                ' OnKeyPress is protected; raising it with Enter (13) runs the search just as a
                ' key press in the box would.
                GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(busqueda, {New KeyPressEventArgs(ChrW(13))})
                Assert.Equal("Está seguro de realizar este proceso?", Procesar(ventana))
                ' Read late-bound through CObj, so WinPopupMensaje is resolved at run time.
                Assert.Equal("Proceso realizado correctamente", CObj(Hijo(ventana, "WinPopup1")).WinPopupMensaje)
                ' Reloaded: only the line still matched.
                Assert.Equal("27012", CStr(Assert.Single(Lineas(ventana).Rows.Cast(Of DataRow)())("COMPROBANTENRO")))
            End Using
            ' Both sides as the automatic reconciliation's undo leaves them; the other pair untouched.
            Assert.Equal("1", f.CONTADOR("CODCREDITO", "CREDITOS", "CODCREDITO = 2701 AND FECHACONCILIACION IS NULL"))
            ' The unmarked pair is unchanged: deposit 2702 keeps its reconciliation date.
            Assert.Equal("1", f.CONTADOR("CODCREDITO", "CREDITOS", "CODCREDITO = 2702 AND FECHACONCILIACION = '31/12/2026'"))
            Dim operacion = "CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 2701)"
            ' The marked line's REALIZADO goes back to NULL, while the other line's stays 1.
            Assert.Equal("1", f.CONTADOR("LINEANUMERO", "IMPORTARDATOSDETALLE", operacion & " AND COMPROBANTENRO = '27011' AND REALIZADO IS NULL"))
            Assert.Equal("1", f.CONTADOR("LINEANUMERO", "IMPORTARDATOSDETALLE", operacion & " AND COMPROBANTENRO = '27012' AND REALIZADO = 1"))
            ' One audit row, carrying the to-date text in FECHAMOVIMIENTO and the screen's name as
            ' the movement.
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Desconciliación de Extracto' AND COMPROBANTE = 'Banco = BANCO 2701 Cuenta = 2701-01' " & _
                "AND FECHAMOVIMIENTO = 'Hasta Fecha = 31/12/2026' AND DETALLE = '1' AND EMPRESA = 87"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_lineas_marcadas_avisa_sin_preguntar_y_no_desconcilia()
        Sembrar()
        Try
            Using ventana = Abrir()
                ' Both lines are loaded, but none is marked.
                Assert.Equal(2, Lineas(ventana).Rows.Count)
                ' Null here means no confirmation was asked.
                Assert.Null(Procesar(ventana))
                Assert.Equal("No ha seleccionado ningun Depósito", CObj(Hijo(ventana, "WinPopup1")).WinPopupMensaje)
            End Using
            ' Both deposits, both lines and the audit table are still as Sembrar left them.
            Assert.Equal("2", f.CONTADOR("CODCREDITO", "CREDITOS", "CODBANCO = 2701 AND FECHACONCILIACION IS NOT NULL"))
            Assert.Equal("2", f.CONTADOR("LINEANUMERO", "IMPORTARDATOSDETALLE", "CODOPERACION IN (SELECT CODOPERACION FROM IMPORTARDATOS WHERE CODBANCO = 2701) AND REALIZADO = 1"))
            Assert.Equal("0", f.CONTADOR("CODIGO", "AUDITORIAMOVIMIENTOS", "MOVIMIENTO = 'Desconciliación de Extracto' AND COMPROBANTE LIKE '%2701%'"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
