''' <summary>
''' The grid search of MdBuscador.Buscar_Tabla: it lists the rows of Principal's NombretablaBus
''' (key CodigoBus, number NumCodigoBus, description DescripcionBus) that sentencia_where,
''' group_by and having let through, with up to four more columns opCampo1..4 captioned
''' opCampo1Text..4Text, through Funcion.CargarBuscadorGrilla. Typing filters the list by number,
''' description or the extra columns, starting from PrimerasPalabras. Aceptar, Enter or a double
''' click closes it with OK and the row in ResultadoBusqueda (CodigoBuscar, NumeroBuscar,
''' DescripcionBuscar, Campo1..4).
''' </summary>
Public Class BuscadoresGrilla

    Public Titulo_Buscador As String = ""
    ' A condition that ends in "CODEMPRESA = ", to which the company code is added. Empty lists
    ' every row of the company.
    Public sentencia_where As String = ""
    Public group_by As String = ""
    Public having As String = ""
    Public opCampo1 As String = ""
    Public opCampo2 As String = ""
    Public opCampo3 As String = ""
    Public opCampo4 As String = ""
    Public opCampo1Text As String = ""
    Public opCampo2Text As String = ""
    Public opCampo3Text As String = ""
    Public opCampo4Text As String = ""
    Public PrimerasPalabras As String = ""
    Public ResultadoBusqueda As New Parametros
    Private vista As DataView

    Private Sub BuscadoresGrilla_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Titulo_Buscador <> "" Then Me.Text = Titulo_Buscador
        Dim sentFuncion As New Funcion.Funcion
        Dim datos As DataTable = sentFuncion.CargarBuscadorGrilla(NombretablaBus, CodigoBus, NumCodigoBus, DescripcionBus, EmpCodigo, 0, sentencia_where, group_by, having, "", opCampo1, opCampo2, opCampo3, opCampo4)
        ' CargarBuscadorGrilla has already shown its error, and gives nothing back.
        If datos Is Nothing Then datos = New DataTable("dtResultado")
        vista = New DataView(datos)
        dgBuscar.DataSource = vista
        For Each columna As DataGridViewColumn In dgBuscar.Columns
            Select Case columna.DataPropertyName.ToUpper
                Case "NUMCODIGO" : columna.HeaderText = "Código"
                Case "DESCRIPCION"
                    columna.HeaderText = "Descripción"
                    columna.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Case "CAMPO1" : columna.HeaderText = opCampo1Text
                Case "CAMPO2" : columna.HeaderText = opCampo2Text
                Case "CAMPO3" : columna.HeaderText = opCampo3Text
                Case "CAMPO4" : columna.HeaderText = opCampo4Text
                Case Else : columna.Visible = False
            End Select
        Next
        txtBuscar.Text = PrimerasPalabras
        Me.ActiveControl = txtBuscar
    End Sub

    Private Sub BuscadoresGrilla_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        FilaActual()
    End Sub

    ''' <summary>
    ''' When no row is current, the first one listed becomes so, and Enter chooses it.
    ''' </summary>
    Private Sub FilaActual()
        If dgBuscar.CurrentRow Is Nothing AndAlso dgBuscar.Rows.Count > 0 Then
            dgBuscar.CurrentCell = dgBuscar.Rows(0).Cells(dgBuscar.Columns.GetFirstColumn(DataGridViewElementStates.Visible).Index)
        End If
    End Sub

    Private Sub txtBuscar_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuscar.TextChanged
        If vista Is Nothing Then Return
        Dim texto As String = BuscarProducto.Filtro(txtBuscar.Text)
        If texto = "" Then
            vista.RowFilter = ""
            FilaActual()
            Return
        End If
        Dim condicion As String = ""
        For Each columna As DataColumn In vista.Table.Columns
            If columna.ColumnName.ToUpper <> "CODIGO" Then
                If condicion <> "" Then condicion &= " OR "
                condicion &= "CONVERT([" & columna.ColumnName & "], 'System.String') LIKE '%" & texto & "%'"
            End If
        Next
        vista.RowFilter = condicion
        FilaActual()
    End Sub

    Private Sub txtBuscar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBuscar.KeyDown
        ' The arrows move through the list while the filter keeps the focus.
        If dgBuscar.Rows.Count = 0 Then Return
        Dim fila As Integer = If(dgBuscar.CurrentRow Is Nothing, 0, dgBuscar.CurrentRow.Index)
        Select Case e.KeyCode
            Case Keys.Down : fila = Math.Min(fila + 1, dgBuscar.Rows.Count - 1)
            Case Keys.Up : fila = Math.Max(fila - 1, 0)
            Case Else : Return
        End Select
        dgBuscar.CurrentCell = dgBuscar.Rows(fila).Cells(dgBuscar.Columns.GetFirstColumn(DataGridViewElementStates.Visible).Index)
        e.Handled = True
    End Sub

    Private Sub dgBuscar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgBuscar.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            Aceptar()
        End If
    End Sub

    Private Sub dgBuscar_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgBuscar.CellDoubleClick
        If e.RowIndex >= 0 Then Aceptar()
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Aceptar()
    End Sub

    ''' <summary>
    ''' Closes with OK and the current row; with no row the dialog stays open.
    ''' </summary>
    Private Sub Aceptar()
        If dgBuscar.CurrentRow Is Nothing Then Return
        Dim fila As DataRowView = CType(dgBuscar.CurrentRow.DataBoundItem, DataRowView)
        ResultadoBusqueda = New Parametros
        ResultadoBusqueda.CodigoBuscar = Convert.ToString(fila("CODIGO"))
        ResultadoBusqueda.NumeroBuscar = Convert.ToString(fila("NUMCODIGO"))
        ResultadoBusqueda.DescripcionBuscar = Convert.ToString(fila("DESCRIPCION"))
        If fila.Row.Table.Columns.Contains("CAMPO1") Then ResultadoBusqueda.Campo1 = Convert.ToString(fila("CAMPO1"))
        If fila.Row.Table.Columns.Contains("CAMPO2") Then ResultadoBusqueda.Campo2 = Convert.ToString(fila("CAMPO2"))
        If fila.Row.Table.Columns.Contains("CAMPO3") Then ResultadoBusqueda.Campo3 = Convert.ToString(fila("CAMPO3"))
        If fila.Row.Table.Columns.Contains("CAMPO4") Then ResultadoBusqueda.Campo4 = Convert.ToString(fila("CAMPO4"))
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
