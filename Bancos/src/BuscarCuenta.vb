Imports System.Data.SqlClient

''' <summary>
''' The look-up list of ledger accounts (PLANCUENTAS of the company): BuscarProducto over the
''' accounts. The caller hands the rows over with Cargar_Datos (a reader of Funcion.BuscarCuenta)
''' or has CargarConoSinAsentables read them, then shows the dialog. Typing filters by account
''' number or description; Aceptar, Enter or a double click closes it with OK, and
''' ResultadoBusqueda holds the account's key (CodBuscarCuenta) and number (NumBuscarCuenta).
''' </summary>
Public Class BuscarCuenta
    Inherits BuscarProducto

    Public Sub New()
        MyBase.New()
        Me.Name = "BuscarCuenta"
        Me.Text = "Buscar cuenta"
        columnaNumero = "NUMCUENTA"
        columnaDescripcion = "DESCUENTA"
        tituloNumero = "Cuenta"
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

    Protected Overrides Sub Leer()
        CargarConoSinAsentables("")
    End Sub

    Protected Overrides Sub Elegir(ByVal fila As DataRowView)
        ResultadoBusqueda.CodBuscarCuenta = Convert.ToString(fila("CODCUENTA"))
        ResultadoBusqueda.NumBuscarCuenta = Convert.ToString(fila("NUMCUENTA")).Trim
    End Sub
End Class
