Imports SentTransferencia.SentTransferencia
Imports Funcion.Funcion
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class Transferencia
    Inherits System.Windows.Forms.Form

#Region "Variables"

    ''' <summary>
    ''' Source of this screen's data: the transfer list (DsRecorrerCodigo), one transfer's detail
    ''' (DsRecorrerDescripcion) and the currency rates reader (RecorrerCotizacion).
    ''' </summary>
    Private sentTransferencia As SentTransferencia.SentTransferencia
    ''' <summary>
    ''' Generic lookups: Descripcion_Tabla turns a code into a number or description, and
    ''' Validar_Tabla gives the value that the duplicate check and ImpChq use.
    ''' </summary>
    Private sentFuncion As Funcion.Funcion
    ''' <summary>
    ''' VerificarDatos reloads only while this is True and sets it False afterwards, so later calls
    ''' do nothing until it is set True again.
    ''' </summary>
    Private CargarDatos As Boolean
    ''' <summary>
    ''' List of the company's transfers; TextBox1 is bound to its CODCREDITO column, so the list's
    ''' current row decides which transfer's detail is fetched.
    ''' </summary>
    Private ds As DataSet
    ''' <summary>
    ''' Detail of one transfer, debit and credit sides in one row; each load disposes and clears the
    ''' previous one before replacing it.
    ''' </summary>
    Private DsMover As DataSet
    Private Nombre_Reporte As String
    ''' <summary>
    ''' Set to 0 whenever a transfer is loaded from the search.
    ''' </summary>
    Private univo As Long
    ''' <summary>
    ''' IMPRIMECHEQUE value of the debit type last picked through the TextBox2 search; it is not
    ''' changed when that search returns nothing.
    ''' </summary>
    Private ImpChq As Long
    Private Fecha As String
    ''' <summary>
    ''' NUMMONEDA of the debit currency (TextBox7.Tag); only a load from the search fills it.
    ''' </summary>
    Private numMoneda As String

