Imports System.Windows.Forms
Imports Xunit

' "Cambio de Ubicacion de Cheque" on company 79: cheque 3031 of account CTA3031 (bank B3031), kept
' in location U1, found by bank, account and number and moved to U2 through the screen's button.
Public Class CambioUbiChequeTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' Rows are deleted children first: audit rows, the cheque, and then the catalogues, accounts
    ''' and bank it refers to. The result is asserted, so a failed cleanup fails the test.
    ''' </summary>
    Private Sub Borrar()
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 79 DELETE FROM DEBITOS WHERE CODEMPRESA = 79 " &
            "DELETE FROM UBICACIONCHEQUE WHERE CODEMPRESA = 79 DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 79 DELETE FROM TIPODEBITO WHERE CODEMPRESA = 79 " &
            "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 79 DELETE FROM BANCO WHERE CODEMPRESA = 79"))
    End Sub

    <Fact>
    Public Sub El_cheque_pasa_a_la_ubicacion_elegida()
        ' Cleared before seeding so that rows left by an interrupted run do not collide with the
        ' fixed codes below.
        Borrar()
        Principal.EmpCodigo = 79
        ' The change runs as user 1 of company 79, the company every seeded row uses.
        Principal.UsuCodigo = 1
        Dim ventana As New CambioUbiCheque
        Try
            ' Cheque 3031 points at bank, account, debit type, cheque type and location 3031 (U1).
            ' U2 is code 3032, the value the row must hold after the change.
            Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (3031, 'B3031', 'BANCO 3031', 79) " &
                "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA3031', 'CUENTA 3031', 3031, 1, 79) " &
                "INSERT INTO TIPODEBITO (CODTIPODEBITO, NUMTIPODEBITO, DESTIPODEBITO, IMPRIMECHEQUE, CODEMPRESA) VALUES (3031, 'CH', 'CHEQUE', 1, 79) " &
                "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (3031, 'DIA', 'AL DIA', 79) " &
                "INSERT INTO UBICACIONCHEQUE (CODUBICACION, NUMUBICACION, DESUBICACION, CODEMPRESA) VALUES (3031, 'U1', 'CAJA FUERTE', 79) " &
                "INSERT INTO UBICACIONCHEQUE (CODUBICACION, NUMUBICACION, DESUBICACION, CODEMPRESA) VALUES (3032, 'U2', 'TESORERIA', 79) " &
                "INSERT INTO DEBITOS (CODDEBITO, CODEMPRESA, CODBANCO, NUMCUENTA, NUMBOLETA, FECHA, FECHAVENCIMIENTO, IMPORTE, COTIZACION1, COTIZACION2, NOMBREBENE, " &
                "CODTIPODEBITO, CODTIPOCHEQUE, CODUBICACION, DEBITADO, ANULADO) " &
                "VALUES (3031, 79, 3031, 'CTA3031', 3031, '05/03/2026', '05/03/2026', 150000, 1, 7300, 'JUAN PEREZ', 3031, 3031, 3031, 0, 0)"))
            ventana.Show()
            ' Bank, account and number are typed in that order. The cheque is looked up only once
            ' all three identify it.
            Escribir(ventana, "TextBox1", "B3031")
            Escribir(ventana, "TextBox2", "CTA3031")
            Escribir(ventana, "TextBox3", "3031")
            ' With the cheque found, the screen shows its beneficiary and its current location
            ' together with that location's description.
            Assert.Equal("JUAN PEREZ", Control(Of Label)(ventana, "Label9").Text)
            Assert.Equal("U1", Caja(ventana, "TextBox23").Text)
            Assert.Equal("CAJA FUERTE", Control(Of Label)(ventana, "Label30").Text)
            ' Typing a new location code looks up and shows its description before anything is
            ' saved.
            Escribir(ventana, "TextBox23", "U2")
            Assert.Equal("TESORERIA", Control(Of Label)(ventana, "Label30").Text)
            Dim preguntas As New List(Of String)
            ' Exactly one frmMensaje must appear while cmdAnular is pressed. The handler keeps its
            ' question and answers yes, and pressing cmdAnular is what saves the new location
            ' here.
            Assert.Equal(1, Respondiendo(Of frmMensaje)(Sub(m)
                                                            preguntas.Add(Control(Of Label)(m, "lblMensaje").Text)
                                                            Contestar(True)(m)
                                                        End Sub, Sub() Pulsar(ventana, "cmdAnular")))
            Assert.Equal({"Esta seguro de que desea modificar la ubicacion del cheque Nº 3031 ?"}, preguntas)
            ' Mensajes holds the MsgBox text that CierraMensajes closed: the confirmation after
            ' saving.
            Assert.Equal({"Ubicacion del Cheque Modificado"}, Mensajes)
            ' The stored row now holds 3032, U2's code, so the move reached the database and not
            ' just the screen.
            Assert.Equal("3032", f.ExecuteScalar("SELECT CODUBICACION FROM DEBITOS WHERE CODDEBITO = 3031"))
            ' The number box is emptied after saving, which readies the screen for the next
            ' cheque.
            Assert.Equal("", Caja(ventana, "TextBox3").Text)
        Finally
            ' The window is closed before Borrar so that it no longer holds the rows being
            ' deleted.
            ventana.Close()
            Borrar()
        End Try
    End Sub
End Class
