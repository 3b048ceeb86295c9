Imports System.Reflection
Imports Xunit

' SentAjustes.Ajustes: the stock adjustments of the Ajustes form, each line moving the stock of
' its product at the branch (PRODUCTOSUCURSAL): up for type 1, down for any other.
Public Class SentAjustesTests
    Private ReadOnly f As New Funcion.Funcion
    Private ReadOnly ajustes As New SentAjustes.Ajustes

    ' The form's detAjustes: amounts as the TxtMoneda boxes show them (two decimals here).
    Private Shared Function Lineas(ByVal ParamArray productoCantidad() As Object) As DataTable
        ' Each pair of arguments is a product code and its quantity text. Codigo becomes P plus
        ' the code, and all three cost columns get 12.500,00, as the grid's text boxes format
        ' amounts.
        Dim t As New DataTable("detAjustes")
        t.Columns.Add("Lin", GetType(Int64))
        t.Columns.Add("Codigo", GetType(String))
        t.Columns.Add("Descripcion", GetType(String))
        t.Columns.Add("Cantidad", GetType(String))
        t.Columns.Add("Eliminado", GetType(Int16))
        t.Columns.Add("CodProducto", GetType(Int64))
        t.Columns.Add("Costopromedio", GetType(String))
        t.Columns.Add("UltimoCosto", GetType(String))
        t.Columns.Add("Costo", GetType(String))
        t.Columns.Add("Total", GetType(String))
        ' Steps by two over the pairs, so an odd number of arguments throws an
        ' IndexOutOfRangeException on the missing quantity.
        For i As Integer = 0 To productoCantidad.Length - 1 Step 2
            t.Rows.Add(t.Rows.Count + 1, "P" & productoCantidad(i), "", productoCantidad(i + 1), 0, productoCantidad(i), "12.500,00", "12.500,00", "12.500,00", "")
        Next
        Return t
    End Function

    Private Function Stock(ByVal producto As Integer) As String
        ' Always reads branch 1201. The cast drops the decimals, so the stock compares as
        ' whole-number text such as 3500.
        Return f.ExecuteScalar("SELECT CAST(CANTIDAD AS NUMERIC(18, 0)) FROM PRODUCTOSUCURSAL WHERE CODSUCURSAL = 1201 AND CODPRODUCTO = " & producto)
    End Function

    <Fact>
    Public Sub Ajuste_mueve_el_stock_al_grabarse_modificarse_y_borrarse()
        Assert.True(f.Insertar("INSERT INTO SUCURSAL (CODSUCURSAL, CODEMPRESA, NUMSUCURSAL, DESSUCURSAL) VALUES (1201, 92, '1201', 'SUCURSAL 1201') " & _
            "INSERT INTO TIPOCOMPROBANTE (CODCOMPROBANTE, CODEMPRESA, NUMTIPOCOMPRO, DESCOMPROBANTE) VALUES (1203, 92, 'AJ', 'AJUSTE DE STOCK') " & _
            "INSERT INTO CONCEPTO (CODCONCEPTO, CODEMPRESA, NUMCONCEPTO, DESCONCEPTO) VALUES (1201, 92, 'INV', 'INVENTARIO') " & _
            "INSERT INTO PRODUCTOS (CODPRODUCTO, CODEMPRESA, CODIGOBARRA, DESPRODUCTO, CODMONEDA) VALUES (1201, 92, 'P1201', 'TORNILLO', 1) " & _
            "INSERT INTO PRODUCTOS (CODPRODUCTO, CODEMPRESA, CODIGOBARRA, DESPRODUCTO, CODMONEDA) VALUES (1202, 92, 'P1202', 'TUERCA', 1) " & _
            "INSERT INTO PRODUCTOSUCURSAL (CODPRODUCTO, CODSUCURSAL, CANTIDAD) VALUES (1201, 1201, 2000)"))
        ' Productos_Datos returns the seeded product 1201 of company 92 with its description.
        Assert.Equal("TORNILLO", ajustes.Productos_Datos(1201, 92, 1201, 1, 1).Tables(0).Rows(0)("DESPRODUCTO"))
        ' Type 1 adds: 1.500 to the 2.000 of the first product, 2 to the second, which had no row.
        Dim codigo = ajustes.insertar(1, 1, 1, 92, 1201, 1203, "A1201", "15/12/2026", "7300,50", "1", 1201, "1", "18762500", Lineas(1201, "1.500,00", 1202, "2,00"))
        ' A nonzero code means the header and its lines were saved.
        Assert.NotEqual(0L, codigo)
        ' The first product goes from 2.000 to 3.500 (2.000 + 1.500); the second, which had no
        ' row, gets a new row of 2.
        Assert.Equal("3500", Stock(1201))
        Assert.Equal("2", Stock(1202))
        ' Since company 92 has no other adjustment, the first row of DsRecorrerCodigo is the one
        ' just saved.
        Assert.Equal(codigo, CLng(ajustes.DsRecorrerCodigo(92).Tables(0).Rows(0)("codAJUSTE")))
        Dim fila = ajustes.DsRecorrerDescripcion(codigo, 92).Tables(0).Rows(0)
        Assert.Equal("A1201 INVENTARIO AJ 1", fila("numAJUSTE") & " " & fila("desconcepto") & " " & fila("numtipocompro") & " " & fila("tipoAJUSTE"))
        Assert.Equal(New Date(2026, 12, 15), CDate(fila("fechaAJUSTE")))
        ' The rate text 7300,50 is read with a comma decimal, giving 7300.5.
        Assert.Equal(7300.5D, CDec(fila("cotizacion1")))
        Dim dr = ajustes.drDetalle(codigo)
        Dim leidas As New List(Of String)
        While dr.Read()
            leidas.Add(dr("desproducto") & " " & CInt(dr("cantidadAJUSTE")))
        End While
        dr.Close()
        ' Reads the private cnn field by reflection to show that closing the reader also leaves
        ' the connection closed.
        Assert.Equal(ConnectionState.Closed, CType(GetType(SentAjustes.Ajustes).GetField("cnn", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ajustes), SqlClient.SqlConnection).State)
        leidas.Sort()
        Assert.Equal(New String() {"TORNILLO 1500", "TUERCA 2"}, leidas.ToArray())
        ' Modified to type 2, taking 1.200 away: the stored lines are undone first.
        Assert.True(ajustes.Modificar(codigo, 1, 1, 92, 1201, 1203, "A1201", "16/12/2026", "7300,50", "1", 1201, "2", "15000000", Lineas(1201, "1.200,00")))
        ' The stored lines are undone first: 3.500 - 1.500 = 2.000 and 2 - 2 = 0. Type 2 then
        ' takes 1.200 off, leaving 800.
        Assert.Equal("800", Stock(1201))
        Assert.Equal("0", Stock(1202))
        ' Moved to branch 1202: the lines are undone at 1201, where they were applied.
        Assert.True(ajustes.Modificar(codigo, 1, 1, 92, 1202, 1203, "A1201", "16/12/2026", "7300,50", "1", 1201, "2", "15000000", Lineas(1201, "1.200,00")))
        ' Undoing at 1201 gives 800 + 1.200 = 2.000. The new 1.200 comes off at branch 1202, which
        ' Stock does not read.
        Assert.Equal("2000", Stock(1201))
        Assert.True(ajustes.eliminar(codigo, 1202, Lineas(1201, "1.200,00"), "2"))
        ' Deleting at branch 1202 leaves branch 1201 at 2.000.
        Assert.Equal("2000", Stock(1201))
        ' Neither the header nor its lines remain.
        Assert.Equal("0", f.CONTADOR("*", "AJUSTE", "CODEMPRESA = 92"))
        Assert.Equal("0", f.CONTADOR("*", "AJUSTEDETALLE", "CODAJUSTE = " & codigo))
        ' A line that is not a quantity rolls back the header and the lines before it.
        Assert.Equal(0L, ajustes.insertar(1, 1, 1, 92, 1201, 1203, "A1202", "15/12/2026", "1", "1", 1201, "1", "0", Lineas(1202, "3,00", 1201, "tres")))
        Assert.Equal("0", f.CONTADOR("*", "AJUSTE", "CODEMPRESA = 92"))
        ' The 3 for product 1202, written before the failing line, did not stay.
        Assert.Equal("0", Stock(1202))
        ' PRODUCTOSUCURSAL rows at both branches are removed, since the adjustment also moved
        ' stock at 1202.
        Assert.True(f.Insertar("DELETE FROM PRODUCTOSUCURSAL WHERE CODSUCURSAL IN (1201, 1202) DELETE FROM PRODUCTOS WHERE CODEMPRESA = 92 " & _
            "DELETE FROM CONCEPTO WHERE CODEMPRESA = 92 DELETE FROM TIPOCOMPROBANTE WHERE CODEMPRESA = 92 DELETE FROM SUCURSAL WHERE CODSUCURSAL = 1201"))
    End Sub
End Class
