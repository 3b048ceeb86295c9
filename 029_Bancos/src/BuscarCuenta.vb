Imports System.Data.SqlClient

''' <summary>
''' The look-up list of ledger accounts (PLANCUENTAS of the company). The caller hands the rows
''' over with Cargar_Datos (a reader of Funcion.BuscarCuenta) or has CargarConoSinAsentables read
''' them, then shows the dialog. Typing filters by account number or description; Aceptar, Enter or
''' a double click closes it with OK, and ResultadoBusqueda holds the account's key
''' (CodBuscarCuenta) and number (NumBuscarCuenta).
''' </summary>
Public Class BuscarCuenta

    Public ResultadoBusqueda As New Parametros
    Private datos As DataTable
    Private vista As DataView

    ''' <summary>
    ''' Lists the rows of a reader with the columns CodCuenta, NumCuenta, DesCuenta and SubCuenta.
    ''' The reader is closed.
    ''' </summary>
    Public Sub Cargar_Datos(ByVal lector As SqlDataReader)
        datos = New DataTable("Cuentas")
        datos.Load(lector)
        lector.Close()
    End Sub

    ''' <summary>
    ''' Lists the company's accounts, all of them or, with a filter such as "  and asentable = 1",
    ''' only those it lets through, by account number.
    ''' </summary>
    Public Sub CargarConoSinAsentables(ByVal filtro As String)
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        Try
            Dim cmd As New SqlCommand("SELECT CODPLANCUENTA AS CodCuenta, NUMPLANCUENTA AS NumCuenta, DESPLANCUENTA AS DesCuenta, SUBCUENTA AS SubCuenta " & _
                                      "FROM PLANCUENTAS WHERE CODEMPRESA = @empresa " & filtro & " ORDER BY NUMPLANCUENTA", cnn)
            cmd.Parameters.AddWithValue("@empresa", EmpCodigo)
            datos = New DataTable("Cuentas")
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(datos)
        Finally
            ser.Cerrar(cnn)
        End Try
    End Sub

    Private Sub BuscarCuenta_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If datos Is Nothing Then CargarConoSinAsentables("")
        vista = New DataView(datos)
        dgBuscar.DataSource = vista
        For Each columna As DataGridViewColumn In dgBuscar.Columns
            Select Case columna.DataPropertyName.ToUpper
                Case "NUMCUENTA"
                    columna.HeaderText = "Cuenta"
                Case "DESCUENTA"
                    columna.HeaderText = "Descripción"
                    columna.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                Case Else
                    columna.Visible = False
            End Select
        Next
        Me.ActiveControl = txtBuscar
    End Sub

    Private Sub BuscarCuenta_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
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
        Else
            vista.RowFilter = "CONVERT(NUMCUENTA, 'System.String') LIKE '%" & texto & "%' OR CONVERT(DESCUENTA, 'System.String') LIKE '%" & texto & "%'"
        End If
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
    ''' Closes with OK and the current account; with no row the dialog stays open.
    ''' </summary>
    Private Sub Aceptar()
        If dgBuscar.CurrentRow Is Nothing Then Return
        Dim fila As DataRowView = CType(dgBuscar.CurrentRow.DataBoundItem, DataRowView)
        ResultadoBusqueda = New Parametros
        ResultadoBusqueda.CodBuscarCuenta = Convert.ToString(fila("CODCUENTA"))
        ResultadoBusqueda.NumBuscarCuenta = Convert.ToString(fila("NUMCUENTA")).Trim
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