#End Region

    ''' <summary>
    ''' Builds the screen and the objects it works with. CargarDatos starts True so that Load
    ''' reads the list of transfers that the navigation buttons move through.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        sentTransferencia = New SentTransferencia.SentTransferencia
        sentFuncion = New Funcion.Funcion
        ds = New DataSet
        DsMover = New DataSet
        CargarDatos = True
    End Sub

    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda3 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Fecha1 As Fecha.Fecha
    Friend WithEvents TxtMoneda4 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda1 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda2 As TxtMoneda.TxtMoneda
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdGrabar As System.Windows.Forms.Button

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure: that check shows its message,
    ''' moves focus to the control concerned and returns False, so the user fixes one field at a
    ''' time. True means every field has text and the voucher is not a duplicate.
    ''' </summary>
    Function validaciones() As Boolean
        If TextBox14.Text.Trim() = "" Then
            Mensaje("Ingrese un Banco")
            TextBox14.Focus()
            Return False
        End If

        If TextBox5.Text.Trim() = "" Then
            Mensaje("Ingrese un numero de cuenta")
            TextBox5.Focus()
            Return False
        End If

        If TextBox2.Text.Trim() = "" Then
            Mensaje("Ingrese un TipoDebito")
            TextBox2.Focus()
            Return False
        End If

        If TextBox3.Text.Trim() = "" Then
            Mensaje("Ingrese un número de Boleta")
            TextBox3.Focus()
            Return False
        End If

        If Fecha1.FechaCadena = "" Then
            Mensaje("Ingrese una Fecha")
            Fecha1.Focus()
            Return False
        End If

        If TxtMoneda1.Text.Trim() = "" Then
            Mensaje("Ingrese un importe")
            TxtMoneda1.Focus()
            Return False
        End If

        If TxtMoneda2.Text.Trim() = "" Then
            Mensaje("Ingrese una Cotización1")
            TxtMoneda2.Focus()
            Return False
        End If

        If TxtMoneda3.Text.Trim() = "" Then
            Mensaje("Ingrese una Cotización2")
            TxtMoneda3.Focus()
            Return False
        End If

        ' Duplicate check on DEBITOS: the NUMBOLETA in TextBox3, limited by company, by bank code
        ' (TextBox14.Tag) and by account, with the account text's single quotes doubled (12'3
        ' becomes '12''3'). A nonzero result fails only when the button does not read "&Grabar
        ' Mod.", so an edited transfer may keep its own number. The query runs in both cases
        ' because VB's And does not short-circuit.
        If sentFuncion.Validar_Tabla("CODDEBITO", "DEBITOS", "NUMBOLETA", TextBox3.Text, Principal.EmpCodigo & "  and CODBANCO = " & TextBox14.Tag & "" & "  and NUMCUENTA = '" & Replace(TextBox5.Text, "'", "''") & "'") <> 0 And cmdGrabar.Text <> "&Grabar Mod." Then
            Mensaje("Ya Comprobante ya Existe..")
            TextBox5.Focus()
            Return False
        End If

        Return True

    End Function

#Region "Metodos"

    ''' <summary>
    ''' Opens the generic search over DEBITOS rows that have a CODCREDITO in this company, with
    ''' dates as dd/mm/yyyy (CONVERT style 103) and the amount as text with 2 decimals. A nonzero
    ''' Campo_clave_tablas is the chosen key, which goes into TextBox1 and is then used to load that
    ''' transfer; 0 leaves the screen unchanged.
    ''' </summary>
    Private Sub Buscar()
        Buscar_Tabla("DEBITOS", "NOMBREBENE", "CODCREDITO", "CONVERT(VARCHAR(25),NUMBOLETA)", "Buscar Débito", "CODCREDITO IS NOT NULL AND CODEMPRESA =", "", " ", "CONVERT(VARCHAR(10),FECHA,103)", "Emisión", "CONVERT(VARCHAR(10),FECHAVENCIMIENTO,103)", "Vencimiento", "LTRIM(STR(IMPORTE,18,2))", "Importe", "NUMCUENTA", "Cuenta", "")
        If Not Campo_clave_tablas = 0 Then
            TextBox1.Text = Campo_clave_tablas
            AsignarDataBindsBuscar(Campo_clave_tablas)
        End If
    End Sub


    ''' <summary>
    ''' Public entry point that loads the transfer list and shows its first transfer, only while
    ''' CargarDatos is True.
    ''' </summary>
    Public Sub VerificarDatos()

        If CargarDatos = True Then
            ' The old list is emptied before it is replaced by the one from the database.
            ds.Clear()
            ds = sentTransferencia.DsRecorrerCodigo(Principal.EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If

    End Sub

    ''' <summary>
    ''' Loads and shows the transfer at the list's current position. TextBox1 is bound to ds so that
    ''' it receives the current CODCREDITO, and that text keys the detail query. All controls are
    ''' then bound to the detail row, DecimalMoneda sets the decimals, and every binding is removed,
    ''' so the controls keep the values as plain text.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        LimpiarDataBindings()

        ' Binding through the form's BindingContext puts the current row's CODCREDITO into
        ' TextBox1 at once; the detail query below reads it.
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODCREDITO"))

        DsMover.Dispose()
        DsMover.Clear()
        ' Val turns an empty TextBox1 (empty list) into 0, so the detail query then runs with code
        ' 0.
        DsMover = sentTransferencia.DsRecorrerDescripcion(Val(TextBox1.Text), Principal.EmpCodigo)
        'Debito
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBOLETA_DEBITO"))
        TextBox8.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMDEPOSITO_CREDITO"))
        Fecha1.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA_DEBITO"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA_DEBITO"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION_DEBITO"))
        ' For each lookup box, Tag holds the internal code that the other lookups and the
        ' duplicate check use, Text holds the number the user sees, and the label next to it holds
        ' the description.
        TextBox14.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO_DEBITO"))
        TextBox14.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO_DEBITO"))
        Label16.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO_DEBITO"))
        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPODEBITO_DEBITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPODEBITO"))
        Label15.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPODEBITO_DEBITO"))
        TextBox15.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCHEQUE_DEBITO"))
        TextBox15.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCHEQUE_DEBITO"))
        Label21.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCHEQUE_DEBITO"))
        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE_DEBITO"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1_DEBITO"))
        ' The third amount box shows the credit side's EFECTIVO, although it sits with the debit
        ' bindings.
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.EFECTIVO_CREDITO"))
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA_DEBITO"))
        TextBox7.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA_DEBITO"))
        Label17.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA_DEBITO"))
        'Credito
        TextBox9.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO_CREDITO"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO_CREDITO"))
        Label14.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO_CREDITO"))
        TextBox16.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA_CREDITO"))
        TextBox16.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA_CREDITO"))
        Label12.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA_CREDITO"))
        TextBox6.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA_CREDITO"))
        Label23.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION_CREDITO"))
        TextBox4.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCREDITO_CREDITO"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCREDITO_CREDITO"))
        Label11.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCREDITO_CREDITO"))
        TxtMoneda4.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1_CREDITO"))

        ' Reads the currency codes just bound into TextBox7.Tag and TextBox16.Tag, so it has to
        ' run after the binding.
        DecimalMoneda()
        ' With the bindings removed, later edits and Limpiar no longer write back into DsMover,
        ' and the controls keep the values already shown.
        LimpiarDataBindings()

        ' Each amount box is given its own text again after DecimalMoneda has set its decimals.
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        TxtMoneda4.TextoSQL(TxtMoneda4.Text)
        ' Each load from the list empties Nombre_Reporte.
        Nombre_Reporte = ""

    End Sub

    ''' <summary>
    ''' Same as AsignarDataBinds, but the transfer key comes from the search and is not taken from
    ''' ds. It also fills numMoneda, resets univo, and removes the bindings only at the end, after
    ''' the amount boxes have been given their text again.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)
        LimpiarDataBindings()

        DsMover.Dispose()
        DsMover.Clear()
        ' The key arrives as text; Val makes it numeric, and text that is not a number gives 0.
        DsMover = sentTransferencia.DsRecorrerDescripcion(Val(parametro_busqueda), Principal.EmpCodigo)
        'Debito
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBOLETA_DEBITO"))
        TextBox8.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMDEPOSITO_CREDITO"))
        Fecha1.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA_DEBITO"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA_DEBITO"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION_DEBITO"))
        TextBox14.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO_DEBITO"))
        TextBox14.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO_DEBITO"))
        Label16.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO_DEBITO"))
        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPODEBITO_DEBITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPODEBITO"))
        Label15.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPODEBITO_DEBITO"))
        TextBox15.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCHEQUE_DEBITO"))
        TextBox15.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCHEQUE_DEBITO"))
        Label21.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCHEQUE_DEBITO"))
        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE_DEBITO"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1_DEBITO"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.EFECTIVO_CREDITO"))
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA_DEBITO"))
        TextBox7.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA_DEBITO"))
        Label17.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA_DEBITO"))
        'Credito
        TextBox9.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO_CREDITO"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO_CREDITO"))
        Label14.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO_CREDITO"))
        TextBox16.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA_CREDITO"))
        TextBox16.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA_CREDITO"))
        Label12.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA_CREDITO"))
        TextBox6.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA_CREDITO"))
        Label23.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION_CREDITO"))
        TextBox4.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCREDITO_CREDITO"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCREDITO_CREDITO"))
        Label11.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCREDITO_CREDITO"))
        TxtMoneda4.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1_CREDITO"))
        ' TextBox7.Tag already holds CODMONEDA_DEBITO from the binding above, which is why this
        ' lookup comes after the bindings.
        numMoneda = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", TextBox7.Tag, Principal.EmpCodigo)

        DecimalMoneda()

        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        TxtMoneda4.TextoSQL(TxtMoneda4.Text)

        univo = 0

        ' Bindings are dropped last, so the amount boxes are still bound while TextoSQL runs.
        LimpiarDataBindings()

    End Sub


    ''' <summary>
    ''' Empties the transfer on screen: both sides' codes (Tag 0, as the searches leave a box with
    ''' nothing chosen), numbers, amounts, date and descriptions.
    ''' </summary>
    Private Sub Limpiar()
        TextBox1.Text = ""
        'Debito
        TextBox14.Tag = 0
        TextBox14.Text = ""
        TextBox5.Text = ""
        TextBox2.Tag = 0
        TextBox2.Text = ""
        TextBox15.Tag = 0
        TextBox15.Text = ""
        TextBox7.Tag = 0
        TextBox7.Text = ""
        TextBox3.Text = ""
        Fecha1.Text = ""
        TxtMoneda1.Text = ""
        TxtMoneda2.Text = ""
        'Credito
        TextBox9.Tag = 0
        TextBox9.Text = ""
        TextBox6.Text = ""
        TextBox16.Tag = 0
        TextBox16.Text = ""
        TextBox4.Tag = 0
        TextBox4.Text = ""
        TextBox8.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        'labels
        Label7.Text = ""
        Label15.Text = ""
        Label16.Text = ""
        Label17.Text = ""
        Label21.Text = ""
        Label14.Text = ""
        Label23.Text = ""
        Label12.Text = ""
        Label11.Text = ""
    End Sub

    ''' <summary>
    ''' The decimals of the amount boxes, before they show a transfer: each amount those of its
    ''' own account's currency (MONEDA.DECIMALES "0" means none, any other CANDECIMALESIMPORTE),
    ''' the origin in TextBox7's currency and the calculated one in TextBox16's; the two rates
    ''' CANDECIMALESIMPORTE.
    ''' </summary>
    Private Sub DecimalMoneda()
        ' The comparison is on the returned text, so only exactly "0" gives whole amounts; any
        ' other text gets CANDECIMALESIMPORTE. A Tag of 0 left by Limpiar is looked up as currency
        ' code 0.
        If sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox7.Tag), Principal.EmpCodigo) = "0" Then
            TxtMoneda1.TxtMonedaDecimales = 0
        Else
            TxtMoneda1.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        End If
        If sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Val(TextBox16.Tag), Principal.EmpCodigo) = "0" Then
            TxtMoneda3.TxtMonedaDecimales = 0
        Else
            TxtMoneda3.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        End If
        TxtMoneda2.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        TxtMoneda4.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
    End Sub

    ''' <summary>
    ''' Shows in dgCotizacion the latest rate of each currency of the company (description,
    ''' buying and selling factor, date), as SentTransferencia.RecorrerCotizacion reads them.
    ''' </summary>
    Private Sub CargarCotizacion()
        Dim dtCotizacion As New DataTable("COTIZACION")
        ' The reader is closed in Finally, so it is closed even when Load throws.
        Dim dr As SqlClient.SqlDataReader = sentTransferencia.RecorrerCotizacion(Principal.EmpCodigo)
        Try
            dtCotizacion.Load(dr)
        Finally
            dr.Close()
        End Try
        ' The grid gets the table only after it has loaded completely.
        dgCotizacion.DataSource = dtCotizacion
    End Sub

    ''' <summary>
    ''' Removes every binding the two loading methods add. They call it first because WinForms
    ''' throws when a second binding is added for a property that is already bound, such as a second
    ''' Text binding on TextBox1.
    ''' </summary>
    Private Sub LimpiarDataBindings()
        TextBox1.DataBindings.Clear()
        'deito
        TextBox5.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        'credito
        TextBox6.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        'Debito
        TextBox14.DataBindings.Clear()
        TextBox15.DataBindings.Clear()
        TextBox16.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        TxtMoneda4.DataBindings.Clear()
        'labels
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()
        Label21.DataBindings.Clear()
        Label14.DataBindings.Clear()
        Label23.DataBindings.Clear()
        Label12.DataBindings.Clear()
        Label11.DataBindings.Clear()

        Fecha1.DataBindings.Clear()

    End Sub

