Imports Xunit

' The inventory, sales and people catalogues of TalnoTec.Informes (colours, sizes, people in
' charge, families, lines, headings, units, product states and discounts, product movements,
' coupon states, co-debtors, suppliers), each over rows of company 95 that the test puts in.
Public Class InformesCatalogosTests
    Inherits InformesPrueba

    <Fact>
    Public Sub InfColor_lista_todos_o_los_del_rango()
        ' Seeds two colours whose codes, AZ and RO, fall on either side of B.
        Ejecutar("INSERT INTO COLOR (NUMCOLOR, DESCOLOR, CODUSUARIO, CODEMPRESA) VALUES ('AZ', 'AZUL', 1, 95) " &
                 "INSERT INTO COLOR (NUMCOLOR, DESCOLOR, CODUSUARIO, CODEMPRESA) VALUES ('RO', 'ROJO', 1, 95)")
        Try
            Dim ds = informes.InfColor(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            ' Both colours are listed when no range is given.
            Cabecera(ds, 2)
            Assert.Equal("AZUL", Fila(ds, "AZ")("Campo2"))
            Assert.Equal("admin", Fila(ds, "AZ")("Campo4"))
            ' With the range B to Z and the trailing 1, AZ sorts before B, so only RO remains.
            ds = informes.InfColor(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "B", "Z", 1)
            Cabecera(ds, 1)
            Assert.Equal("ROJO", Fila(ds, "RO")("Campo2"))
        Finally
            Ejecutar("DELETE FROM COLOR WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfTalle_lista_los_talles()
        Ejecutar("INSERT INTO TALLE (NUMTALLE, DESTALLE, CODUSUARIO, CODEMPRESA) VALUES ('M', 'MEDIANO', 1, 95)")
        Try
            Dim ds = informes.InfTalle(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Assert.Equal("MEDIANO", Fila(ds, "M")("Campo2"))
            ' User 1 appears by its name, admin, not by its code.
            Assert.Equal("admin", Fila(ds, "M")("Campo4"))
        Finally
            Ejecutar("DELETE FROM TALLE WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfResponsable_lista_los_responsables()
        Ejecutar("INSERT INTO RESPONSABLE (NUMRESPONSABLE, DESRESPONSABLE, CODUSUARIO, CODEMPRESA) VALUES ('R1', 'ENCARGADO DE DEPOSITO', 1, 95)")
        Try
            Dim ds = informes.InfResponsable(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Assert.Equal("ENCARGADO DE DEPOSITO", Fila(ds, "R1")("Campo2"))
            Assert.Equal("admin", Fila(ds, "R1")("Campo4"))
        Finally
            Ejecutar("DELETE FROM RESPONSABLE WHERE CODEMPRESA = 95")
        End Try
    End Sub

    ' A family, one of its lines and one heading of that line.
    Private Sub SembrarFamilia()
        Ejecutar("INSERT INTO FAMILIA (CODFAMILIA, NUMFAMILIA, DESFAMILIA, CODUSUARIO, CODEMPRESA) VALUES (1500, 'BEB', 'BEBIDAS', 1, 95) " &
                 "INSERT INTO LINEA (CODLINEA, NUMLINEA, DESLINEA, CODFAMILIA, CODUSUARIO, CODEMPRESA) VALUES (1500, 'GAS', 'GASEOSAS', 1500, 1, 95) " &
                 "INSERT INTO RUBRO (CODRUBRO, NUMRUBRO, DESRUBRO, CODLINEA, CODUSUARIO, CODEMPRESA) VALUES (1500, 'COL', 'COLAS', 1500, 1, 95)")
    End Sub

    Private Sub BorrarFamilia()
        ' Deletes headings before lines and lines before families, the reverse of the seed order.
        Ejecutar("DELETE FROM RUBRO WHERE CODEMPRESA = 95 DELETE FROM LINEA WHERE CODEMPRESA = 95 DELETE FROM FAMILIA WHERE CODEMPRESA = 95")
    End Sub

    <Fact>
    Public Sub InfFamilia_lista_las_familias()
        SembrarFamilia()
        Try
            Dim ds = informes.InfFamilia(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Assert.Equal("BEBIDAS", Fila(ds, "BEB")("Campo2"))
            Assert.Equal("admin", Fila(ds, "BEB")("Campo4"))
        Finally
            BorrarFamilia()
        End Try
    End Sub

    <Fact>
    Public Sub InfLinea_da_cada_linea_con_su_familia()
        SembrarFamilia()
        Try
            Dim ds = informes.InfLinea(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Assert.Equal("GASEOSAS", Fila(ds, "GAS")("Campo2"))
            ' Campo3 carries the description of the parent family, which moves the user to Campo5.
            Assert.Equal("BEBIDAS", Fila(ds, "GAS")("Campo3"))
            Assert.Equal("admin", Fila(ds, "GAS")("Campo5"))
        Finally
            BorrarFamilia()
        End Try
    End Sub

    <Fact>
    Public Sub InfRubro_da_cada_rubro_con_su_linea()
        SembrarFamilia()
        Try
            Dim ds = informes.InfRubro(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Assert.Equal("COLAS", Fila(ds, "COL")("Campo2"))
            ' Campo3 carries the description of the parent line, as in the line report.
            Assert.Equal("GASEOSAS", Fila(ds, "COL")("Campo3"))
            Assert.Equal("admin", Fila(ds, "COL")("Campo5"))
        Finally
            BorrarFamilia()
        End Try
    End Sub

    <Fact>
    Public Sub InfUnidadMedida_lista_las_unidades()
        Ejecutar("INSERT INTO UNIDADMEDIDA (CODMEDIDA, NUMMEDIDA, DESMEDIDA, CODUSUARIO, CODEMPRESA) VALUES (1500, 'KG', 'KILOGRAMO', 1, 95)")
        Try
            Dim ds = informes.InfUnidadMedida(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Assert.Equal("KILOGRAMO", Fila(ds, "KG")("Campo2"))
            Assert.Equal("admin", Fila(ds, "KG")("Campo4"))
        Finally
            Ejecutar("DELETE FROM UNIDADMEDIDA WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfEstadoProducto_lista_los_estados()
        Ejecutar("INSERT INTO ESTADOPRODUCTO (CODESTADOPRODUCTO, NUMESTADOPRODUCTO, DESESTADOPRODUCTO, CODUSUARIO, CODEMPRESA) VALUES (1500, 'ACT', 'ACTIVO', 1, 95)")
        Try
            Dim ds = informes.InfEstadoProducto(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Assert.Equal("ACTIVO", Fila(ds, "ACT")("Campo2"))
            Assert.Equal("admin", Fila(ds, "ACT")("Campo4"))
        Finally
            Ejecutar("DELETE FROM ESTADOPRODUCTO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfDescuentoProducto_da_cada_descuento_con_su_porcentaje()
        Ejecutar("INSERT INTO DESCUENTOPRODUCTO (CODDESCUENTO, NUMDESCUENTO, PORCENTAJEDESCUENTO, CODUSUARIO, CODEMPRESA) VALUES (1500, 'D10', 10, 1, 95)")
        Try
            Dim ds = informes.InfDescuentoProducto(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            ' The percentage comes back as text with four decimals, so it is compared with the
            ' string 10.0000.
            Assert.Equal("10.0000", Fila(ds, "D10")("Campo2"))
            Assert.Equal("admin", Fila(ds, "D10")("Campo4"))
        Finally
            Ejecutar("DELETE FROM DESCUENTOPRODUCTO WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfMovimientoProducto_da_cada_venta_de_los_productos_de_la_empresa()
        ' Seeds one sale of three units of YERBA at 11.000 gross and 10.000 net, with a total
        ' discount of 1.000, on voucher type FAC at branch SUCURSAL QUINCE.
        Ejecutar("INSERT INTO PRODUCTOS (CODPRODUCTO, CODIGOBARRA, DESPRODUCTO, CODEMPRESA) VALUES (1500, '7840015', 'YERBA', 95) " &
                 "INSERT INTO SUCURSAL (CODSUCURSAL, DESSUCURSAL, CODEMPRESA) VALUES (1500, 'SUCURSAL QUINCE', 95) " &
                 "INSERT INTO TIPOCOMPROBANTE (CODCOMPROBANTE, NUMTIPOCOMPRO, DESCOMPROBANTE, CODEMPRESA) VALUES (1500, 'FAC', 'FACTURA', 95) " &
                 "INSERT INTO CLIENTES (CODCLIENTE, APELLIDO, NOMBRE) VALUES (1500, 'PEREZ', 'JUAN') " &
                 "INSERT INTO VENTAS (CODVENTA, CODSUCURSAL, CODCOMPROBANTE, CODCLIENTE, FECHAVENTA, TOTALDESCUENTO) VALUES (1500, 1500, 1500, 1500, '14/03/2026', 1000) " &
                 "INSERT INTO VENTASDETALLE (CODVENTA, CODPRODUCTO, CANTIDADVENTA, PRECIOVENTABRUTO, PRECIOVENTANETO) VALUES (1500, 1500, 3, 11000, 10000)")
        Try
            Dim ds = informes.InfMovimientoProducto(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            ' The row is picked by its branch name.
            Dim venta = Fila(ds, "SUCURSAL QUINCE")
            Assert.Equal(New Date(2026, 3, 14), CDate(venta("Campo2")))
            Assert.Equal("FACTURA", venta("Campo3"))
            Assert.Equal("FAC", venta("Campo4"))
            ' The customer is shown as surname, a comma, then the first name.
            Assert.Equal("PEREZ, JUAN", venta("Campo5"))
            ' The barcode text 7840015 is returned as a number.
            Assert.Equal(7840015D, CDec(venta("Numero11")))
            Assert.Equal("YERBA", venta("Campo6"))
            Assert.Equal("3", venta("Campo7"))
            Assert.Equal(11000D, CDec(venta("Numero1")))
            Assert.Equal(10000D, CDec(venta("Campo8")))
            ' Campo9 is quantity times net price: 3 × 10.000 = 30.000. Campo8 holds the net price
            ' itself.
            Assert.Equal(30000D, CDec(venta("Campo9")))
            ' Numero2 is the sale's total discount, not a per-unit figure.
            Assert.Equal(1000D, CDec(venta("Numero2")))
            ' A code that is no number stops the listing with its error, not with a listing cut short.
            Ejecutar("UPDATE PRODUCTOS SET CODIGOBARRA = 'YB-15' WHERE CODPRODUCTO = 1500")
            Assert.ThrowsAny(Of Exception)(Function() informes.InfMovimientoProducto(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL"))
            ' So does a query that fails: an order by a column the listing does not have.
            Assert.ThrowsAny(Of Exception)(Function() informes.InfMovimientoProducto(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "", "FECHA"))
        Finally
            ' Removes the sale detail before the sale, then the customer, the voucher type, the
            ' branch and the product.
            Ejecutar("DELETE FROM VENTASDETALLE WHERE CODVENTA = 1500 DELETE FROM VENTAS WHERE CODVENTA = 1500 DELETE FROM CLIENTES WHERE CODCLIENTE = 1500 " &
                     "DELETE FROM TIPOCOMPROBANTE WHERE CODCOMPROBANTE = 1500 DELETE FROM SUCURSAL WHERE CODSUCURSAL = 1500 DELETE FROM PRODUCTOS WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfEstadoCupon_lista_los_estados_con_su_predeterminado()
        ' Seeds two coupon states: PENDIENTE with PRIORIDAD 1 and COBRADO with 0.
        Ejecutar("INSERT INTO ESTADOCUPON (CODESTADOCUPON, NUMESTADOCUPON, DESESTADOCUPON, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'PEN', 'PENDIENTE', 1, 1, 95) " &
                 "INSERT INTO ESTADOCUPON (CODESTADOCUPON, NUMESTADOCUPON, DESESTADOCUPON, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'COB', 'COBRADO', 0, 1, 95)")
        Try
            Dim ds = informes.InfEstadoCupon(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("PENDIENTE", Fila(ds, "PEN")("Campo2"))
            ' PRIORIDAD 1 is shown as SI and 0 as NO.
            Assert.Equal("SI", Fila(ds, "PEN")("Campo5"))
            Assert.Equal("NO", Fila(ds, "COB")("Campo5"))
        Finally
            Ejecutar("DELETE FROM ESTADOCUPON WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfCodeudores_lista_los_codeudores()
        ' Seeds one co-debtor keyed by ID number, born 05/03/1980.
        Ejecutar("INSERT INTO CODEUDORES (CEDULA, NOMBRE, APELLIDO, DIRECCION, FECHANACIMIENTO, CODUSUARIO, CODEMPRESA) VALUES ('1234567', 'ANA', 'GOMEZ', 'PALMA 15', '05/03/1980', 1, 95)")
        Try
            Dim ds = informes.InfCodeudores(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 1)
            Dim codeudor = Fila(ds, "1234567")
            Assert.Equal("ANA", codeudor("Campo2"))
            Assert.Equal("GOMEZ", codeudor("Campo3"))
            Assert.Equal("PALMA 15", codeudor("Campo4"))
            ' The birth date comes back as text in the database's default date style, with two
            ' spaces before a one-digit day, so the string must match exactly.
            Assert.Equal("Mar  5 1980 12:00AM", codeudor("Campo5"))
            Assert.Equal("admin", codeudor("Campo7"))
        Finally
            Ejecutar("DELETE FROM CODEUDORES WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfProveedores_da_cada_proveedor_con_su_zona_y_acepta_un_filtro()
        ' Seeds one zone and two suppliers in it. P16 has no address, phone or RUC.
        Ejecutar("INSERT INTO ZONA (CODZONA, NUMZONA, DESZONA, CODEMPRESA) VALUES (1500, 'Z1', 'ZONA NORTE', 95) " &
                 "INSERT INTO PROVEEDOR (CODPROVEEDOR, NUMPROVEEDOR, NOMBRE, APELLIDO, DIRECCION, TELEFONO, RUC, CODZONA, CODUSUARIO, CODEMPRESA) VALUES (1500, 'P15', 'PROVEEDORA', 'S.A.', 'PALMA 15', '021 150', '80000015-1', 1500, 1, 95) " &
                 "INSERT INTO PROVEEDOR (CODPROVEEDOR, NUMPROVEEDOR, NOMBRE, APELLIDO, CODZONA, CODUSUARIO, CODEMPRESA) VALUES (1501, 'P16', 'OTRA', 'S.R.L.', 1500, 1, 95)")
        Try
            Dim ds = informes.InfProveedores(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Dim proveedor = Fila(ds, "P15")
            Assert.Equal("PROVEEDORA", proveedor("Campo2"))
            Assert.Equal("S.A.", proveedor("Campo3"))
            Assert.Equal("PALMA 15", proveedor("Campo4"))
            Assert.Equal("021 150", proveedor("Campo5"))
            ' The RUC sits in Campo10, after the zone code, the user and the zone name.
            Assert.Equal("80000015-1", proveedor("Campo10"))
            Assert.Equal("Z1", proveedor("Campo6"))
            Assert.Equal("ZONA NORTE", proveedor("Campo9"))
            Assert.Equal("admin", proveedor("Campo8"))
            ' An SQL fragment over alias P keeps only P16, so a single row is expected.
            Cabecera(informes.InfProveedores(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", " AND P.NUMPROVEEDOR = 'P16' "), 1)
        Finally
            ' Suppliers are removed before the zone they refer to.
            Ejecutar("DELETE FROM PROVEEDOR WHERE CODEMPRESA = 95 DELETE FROM ZONA WHERE CODEMPRESA = 95")
        End Try
    End Sub
End Class
