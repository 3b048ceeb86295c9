''' <summary>
''' Desglose de Billetes: how many notes of each value make up an amount, on the notes of one
''' currency (SentDesgloseBillete.drDetalle). Opened from the menu it saves the breakdown slip of a
''' bank account (cmdAceptar, SentDesgloseBillete.Insertar). Opened from a deposit (its Billetes)
''' with DtDatos, the deposit's breakdown so far, it hands the lines back in dtBilletes for the
''' deposit to save, and with modificar = 0 it only shows them.
''' </summary>
Public Class DesgloseBilletes

    ' Set by the deposit that opens it: 1 lets the quantities change, 0 only shows them.
    Public modificar As Integer
    Public canDecimales As Integer
    ' The currency of the notes (MONEDA.CODMONEDA) and the deposit (CREDITOS.CODCREDITO).
    Public Moneda As Long
    Public Codigo As Long
    ' The deposit's breakdown as it opens it (its CODBILLETE and CANTIDAD are read), and the one
    ' it reads back after OK, with the columns of its MakeTableBilletes.
    Public DtDatos As DataTable
    Public dtBilletes As DataTable

    Dim sentDesgloseBillete As New SentDesgloseBillete.SentDesgloseBillete
    Dim sentFuncion As New Funcion.Funcion
    ' The notes of the currency (value MONTO) with the quantity of each (Cantidad).
    Dim dtDetalle As DataTable

    Private Sub DesgloseBilletes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DtDatos Is Nothing Then
            Limpiar()
        Else
            ' A deposit's breakdown: the deposit gives the currency; no account or number.
            Label1.Visible = False
            TextBox1.Visible = False
            Label2.Visible = False
            Label4.Visible = False
            TextBox2.Visible = False
            Label3.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Moneda, EmpCodigo)
            CargarBilletes()
            For Each fila As DataRow In DtDatos.Rows
                For Each linea As DataRow In dtDetalle.Select("CODBILLETE = " & Val(fila("CODBILLETE")))
                    linea("Cantidad") = fila("CANTIDAD")
                Next
            Next
            dgBilletes.ReadOnly = (modificar = 0)
            cmdAceptar.Enabled = (modificar = 1)
        End If
    End Sub

    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        Label2.Text = ""
        Label2.Tag = 0
        Label3.Text = ""
        Moneda = 0
        CargarBilletes()
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' The notes of the currency in Moneda, none counted yet.
    ''' </summary>
    Private Sub CargarBilletes()
        Dim lector As SqlClient.SqlDataReader = sentDesgloseBillete.drDetalle(Moneda)
        dtDetalle = New DataTable("BILLETES")
        dtDetalle.Load(lector)
        lector.Close()
        dtDetalle.Columns("Cantidad").ReadOnly = False
        AddHandler dtDetalle.ColumnChanged, AddressOf Totales
        MakeStyleBilletes()
        dgBilletes.DataSource = dtDetalle
        Totales(Nothing, Nothing)
    End Sub

    Private Sub MakeStyleBilletes()
        Dim TextCol As DataGridTextBoxColumn
        Dim TsBilletes As New DataGridTableStyle
        TsBilletes.MappingName = "BILLETES"

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "Desbillete"
        TextCol.HeaderText = "Billete"
        TextCol.Width = 160
        TextCol.ReadOnly = True
        TsBilletes.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "MONTO"
        TextCol.HeaderText = "Valor"
        TextCol.Width = 100
        TextCol.Format = "N" & canDecimales
        TextCol.Alignment = HorizontalAlignment.Right
        TextCol.ReadOnly = True
        TsBilletes.GridColumnStyles.Add(TextCol)

        TextCol = New DataGridTextBoxColumn
        TextCol.MappingName = "Cantidad"
        TextCol.HeaderText = "Cantidad"
        TextCol.Width = 70
        TextCol.Alignment = HorizontalAlignment.Right
        TsBilletes.GridColumnStyles.Add(TextCol)

        TsBilletes.AllowSorting = False
        dgBilletes.TableStyles.Clear()
        dgBilletes.TableStyles.Add(TsBilletes)
    End Sub

    Private Sub Totales(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        Dim total As Decimal
        For Each linea As DataRow In dtDetalle.Rows
            total = total + Importe(linea)
        Next
        TxtMoneda1.TxtMonedaDecimales = canDecimales
        TxtMoneda1.TextoSQL(total)
    End Sub

    Private Function Importe(ByVal linea As DataRow) As Decimal
        If IsDBNull(linea("Cantidad")) Then Return 0
        Return CDec(linea("MONTO")) * CDec(linea("Cantidad"))
    End Function

    ''' <summary>
    ''' The account brings its bank and its currency, and with the currency its notes.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If TextBox1.Text.Trim = "" Then Exit Sub
        Label2.Tag = Val(sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox1.Text.Trim, EmpCodigo))
        If Label2.Tag = 0 Then
            Mensaje("Cuenta no existe", WinPopup1)
            Limpiar()
            Exit Sub
        End If
        Label2.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Label2.Tag, EmpCodigo)
        Moneda = Val(sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox1.Text.Trim, EmpCodigo))
        Label3.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Moneda, EmpCodigo)
        If sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Moneda, EmpCodigo) = "0" Then
            canDecimales = 0
        Else
            canDecimales = CANDECIMALESIMPORTE
        End If
        CargarBilletes()
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        ' The quantity being typed counts too.
        BindingContext(dtDetalle).EndCurrentEdit()
        If DtDatos Is Nothing Then
            Grabar()
        Else
            MakeTableBilletes()
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

    Private Sub Grabar()
        If Val(Label2.Tag) = 0 Then
            Mensaje("Ingrese una Cuenta", WinPopup1)
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese un Número de Desglose", WinPopup1)
            TextBox2.Focus()
            Exit Sub
        End If

        If sentDesgloseBillete.Insertar(TextBox1.Text.Trim, Label2.Tag, UsuCodigo, EmpCodigo, dtDetalle, Moneda, TextBox2.Text.Trim, _
                                        Label2.Text, Label3.Text, TxtMoneda1.Text) Then
            Mensaje("Registro guardado correctamente", WinPopup1)
            Limpiar()
        Else
            Mensaje("El registro no se ha guardado", WinPopup1)
        End If
    End Sub

    ''' <summary>
    ''' The counted notes as the deposit keeps them (its MakeTableBilletes): value and amount as the
    ''' boxes show them, under the deposit's breakdown (CODDESGLOSE; 0 while it has none).
    ''' </summary>
    Private Sub MakeTableBilletes()
        Dim codDesglose As Long = sentFuncion.Validar_Tabla("CODDESGLOSE", "DESGLOSEBILLETE", "CODCREDITO", Codigo, EmpCodigo)

        dtBilletes = New DataTable("dtBilletes")
        dtBilletes.Columns.Add(New DataColumn("LIN", GetType(System.Int64)))
        dtBilletes.Columns.Add(New DataColumn("CODDESGLOSE", GetType(System.Int64)))
        dtBilletes.Columns.Add(New DataColumn("CODMONEDA", GetType(System.Int64)))
        dtBilletes.Columns.Add(New DataColumn("CODBILLETE", GetType(System.Int64)))
        dtBilletes.Columns.Add(New DataColumn("BILLETE", GetType(System.String)))
        dtBilletes.Columns.Add(New DataColumn("VALOR", GetType(System.String)))
        dtBilletes.Columns.Add(New DataColumn("CANTIDAD", GetType(System.Int64)))
        dtBilletes.Columns.Add(New DataColumn("IMPORTE", GetType(System.String)))

        For Each linea As DataRow In dtDetalle.Rows
            If Val(linea("Cantidad").ToString) > 0 Then
                dtBilletes.Rows.Add(dtBilletes.Rows.Count + 1, codDesglose, Moneda, linea("CODBILLETE"), linea("Desbillete"), _
                                    FormatNumber(linea("MONTO"), canDecimales), linea("Cantidad"), FormatNumber(Importe(linea), canDecimales))
            End If
        Next
    End Sub

End Class
