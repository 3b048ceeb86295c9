''' <summary>
''' "Chequera": the chequebooks of the company's bank accounts (CHEQUERA) through
''' SentChequeras.Chequera, browsed one account at a time as Moneda browses its currencies: the
''' bank and the account ("*" opens their searches, as CuentaBancaria and debitos search them), the
''' voucher type its cheques are printed as, and a grid with a line per chequebook (cheque type,
''' first and last number, last number used). Nuevo saves an account's lines through Insertar,
''' Modificar replaces them through Modificar, Eliminar removes them all; Reporte lists them all.
''' </summary>
Public Class Chequera
    Protected sentChequera As New SentChequeras.Chequera
    ' The lines of the account shown, as drDetalle gives them and Insertar and Modificar take them.
    Protected WithEvents lineas As New DataTable

    Protected Overrides Function Recorrer() As DataSet
        Return sentChequera.DsRecorrerCodigo(EmpCodigo)
    End Function
    Protected Overrides Sub Limpiar()
        For Each caja As Control In New Control() {TextBox1, TextBox2, TextBox3, Label4, Label5, Label6}
            caja.Text = ""
        Next
        TextBox1.Tag = 0
        TextBox3.Tag = 0
        ' No account: the lines' columns, with no line.
        Cargar(sentChequera.drDetalle("", "0"))
    End Sub
    Protected Overrides Sub texto()
        MyBase.texto()
        Label1.Text = "Banco*"
        Label2.Text = "Cuenta*"
        Label3.Text = "Tipo Comprobante"
        Tool.SetToolTip(cmdReporte, "Lista las chequeras")
    End Sub
    ''' <summary>The search of the company's chequebooks, by account and bank.</summary>
    Protected Overrides Sub Buscar()
        Buscar_Tabla("CHEQUERA C INNER JOIN BANCO B ON B.CODBANCO = C.CODBANCO", "B.DESBANCO", "C.CODBANCO", "C.NUMCUENTA", "Buscar Chequera", "C.CODEMPRESA = ", "C.CODBANCO, C.NUMCUENTA, B.DESBANCO")
        If Campo_clave_tablas <> "0" Then Ubicar(Campo_numero_tablas, CLng(Campo_clave_tablas))
    End Sub

    Protected Overrides Sub Nuevo()
        MyBase.Nuevo()
        Editar(True)
        TextBox1.Focus()
    End Sub
    Protected Overrides Sub Modificar()
        ' The account and its bank are the chequebooks' key: they stay as they are.
        TextBox1.ReadOnly = True
        TextBox2.ReadOnly = True
        MyBase.Modificar()
        Editar(True)
    End Sub
    ''' <summary>
    ''' As the base does; a modification is read again, so that the lines changed and not saved
    ''' go.
    ''' </summary>
    Protected Overrides Sub Cancelar()
        Dim modificado As Boolean = cmdGrabar.Text = "&Grabar Mod."
        TextBox1.ReadOnly = False
        TextBox2.ReadOnly = False
        Editar(False)
        MyBase.Cancelar()
        If modificado Then Ubicar(TextBox2.Text, CLng(Val(TextBox1.Tag)))
    End Sub
    ''' <summary>The grid takes, changes and deletes lines while a record is new or modified.</summary>
    Protected Overridable Sub Editar(ByVal si As Boolean)
        dgChequera.ReadOnly = Not si
        dgChequera.AllowUserToDeleteRows = si
        DESTIPOCHEQUE.ReadOnly = True
        If si Then LineaNueva()
    End Sub
    ' A line with nothing typed in it.
    Private Const EnBlanco As String = "ISNULL(NUMTIPOCHEQUE, '') + ISNULL(RANGO1, '') + ISNULL(RANGO2, '') + ISNULL(ULTIMONUMERO, '') = ''"
    ''' <summary>
    ''' A blank line at the end, where the next one is typed, while there is none. (Not the grid's
    ''' own new row: Mono's adds it as a line whenever the focus leaves the grid.)
    ''' </summary>
    Private Sub LineaNueva()
        If lineas.Select(EnBlanco).Length = 0 Then lineas.Rows.Add()
    End Sub
    Private Sub dgChequera_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgChequera.CellEndEdit
        If dgChequera.AllowUserToDeleteRows Then LineaNueva()
    End Sub

    ''' <summary>
    ''' Saves the account's lines, new or modified as the caption of cmdGrabar tells (as in
    ''' TipoCuenta); bank and account come first, then the lines.
    ''' </summary>
    Protected Overrides Sub Grabar()
        If Val(TextBox1.Tag) = 0 Then
            Mensaje("El Banco no puede quedar en blanco")
            TextBox1.Focus()
        ElseIf TextBox2.Text.Trim = "" Then
            Mensaje("La Cuenta no puede quedar en blanco")
            TextBox2.Focus()
        ElseIf Label5.Text = "" Then
            Mensaje("La Cuenta no coincide con el Banco")
            TextBox2.Focus()
        Else
            Guardar(Detalle())
        End If
    End Sub
    ''' <summary>
    ''' The lines as the grid leaves them, the one being typed included; those deleted or blank
    ''' are left out.
    ''' </summary>
    Private Function Detalle() As DataTable
        dgChequera.EndEdit()
        BindingContext(lineas).EndCurrentEdit()
        Dim tabla As DataTable = lineas.Copy()
        For Each linea As DataRow In tabla.Select(EnBlanco)
            linea.Delete()
        Next
        tabla.AcceptChanges()
        Return tabla
    End Function
    ''' <summary>
    ''' Each line needs its cheque type. The voucher type goes as NULL when there is none, the
    ''' bank's and the voucher type's descriptions for the audit; the account saved is shown.
    ''' </summary>
    Private Sub Guardar(ByVal detalle As DataTable)
        If detalle.Rows.Count = 0 Then
            Mensaje("Cargue al menos un rango de cheques")
        ElseIf detalle.Select("ISNULL(CODTIPOCHEQUE, 0) = 0").Length > 0 Then
            Mensaje("El Tipo de Cheque no puede quedar en blanco")
        Else
            Dim nuevo As Boolean = cmdGrabar.Text = "&Grabar"
            Dim cuenta As String = TextBox2.Text.Trim
            Dim banco As Long = CLng(TextBox1.Tag)
            Dim comprobante As String = If(TextBox3.Text.Trim = "", "NULL", CStr(TextBox3.Tag))
            Dim guardado As Boolean
            If nuevo Then
                guardado = sentChequera.Insertar(cuenta, CStr(banco), UsuCodigo, EmpCodigo, detalle, Label4.Text, Label6.Text, comprobante)
                Mensaje(If(guardado, "Registro guardado correctamente", "Registro no se guardado correctamente"))
            Else
                guardado = sentChequera.Modificar(cuenta, CStr(banco), UsuCodigo, EmpCodigo, detalle, 2, Label4.Text, Label6.Text, comprobante)
                Mensaje(If(guardado, "Registro Modificado", "Registro No se Modifico"))
            End If
            Cancelar()
            If guardado AndAlso nuevo Then Ubicar(cuenta, banco)
        End If
    End Sub
    Protected Overrides Sub Eliminar()
        If TextBox2.Text.Trim <> "" Then ConfirmarEliminar("Esta seguro de eliminar la Chequera de la cuenta " & TextBox2.Text & "?")
    End Sub
    Protected Overrides Function Borrar() As Boolean
        Return sentChequera.Eliminar(TextBox2.Text, CStr(TextBox1.Tag), lineas, Label4.Text, Label6.Text, TextBox2.Text, UsuCodigo, EmpCodigo)
    End Function

    ''' <summary>Shows the chequebooks of the account of the current row of ds.</summary>
    Protected Overrides Sub AsignarDataBinds(ByVal ds As DataSet)
        Dim recorrido As BindingManagerBase = BindingContext(ds, "Table")
        If recorrido.Count = 0 Then
            Limpiar()
        Else
            Dim fila As DataRowView = CType(recorrido.Current, DataRowView)
            MostrarChequera(fila("NUMCUENTA").ToString, CLng(fila("CODBANCO")))
        End If
    End Sub
    ''' <summary>
    ''' Browses to the chequebooks of the account at the bank; an account without any stays as it
    ''' is, with a message.
    ''' </summary>
    Protected Sub Ubicar(ByVal cuenta As String, ByVal banco As Long)
        VerificarDatos()
        Dim filas As DataRowCollection = ds.Tables("Table").Rows
        For i As Integer = 0 To filas.Count - 1
            If String.Compare(filas(i)("NUMCUENTA").ToString, cuenta.Trim, True) = 0 AndAlso CLng(filas(i)("CODBANCO")) = banco Then
                BindingContext(ds, "Table").Position = i
                AsignarDataBinds(ds)
                Return
            End If
        Next
        Mensaje("La cuenta no tiene chequera")
    End Sub
    ''' <summary>
    ''' The account at the bank: its bank, description and voucher type from DsRecorrerDescripcion
    ''' (which gives the account's number at every bank, so the bank's row is taken), its lines
    ''' from drDetalle.
    ''' </summary>
    Private Sub MostrarChequera(ByVal cuenta As String, ByVal banco As Long)
        Dim filas() As DataRow = sentChequera.DsRecorrerDescripcion(cuenta, EmpCodigo).Tables(0).Select("CODBANCO = " & banco)
        TextBox1.Tag = banco
        TextBox2.Text = cuenta
        If filas.Length > 0 Then
            TextBox1.Text = filas(0)("NUMBANCO").ToString
            Label4.Text = filas(0)("DESBANCO").ToString
            Label5.Text = filas(0)("DESCRIPCION").ToString
            TextBox3.Tag = filas(0)("CODCOMPROBANTE")
            TextBox3.Text = filas(0)("NUMTIPOCOMPRO").ToString
            Label6.Text = filas(0)("DESCOMPROBANTE").ToString
        End If
        Cargar(sentChequera.drDetalle(cuenta, CStr(banco)))
    End Sub
    ''' <summary>The lines of the reader into the grid, every column editable.</summary>
    Private Sub Cargar(ByVal lector As SqlClient.SqlDataReader)
        Dim tabla As New DataTable
        tabla.Load(lector)
        lector.Close()
        For Each columna As DataColumn In tabla.Columns
            columna.ReadOnly = False
            columna.AllowDBNull = True
        Next
        lineas = tabla
        dgChequera.AutoGenerateColumns = False
        dgChequera.DataSource = lineas
    End Sub
    ''' <summary>
    ''' A cheque type typed in a line gives the line its CODTIPOCHEQUE (0 when there is no such
    ''' type) and description.
    ''' </summary>
    Private Sub lineas_ColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs) Handles lineas.ColumnChanged
        If e.Column.ColumnName.ToUpper <> "NUMTIPOCHEQUE" Then Return
        Dim numero As String = e.ProposedValue.ToString
        e.Row("CODTIPOCHEQUE") = sentFuncion.Validar_Tabla("CODTIPOCHEQUE", "TIPOCHEQUE", "NUMTIPOCHEQUE", numero, EmpCodigo)
        e.Row("DESTIPOCHEQUE") = If(sentFuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "NUMTIPOCHEQUE", numero, EmpCodigo), "")
    End Sub

    ''' <summary>
    ''' "*" opens the search of the box's table; the row chosen fills the box (its key in Tag) and
    ''' the label. False when nothing was chosen.
    ''' </summary>
    Private Function Elegir(ByVal caja As TextBox, ByVal etiqueta As Label, ByVal tabla As String, ByVal descripcion As String, ByVal codigo As String, ByVal numero As String, ByVal titulo As String, Optional ByVal condicion As String = "") As Boolean
        Buscar_Tabla(tabla, descripcion, codigo, numero, titulo, condicion)
        If Campo_clave_tablas = "0" Then Return False
        caja.Tag = Campo_clave_tablas
        caja.Text = Campo_numero_tablas
        etiqueta.Text = Campo_descripcion_tablas
        Return True
    End Function
    ''' <summary>
    ''' In the bank, account and voucher type boxes "*" opens the search of the box's table (the
    ''' accounts: those of the bank typed) and Enter goes on to the next box.
    ''' </summary>
    Private Sub Cajas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress
        Dim caja As TextBox = CType(sender, TextBox)
        If Asc(e.KeyChar) = 13 Then SelectNextControl(caja, True, True, False, False)
        If e.KeyChar <> "*"c OrElse caja.ReadOnly Then Return
        e.Handled = True
        If caja Is TextBox1 Then
            Elegir(TextBox1, Label4, "BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco")
        ElseIf caja Is TextBox2 Then
            If Elegir(TextBox2, Label5, "CUENTABANCARIA", "DESCRIPCION", "NUMCUENTA", "NUMCUENTA", "Buscar Cuenta", " CODBANCO = " & CLng(Val(TextBox1.Tag)) & " and CODEMPRESA = ") Then Cuenta()
        Else
            Elegir(TextBox3, Label6, "TIPOCOMPROBANTE", "DESCOMPROBANTE", "CODCOMPROBANTE", "NUMTIPOCOMPRO", "Buscar Tipo de Comprobante")
        End If
    End Sub
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
        Label4.Text = If(sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo), "")
    End Sub
    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If Not TextBox2.ReadOnly AndAlso TextBox2.Text.Trim <> "" Then Cuenta()
    End Sub
    ''' <summary>
    ''' The account typed or chosen: while saving, it must be one of the bank's; while browsing,
    ''' its chequebooks are shown.
    ''' </summary>
    Private Sub Cuenta()
        If cmdGrabar.Enabled Then
            Label5.Text = If(sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo & " and CODBANCO = " & CLng(Val(TextBox1.Tag))), "")
            If Label5.Text = "" Then Mensaje("La Cuenta no coincide con el Banco")
        Else
            Ubicar(TextBox2.Text, CLng(Val(TextBox1.Tag)))
        End If
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox3, Label6, "CODCOMPROBANTE", "TIPOCOMPROBANTE", "DESCOMPROBANTE", "NUMTIPOCOMPRO", EmpCodigo))
    End Sub

    ''' <summary>Lists the company's chequebooks (InfChequera), with their account, bank and range.</summary>
    Protected Overrides Sub Informe()
        VerInformes.Mostrar(New Reportes.InfChequera, Function(esquema) New TalnoTec.Informes().InfChequera(esquema, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
    End Sub

End Class
