Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The cheque form (debitos, "Carga Cheques") under Xvfb, as a user works it: a cheque of its own
' company 81 (bank, account, cheque book, supplier and payment orders with codes 2101-2103),
' with its payment-order lines, saved, modified, browsed, searched, listed, printed and deleted.
' The form's confirmations (frmMensaje) are answered Sí, its search (BuscadoresGrilla) is given
' the text in Buscado; what it says in its pop-up is read from WinPopup1.
Public Class debitosTests
    Inherits CierraMensajes
    Implements IDisposable

    Private ReadOnly f As New Funcion.Funcion
    ''' <summary>
    ''' Cheque uses this to save earlier cheques without opening the form.
    ''' </summary>
    Private ReadOnly datos As New SentDebitos.SentDebitos
    ''' <summary>
    ''' Holds the text of each frmMensaje that Contestar answered, in order. Tests assert on it to
    ''' know which confirmations were asked, or that none was.
    ''' </summary>
    Private ReadOnly Preguntas As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer of the test's thread. It also ticks inside a modal dialog's message
    ''' loop, which is how Contestar reaches dialogs that block the form's code.
    ''' </summary>
    Private ReadOnly contesta As New Timer With {.Interval = 100}
    ''' <summary>
    ''' Contestar types this into any BuscadoresGrilla that opens. Set it before pressing cmdBuscar.
    ''' </summary>
    Private Buscado As String = ""

    Public Sub New()
        ' The timer starts in the constructor, and xUnit builds a new instance for each test. So
        ' every test answers confirmations Sí and searches with Buscado from the start, and
        ' Preguntas starts empty.
        AddHandler contesta.Tick, AddressOf Contestar
        contesta.Start()
        ' These Principal values point the form at company 81. EmpDescripcion is what the report
        ' test finds in Cabecera, and IpMaquina is the machine address that the printing test's
        ' DETPC row matches.
        Principal.EmpCodigo = 81
        Principal.EmpDescripcion = "EMPRESA 81"
        Principal.UsuCodigo = 1
        Principal.SucCodigo = 1
        Principal.IpMaquina = "10.0.21.1"
    End Sub

    Private Sub Contestar(ByVal sender As Object, ByVal e As EventArgs)
        ' ToList copies the open forms first, because clicking a dialog's button closes it and
        ' changes Application.OpenForms during the loop.
        For Each pregunta In Application.OpenForms.OfType(Of frmMensaje)().ToList()
            Preguntas.Add(pregunta.Controls.Find("lblMensaje", True)(0).Text)
            ' The text is recorded before the click closes the dialog. AcceptButton is the Sí
            ' answer.
            pregunta.AcceptButton.PerformClick()
        Next
        For Each buscador In Application.OpenForms.OfType(Of BuscadoresGrilla)().ToList()
            buscador.Controls.Find("txtBuscar", True)(0).Text = Buscado
            buscador.AcceptButton.PerformClick()
        Next
    End Sub

    Private Sub Terminar() Implements IDisposable.Dispose
        ' Stops the timer so it cannot answer dialogs of a later test, then disposes the base
        ' class.
        contesta.Dispose()
        MyBase.Dispose()
    End Sub

    Private Sub Sembrar()
        Limpiar()
        ' Company 81 data for a cheque. Currency 2101 has no decimals, and a second currency has
        ' rates. There is one bank account in 2101, a type that prints cheques (D2101) and one
        ' that does not (D2102), and a cheque book at 500 so the form proposes 501. Finally, a
        ' supplier with a BENEFICIARIO and three payment orders of 1.500.000, 250.000 and 300.000.
        Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, DECIMALES) VALUES (2101, 81, 'G2101', 'GUARANIES 2101', 0) " & _
            "INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, NUMMONEDA, DESMONEDA, DECIMALES) VALUES (2102, 81, 'U2102', 'DOLARES 2102', 1) " & _
            "INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (81, 2101, 2102) " & _
            "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (81, 2101, '20260101', 1, 1) " & _
            "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (81, 2102, '20260101', 7300, 7250) " & _
            "INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2101, 'B2101', 'BANCO 2101', 81) " & _
            "INSERT INTO CUENTABANCARIA (CODBANCO, CODEMPRESA, CODMONEDA, NUMCUENTA, DESCRIPCION) VALUES (2101, 81, 2101, '2101-01', 'CUENTA 2101') " & _
            "INSERT INTO TIPODEBITO (CODTIPODEBITO, CODEMPRESA, DESTIPODEBITO, NUMTIPODEBITO, IMPRIMECHEQUE) VALUES (2101, 81, 'CHEQUE 2101', 'D2101', 1) " & _
            "INSERT INTO TIPODEBITO (CODTIPODEBITO, CODEMPRESA, DESTIPODEBITO, NUMTIPODEBITO, IMPRIMECHEQUE) VALUES (2102, 81, 'DEBITO 2102', 'D2102', 0) " & _
            "INSERT INTO TIPOCHEQUE (CODTIPOCHEQUE, CODEMPRESA, DESTIPOCHEQUE, NUMTIPOCHEQUE) VALUES (2101, 81, 'AL DIA 2101', 'C2101') " & _
            "INSERT INTO CHEQUERA (CODBANCO, CODEMPRESA, NUMCUENTA, CODTIPOCHEQUE, RANGO1, RANGO2, ULTIMONUMERO, NOMREPORT, CODCOMPROBANTE) VALUES (2101, 81, '2101-01', 2101, 1, 600, 500, 'Generico', 2101) " & _
            "INSERT INTO PROVEEDOR (CODPROVEEDOR, CODEMPRESA, NUMPROVEEDOR, NOMBRE, APELLIDO, BENEFICIARIO) VALUES (2101, 81, 'P2101', 'JUAN', 'PROVEEDOR', 'JUAN PROVEEDOR SA') " & _
            "INSERT INTO COMPRAS (CODCOMPRA, CODEMPRESA, MODALIDADPAGO) VALUES (2101, 81, 0) " & _
            "INSERT INTO COMPRAS (CODCOMPRA, CODEMPRESA, MODALIDADPAGO) VALUES (2102, 81, 0) " & _
            "INSERT INTO COMPRAS (CODCOMPRA, CODEMPRESA, MODALIDADPAGO) VALUES (2103, 81, 0) " & _
            "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CODMONEDA, CODCOMPRA, IMPORTE, FECORDEN, CONCEPTO) VALUES (2101, 81, 2101, 2101, 2101, 1500000, '01/12/2026', 'PAGO 2101') " & _
            "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CODMONEDA, CODCOMPRA, IMPORTE, FECORDEN, CONCEPTO) VALUES (2102, 81, 2101, 2101, 2102, 250000, '02/12/2026', 'PAGO 2102') " & _
            "INSERT INTO ORDENPAGO (NROORDEN, CODEMPRESA, CODPROVEEDOR, CODMONEDA, CODCOMPRA, IMPORTE, FECORDEN, CONCEPTO) VALUES (2103, 81, 2101, 2101, 2103, 300000, '03/12/2026', 'PAGO 2103')"))
    End Sub

    Private Sub Limpiar()
        ' Deletes by company 81 wherever the table has that column. PAGORETENFACTURA is matched by
        ' the purchase codes 2101 to 2103 instead. This runs first in Sembrar and again in each
        ' test's Finally.
        Assert.True(f.Insertar("DELETE FROM AUDITORIAMOVIMIENTOS WHERE EMPRESA = 81 " & _
            "DELETE FROM ORDENPAGOCHEQUE WHERE CODEMPRESA = 81 " & _
            "DELETE FROM DEBITOS WHERE CODEMPRESA = 81 " & _
            "DELETE FROM MONEDA WHERE CODEMPRESA = 81 " & _
            "DELETE FROM CONFIGURACION WHERE CODEMPRESA = 81 " & _
            "DELETE FROM COTIZACION WHERE CODEMPRESA = 81 " & _
            "DELETE FROM BANCO WHERE CODEMPRESA = 81 " & _
            "DELETE FROM CUENTABANCARIA WHERE CODEMPRESA = 81 " & _
            "DELETE FROM TIPODEBITO WHERE CODEMPRESA = 81 " & _
            "DELETE FROM TIPOCHEQUE WHERE CODEMPRESA = 81 " & _
            "DELETE FROM CHEQUERA WHERE CODEMPRESA = 81 " & _
            "DELETE FROM PROVEEDOR WHERE CODEMPRESA = 81 " & _
            "DELETE FROM COMPRAS WHERE CODEMPRESA = 81 " & _
            "DELETE FROM ORDENPAGO WHERE CODEMPRESA = 81 " & _
            "DELETE FROM PAGORETENFACTURA WHERE CODCOMPRA BETWEEN 2101 AND 2103 " & _
            "DELETE FROM FACTURAPAGAR WHERE CODEMPRESA = 81 " & _
            "DELETE FROM DETPC WHERE CODEMPRESA = 81 " & _
            "DELETE FROM MOVIASIENTOMOVI WHERE CODEMPRESA = 81 " & _
            "DELETE FROM CHEQUEEMITIDO WHERE CODEMPRESA = 81"))
    End Sub

    ' A cheque of account 2101-01 that a user saved earlier (through the data class), paying
    ' the given orders ("2101=750000": order 2101, 750.000); its code.
    Private Function Cheque(ByVal numero As String, ByVal tipo As Long, ByVal beneficiario As String, ByVal ParamArray lineas() As String) As String
        ' The detail table the data class receives, with the grid's columns. Each line writes its
        ' amount both as the paid amount and as the order amount.
        Dim detalle As New DataTable("detOrdenPago")
        For Each columna In {"NumProveedor", "DESPROVEEDOR", "NRORDEN", "NUMMONEDA", "IMPORTEPAGO", "IMPORTE", "CODPROVEEDOR"}
            detalle.Columns.Add(columna)
        Next
        Dim total As Decimal
        For Each linea In lineas
            ' For example, "2102=250000" splits into order 2102 and 250000. The cheque's total is
            ' the sum of its lines: 250000 + 300000 = 550000 for cheque 503, and 0 when no line is
            ' given.
            Dim partes = linea.Split("="c)
            detalle.Rows.Add("P2101", "PROVEEDOR, JUAN", partes(0), "G2101", partes(1), partes(1), "2101")
            total += CDec(partes(1))
        Next
        Assert.True(datos.Insertar(2101, "2101-01", numero, tipo, "15/12/2026", CStr(total), "1234567", "JUAN", "PEREZ", "", "", beneficiario, _
                                   "1", "7300", 1, 81, 2101, "20/12/2026", 1, detalle, "2101", 1, 1))
        ' The cheque number is the key Codigo uses to find the saved row.
        Return Codigo(numero)
    End Function

    Private Function Codigo(ByVal numero As String) As String
        ' Finds the company's CODDEBITO by NUMBOLETA. The duplicate-number test shows that a
        ' second cheque with the same number is not saved.
        Return f.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE CODEMPRESA = 81 AND NUMBOLETA = " & numero)
    End Function

    Private Shared Function Caja(ByVal ventana As Form, ByVal nombre As String) As Control
        ' Finds the first match anywhere in the form's tree. Being a class member, it hides the
        ' module's Caja and returns any Control, not only a TextBox.
        Return ventana.Controls.Find(nombre, True)(0)
    End Function

    ' Types into a box and leaves it for the next one, so that its Validated runs.
    Private Shared Sub Escribir(ByVal ventana As Form, ByVal nombre As String, ByVal texto As String, ByVal siguiente As String)
        Caja(ventana, nombre).Focus()
        Caja(ventana, nombre).Text = texto
        ' Moving the focus away is what fires the box's Validating and Validated. DoEvents then
        ' runs whatever the focus change left queued before the next step.
        Caja(ventana, siguiente).Focus()
        Application.DoEvents()
    End Sub

    ' A button, or the grid's picture Volcar2, that adds the line entered.
    Private Shared Sub Pulsar(ByVal ventana As Form, ByVal nombre As String)
        Dim control = Caja(ventana, nombre)
        If TypeOf control Is Button Then
            CType(control, Button).PerformClick()
        Else
            ' Volcar2 is not a Button and has no PerformClick. Its protected OnClick is invoked by
            ' reflection, which raises Click as a user's click would.
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
        End If
        Application.DoEvents()
    End Sub

    Private Shared Function Aviso(ByVal ventana As Form) As String
        Return CType(Caja(ventana, "WinPopup1"), WinPopup.WinPopup).WinPopupMensaje
    End Function

    Private Shared Function Lineas(ByVal ventana As Form) As DataTable
        ' A grid never bound has a DataSource of Nothing. An empty table then counts as zero
        ' lines.
        Return If(CType(CType(Caja(ventana, "DataGrid1"), DataGrid).DataSource, DataTable), New DataTable)
    End Function

    ' Nuevo, then the header of a cheque of account 2101-01 dated 15/12/2026, as the user fills it.
    Private Shared Sub Cabecera(ByVal ventana As Form)
        Pulsar(ventana, "cmdNuevo")
        ' The boxes are left in the order a user fills them. The bank must come before the
        ' account, because the account is checked against the bank.
        Escribir(ventana, "TextBox14", "B2101", "TextBox5")
        Escribir(ventana, "TextBox5", "2101-01", "TextBox2")
        Escribir(ventana, "TextBox2", "D2101", "TextBox15")
        Escribir(ventana, "TextBox15", "C2101", "TextBox3")
        ' TextBox3 is left holding the number the form proposed, so only its validation runs.
        Escribir(ventana, "TextBox3", Caja(ventana, "TextBox3").Text, "TextBox4")
        Escribir(ventana, "TextBox4", "15/12/2026", "TxtMoneda2")
        Escribir(ventana, "TextBox16", "15/12/2026", "TextBox7")
        Escribir(ventana, "TextBox7", "1234567", "TextBox8")
        Escribir(ventana, "TextBox8", "JUAN", "TextBox9")
        Escribir(ventana, "TextBox9", "PEREZ", "TextBox17")
    End Sub

    ' A payment order of supplier P2101 in the grid: its balance is proposed, Volcar2 adds it.
    Private Shared Sub Orden(ByVal ventana As Form, ByVal numero As String)
        Escribir(ventana, "TextBox17", "P2101", "TextBox19")
        Escribir(ventana, "TextBox19", numero, "TxtMoneda4")
        Pulsar(ventana, "Volcar2")
    End Sub

    <Fact>
    Public Sub Cheque_con_sus_ordenes_de_pago_se_graba_se_modifica_y_se_borra()
        Sembrar()
        ' Created outside Try so that Finally can always close it.
        Dim ventana As New debitos
        Try
            ventana.Show()
            Cabecera(ventana)
            ' The next number of the account's cheque book, and the supplier's payee.
            Assert.Equal("501", Caja(ventana, "TextBox3").Text)
            Orden(ventana, "2101")
            Orden(ventana, "2102")
            Assert.Equal("JUAN PROVEEDOR SA", Caja(ventana, "TextBox12").Text)
            Assert.Equal(2, Lineas(ventana).Rows.Count)
            ' Two orders give 1.500.000 + 250.000 = 1.750.000, which the total's base text holds
            ' with two decimals.
            Assert.Equal("1750000.00", CType(Caja(ventana, "TxtMoneda1"), TxtMoneda.TxtMoneda).TxtMonedaBase)
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro guardado correctamente", Aviso(ventana))
            Dim cod = Codigo("501")
            Assert.Equal(cod, Caja(ventana, "TextBox1").Text)
            Assert.Equal("JUAN PROVEEDOR SA", f.ExecuteScalar("SELECT NOMBREBENE FROM DEBITOS WHERE CODDEBITO = " & cod))
            Assert.Equal(1750000D, CDec(f.ExecuteScalar("SELECT IMPORTE FROM DEBITOS WHERE CODDEBITO = " & cod)))
            ' The save took number 501, and the cheque book's last number moves from 500 to 501.
            Assert.Equal("501", f.ExecuteScalar("SELECT ULTIMONUMERO FROM CHEQUERA WHERE CODEMPRESA = 81"))
            ' One ORDENPAGOCHEQUE row for each grid line.
            Assert.Equal("2", f.CONTADOR("CODAFECTADA", "ORDENPAGOCHEQUE", "CODDEBITO = " & cod))
            Assert.Equal(2, Lineas(ventana).Rows.Count)

            ' The payee typed key by key, through the box's own KeyPress handler.
            Pulsar(ventana, "cmdModificar")
            ' The box is cleared first, because Teclear adds its keys to what the box already
            ' holds.
            Caja(ventana, "TextBox12").Text = ""
            ' Accents, ñ, "&" and digits all pass the handler unchanged, as the saved name shows.
            Teclear(ventana, "TextBox12", "JOSÉ PEÑA & CÍA. 123")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro Modificado", Aviso(ventana))
            Assert.Equal("JOSÉ PEÑA & CÍA. 123", f.ExecuteScalar("SELECT NOMBREBENE FROM DEBITOS WHERE CODDEBITO = " & cod))
            ' The lines are saved again as the grid holds them: both.
            Assert.Equal("2", f.CONTADOR("CODAFECTADA", "ORDENPAGOCHEQUE", "CODDEBITO = " & cod))

            Pulsar(ventana, "cmdEliminar")
            ' Exactly one confirmation, answered Sí by Contestar, comes before the delete.
            Assert.Equal({"Esta seguro de eliminar el Nro de Boleta/Cheque &501?"}, Preguntas)
            Assert.Equal("Registro Eliminado", Aviso(ventana))
            Assert.Equal("0", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 81"))
            ' Deleting the cheque removes its order links as well.
            Assert.Equal("0", f.CONTADOR("CODAFECTADA", "ORDENPAGOCHEQUE", "CODEMPRESA = 81"))
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    ' Typed the es-PY way, "." separates the thousands.
    <Fact>
    Public Sub Un_importe_tecleado_con_punto_de_miles_se_graba_entero()
        Sembrar()
        Dim ventana As New debitos
        Try
            ventana.Show()
            Cabecera(ventana)
            ' "300.000" must become 300000, not 300 with a decimal part.
            Escribir(ventana, "TxtMoneda1", "300.000", "TextBox12")
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro guardado correctamente", Aviso(ventana))
            Assert.Equal(300000D, CDec(f.ExecuteScalar("SELECT IMPORTE FROM DEBITOS WHERE CODDEBITO = " & Codigo("501"))))
            ' Browsing reloads from the table, so the display shows the stored amount with two
            ' decimals.
            Pulsar(ventana, "cmdPrimero")
            Assert.Equal("300.000,00", Caja(ventana, "TxtMoneda1").Text)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    ' A date that is no date is told and nothing is saved; a cheque left without its due date is
    ' saved.
    <Fact>
    Public Sub Una_fecha_mal_escrita_se_avisa_y_sin_vencimiento_se_graba()
        Sembrar()
        Dim ventana As New debitos
        Try
            ventana.Show()
            Cabecera(ventana)
            Escribir(ventana, "TxtMoneda1", "300.000", "TextBox12")
            ' Set without leaving the box, so the date is only checked on saving. 31 February does
            ' not exist.
            Caja(ventana, "TextBox4").Text = "31/02/2026"
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("La fecha introducida está mal escrita", Aviso(ventana))
            Assert.Equal("0", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 81"))
            Caja(ventana, "TextBox4").Text = "15/12/2026"
            ' The second save, with an empty due date, succeeds.
            Caja(ventana, "TextBox16").Text = ""
            Pulsar(ventana, "cmdGrabar")
            Assert.Equal("Registro guardado correctamente", Aviso(ventana))
            Assert.Equal("1", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 81"))
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    ' A click on the grid below its lines chooses none: the next order is added, not written
    ' over a line.
    <Fact>
    Public Sub Un_clic_fuera_de_las_lineas_no_cambia_la_orden_que_se_agrega()
        Sembrar()
        Dim ventana As New debitos
        Try
            ventana.Show()
            Cabecera(ventana)
            Orden(ventana, "2101")
            Dim grilla = Caja(ventana, "DataGrid1")
            ' A left click at x 5, five pixels above the grid's bottom edge, which is below the
            ' single line added. It is raised through the protected OnMouseUp.
            GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grilla, {New MouseEventArgs(MouseButtons.Left, 1, 5, grilla.Height - 5, 0)})
            Orden(ventana, "2102")
            ' The lines keep their order: 2101 first, 2102 appended after it.
            Assert.Equal({"2101", "2102"}, Lineas(ventana).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NRORDEN"))))
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub OP_carga_las_ordenes_del_proveedor_elegido_en_su_busqueda()
        Sembrar()
        ' What orders 2101 and 2102 have due by the cheque's date; 2103 falls due later.
        Assert.True(f.Insertar("INSERT INTO FACTURAPAGAR (CODCOMPRA, CODEMPRESA, FECHAVCTO, SALDOCUOTA) VALUES (2101, 81, '10/12/2026', 1500000) " & _
            "INSERT INTO FACTURAPAGAR (CODCOMPRA, CODEMPRESA, FECHAVCTO, SALDOCUOTA) VALUES (2102, 81, '15/12/2026', 250000) " & _
            "INSERT INTO FACTURAPAGAR (CODCOMPRA, CODEMPRESA, FECHAVCTO, SALDOCUOTA) VALUES (2103, 81, '20/01/2027', 300000)"))
        Dim ventana As New debitos
        Try
            ventana.Show()
            Cabecera(ventana)
            ' A "*" in the supplier box opens BuscarProducto. Elegir picks P2101, and Respondiendo
            ' returns 1, the one search that opened.
            Assert.Equal(1, Respondiendo(Of BuscarProducto)(Elegir("P2101"), Sub() Tecla(ventana, "TextBox17", "*"c)))
            Pulsar(ventana, "cmdCargarOrdenes")
            ' The total is 1.500.000 + 250.000 = 1.750.000.
            Assert.Equal({"2101", "2102"}, Lineas(ventana).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NRORDEN"))))
            Assert.Equal("1750000.00", CType(Caja(ventana, "TxtMoneda1"), TxtMoneda.TxtMoneda).TxtMonedaBase)
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Se_recorren_y_se_buscan_los_cheques_con_sus_lineas()
        Sembrar()
        Cheque("502", 2101, "BENE 502", "2101=1500000")
        Cheque("503", 2101, "BENE 503", "2102=250000", "2103=300000")
        ' Cheque 502 has one line and 503 has two. Which one browsing shows first is not assumed,
        ' so counts are looked up by the number shown.
        Dim porCheque As New Dictionary(Of String, Integer) From {{"502", 1}, {"503", 2}}
        Dim ventana As New debitos
        Try
            ventana.Show()
            Pulsar(ventana, "cmdPrimero")
            Dim primero = Caja(ventana, "TextBox3").Text
            Assert.Equal("BENE " & primero, Caja(ventana, "TextBox12").Text)
            Assert.Equal(porCheque(primero), Lineas(ventana).Rows.Count)
            Pulsar(ventana, "cmdSiguiente")
            Dim segundo = Caja(ventana, "TextBox3").Text
            ' Whatever the order, the two cheques browsed are exactly 502 and 503.
            Assert.Equal({"502", "503"}, {primero, segundo}.OrderBy(Function(n) n))
            Assert.Equal("BENE " & segundo, Caja(ventana, "TextBox12").Text)
            Assert.Equal(porCheque(segundo), Lineas(ventana).Rows.Count)
            Pulsar(ventana, "cmdAnterior")
            Assert.Equal(primero, Caja(ventana, "TextBox3").Text)
            Pulsar(ventana, "cmdUltimo")
            Assert.Equal(segundo, Caja(ventana, "TextBox3").Text)

            ' The search is answered with the first cheque's number. The form then shows that
            ' cheque again, with its code, payee and lines.
            Buscado = primero
            Pulsar(ventana, "cmdBuscar")
            Assert.Equal(Codigo(primero), Caja(ventana, "TextBox1").Text)
            Assert.Equal(primero, Caja(ventana, "TextBox3").Text)
            Assert.Equal("BENE " & primero, Caja(ventana, "TextBox12").Text)
            Assert.Equal(porCheque(primero), Lineas(ventana).Rows.Count)
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub El_reporte_lista_los_cheques_de_la_empresa()
        Sembrar()
        Cheque("502", 2101, "BENE 502", "2101=1500000")
        ' A cheque of the type that prints no cheque, with no lines and a total of 0.
        Cheque("503", 2102, "BENE 503")
        Dim ventana As New debitos
        Try
            ventana.Show()
            Pulsar(ventana, "cmdReporte")
            ' Single: exactly one report window must have opened.
            Dim informe = Application.OpenForms.OfType(Of VerInformes)().Single()
            Try
                Dim tablas As New Dictionary(Of String, DataTable)
                ' A breadth-first walk over the report window's controls. It collects each
                ' DataGridView's bound table by TableName, because the grids sit nested at a depth
                ' the test does not fix.
                Dim pendientes As New Queue(Of Control)({informe})
                While pendientes.Count > 0
                    Dim c = pendientes.Dequeue()
                    If TypeOf c Is DataGridView Then
                        Dim t = CType(CType(c, DataGridView).DataSource, DataTable)
                        tablas(t.TableName) = t
                    End If
                    For Each hijo As Control In c.Controls
                        pendientes.Enqueue(hijo)
                    Next
                End While
                Assert.Equal("EMPRESA 81", tablas("Cabecera").Rows(0)("Campo1"))
                ' Rows are sorted by cheque number (Campo3), so the assertions do not depend on
                ' the report's order.
                Dim filas = tablas("Detalle").Rows.Cast(Of DataRow)().OrderBy(Function(r) CStr(r("Campo3"))).ToList()
                Assert.Equal({"502", "503"}, filas.Select(Function(r) CStr(r("Campo3"))))
                Assert.Equal({"CHEQUE 2101", "DEBITO 2102"}, filas.Select(Function(r) CStr(r("Campo2"))))
                Assert.Equal({"BENE 502", "BENE 503"}, filas.Select(Function(r) CStr(r("Campo11"))))
            Finally
                ' Closed in its own Finally, so a failed assertion leaves no report window behind.
                informe.Close()
            End Try
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub El_cheque_se_imprime_en_la_impresora_de_la_maquina()
        Sembrar()
        Cheque("502", 2102, "BENE 502")
        ' Cheque 502 is of the type that prints no cheque. Cheque 503 prints and pays order 2101
        ' for 1.500.000.
        Cheque("503", 2101, "BENE 503", "2101=1500000")
        Dim ventana As New debitos
        Try
            ventana.Show()
            ' While a new one is entered, and on a debit whose type prints no cheque.
            Pulsar(ventana, "cmdNuevo")
            Pulsar(ventana, "debi")
            Assert.Equal("El Tipo de documento no es cheque", Aviso(ventana))
            ' Cancel leaves entry mode before the search.
            Pulsar(ventana, "cmdCancelar")
            Buscado = "502"
            Pulsar(ventana, "cmdBuscar")
            Pulsar(ventana, "debi")
            Assert.Equal("El Tipo de documento no es cheque", Aviso(ventana))
            ' Neither refusal asked a question.
            Assert.Empty(Preguntas)

            ' A workstation with no printer for the cheque book's voucher type.
            Buscado = "503"
            Pulsar(ventana, "cmdBuscar")
            Pulsar(ventana, "debi")
            ' For a printing cheque the form asks first, and Contestar answers Sí. No DETPC row
            ' exists yet for voucher type 2101 at this machine.
            Assert.Equal({"Desea imprimir este Comprobante"}, Preguntas)
            Assert.Equal("No ha seleccionado una impresora", Aviso(ventana))
            Assert.Empty(Mensajes)

            ' With a printer that this machine does not have, the Crystal stand-in says so.
            Assert.True(f.Insertar("INSERT INTO DETPC (CODCOMPROBANTE, CODEMPRESA, CODSUCURSAL, IMPRESORA, IP, RANGO1, RANGO2, ULTIMO) VALUES (2101, 81, 1, 'EPSON 2101', '10.0.21.1', 1, 900, 1)"))
            Pulsar(ventana, "debi")
            ' Assert.Single: exactly one message came, naming the printer.
            Assert.Equal("La impresora 'EPSON 2101' no está instalada.", Assert.Single(Mensajes))
            ' With CUPS's PDF printer: the cheque's data (TalnoTec.Informes.ImpCheque) is printed.
            Assert.True(f.Insertar("UPDATE DETPC SET IMPRESORA = 'PDF' WHERE CODEMPRESA = 81"))
            Dim texto = Impreso(Sub() Pulsar(ventana, "debi"))
            ' The amount 1.500.000 appears in words, together with the payee.
            Assert.Contains("UN MILLON QUINIENTOS MIL", texto)
            Assert.Contains("BENE 503", texto)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Una_cuenta_de_otro_banco_no_se_acepta()
        Sembrar()
        ' A second bank with no account of its own. Account 2101-01 belongs to bank 2101.
        Assert.True(f.Insertar("INSERT INTO BANCO (CODBANCO, NUMBANCO, DESBANCO, CODEMPRESA) VALUES (2102, 'B2102', 'BANCO 2102', 81)"))
        Dim ventana As New debitos
        Try
            ventana.Show()
            Pulsar(ventana, "cmdNuevo")
            Escribir(ventana, "TextBox14", "B2102", "TextBox5")
            Escribir(ventana, "TextBox5", "2101-01", "TextBox2")
            Assert.Equal("La Cuenta no coincide con el Banco", Aviso(ventana))
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_numero_de_cheque_que_ya_existe_en_la_cuenta_no_se_graba()
        Sembrar()
        Cheque("502", 2101, "BENE 502", "2101=1500000")
        Dim ventana As New debitos
        Try
            ventana.Show()
            Cabecera(ventana)
            ' Number 502 already exists on this account, so leaving the box warns at once.
            Escribir(ventana, "TextBox3", "502", "TextBox4")
            Assert.Equal("Nro. de Boleta ya existe!!", Aviso(ventana))
            Orden(ventana, "2102")
            Pulsar(ventana, "cmdGrabar")
            ' Saving anyway is refused by a second check. cmdGrabar stays enabled for another try,
            ' and neither the cheque nor the link for order 2102 is written.
            Assert.Equal("Ya Comprobante ya Existe..", Aviso(ventana))
            Assert.True(Caja(ventana, "cmdGrabar").Enabled)
            Assert.Equal("1", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 81"))
            Assert.Equal("0", f.CONTADOR("CODAFECTADA", "ORDENPAGOCHEQUE", "NROORDEN = 2102"))
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Una_orden_de_pago_propone_lo_que_falta_pagar_y_no_se_paga_dos_veces()
        Sembrar()
        ' Order 2101 (1.500.000) is half paid by an earlier cheque and has 50.000 of retentions;
        ' order 2102 is paid in full.
        Cheque("502", 2101, "BENE 502", "2101=750000", "2102=250000")
        ' The retentions are 30.000 of IVA plus 20.000 of renta, which makes 50.000.
        Assert.True(f.Insertar("INSERT INTO PAGORETENFACTURA (CODCOMPRA, CODRETEN, IMPORTEIVA, IMPORTERENTA) VALUES (2101, 2101, 30000, 20000)"))
        Dim ventana As New debitos
        Try
            ventana.Show()
            Cabecera(ventana)
            Escribir(ventana, "TextBox17", "P2101", "TextBox19")
            Escribir(ventana, "TextBox19", "2101", "TxtMoneda4")
            ' The proposed balance is 1.500.000 − 750.000 already paid − 50.000 retained =
            ' 700.000.
            Assert.Equal("700000", CType(Caja(ventana, "TxtMoneda4"), TxtMoneda.TxtMoneda).TxtMonedaBase)
            Pulsar(ventana, "Volcar2")
            Assert.Equal(1, Lineas(ventana).Rows.Count)

            ' The same order again.
            Escribir(ventana, "TextBox17", "P2101", "TextBox19")
            Escribir(ventana, "TextBox19", "2101", "TxtMoneda4")
            Pulsar(ventana, "Volcar2")
            ' The order is already in the grid, so it is refused and the grid keeps one line.
            Assert.Equal("Ya existe este Nro de Orden en el detalle", Aviso(ventana))
            Assert.Equal(1, Lineas(ventana).Rows.Count)

            ' An order paid in full.
            Escribir(ventana, "TextBox17", "P2101", "TextBox19")
            Escribir(ventana, "TextBox19", "2102", "TxtMoneda4")
            ' Cheque 502 covers all 250.000 of order 2102, so no balance is proposed, and Volcar2
            ' then finds no amount.
            Assert.Equal("Esta Orden de pago ya fue afectada con un cheque", Aviso(ventana))
            Pulsar(ventana, "Volcar2")
            Assert.Equal("Ingrese un Importe", Aviso(ventana))
            Assert.Equal(1, Lineas(ventana).Rows.Count)
            ' The total stays at the one line of 700.000.
            Assert.Equal("700000.00", CType(Caja(ventana, "TxtMoneda1"), TxtMoneda.TxtMoneda).TxtMonedaBase)
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_cheque_conciliado_no_se_modifica_ni_se_borra()
        Sembrar()
        Dim cod = Cheque("502", 2101, "BENE 502", "2101=1500000")
        ' A FECHACONCILIACION on the debit marks it as reconciled.
        Assert.True(f.Insertar("UPDATE DEBITOS SET FECHACONCILIACION = '20/12/2026' WHERE CODDEBITO = " & cod))
        Dim ventana As New debitos
        Try
            ventana.Show()
            Pulsar(ventana, "cmdModificar")
            Assert.Equal("Movimiento ya fue Conciliado", Aviso(ventana))
            ' cmdGrabar stays disabled, since modify mode was refused.
            Assert.False(Caja(ventana, "cmdGrabar").Enabled)
            Pulsar(ventana, "cmdEliminar")
            Assert.Equal("Movimiento ya fue Conciliado", Aviso(ventana))
            ' The delete is refused before any confirmation is asked.
            Assert.Empty(Preguntas)
            Assert.Equal("1", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 81"))
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Un_cheque_entregado_al_proveedor_no_se_borra()
        Sembrar()
        Cheque("502", 2101, "BENE 502", "2101=1500000")
        ' The cheque is matched by bank 2101 and number 502, not by CODDEBITO.
        Assert.True(f.Insertar("INSERT INTO CHEQUEEMITIDO (CODBANCO, CODEMPRESA, NUMEROCHEQUE) VALUES (2101, 81, 502)"))
        Dim ventana As New debitos
        Try
            ventana.Show()
            Pulsar(ventana, "cmdEliminar")
            Assert.Equal("Este Cheque fue utilizado para pagar a Proveedor, No se puede Eliminar", Aviso(ventana))
            Assert.Empty(Preguntas)
            Assert.Equal("1", f.CONTADOR("CODDEBITO", "DEBITOS", "CODEMPRESA = 81"))
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub

    <Fact>
    Public Sub Modificar_avisa_que_el_cheque_ya_paso_a_contabilidad()
        Sembrar()
        Dim cod = Cheque("502", 2101, "BENE 502", "2101=1500000")
        Assert.True(f.Insertar("INSERT INTO MOVIASIENTOMOVI (CODDEBITO, CODEMPRESA) VALUES (" & cod & ", 81)"))
        Dim ventana As New debitos
        Try
            ventana.Show()
            Pulsar(ventana, "cmdModificar")
            Assert.Equal("Nro. de Boleta ya paso a Contabilidad!!", Aviso(ventana))
            ' cmdGrabar is enabled afterwards, unlike the reconciled case, where it is not.
            Assert.True(Caja(ventana, "cmdGrabar").Enabled)
            Assert.Empty(Mensajes)
        Finally
            ventana.Close()
            Limpiar()
        End Try
    End Sub
End Class
