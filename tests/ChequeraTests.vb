Imports System.Windows.Forms
Imports Xunit

' Movimientos › Chequera and › Formato de Cheque, opened from the menu by admin in company 1, on
' the accounts CTA3701 and CTA3702 of bank B37 and the cheque types D37 and F37: the chequebooks
' of both accounts saved, one modified, the other deleted, an account left empty refused; and the
' layout set for a chequebook line is the one the cheque print reads.
Public Class ChequeraTests
    Inherits CierraMensajes
    Implements IDisposable

    Private ReadOnly f As New Funcion.Funcion

    ''' <summary>
    ''' xUnit builds a new instance for each fact, so this seeding and the cleanup in Terminar run
    ''' around every test. Limpiar runs first to remove leftovers of an interrupted run.
    ''' </summary>
    Public Sub New()
        Limpiar()
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (3700, 'B37', 'BANCO TREINTA Y SIETE', 1) " &
                               "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA3701', 'CUENTA UNO', 3700, 1, 1) " &
                               "INSERT INTO CUENTABANCARIA (NUMCUENTA, DESCRIPCION, CODBANCO, CODMONEDA, CODEMPRESA) VALUES ('CTA3702', 'CUENTA DOS', 3700, 1, 1) " &
                               "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (3700, 'D37', 'AL DIA', 1) " &
                               "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, NUMTIPOCHEQUE, DESTIPOCHEQUE, CODEMPRESA) VALUES (3701, 'F37', 'DIFERIDO', 1)"))
        ' Company 1 and user 1, matching CODEMPRESA 1 on every seeded row.
        Principal.EmpCodigo = 1
        Principal.UsuCodigo = 1
    End Sub

    ''' <summary>
    ''' Implements IDisposable.Dispose again for this class. It cleans the rows and then calls
    ''' MyBase.Dispose so that CierraMensajes' timer is still stopped.
    ''' </summary>
    Private Sub Terminar() Implements IDisposable.Dispose
        Limpiar()
        MyBase.Dispose()
    End Sub

    Private Sub Limpiar()
        ' Chequebooks are deleted before the accounts and bank they refer to. The audit rows are
        ' matched by the prefix of the accounts in NUMCODIGO. The result is not asserted, so it
        ' also runs when nothing is left.
        f.Insertar("DELETE FROM CHEQUERA WHERE CODBANCO = 3700 DELETE FROM CUENTABANCARIA WHERE CODBANCO = 3700 " &
                   "DELETE FROM BANCO WHERE CODBANCO = 3700 DELETE FROM TIPOCHEQUE WHERE CODTIPOCHEQUE IN (3700, 3701) " &
                   "DELETE FROM AUDITORIATABLAS WHERE TABLA = 'Chequera' AND NUMCODIGO LIKE ' Cuenta = CTA37%'")
    End Sub

    ' The screen the menu entry opens in the main window.
    Private Function Abrir(Of T As Form)(ByVal mdi As MDIBancos, ByVal entrada As String) As T
        ' The main window is shown before its menu is used. Assert.Single requires exactly one MDI
        ' child, and IsType checks it and returns it typed as T.
        mdi.Show()
        ElegirEnElMenu(mdi, entrada)
        Return Assert.IsType(Of T)(Assert.Single(mdi.MdiChildren))
    End Function

    ' Types each value into its column of the grid's line, as the user does: the cell made current,
    ' edited and left.
    Private Sub Linea(ByVal ventana As Form, ByVal fila As Integer, ByVal ParamArray valores() As String)
        Dim grilla = Control(Of DataGridView)(ventana, "dgChequera")
        ' The values come in pairs, a column name and then its text, hence Step 2. An odd count
        ' would index past the end.
        For i As Integer = 0 To valores.Length - 1 Step 2
            grilla.CurrentCell = grilla.Rows(fila).Cells(valores(i))
            ' The text goes through the editing control, and EndEdit commits it to the cell, as
            ' leaving the cell would for a user.
            grilla.BeginEdit(True)
            grilla.EditingControl.Text = valores(i + 1)
            grilla.EndEdit()
        Next
    End Sub

    ' Range and last number of the account's D37 chequebook, as CHEQUERA holds them.
    Private Function Rango(ByVal cuenta As String) As String
        ' Gives "RANGO1-RANGO2 ULTIMONUMERO", for example "1001-1050 1000", for the D37 type only.
        ' The tests expect "" when the account has no such row.
        Return f.ExecuteScalar("SELECT CAST(RANGO1 AS VARCHAR) + '-' + CAST(RANGO2 AS VARCHAR) + ' ' + CAST(ULTIMONUMERO AS VARCHAR) " &
                               "FROM CHEQUERA WHERE CODBANCO = 3700 AND CODTIPOCHEQUE = 3700 AND CODEMPRESA = 1 AND NUMCUENTA = '" & cuenta & "'")
    End Function

    <Fact>
    Public Sub Chequera_graba_dos_modifica_una_elimina_otra_y_rechaza_la_cuenta_vacia()
        Using mdi As New MDIBancos
            Dim ventana = Abrir(Of Chequera)(mdi, "ChequeraToolStripMenuItem")
            ' The first save has only the bank filled in, so it must be refused with the
            ' blank-account notice.
            Pulsar(ventana, "cmdNuevo")
            Escribir(ventana, "TextBox1", "B37")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("La Cuenta no puede quedar en blanco", Aviso(ventana))
            ' Typing "*" in the account box must open exactly one BuscadoresGrilla, in which
            ' Elegir picks CTA3701. The label then shows that account's description.
            Assert.Equal(1, Respondiendo(Of BuscadoresGrilla)(Elegir("CTA3701"), Sub() Tecla(ventana, "TextBox2", "*"c)))
            Assert.Equal("CUENTA UNO", Control(ventana, "Label5").Text)
            ' D37 chequebook for CTA3701: numbers 1001 to 1050, with 1000 as the last used.
            Linea(ventana, 0, "NUMTIPOCHEQUE", "D37", "RANGO1", "1001", "RANGO2", "1050", "ULTIMONUMERO", "1000")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro guardado correctamente", Aviso(ventana))
            Pulsar(ventana, "cmdNuevo")
            Escribir(ventana, "TextBox1", "B37")
            ' The second account is typed instead of looked up, which checks that typing also
            ' loads it.
            Escribir(ventana, "TextBox2", "CTA3702")
            Linea(ventana, 0, "NUMTIPOCHEQUE", "D37", "RANGO1", "2001", "RANGO2", "2050", "ULTIMONUMERO", "2000")
            Pulsar(ventana, "cmdGrabar")
            ' The account stays on screen after saving, so cmdModificar below acts on CTA3702.
            Assert.Equal("CTA3702", Caja(ventana, "TextBox2").Text)

            Pulsar(ventana, "cmdModificar")
            ' Only the last number changes, to 2010. CTA3701's row must stay as it was saved.
            Linea(ventana, 0, "ULTIMONUMERO", "2010")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", Aviso(ventana))
            Assert.Equal("1001-1050 1000", Rango("CTA3701"))
            Assert.Equal("2001-2050 2010", Rango("CTA3702"))

            Escribir(ventana, "TextBox2", "CTA3701")
            ' Typing CTA3701 loads that account, and cmdEliminar must ask exactly this one
            ' question, answered yes by ContestandoSi.
            Assert.Equal({"Esta seguro de eliminar la Chequera de la cuenta CTA3701?"}, ContestandoSi(Sub() Pulsar(ventana, "cmdEliminar")))
            Assert.Equal("Registro Eliminado", Aviso(ventana))
            ' Only CTA3701's chequebook is gone. CTA3702 keeps its modified last number.
            Assert.Equal("", Rango("CTA3701"))
            Assert.Equal("2001-2050 2010", Rango("CTA3702"))
            mdi.Close()
        End Using
        ' No MsgBox error from the data classes was closed during the whole flow.
        Assert.Empty(Mensajes)
    End Sub

    <Fact>
    Public Sub Formato_de_Cheque_graba_el_formato_que_lee_la_impresion_del_cheque()
        ' Two CTA3701 chequebooks, D37 (3700) and F37 (3701), both with an empty NOMREPORT, so
        ' only the edit can give one a layout.
        Assert.True(f.Insertar("INSERT INTO CHEQUERA (NUMCUENTA, CODBANCO, CODTIPOCHEQUE, RANGO1, RANGO2, ULTIMONUMERO, NOMREPORT, CODUSUARIO, CODEMPRESA) VALUES ('CTA3701', 3700, 3700, 1, 50, 0, '', 1, 1) " &
                               "INSERT INTO CHEQUERA (NUMCUENTA, CODBANCO, CODTIPOCHEQUE, RANGO1, RANGO2, ULTIMONUMERO, NOMREPORT, CODUSUARIO, CODEMPRESA) VALUES ('CTA3701', 3700, 3701, 101, 150, 100, '', 1, 1)"))
        Using mdi As New MDIBancos
            Dim ventana = Abrir(Of FormatoCheque)(mdi, "FormatoDeChequeToolStripMenuItem")
            Escribir(ventana, "TextBox1", "B37")
            Escribir(ventana, "TextBox2", "CTA3701")
            Pulsar(ventana, "cmdModificar")
            ' The F37 line is found by its cell value rather than its position, since the test
            ' does not fix the grid's row order.
            Dim diferido = Control(Of DataGridView)(ventana, "dgChequera").Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells("NUMTIPOCHEQUE").Value) = "F37")
            Linea(ventana, diferido.Index, "NOMREPORT", "Generico")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", Aviso(ventana))
            mdi.Close()
        End Using
        ' debitos' query for the layout of the cheque of an account, bank and cheque type.
        Dim formato = Function(tipo As Integer) f.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", "CTA3701", "1  and CODBANCO = 3700  and CODTIPOCHEQUE = " & tipo)
        Assert.Equal("Generico", formato(3701))
        ' The D37 line stays empty, which shows the layout went only to the line that was edited.
        Assert.Equal("", formato(3700))
        Assert.Empty(Mensajes)
    End Sub
End Class
