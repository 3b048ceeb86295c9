''' <summary>
''' The row chosen in a search dialog, as its caller reads it back from ResultadoBusqueda:
''' BuscarProducto fills CodBuscar, BuscarCuenta CodBuscarCuenta and NumBuscarCuenta, and
''' BuscadoresGrilla (through MdBuscador.Buscar_Tabla) CodigoBuscar, NumeroBuscar,
''' DescripcionBuscar and Campo1 to Campo4. A code is "0" while nothing has been chosen.
''' </summary>
Public Class Parametros
    Public CodBuscar As String = "0"
    Public CodBuscarCuenta As String = "0"
    Public NumBuscarCuenta As String = "0"
    Public CodigoBuscar As String = "0"
    Public NumeroBuscar As String = "0"
    Public DescripcionBuscar As String = ""
    Public Campo1 As String = ""
    Public Campo2 As String = ""
    Public Campo3 As String = ""
    Public Campo4 As String = ""
End Class