#End Region

    ''' <summary>
    ''' The arrow keys move up and down the debit column: TextBox14, TextBox5, TextBox2, TextBox15,
    ''' TxtMoneda2. From TxtMoneda2, Up goes to TextBox7 and Down to the credit side's TextBox9.
    ''' </summary>
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox14.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox15.Focus()
        End Select
    End Sub

    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox15.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TxtMoneda2.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Down from the last debit field jumps to the credit bank, TextBox9.
    ''' </summary>
    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
            Case Keys.Down
                TextBox9.Focus()
        End Select
    End Sub


    ''' <summary>
    ''' Each KeyPress handler follows one pattern: a character not found in Principal.StringCadena
    ''' is set to 0 and swallowed, an allowed Enter moves focus to the next field, and an allowed
    ''' '*' (42) opens a search. Because filtering comes first, Enter and '*' only act when
    ''' StringCadena contains them.
    ''' </summary>
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        ' Character code of the key pressed; 13 is Enter and 42 is '*'.
        Dim asci As Int16 = Asc(e.KeyChar)
        Dim key As Object = Principal.StringCadena

        ' InStr returns 0 when the character is not in the allowed set, and that character is then
        ' discarded.
        If InStr(key, Chr(asci)) = 0 Then
            asci = 0
        Else
            If asci = 13 Then TextBox5.Focus()
        End If

        If asci = 42 Then
            ' Bank search without extra filters; Campo_clave_tablas is 0 when nothing was chosen,
            ' and then the bank's code, number and description are cleared.
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox14.Tag = 0
                TextBox14.Text = ""
                Label16.Text = ""
            Else
                TextBox14.Tag = Campo_clave_tablas
                ' The number shown and the description are read again from BANCO by the chosen
                ' code; Tag keeps the code itself.
                TextBox14.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, Principal.EmpCodigo)
                Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, Principal.EmpCodigo)
            End If
            ' The '*' itself is swallowed, so it never appears in the box.
            asci = 0
        End If
        ' Handled = True stops the character from reaching the text box.
        If asci = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same key filter as the bank box. '*' searches only the active accounts of the bank in
    ''' TextBox14.Tag. The choice comes back as an account number string, where "0" means nothing
    ''' was chosen.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim asci As Int16 = Asc(e.KeyChar)
        Dim key As Object = Principal.StringCadena
        If InStr(key, Chr(asci)) = 0 Then
            asci = 0
        Else
            If asci = 13 Then TextBox2.Focus()

        End If

        If asci = 42 Then
            ' With TextBox14.Tag = 5 the filter becomes "CODBANCO = 5 AND CTAACTIVA = 1 AND
            ' CODEMPRESA = ", and the company code follows it. With no bank chosen, Val gives
            ' CODBANCO = 0.
            Buscar_Tabla("CUENTABANCARIA", "DESCRIPCION", "NUMCUENTA", "NUMCUENTA", "Buscar Cuenta", "CODBANCO = " & Val(TextBox14.Tag) & " AND CTAACTIVA = 1 AND CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_numero_tablas = "0" Then
                TextBox5.Tag = 0
                TextBox5.Text = ""
                Label7.Text = ""
            Else
                TextBox5.Tag = Campo_numero_tablas
                ' The key-column argument carries the extra CTAACTIVA = 1 condition in front of
                ' NUMCUENTA, so the number and description are read only from an active account.
                TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", " CTAACTIVA = 1 AND NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "CTAACTIVA = 1 AND NUMCUENTA", Campo_numero_tablas, Principal.EmpCodigo)

            End If

            asci = 0
        End If
        If asci = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Debit type box. Here the '*' code is cleared before the search opens, so it is swallowed
    ''' whatever the search returns. A choice also records the type's IMPRIMECHEQUE in ImpChq.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim asci As Int16 = Asc(e.KeyChar)
        Dim key As Object = Principal.StringCadena
        If InStr(key, Chr(asci)) = 0 Then
            asci = 0
        Else
            If asci = 13 Then TextBox15.Focus()
        End If

        If asci = 42 Then
            asci = 0
            Buscar_Tabla("TIPODEBITO", "DESTIPODEBITO", "CODTIPODEBITO", "NUMTIPODEBITO", "Buscar Tipo de Débito", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label15.Text = ""
            Else
                TextBox2.Tag = Campo_clave_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", Campo_clave_tablas, Principal.EmpCodigo)
                Label15.Text = sentFuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", Campo_clave_tablas, Principal.EmpCodigo)
                ' ImpChq changes only here; an empty choice clears the box but keeps the previous
                ' value.
                ImpChq = sentFuncion.Validar_Tabla("IMPRIMECHEQUE", "TIPODEBITO", "CODTIPODEBITO", Campo_clave_tablas, Principal.EmpCodigo)
            End If
        End If
        If asci = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Cheque type box: same filter, Enter moves to the first rate box, and '*' opens the
    ''' TIPOCHEQUE search.
    ''' </summary>
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        Dim asci As Int16 = Asc(e.KeyChar)
        Dim key As Object = Principal.StringCadena
        If InStr(key, Chr(asci)) = 0 Then
            asci = 0
        Else
            If asci = 13 Then TxtMoneda2.Focus()
        End If

        If asci = 42 Then
            Buscar_Tabla("TIPOCHEQUE", "DESTIPOCHEQUE", "CODTIPOCHEQUE", "NUMTIPOCHEQUE", "Buscar Tipo de Cheque", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox15.Tag = 0
                TextBox15.Text = ""
                Label21.Text = ""
            Else
                TextBox15.Tag = Campo_clave_tablas
                TextBox15.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", Campo_clave_tablas, Principal.EmpCodigo)
                Label21.Text = sentFuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", Campo_clave_tablas, Principal.EmpCodigo)
            End If
            asci = 0
        End If
        If asci = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' First rate box: only the character filter, with Enter moving to the credit bank; it has no
    ''' search.
    ''' </summary>
    Private Sub TxtMoneda2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        Dim asci As Int16 = Asc(e.KeyChar)
        Dim key As Object = Principal.StringCadena
        If InStr(key, Chr(asci)) = 0 Then
            asci = 0
        Else
            If asci = 13 Then TextBox9.Focus()
        End If

        If asci = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Arrow keys from the amount: Up to the date, Down to TextBox8.
    ''' </summary>
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                Fecha1.Focus()
            Case Keys.Down
                TextBox8.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Amount box: characters outside StringCadena are swallowed, and Enter moves to TextBox8.
    ''' </summary>
    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim asci As Int16 = Asc(e.KeyChar)
        Dim key As Object = Principal.StringCadena
        If InStr(key, Chr(asci)) = 0 Then
            asci = 0
        Else
            If asci = 13 Then TextBox8.Focus()
        End If

        If asci = 0 Then
            e.Handled = True
        End If
    End Sub

End Class
