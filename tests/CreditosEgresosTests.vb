Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' CreditosEgresos, the deposit of a cash box's collections: the cheques and the banknote breakdown
' (DesgloseBilletes) of the deposit, saved, browsed, modified and deleted through SentCreditos, on
' a bank, account, currency, notes, received cheque and cash box of company 83 (codes 2301-2303);
' opened as the cash box does, or from the main menu (Movimientos › Depósitos) by admin, who has
' the right to its module in company 83.
Public Class CreditosEgresosTests
    Inherits CierraMensajes

    Private ReadOnly f As New Funcion.Funcion
    ''' <summary>
    ''' The CreditosEgresos screen under test; Abrir and AbrirDelMenu replace it and Limpiar
    ''' disposes it, so no screen outlives a test.
    ''' </summary>
    Private ventana As CreditosEgresos
    ''' <summary>
    ''' The main window. It is created on the first AbrirDelMenu and reused when the first test
    ''' opens the screen a second time.
    ''' </summary>
    Private menu As MDIBancos

    ''' <summary>
    ''' Limpiar runs first, so rows left by a run that failed before its own cleanup cannot collide
    ''' with the fixed codes 2301-2303. All the inserts go as one batch, and the assert checks only
    ''' that the batch as a whole reported success.
    ''' </summary>
    Private Sub Sembrar()
        Limpiar()
        ' Cobrador 2301 belongs to user 1 and 2302 to user 2, and box C2301 is 2301's and C2302 is
        ' 2302's; the last test relies on this. MODULOUSUARIO gives user 1 every right on module
        ' 40. The cheque CH2301 of bank 2302 for 500000 and the notes of 100000 and 50000 are what
        ' the screen looks up later.
        Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, DECIMALES, DESMONEDA, NUMMONEDA) VALUES (2301, 83, 0, 'GUARANIES 2301', 'G2301') " & _
            "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2301, 'B2301', 'BANCO 2301', 83) " & _
            "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2302, 'B2302', 'BANCO DEL CHEQUE', 83) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (2301, 83, 2301, '2301-01', 'CUENTA 2301') " & _
            "INSERT INTO TIPOCREDITO (CODTIPOCREDITO, CODEMPRESA, DESTIPOCREDITO, NUMTIPOCREDITO) VALUES (2301, 83, 'DEPOSITO 2301', 'R2301') " & _
            "INSERT INTO TIPOEGRESO (CODTIPOEGRESO, CODEMPRESA, DESTIPOEGRESO) VALUES (2301, 83, 'DEPOSITO DE RECAUDACIONES') " & _
            "INSERT INTO BILLETES (CODBILLETE, CODEMPRESA, CODMONEDA, NUMBILLETE, DESBILLETE, DESCRIPCION, IMPORTE, MONTO) VALUES (2301, 83, 2301, '2301', 'CIEN MIL', 'CIEN MIL', 100000, 100000) " & _
            "INSERT INTO BILLETES (CODBILLETE, CODEMPRESA, CODMONEDA, NUMBILLETE, DESBILLETE, DESCRIPCION, IMPORTE, MONTO) VALUES (2302, 83, 2301, '2302', 'CINCUENTA MIL', 'CINCUENTA MIL', 50000, 50000) " & _
            "INSERT INTO ESTADOCHEQUE (CODESTADO, NUMESTADO) VALUES (2301, '0') " & _
            "INSERT INTO CHEQUERECIBIDO (CODBANCO, CODEMPRESA, CODESTADO, CODMONEDA, FECHAVCTO, IMPORTE, LIBRADOR, NUMCHEQUE) " & _
            "VALUES (2302, 83, 2301, 2301, '10/01/2020', 500000, 'CLIENTE 2301', 'CH2301') " & _
            "INSERT INTO COBRADOR (CODCOBRADOR, CODEMPRESA, DESCOBRADOR, USUARIO) VALUES (2301, 83, 'COBRADOR 2301', 1) " & _
            "INSERT INTO COBRADOR (CODCOBRADOR, CODEMPRESA, DESCOBRADOR, USUARIO) VALUES (2302, 83, 'COBRADOR 2302', 2) " & _
            "INSERT INTO CAJA (CODCOBRADOR, CODEMPRESA, NUMCAJA, NUMEROCAJA) VALUES (2301, 83, 2301, 'C2301') " & _
            "INSERT INTO CAJA (CODCOBRADOR, CODEMPRESA, NUMCAJA, NUMEROCAJA) VALUES (2302, 83, 2302, 'C2302') " & _
            "INSERT INTO MODULOUSUARIO (CODUSUARIO, CODEMPRESA, CODMODULO, [SELECT], [INSERT], [UPDATE], [DELETE], [PRINT], VENCIDAS, LIMITECREDITO, [DESC], ANULAR) " & _
            "VALUES (1, 83, 40, 1, 1, 1, 1, 1, 1, 1, 1, 1)"))
        ' As the cash box that opens the screen: its number and cashier, and a user of its own.
        Principal.EmpCodigo = 83
        ' User 1 is both the user with the module rights and the cashier of box C2301.
        Principal.UsuCodigo = 1
        ' The last test raises this to 2 before opening the screen.
        Principal.UsuNivel = 1
        ' Opened from the menu, the screen shows this name in TextBox18.
        Principal.UsuDescripcion = "admin"
        Principal.SucCodigo = 1
    End Sub

    ''' <summary>
    ''' It runs both before seeding and in every test's Finally, so a failed assert still leaves
    ''' company 83 as it was found. The screens are disposed before their rows go. Rows that point
    ''' to a deposit, a breakdown or a note are deleted before those rows.
    ''' </summary>
    Private Sub Limpiar()
        If ventana IsNot Nothing Then ventana.Dispose()
        If menu IsNot Nothing Then menu.Dispose()
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 83 " & _
            "DELETE FROM DESGLOSEBILLETEDET WHERE CODBILLETE IN (2301, 2302) " & _
            "DELETE FROM DESGLOSEBILLETEDETALLE WHERE CODMONEDA = 2301 " & _
            "DELETE FROM DESGLOSEBILLETE WHERE CODEMPRESA = 83 " & _
            "DELETE FROM CREDITOSCHEQUE WHERE CODBANCO = 2302 " & _
            "DELETE FROM DEPOSITORECIBIDO WHERE CODEMPRESA = 83 " & _
            "DELETE FROM CREDITOS WHERE CODEMPRESA = 83 " & _
            "DELETE FROM EGRESO WHERE CODEMPRESA = 83 " & _
            "DELETE FROM MONEDA WHERE CODMONEDA = 2301 " & _
            "DELETE FROM BANCO WHERE CODEMPRESA = 83 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 83 " & _
            "DELETE FROM TIPOCREDITO WHERE CODTIPOCREDITO = 2301 " & _
            "DELETE FROM TIPOEGRESO WHERE CODEMPRESA = 83 " & _
            "DELETE FROM BILLETES WHERE CODBILLETE IN (2301, 2302) " & _
            "DELETE FROM ESTADOCHEQUE WHERE CODESTADO = 2301 " & _
            "DELETE FROM CHEQUERECIBIDO WHERE CODEMPRESA = 83 " & _
            "DELETE FROM COBRADOR WHERE CODEMPRESA = 83 " & _
            "DELETE FROM CAJA WHERE CODEMPRESA = 83 " & _
            "DELETE FROM MODULOUSUARIO WHERE CODEMPRESA = 83"))
    End Sub

    ''' <summary>
    ''' numeroCaja and descCobrador are set before Show, so they are already in place when the form
    ''' loads.
    ''' </summary>
    Private Sub Abrir(ByVal caja As String, ByVal cajero As String)
        ventana = New CreditosEgresos
        ventana.numeroCaja = caja
        ventana.descCobrador = cajero
        ventana.Show()
    End Sub

    ' Movimientos › Depósitos chosen in the main window.
    Private Sub AbrirDelMenu()
        ' Created once only. A disposed screen must already be gone from MdiChildren before the
        ' next call.
        If menu Is Nothing Then menu = New MDIBancos
        menu.Show()
        ElegirEnElMenu(menu, "DepósitosToolStripMenuItem")
        ' Assert.Single needs exactly one MDI child. This is why the first test closes the
        ' previous screen before opening it again.
        ventana = Assert.IsType(Of CreditosEgresos)(Assert.Single(menu.MdiChildren))
    End Sub

    Private Function C(ByVal nombre As String) As Control
        ' Controls.Find with True searches nested containers too. The (0) throws when no control
        ' has that name, so a renamed control fails the test at once.
        Return ventana.Controls.Find(nombre, True)(0)
    End Function

    Private Sub Pulsar(ByVal boton As String)
        ' PerformClick does nothing on a disabled or hidden button.
        CType(C(boton), Button).PerformClick()
    End Sub

    ' Typed into the box, then Tab: the box is left, as its Validated expects.
    Private Sub Escribir(ByVal caja As String, ByVal texto As String)
        ' Focus must be in the box first. Validating and Validated are raised only when focus
        ' leaves a control that held it.
        C(caja).Focus()
        C(caja).Text = texto
        ' The arguments move forward through tab stops, into nested containers, and wrap at the
        ' end. Focus therefore always leaves the box.
        ventana.SelectNextControl(C(caja), True, True, True, True)
    End Sub

    ' The mouse on a control of no Click of its own to press (the pictures, the link).
    Private Shared Sub Raton(ByVal control As Control, ByVal evento As String, ByVal argumento As EventArgs)
        ' The protected On… method is looked up by its exact argument type and invoked, so the
        ' control raises its own event to the screen's handlers. If no such overload exists,
        ' GetMethod gives Nothing and the Invoke fails the test.
        control.GetType().GetMethod(evento, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {argumento.GetType()}, Nothing).Invoke(control, {argumento})
    End Sub

    ' Over the add picture (the second one shows) and a click on it.
    Private Sub AgregarCheque()
        ' No button is held, zero clicks, at point (5,5).
        Raton(C("Volcar1"), "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
        Raton(C("Volcar2"), "OnClick", EventArgs.Empty)
    End Sub

    ' Does haciendo; en plays the user in the dialog T that it opens.
    Private Shared Sub EnDialogo(Of T As Form)(ByVal haciendo As Action, ByVal en As Action(Of T))
        ' This is a WinForms timer, so its Tick runs on the UI thread. The modal loop of the
        ' dialog that haciendo opens keeps pumping messages, and that lets Tick fire while
        ' haciendo is still blocked.
        Dim reloj As New Timer With {.Interval = 50}
        AddHandler reloj.Tick, Sub()
                                   ' Only a visible T counts, so a hidden instance left behind is
                                   ' not taken for the new dialog.
                                   Dim abierta = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(d) d.Visible)
                                   If abierta Is Nothing Then Return
                                   ' The timer stops before en runs. Further ticks then cannot
                                   ' handle the same dialog twice or re-enter while en works.
                                   reloj.Stop()
                                   en(abierta)
                                   ' Still open: the test fails instead of waiting.
                                   If abierta.DialogResult = DialogResult.None Then abierta.Close()
                               End Sub
        ' It must start before haciendo, because haciendo does not return until the dialog closes.
        reloj.Start()
        Try
            haciendo()
        Finally
            ' The timer is disposed even when haciendo throws or opens no dialog. A leftover timer
            ' cannot then act on a dialog of a later call.
            reloj.Dispose()
        End Try
    End Sub

    ' A click on "Desglose de Billetes"; en plays the user in the dialog it opens.
    Private Sub Desglosar(ByVal en As Action(Of DesgloseBilletes))
        Dim enlace = CType(C("LinkLabel1"), LinkLabel)
        ' The event is raised for the label's first link.
        EnDialogo(Sub() Raton(enlace, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(enlace.Links(0))), en)
    End Sub

    ' The notes typed in the Cantidad column of the dialog's grid, then Aceptar.
    Private Shared Sub Contar(ByVal desglose As DesgloseBilletes, ByVal cien As Integer, ByVal cincuenta As Integer)
        ' Each note's row is found by CODBILLETE, not by its position in the grid. Select(…)(0)
        ' throws if a note is missing.
        Dim grilla = CType(desglose.Controls.Find("dgBilletes", True)(0), DataGrid)
        Dim lineas = CType(grilla.DataSource, DataTable)
        For Each billete In {New With {.Codigo = 2301, .Cantidad = cien}, New With {.Codigo = 2302, .Cantidad = cincuenta}}
            Dim fila = lineas.Rows.IndexOf(lineas.Select("CODBILLETE = " & billete.Codigo)(0))
            ' Setting CurrentCell to column 2 before the write makes the grid edit the cell the
            ' user would. For example, Contar(d, 1, 1) gives 1×100000 + 1×50000 = 150000.
            grilla.CurrentCell = New DataGridCell(fila, 2)
            grilla(fila, 2) = billete.Cantidad
        Next
        ' Aceptar should close the dialog. If it does not, EnDialogo closes it.
        CType(desglose.Controls.Find("cmdAceptar", True)(0), Button).PerformClick()
    End Sub

    ' Eliminar, and Yes to the question it asks (frmMensaje).
    Private Sub Eliminar()
        ' Pressing the dialog's AcceptButton stands for the Yes.
        EnDialogo(Of frmMensaje)(Sub() Pulsar("cmdEliminar"), Sub(pregunta) pregunta.AcceptButton.PerformClick())
    End Sub

    ' Browsed from the first deposit on to the one of that number.
    Private Sub IrA(ByVal numero As String)
        ' The walk starts from the first deposit, so it does not depend on where the screen
        ' stands. The number is checked before each of up to 5 Siguiente presses, which covers the
        ' three deposits of the last test. The final Equal fails showing the number actually
        ' reached.
        Pulsar("cmdPrimero")
        For vez = 1 To 5
            If C("TextBox3").Text = numero Then Return
            Pulsar("cmdSiguiente")
        Next
        Assert.Equal(numero, C("TextBox3").Text)
    End Sub

    Private Function Popup() As String
        ' The control is reached by late binding, so a missing WinPopupMensaje fails only at run
        ' time.
        Return CObj(C("WinPopup1")).WinPopupMensaje
    End Function

    Private Function Valor(ByVal sql As String) As String
        ' The queries below join several cast columns with spaces, so one Equal checks a whole
        ' row.
        Return f.ExecuteScalar(sql)
    End Function

    ' The header of a new deposit of 500.000 in cheques and what is left to count in notes.
    Private Sub Cabecera(ByVal numero As String)
        ' Each box is left through Escribir so its Validated fills what depends on it, such as the
        ' bank name in Label14 and the currency in TextBox5.
        Pulsar("cmdNuevo")
        Escribir("TextBox9", "B2301")
        Escribir("TextBox6", "2301-01")
        Escribir("TextBox2", "R2301")
        Escribir("TextBox3", numero)
        Escribir("TxtMoneda4", "1")
        Escribir("TxtMoneda5", "1")
    End Sub

    <Fact>
    Public Sub Deposito_con_cheque_y_billetes_se_graba_se_recorre_se_modifica_y_se_borra()
        Sembrar()
        Try
            ' Opening from the menu leaves no cash box set on the screen, so one is typed below.
            AbrirDelMenu()
            Cabecera("2301")
            Assert.Equal("BANCO 2301", C("Label14").Text)
            Assert.Equal("G2301", C("TextBox5").Text)
            ' Opened from the menu, not from a cash box: the cash box is typed, beside the user.
            Assert.Equal("admin", C("TextBox18").Text)
            ' This typed box is what is saved later as NUMCEDULA.
            Escribir("TextBox7", "C2301")
            ' The cheque: its bank and number; the rest comes from the cheques received.
            Escribir("TextBox13", "B2302")
            Escribir("TextBox15", "CH2301")
            ' The drawer and the amount come from the seeded CHEQUERECIBIDO row.
            Assert.Equal("CLIENTE 2301", C("TextBox17").Text)
            Assert.Equal("500.000,", C("TxtMoneda1").Text)
            AgregarCheque()
            ' TxtMoneda2 holds the total of the cheques added to the grid.
            Assert.Equal("500.000,", C("TxtMoneda2").Text)
            Dim modificar As Integer
            ' modificar is read inside the dialog, before Contar closes it.
            Desglosar(Sub(d)
                          modificar = d.modificar
                          Contar(d, 1, 1)
                      End Sub)
            ' 1 for a new deposit. When the same deposit is only browsed, 0 is expected further
            ' on.
            Assert.Equal(1, modificar)
            ' This is 1×100000 + 1×50000 counted in the dialog.
            Assert.Equal("150.000,", C("TxtMoneda3").Text)
            Pulsar("cmdGrabar")
            Assert.Equal("Registro guardado correctamente", Popup())
            ' The code is found by deposit number, and every later query keys on it.
            Dim codigo = Valor("SELECT CODCREDITO FROM CREDITOS WHERE CODEMPRESA = 83 AND NUMDEPOSITO = 2301")
            ' IMPORTE holds the cheques, EFECTIVO the counted notes, and NUMCEDULA the cash box
            ' typed.
            Assert.Equal("500000.00 150000.00 C2301 2301-01", Valor("SELECT CAST(IMPORTE AS VARCHAR) + ' ' + CAST(EFECTIVO AS VARCHAR) + ' ' + NUMCEDULA + ' ' + NUMCUENTA FROM CREDITOS WHERE CODCREDITO = " & codigo))
            Assert.Equal("CH2301", Valor("SELECT NUMCHEQUE FROM CREDITOSCHEQUE WHERE CODBANCO = 2302 AND CODCREDITO = " & codigo))
            ' Σ IMPORTE×CANTIDAD over the breakdown gives 100000×1 + 50000×1 = 150000.
            Assert.Equal("150000.00", Valor("SELECT CAST(SUM(DD.IMPORTE * DD.CANTIDAD) AS VARCHAR) FROM DESGLOSEBILLETEDET DD, DESGLOSEBILLETE D WHERE DD.CODDESGLOSE = D.CODDESGLOSE AND D.CODCREDITO = " & codigo))
            ' Its cash egreso: the cheques and the cash, of the company's type, no cash box given.
            Dim egreso = "SELECT CAST(E.IMPORTE AS VARCHAR) + ' ' + CAST(E.CODTIPOEGRESO AS VARCHAR) + ' ' + ISNULL(CAST(E.NUMCAJA AS VARCHAR), '-') FROM EGRESO E, CREDITOS C WHERE E.CODEGRESO = C.CODEGRESO AND C.CODCREDITO = " & codigo
            ' The total is 500000 in cheques plus 150000 in cash, which gives 650000. The '-'
            ' comes from ISNULL when no NUMCAJA is stored.
            Assert.Equal("650000.00 2301 -", Valor(egreso))

            ' Browsed and found on the screen opened again: with its cheque and its notes, which
            ' only show while it is not being changed.
            ventana.Close()
            AbrirDelMenu()
            Pulsar("cmdPrimero")
            Assert.Equal("2301", C("TextBox3").Text)
            Dim listadas As New List(Of String)
            ' The search is expected to list deposit 2301 alone, and choosing it brings it onto
            ' the screen.
            Assert.Equal(1, Respondiendo(Of BuscadoresGrilla)(Elegir("2301", listadas), Sub() Pulsar("cmdBuscar")))
            Assert.Equal({"2301"}, listadas)
            Assert.Equal("2301", C("TextBox3").Text)
            Assert.Equal("BANCO 2301", C("Label14").Text)
            Assert.Equal("500.000,", C("TxtMoneda2").Text)
            ' The first row of the cheque grid's DataTable holds the saved cheque.
            Assert.Equal("CH2301", CType(CType(C("dgCheque"), DataGrid).DataSource, DataTable).Rows(0)("NUMCHEQUE"))
            ' These start at values the asserts reject. If the dialog never opens, the test fails
            ' instead of passing on stale values.
            Dim aceptar As Boolean = True, total As String = ""
            Desglosar(Sub(d)
                          modificar = d.modificar
                          aceptar = d.Controls.Find("cmdAceptar", True)(0).Enabled
                          total = d.Controls.Find("TxtMoneda1", True)(0).Text
                          ' The dialog is closed by hand because Aceptar is disabled while the
                          ' deposit is not being changed.
                          d.Close()
                      End Sub)
            Assert.Equal(0, modificar)
            Assert.False(aceptar)
            Assert.Equal("150.000,", total)

            ' Modified: another observation and two notes of a hundred thousand.
            Pulsar("cmdModificar")
            Escribir("TextBox10", "SEGUNDA CUENTA")
            ' Two notes of 100000 and none of 50000 give 200000.
            Desglosar(Sub(d) Contar(d, 2, 0))
            Assert.Equal("200.000,", C("TxtMoneda3").Text)
            Pulsar("cmdGrabar")
            Assert.Equal("Registro Modificado", Popup())
            Assert.Equal("SEGUNDA CUENTA 200000.00", Valor("SELECT DETALLE + ' ' + CAST(EFECTIVO AS VARCHAR) FROM CREDITOS WHERE CODCREDITO = " & codigo))
            ' The egreso linked to the deposit now holds 500000 + 200000 = 700000.
            Assert.Equal("700000.00 2301 -", Valor(egreso))
            ' A single breakdown header per deposit is left after the change.
            Assert.Equal("1", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETE", "CODCREDITO = " & codigo))
            ' Only the first detail row read is compared, here the 100000 note with quantity 2.
            Assert.Equal("2301 2", Valor("SELECT CAST(DD.CODBILLETE AS VARCHAR) + ' ' + CAST(DD.CANTIDAD AS VARCHAR) FROM DESGLOSEBILLETEDET DD, DESGLOSEBILLETE D WHERE DD.CODDESGLOSE = D.CODDESGLOSE AND D.CODCREDITO = " & codigo))
            Assert.Equal("1", f.CONTADOR("CODCREDITO", "CREDITOSCHEQUE", "CODCREDITO = " & codigo))

            Eliminar()
            Assert.Equal("Registro Eliminado", Popup())
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOS", "CODCREDITO = " & codigo))
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOSCHEQUE", "CODBANCO = 2302"))
            Assert.Equal("0", f.CONTADOR("CODDESGLOSE", "DESGLOSEBILLETEDET", "CODBILLETE IN (2301, 2302)"))
            ' Each SUM is cast and joined, so one insert, one modification and one deletion
            ' audited as 'Depósitos' read "111".
            Assert.Equal("111", Valor("SELECT CAST(SUM(INSERTAR) AS VARCHAR) + CAST(SUM(MODIFICAR) AS VARCHAR) + CAST(SUM(ELIMINAR) AS VARCHAR) FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 83 AND MOVIMIENTO = 'Depósitos'"))
            ' No message box was recorded during the whole flow.
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_cheque_que_no_esta_en_cartera_no_entra_y_sin_el_tipo_de_egreso_no_se_graba()
        Sembrar()
        Try
            ' Opened as cash box C2301 does it, with its cashier.
            Abrir("C2301", "COBRADOR 2301")
            Cabecera("2302")
            Escribir("TextBox13", "B2302")
            ' CH9999 is not among the received cheques seeded.
            Escribir("TextBox15", "CH9999")
            Assert.Equal("Cheque no existe", Popup())
            ' The rejected number is cleared from its box.
            Assert.Equal("", C("TextBox15").Text)

            Escribir("TxtMoneda3", "70000")
            ' The type is removed after the screen has opened, so the check made at Grabar is the
            ' one tested.
            Assert.True(f.Insertar("DELETE FROM TIPOEGRESO WHERE CODEMPRESA = 83"))
            Pulsar("cmdGrabar")
            Assert.Equal("Debe crear el tipo de egreso 'DEPOSITO DE RECAUDACIONES'", Popup())
            ' No deposit of company 83 was saved.
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOS", "CODEMPRESA = 83"))
            ' Still being entered, as it was.
            Assert.True(CType(C("cmdGrabar"), Button).Enabled)
            Assert.Equal("B2301", C("TextBox9").Text)
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    ' A deposit saved by CreditosEgresos.Grabar (through SentCreditos.Insertar), with a cheque and
    ' notes, of the given cash box, and its cash egreso.
    Private Function Depositar(ByVal numero As String, ByVal caja As String) As String
        ' These tables mirror the ones the screen hands over: cheques by bank and number, and the
        ' note breakdown by its columns. All columns are string-typed.
        Dim cheques As New DataTable("CHEQUES")
        cheques.Columns.Add("CODBANCO")
        cheques.Columns.Add("NUMCHEQUE")
        cheques.Rows.Add("2302", "CH2301")
        Dim billetes As New DataTable("dtBilletes")
        For Each columna In {"LIN", "CODDESGLOSE", "CODMONEDA", "CODBILLETE", "BILLETE", "VALOR", "CANTIDAD", "IMPORTE"}
            billetes.Columns.Add(columna)
        Next
        ' One note of 100000, matching the "100000" cash amount passed below.
        billetes.Rows.Add("1", "0", "2301", "2301", "CIEN MIL", "100.000", "1", "100.000")
        ' The cash box goes in twice, the amount as 500000 and the cash as 100000.
        Assert.True(New SentCreditos.SentCreditos().Insertar("2301-01", "", 2301, 2301, 2301, CLng(numero), "16/12/2026", caja, "500000", "100000", "1", "1", 1, 83, "DEPOSITO " & numero, 1, cheques, billetes, caja, "COBRADOR", False, ""))
        ' The deposit number must be unique within company 83 for this lookup.
        Return Valor("SELECT CODCREDITO FROM CREDITOS WHERE CODEMPRESA = 83 AND NUMDEPOSITO = " & numero)
    End Function

    <Fact>
    Public Sub Deposito_de_una_cobranza_no_se_borra_y_el_administrador_solo_cambia_su_fila()
        Sembrar()
        Try
            Dim codigo = Depositar("2303", "C2301")
            ' This row ties the deposit to a collection.
            Assert.True(f.Insertar("INSERT INTO DEPOSITORECIBIDO (CODCREDITO, CODEMPRESA) VALUES (" & codigo & ", 83)"))
            Abrir("C2301", "COBRADOR 2301")
            ' It is the only deposit of the company, so Primero lands on it.
            Pulsar("cmdPrimero")
            Assert.Equal("2303", C("TextBox3").Text)
            Eliminar()
            Assert.Equal("Este Movimiento es parte de una cobranza!!", Popup())
            ' The refused delete left the deposit in place.
            Assert.Equal("1", f.CONTADOR("CODCREDITO", "CREDITOS", "CODCREDITO = " & codigo))

            ' Its cheque and notes stay as the collection left them, whatever the screen holds.
            Pulsar("cmdModificar")
            Escribir("TextBox10", "DE LA COBRANZA")
            ' The cheque chosen in the grid and the delete picture pressed.
            Raton(C("dgCheque"), "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 30, 0))
            Raton(C("Borrar2"), "OnClick", EventArgs.Empty)
            ' On screen the cheque grid is now empty.
            Assert.Equal(0, CType(CType(C("dgCheque"), DataGrid).DataSource, DataTable).Rows.Count)
            Pulsar("cmdGrabar")
            Assert.Equal("Registro Modificado", Popup())
            Assert.Equal("DE LA COBRANZA", Valor("SELECT DETALLE FROM CREDITOS WHERE CODCREDITO = " & codigo))
            ' Yet the saved cheque remains, and so does the single breakdown row.
            Assert.Equal("1", f.CONTADOR("CODCREDITO", "CREDITOSCHEQUE", "CODCREDITO = " & codigo))
            Assert.Equal("1", Valor("SELECT CAST(COUNT(*) AS VARCHAR) FROM DESGLOSEBILLETEDET DD, DESGLOSEBILLETE D WHERE DD.CODDESGLOSE = D.CODDESGLOSE AND D.CODCREDITO = " & codigo))
            Assert.Empty(Mensajes)
        Finally
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub El_cajero_borra_su_deposito_pero_no_toca_el_de_otro_cajero_ni_uno_conciliado()
        Sembrar()
        Try
            ' User 1 is the cashier of box C2301 (COBRADOR 2301), not of C2302.
            Dim suyo = Depositar("2304", "C2301")
            Dim ajeno = Depositar("2305", "C2302")
            Dim conciliado = Depositar("2306", "C2301")
            ' Setting FECHACONCILIACION is what makes 2306 count as reconciled.
            Assert.True(f.Insertar("UPDATE CREDITOS SET FECHACONCILIACION = '20/12/2026' WHERE CODCREDITO = " & conciliado))
            ' The level is set before the screen opens.
            Principal.UsuNivel = 2
            Abrir("C2301", "COBRADOR 2301")

            ' Deposit 2305 was made from box C2302, whose cashier is user 2.
            IrA("2305")
            Pulsar("cmdModificar")
            ' Modificar is refused, so Grabar stays disabled.
            Assert.False(CType(C("cmdGrabar"), Button).Enabled)
            Eliminar()
            ' Both refusals come as message boxes, recorded in the order they appeared.
            Assert.Equal({"Loguearse con el cajero COBRADOR 2302 para poder modificar este deposito", _
                          "Loguearse con el cajero COBRADOR 2302 para poder eliminar este deposito"}, Mensajes)

            IrA("2306")
            Pulsar("cmdModificar")
            ' Reconciled deposits are refused with a popup, not a message box.
            Assert.Equal("Movimiento ya fue Conciliado", Popup())
            Assert.False(CType(C("cmdGrabar"), Button).Enabled)

            IrA("2304")
            Eliminar()
            Assert.Equal("Registro Eliminado", Popup())
            Assert.Equal("0", f.CONTADOR("CODCREDITO", "CREDITOS", "CODCREDITO = " & suyo))
            ' The other cashier's deposit is still there.
            Assert.Equal("1", f.CONTADOR("CODCREDITO", "CREDITOS", "CODCREDITO = " & ajeno))
            ' Neither 2306 nor the delete of 2304 added a message box.
            Assert.Equal(2, Mensajes.Count)
        Finally
            Limpiar()
        End Try
    End Sub
End Class
