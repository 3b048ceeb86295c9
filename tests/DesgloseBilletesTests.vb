Imports System.Windows.Forms
Imports Xunit

' DesgloseBilletes opened from the menu (Procesos, "Desglose de Billetes"): the breakdown slip of a
' bank account, saved through SentDesgloseBillete, on an account and notes of company 83 (codes
' 2311-2312). Opened from a deposit it is in CreditosEgresosTests.
Public Class DesgloseBilletesTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    ''' <summary>
    ''' Set by Sembrar and read by C, Contar, Popup and Limpiar. It is Nothing until the test's
    ''' first Sembrar.
    ''' </summary>
    Private ventana As DesgloseBilletes

    Private Sub Sembrar()
        ' At this point ventana is still Nothing, so Limpiar only deletes rows.
        Limpiar()
        ' Notes of 100.000 and 2.000 in currency 2311, which has zero decimals and is the currency
        ' of account 2311-01.
        Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, DECIMALES, DESMONEDA, NUMMONEDA) VALUES (2311, 83, 0, 'GUARANIES 2311', 'G2311') " & _
            "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2311, 'B2311', 'BANCO 2311', 83) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (2311, 83, 2311, '2311-01', 'CUENTA 2311') " & _
            "INSERT INTO BILLETES (CODBILLETE, CODEMPRESA, CODMONEDA, NUMBILLETE, DESBILLETE, DESCRIPCION, IMPORTE, MONTO) VALUES (2311, 83, 2311, '2311', 'CIEN MIL', 'CIEN MIL', 100000, 100000) " & _
            "INSERT INTO BILLETES (CODBILLETE, CODEMPRESA, CODMONEDA, NUMBILLETE, DESBILLETE, DESCRIPCION, IMPORTE, MONTO) VALUES (2312, 83, 2311, '2312', 'DOS MIL', 'DOS MIL', 2000, 2000)"))
        Principal.EmpCodigo = 83
        Principal.UsuCodigo = 1
        ' As MDIBancos.AbreForm: a child of the main window.
        Dim mdi As New Form With {.IsMdiContainer = True}
        mdi.Show()
        ventana = New DesgloseBilletes
        ventana.MdiParent = mdi
        ventana.Show()
    End Sub

    Private Sub Limpiar()
        ' Disposing the container also disposes the child screen, and the next Sembrar opens a
        ' fresh one.
        If ventana IsNot Nothing Then ventana.MdiParent.Dispose()
        ' Slip lines are deleted before the slips, along with this screen's audit rows for company
        ' 83.
        Assert.True(f.Insertar("DELETE FROM AUDITORIATABLAS WHERE EMPRESA = 83 AND TABLA = 'Desglose de Billetes' " & _
            "DELETE FROM DESGLOSEBILLETEDET WHERE CODBILLETE IN (2311, 2312) " & _
            "DELETE FROM DESGLOSEBILLETE WHERE CODEMPRESA = 83 " & _
            "DELETE FROM MONEDA WHERE CODMONEDA = 2311 " & _
            "DELETE FROM BANCO WHERE CODBANCO = 2311 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODBANCO = 2311 " & _
            "DELETE FROM BILLETES WHERE CODBILLETE IN (2311, 2312)"))
    End Sub

    Private Function C(ByVal nombre As String) As Control
        ' Searches nested controls too; index 0 throws if the name is missing.
        Return ventana.Controls.Find(nombre, True)(0)
    End Function

    ' Typed into the box, then Tab: the box is left, as its Validated expects.
    Private Sub Escribir(ByVal caja As String, ByVal texto As String)
        ' Focus comes first so that leaving the box raises Validating and Validated.
        C(caja).Focus()
        C(caja).Text = texto
        ' Moves to the next tab stop, wrapping if needed, which leaves the box.
        ventana.SelectNextControl(C(caja), True, True, True, True)
    End Sub

    ' The quantity typed in the Cantidad column of the note's line.
    Private Sub Contar(ByVal billete As Integer, ByVal cantidad As Integer)
        Dim grilla = CType(C("dgBilletes"), DataGrid)
        Dim lineas = CType(grilla.DataSource, DataTable)
        ' The note's row is found by its code, and its position in the table is used as the grid
        ' row.
        Dim fila = lineas.Rows.IndexOf(lineas.Select("CODBILLETE = " & billete)(0))
        ' The current cell is set first so the edit goes through the grid as a user's would; then
        ' column 2 receives the quantity.
        grilla.CurrentCell = New DataGridCell(fila, 2)
        grilla(fila, 2) = cantidad
    End Sub

    Private Function Popup() As String
        ' Late-bound read of the pop-up's message.
        Return CObj(C("WinPopup1")).WinPopupMensaje
    End Function

    <Fact>
    Public Sub Desglose_de_una_cuenta_se_graba_con_los_billetes_contados_y_su_auditoria()
        Sembrar()
        Try
            Escribir("TextBox1", "2311-01")
            ' Leaving the account box fills in its bank and currency descriptions.
            Assert.Equal("BANCO 2311", C("Label2").Text)
            Assert.Equal("GUARANIES 2311", C("Label3").Text)
            Escribir("TextBox2", "D2311")
            Contar(2311, 3)
            Contar(2312, 5)
            CType(C("cmdAceptar"), Button).PerformClick()
            Assert.Equal("Registro guardado correctamente", Popup())
            Dim codigo = f.ExecuteScalar("SELECT CODDESGLOSE FROM DESGLOSEBILLETE WHERE CODEMPRESA = 83 AND NUMDESGLOSE = 'D2311'")
            ' Bank, account, currency and user; the user is 1, taken from UsuCodigo.
            Assert.Equal("2311 2311-01 2311 1", f.ExecuteScalar("SELECT CAST(CODBANCO AS VARCHAR) + ' ' + NUMCUENTA + ' ' + CAST(CODMONEDA AS VARCHAR) + ' ' + CAST(CODUSUARIO AS VARCHAR) FROM DESGLOSEBILLETE WHERE CODDESGLOSE = " & codigo))
            ' MIN and MAX of the code:quantity text return both lines in one scalar, because
            ' '2311:3' sorts before '2312:5'.
            Assert.Equal("2311:3 2312:5", f.ExecuteScalar("SELECT MIN(CAST(CODBILLETE AS VARCHAR) + ':' + CAST(CANTIDAD AS VARCHAR)) + ' ' + MAX(CAST(CODBILLETE AS VARCHAR) + ':' + CAST(CANTIDAD AS VARCHAR)) FROM DESGLOSEBILLETEDET WHERE CODDESGLOSE = " & codigo))
            ' The total is 3 × 100.000 + 5 × 2.000 = 310.000, written with dot thousands
            ' separators.
            Assert.Equal("1", f.CONTADOR("CODIGO", "AUDITORIATABLAS", "TABLA = 'Desglose de Billetes' AND NUMCODIGO = 'Nro Desglose = D2311 Cuenta = 2311-01' AND DESCRIPCION LIKE '%Total a Depositar = 310.000%' AND INSERTAR = 1"))
            ' Ready for the next slip.
            Assert.Equal("", C("TextBox1").Text)
            Assert.Equal(0, CType(CType(C("dgBilletes"), DataGrid).DataSource, DataTable).Rows.Count)
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Sin_cuenta_que_exista_o_sin_numero_no_se_graba()
        Sembrar()
        Try
            ' An account that does not exist is refused, leaving the form without an account.
            Escribir("TextBox1", "9999-99")
            Assert.Equal("Cuenta no existe", Popup())
            CType(C("cmdAceptar"), Button).PerformClick()
            ' Aceptar then stops at the missing account.
            Assert.Equal("Ingrese una Cuenta", Popup())

            Escribir("TextBox1", "2311-01")
            Contar(2311, 1)
            CType(C("cmdAceptar"), Button).PerformClick()
            ' With an account and a counted note, the missing slip number is what stops the save.
            Assert.Equal("Ingrese un Número de Desglose", Popup())
            Assert.Equal("0", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETE", "CODEMPRESA = 83"))
            ' One note of 100.000 gives a total of 100.000, in the box's own format.
            Assert.Equal("100.000,", C("TxtMoneda1").Text)
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
