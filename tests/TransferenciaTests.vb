Imports System.Windows.Forms
Imports Xunit

' The "Transferencias Bancarias" screen: a transfer debits one account and credits another
' (through SentTransferencia), on accounts of company 82 (banks 2201 and 2202).
Public Class TransferenciaTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    ''' <summary>
    ''' The screen under test is kept in a field so that C and Aviso can find its controls, and
    ''' Limpiar can close it before deleting rows.
    ''' </summary>
    Private pantalla As Transferencia

    Private Sub Sembrar()
        Limpiar()
        ' Seeds two banks of company 82 with one account each, both in currency 2201 with no
        ' decimals, plus the debit, cheque and credit types whose codes Abrir_y_grabar places in
        ' the boxes' Tag. The inserts go as one batch, whose result must be True.
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2201, 'B2201', 'BANCO 2201', 82) " & _
            "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2202, 'B2202', 'BANCO 2202', 82) " & _
            "INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, DECIMALES) VALUES (2201, 82, '2201', 'GUARANIES 2201', 0) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (2201, 82, 2201, '2201-01', 'ORIGEN 2201') " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (2202, 82, 2201, '2202-01', 'DESTINO 2202') " & _
            "INSERT INTO TIPODEBITO (CODTIPODEBITO, CODEMPRESA, DESTIPODEBITO, NUMTIPODEBITO, IMPRIMECHEQUE) VALUES (2201, 82, 'TRANSFERENCIA 2201', 'D2201', 0) " & _
            "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, CODEMPRESA, DESTIPOCHEQUE, NUMTIPOCHEQUE) VALUES (2201, 82, 'AL DIA 2201', 'C2201') " & _
            "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, CODEMPRESA, DESTIPOCREDITO, NUMTIPOCREDITO) VALUES (2201, 82, 'TRANSFERENCIA 2201', 'R2201') "))
        ' The screen opened afterwards runs with these Principal values: company 82, user 1,
        ' branch 1.
        Principal.EmpCodigo = 82
        Principal.UsuCodigo = 1
        Principal.SucCodigo = 1
    End Sub

    Private Sub Limpiar()
        ' Closes a screen still open, then deletes what the tests can leave in company 82 or under
        ' codes 2201 and 2202. This includes audit rows of transfers numbered from 22, so Sembrar
        ' does not meet rows from an earlier run.
        If pantalla IsNot Nothing AndAlso Not pantalla.IsDisposed Then pantalla.Close()
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE MOVIMIENTO = 'Transferencia' AND NUMERO LIKE '22%' " & _
            "DELETE FROM MOVIASIENTOMOVI WHERE CODEMPRESA = 82 " & _
            "DELETE FROM PLANILLA WHERE CODPLANILLA = 2201 " & _
            "DELETE FROM PLANILLADETALLE WHERE CODPLANILLA = 2201 " & _
            "DELETE FROM DEBITOS WHERE CODEMPRESA = 82 " & _
            "DELETE FROM CREDITOS WHERE CODEMPRESA = 82 " & _
            "DELETE FROM BANCO WHERE CODBANCO IN (2201, 2202) " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO IN (2201, 2202) " & _
            "DELETE FROM TIPODEBITO WHERE CODTIPODEBITO = 2201 " & _
            "DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE = 2201 " & _
            "DELETE FROM TIPOCREDITO WHERE CODTIPOCREDITO = 2201 " & _
            "DELETE FROM MONEDA WHERE CODMONEDA = 2201"))
    End Sub

    Private Function C(ByVal nombre As String) As Object
        ' Returns the first control with that name anywhere in the screen's tree. It is returned
        ' as Object so that members of custom controls, such as WinPopupMensaje, are reached late
        ' bound. A name that is not found makes (0) throw IndexOutOfRangeException.
        Return pantalla.Controls.Find(nombre, True)(0)
    End Function

    Private Function Aviso() As String
        Return C("WinPopup1").WinPopupMensaje
    End Function

    ' The screen opened as the menu opens it, and a new transfer typed in and saved: the codes
    ' where the searches ("*") leave them, in the boxes' Tag.
    Private Sub Abrir_y_grabar()
        ' Each call builds a new screen, which Limpiar closes later.
        pantalla = New Transferencia
        pantalla.Show()
        C("cmdNuevo").PerformClick()
        C("TextBox14").Tag = 2201 : C("TextBox14").Text = "B2201"
        C("TextBox5").Text = "2201-01"
        C("TextBox2").Tag = 2201 : C("TextBox2").Text = "D2201"
        C("TextBox15").Tag = 2201 : C("TextBox15").Text = "C2201"
        C("TextBox7").Tag = 2201
        C("TxtMoneda2").Text = "1"
        ' TextBox3 carries the debit's slip number 2201, which the test later finds as NUMBOLETA.
        ' TextBox8 carries the deposit number, later read as NUMDEPOSITO.
        C("TextBox3").Text = "2201"
        C("Fecha1").Text = "15/12/2026"
        ' The debit amount in TxtMoneda1 and the credit amount in TxtMoneda3 are equal, 250000
        ' each, as the two rows are checked to hold.
        C("TxtMoneda1").Text = "250000"
        C("TextBox9").Tag = 2202 : C("TextBox9").Text = "B2202"
        C("TextBox6").Text = "2202-01"
        C("TextBox16").Tag = 2201
        C("TextBox4").Tag = 2201 : C("TextBox4").Text = "R2201"
        C("TxtMoneda4").Text = "1"
        C("TextBox8").Text = "2202"
        C("TxtMoneda3").Text = "250000"
        C("cmdGrabar").PerformClick()
        Assert.Equal("Registro guardado correctamente", Aviso())
    End Sub

    <Fact>
    Public Sub Transferencia_se_graba_se_modifica_y_se_elimina_desde_la_pantalla()
        Sembrar()
        Try
            Abrir_y_grabar()
            ' The debit row holds the code of its paired credit in CODCREDITO. That single value
            ' then finds both rows, and it is what TextBox1 shows after saving.
            Dim cod = f.ExecuteScalar("SELECT CODCREDITO FROM DEBITOS WHERE CODBANCO = 2201 AND NUMBOLETA = 2201")
            Assert.Equal("250000", f.ExecuteScalar("SELECT CAST(IMPORTE AS INT) FROM DEBITOS WHERE CODCREDITO = " & cod))
            Assert.Equal("2202-01", f.ExecuteScalar("SELECT NUMCUENTA FROM CREDITOS WHERE CODCREDITO = " & cod))
            Assert.Equal("250000", f.ExecuteScalar("SELECT CAST(EFECTIVO AS INT) FROM CREDITOS WHERE CODCREDITO = " & cod))
            ' The screen then shows the transfer saved.
            Assert.Equal(cod, C("TextBox1").Text)
            Assert.Equal("DESTINO 2202", C("Label23").Text)
            ' The currency has no decimals, so 250000 is redisplayed with "." for thousands and a
            ' bare trailing ",".
            Assert.Equal("250.000,", C("TxtMoneda1").Text)

            C("cmdModificar").PerformClick()
            ' This caption is how modify mode shows. The blocked cases below check that it stays
            ' "&Grabar".
            Assert.Equal("&Grabar Mod.", C("cmdGrabar").Text)
            C("TxtMoneda1").Text = "300000"
            C("TxtMoneda3").Text = "300000"
            ' Changing the deposit number shows that the credit row is rewritten too, not only the
            ' two amounts.
            C("TextBox8").Text = "2203"
            C("cmdGrabar").PerformClick()
            Assert.Equal("Registro Modificado", Aviso())
            Assert.Equal("300000", f.ExecuteScalar("SELECT CAST(IMPORTE AS INT) FROM DEBITOS WHERE CODCREDITO = " & cod))
            Assert.Equal("300000", f.ExecuteScalar("SELECT CAST(EFECTIVO AS INT) FROM CREDITOS WHERE CODCREDITO = " & cod))
            Assert.Equal("2203", f.ExecuteScalar("SELECT NUMDEPOSITO FROM CREDITOS WHERE CODCREDITO = " & cod))

            ' The confirmation that Eliminar asks, answered Yes.
            Respondiendo(Of frmMensaje)(Contestar(True), Sub() C("cmdEliminar").PerformClick())
            Assert.Equal("Registro Eliminado", Aviso())
            ' The delete removes both the debit and its paired credit.
            Assert.Equal("0", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 82"))
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOS", "CODEMPRESA = 82"))
            Assert.Empty(Mensajes)
        Finally
            ' Limpiar also closes the screen here, so a failed assertion leaves no window open for
            ' the next test.
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Transferencia_ya_pasada_a_Contabilidad_no_se_modifica_ni_se_elimina()
        Sembrar()
        Try
            Abrir_y_grabar()
            Dim debito = f.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE CODBANCO = 2201")
            ' A MOVIASIENTOMOVI row for the debit is all that marks it as integrated into
            ' accounting. Both modify and delete then refuse.
            Assert.True(f.Insertar("INSERT INTO MOVIASIENTOMOVI (CODDEBITO, CODEMPRESA) VALUES (" & debito & ", 82)"))

            C("cmdModificar").PerformClick()
            Assert.Equal("Este movimiento ya fue integrado a la Contabilidad!", Aviso())
            ' The caption is unchanged, so the screen never entered modify mode.
            Assert.Equal("&Grabar", C("cmdGrabar").Text)
            C("cmdEliminar").PerformClick()
            Assert.Equal("Este movimiento ya fue integrado a la Contabilidad!", Aviso())
            ' After the refused delete, the debit is still there.
            Assert.Equal("1", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 82"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Transferencia_cuyo_debito_esta_en_una_planilla_de_pagos_no_se_modifica_ni_se_elimina()
        Sembrar()
        Try
            ' Deposits and debits are numbered apart: a deposit recorded before gives the
            ' transfer's credit a code that no debit has.
            Assert.True(f.Insertar("INSERT INTO CREDITOS (CODCREDITO, CODBANCO, CODEMPRESA, NUMCUENTA, EFECTIVO) " & _
                "SELECT MAX(CODIGO) + 10, 2202, 82, '2202-01', 1000 FROM (SELECT CODDEBITO AS CODIGO FROM DEBITOS UNION SELECT CODCREDITO FROM CREDITOS UNION SELECT 0) T"))
            Abrir_y_grabar()
            ' The debit is tied to payment sheet 2201 through CODPLANILLA, with a PLANILLADETALLE
            ' row for the same supplier. The refusals quote the number 2201.
            Assert.True(f.Insertar("UPDATE DEBITOS SET CODPLANILLA = 2201, CODPROVEEDOR = 2201 WHERE CODBANCO = 2201 " & _
                "INSERT INTO PLANILLA (CODPLANILLA, NUMPLANILLA) VALUES (2201, '2201') " & _
                "INSERT INTO PLANILLADETALLE (CODPLANILLA, CODPROVEEDOR) VALUES (2201, 2201)"))

            C("cmdModificar").PerformClick()
            Assert.Equal("No puede modificar este cheque porque esta asociado a la Planilla de Pagos Nº 2201.", Aviso())
            Assert.Equal("&Grabar", C("cmdGrabar").Text)
            ' Delete is refused like modify, with wording for a cheque, and the debit stays.
            C("cmdEliminar").PerformClick()
            Assert.Equal("No puede eliminar este cheque porque esta asociado a la Planilla de Pagos Nº 2201.", Aviso())
            Assert.Equal("1", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 82"))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
