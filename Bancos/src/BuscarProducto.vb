Imports System.Data.SqlClient

''' <summary>
''' The look-up list the forms open to choose a code. The caller either sets Principal's CodigoBus,
''' NumCodigoBus, DescripcionBus and NombretablaBus (key, number and description fields and table)
''' and maybe sentencia_where, or hands the rows over with Cargar_Datos, then shows the dialog.
''' Typing filters the list by number or description; Aceptar, Enter or a double click on a row
''' closes it with OK and the row's key in ResultadoBusqueda.CodBuscar.
''' </summary>
Public Class BuscarProducto

    ' A condition that ends in "CODEMPRESA = ", to which the company code is added, e.g.
    ' " CODBANCO = 3 and CODEMPRESA = ". Empty lists every row of the company.
    Public sentencia_where As String = ""
    Public ResultadoBusqueda As New Parametros
    Protected datos As DataTable
    Private vista As DataView
    ' The columns listed and filtered: the number (headed tituloNumero) and the description.
    Protected columnaNumero As String = "NUMCODIGO"
    Protected columnaDescripcion As String = "DESCRIPCION"
    Protected tituloNumero As String = "Código"

    ''' <summary>
    ''' Lists the rows of a reader with the columns Codigo, NumCodigo and Descripcion (as
    ''' Funcion.Buscar gives them) instead of Principal's table. The reader is closed.
    ''' </summary>
    Public Sub Cargar_Datos(ByVal lector As SqlDataReader)
        datos = New DataTable("Buscar")
        datos.Load(lector)
        lector.Close()
    End Sub

    Private Sub BuscarProducto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If datos Is Nothing Then Leer()
        vista = New DataView(datos)
        dgBuscar.DataSource = vista
        For Each columna As DataGridViewColumn In dgBuscar.Columns
            Select Case columna.DataPropertyName.ToUpper
                Case columnaNumero
                    columna.HeaderText = tituloNumero
                Case columnaDescripcion
                    columna.HeaderText = "Descripción"
                    columna.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Case Else
                    columna.Visible = False
            End Select
        Next
        Me.ActiveControl = txtBuscar
    End Sub

    ''' <summary>
    ''' The rows listed when the caller handed none over: Principal's table.
    ''' </summary>
    Protected Overridable Sub Leer()
        Dim sentFuncion As New Funcion.Funcion
        datos = sentFuncion.Buscar_Datos(CodigoBus, NumCodigoBus, DescripcionBus, NombretablaBus, sentencia_where, EmpCodigo, 0)
        ' Buscar_Datos has already shown its error, and gives nothing back.
        If datos Is Nothing Then datos = New DataTable("Buscar")
    End Sub

    Private Sub BuscarProducto_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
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
        Dim texto As String = Filtro(txtBuscar.Text)
        If texto = "" Then
            vista.RowFilter = ""
        Else
            vista.RowFilter = "CONVERT(" & columnaNumero & ", 'System.String') LIKE '%" & texto & "%' OR CONVERT(" & columnaDescripcion & ", 'System.String') LIKE '%" & texto & "%'"
        End If
        FilaActual()
    End Sub

    ''' <summary>
    ''' The typed text as a LIKE pattern of a DataView filter: quotes doubled, wildcards and
    ''' brackets taken literally.
    ''' </summary>
    Friend Shared Function Filtro(ByVal texto As String) As String
        Dim resultado As New System.Text.StringBuilder
        For Each c As Char In texto.Trim
            Select Case c
                Case "'"c : resultado.Append("''")
                Case "*"c, "%"c, "["c, "]"c : resultado.Append("[").Append(c).Append("]")
                Case Else : resultado.Append(c)
            End Select
        Next
        Return resultado.ToString
    End Function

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
    ''' Closes with OK and the current row in ResultadoBusqueda; with no row the dialog stays open.
    ''' </summary>
    Private Sub Aceptar()
        If dgBuscar.CurrentRow Is Nothing Then Return
        ResultadoBusqueda = New Parametros
        Elegir(CType(dgBuscar.CurrentRow.DataBoundItem, DataRowView))
        Me.DialogResult = DialogResult.OK
    End Sub

    Protected Overridable Sub Elegir(ByVal fila As DataRowView)
        ResultadoBusqueda.CodBuscar = Convert.ToString(fila("CODIGO"))
    End Sub

End Class
