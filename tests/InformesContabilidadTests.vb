Imports Xunit

' The accounting reports of TalnoTec.Informes over the books of company 95 that the tests fill: a
' chart 1 ACTIVO > 101 DISPONIBILIDADES > 10101 CAJA, 2 PASIVO > 201 DEUDAS > 20101 PROVEEDORES,
' 3 PATRIMONIO > 301 CAPITAL > 30101 CAPITAL SOCIAL, 4 INGRESOS > 401 VENTAS > 40101 VENTAS
' GRAVADAS, 5 EGRESOS > 501 GASTOS > 50101 SUELDOS, and three entries of 2026: 1 on 05/01 (cash
' 1.000.000 against capital), 2 on 10/03 (cash 500.000 against sales), 3 on 20/03 (wages 200.000
' against cash). The rubros are passed as the accounting screens pass them: 1 assets, 2
' liabilities, 3 equity, 4 income, 5 expenses, 6 results.
Public Class InformesContabilidadTests
    Inherits InformesPrueba

    ''' <summary>
    ''' Builds one INSERT per account. Each tuple gives code, number, description, level and
    ''' ASENTABLE, and every account gets TIPOCUENTA 1 and company 95. Only level-3 accounts are
    ''' ASENTABLE 1, and code 1515 is the result account that CONPARAMETRO names below.
    ''' </summary>
    Private Sub Sembrar()
        Dim plan = ""
        For Each c In {"1500,'1','ACTIVO',1,0", "1501,'101','DISPONIBILIDADES',2,0", "1502,'10101','CAJA',3,1",
                       "1503,'2','PASIVO',1,0", "1504,'201','DEUDAS',2,0", "1505,'20101','PROVEEDORES',3,1",
                       "1506,'3','PATRIMONIO',1,0", "1507,'301','CAPITAL',2,0", "1508,'30101','CAPITAL SOCIAL',3,1",
                       "1509,'4','INGRESOS',1,0", "1510,'401','VENTAS',2,0", "1511,'40101','VENTAS GRAVADAS',3,1",
                       "1512,'5','EGRESOS',1,0", "1513,'501','GASTOS',2,0", "1514,'50101','SUELDOS',3,1",
                       "1515,'30102','RESULTADO DEL EJERCICIO',3,1"}
            ' The statements are only concatenated with a trailing space, so the whole chart
            ' reaches the database in one batch together with the rest of the seed.
            plan &= "INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, NIVELCUENTA, ASENTABLE, TIPOCUENTA, CODEMPRESA) VALUES (" & c & ", 1, 95) "
        Next
        ' Each entry balances: debits equal credits. Cash (code 1502) gets debits of 1.000.000 and
        ' 500.000 and a credit of 200.000, so its balance is 1.300.000. Entry 1 falls in January,
        ' and entries 2 and 3 fall in March. CONPARAMETRO sets a fiscal year of the whole of 2026
        ' and links account 1515 as the result account.
        Ejecutar(plan &
                 "INSERT INTO EMPRESA (CODEMPRESA, NOMFANTASIA, DESEMPRESA, NOMCONTRIBUYENTE, RUCCONTRIBUYENTE, NOMREPRESENTANTE, RUCREPRESENTANTE, DIRECCION, TELEFONO, EMAIL) " &
                 "VALUES (95, 'EMPRESA 95', 'EMPRESA 95 S.A.', 'CONTRIBUYENTE 95', '80000095-5', 'REPRESENTANTE 95', '950000-5', 'PALMA 95', '021 950', 'e95@empresa.com.py') " &
                 "INSERT INTO CONPARAMETRO (CODEMPRESA, INICIO, FIN, CUENTARESULTADO, NOMCONTADOR, RUCCONTADOR, FORMULARIONRO, NROORDEN2) " &
                 "VALUES (95, '01/01/2026', '31/12/2026', 1515, 'CONTADOR 95', '959595-9', '500', '7') " &
                 "INSERT INTO ASIENTOS (CODASIENTO, NUMASIENTO, FECHAASIENTO, FECGRA, ELIMINADO, MARCACIERRE, CODEMPRESA) VALUES (1500, '1', '05/01/2026', '05/01/2026', 0, 0, 95) " &
                 "INSERT INTO ASIENTOS (CODASIENTO, NUMASIENTO, FECHAASIENTO, FECGRA, ELIMINADO, MARCACIERRE, CODEMPRESA) VALUES (1501, '2', '10/03/2026', '11/03/2026', 0, 0, 95) " &
                 "INSERT INTO ASIENTOS (CODASIENTO, NUMASIENTO, FECHAASIENTO, FECGRA, ELIMINADO, MARCACIERRE, CODEMPRESA) VALUES (1502, '3', '20/03/2026', '21/03/2026', 0, 0, 95) " &
                 "INSERT INTO DETASIENTO (CODASIENTO, CODDETASIENTO, CODPLANCUENTA, COMENTARIO, IMPORTED, IMPORTEH) VALUES (1500, 1, 1502, 'APORTE', 1000000, 0) " &
                 "INSERT INTO DETASIENTO (CODASIENTO, CODDETASIENTO, CODPLANCUENTA, COMENTARIO, IMPORTED, IMPORTEH) VALUES (1500, 2, 1508, 'APORTE', 0, 1000000) " &
                 "INSERT INTO DETASIENTO (CODASIENTO, CODDETASIENTO, CODPLANCUENTA, COMENTARIO, IMPORTED, IMPORTEH) VALUES (1501, 1, 1502, 'VENTA', 500000, 0) " &
                 "INSERT INTO DETASIENTO (CODASIENTO, CODDETASIENTO, CODPLANCUENTA, COMENTARIO, IMPORTED, IMPORTEH) VALUES (1501, 2, 1511, 'VENTA', 0, 500000) " &
                 "INSERT INTO DETASIENTO (CODASIENTO, CODDETASIENTO, CODPLANCUENTA, COMENTARIO, IMPORTED, IMPORTEH) VALUES (1502, 1, 1514, 'SUELDOS', 200000, 0) " &
                 "INSERT INTO DETASIENTO (CODASIENTO, CODDETASIENTO, CODPLANCUENTA, COMENTARIO, IMPORTED, IMPORTEH) VALUES (1502, 2, 1502, 'SUELDOS', 0, 200000)")
    End Sub

    Private Sub Borrar()
        ' DETASIENTO has no company column, so its lines are removed by entry code, and removed
        ' before the entries, accounts and company they refer to.
        Ejecutar("DELETE FROM DETASIENTO WHERE CODASIENTO IN (1500, 1501, 1502) DELETE FROM ASIENTOS WHERE CODEMPRESA = 95 " &
                 "DELETE FROM CONPARAMETRO WHERE CODEMPRESA = 95 DELETE FROM EMPRESA WHERE CODEMPRESA = 95 DELETE FROM PLANCUENTAS WHERE CODEMPRESA = 95")
    End Sub

    ''' <summary>
    ''' A DBNull cell counts as 0, so an empty numeric column compares equal to a zero in the
    ''' expected arrays. Any other non-numeric value makes CDec throw.
    ''' </summary>
    Private Shared Function Numeros(ByVal fila As DataRow, ByVal ParamArray columnas() As String) As Decimal()
        Return columnas.Select(Function(c) If(IsDBNull(fila(c)), 0D, CDec(fila(c)))).ToArray()
    End Function

    <Fact>
    Public Sub InfControlDeAsientos_da_cada_linea_de_los_asientos_del_rango()
        Sembrar()
        Try
            ' Criterion 2 filters by entry date. March holds entries 2 and 3 with two lines each,
            ' so there are 4 rows, and the January entry is excluded. Rows come by entry and then
            ' by line.
            Dim ds = informes.InfControlDeAsientos(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 2, "01/03/2026", "31/03/2026")
            Dim filas = Detalle(ds)
            Assert.Equal(4, filas.Length)
            Assert.Equal(New Date(2026, 3, 10), filas(0)("Fecha"))
            Assert.Equal("2", filas(0)("NroAsiento"))
            Assert.Equal(1D, CDec(filas(0)("Linea")))
            Assert.Equal("10101", filas(0)("Codigo"))
            Assert.Equal("CAJA", filas(0)("Descripcion"))
            Assert.Equal("VENTA", filas(0)("DetalleAsiento"))
            Assert.Equal({500000D, 0D}, Numeros(filas(0), "Debito", "Haber"))
            Assert.Equal("40101", filas(1)("Codigo"))
            Assert.Equal("3", filas(3)("NroAsiento"))
            Assert.Equal({0D, 200000D}, Numeros(filas(3), "Debito", "Haber"))
            ' The heading echoes the company code, the text of the criterion chosen and the range
            ' exactly as it was passed.
            Dim cab = Cabecera(ds)
            Assert.Equal(95D, CDec(cab("EmpCodigo")))
            Assert.Equal("Fecha de Asiento", cab("Criterio"))
            Assert.Equal("01/03/2026", cab("Desde"))
            Assert.Equal("31/03/2026", cab("Hasta"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfLibroDiario_por_numero_de_asiento_dentro_de_las_fechas()
        Sembrar()
        Try
            ' Criterion 1 filters by entry number, "1" to "2", inside the year's dates, giving 4
            ' lines. Entry 3 lies within the dates but falls outside the number range.
            Dim ds = informes.InfLibroDiario(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 1, "1", "2", "01/01/2026", "31/12/2026")
            Dim filas = Detalle(ds)
            Assert.Equal(4, filas.Length)
            Assert.Equal("1", filas(0)("NroAsiento"))
            Assert.Equal("CAPITAL SOCIAL", filas(1)("Descripcion"))
            Assert.Equal({0D, 1000000D}, Numeros(filas(1), "Debito", "Haber"))
            Assert.Equal("2", filas(3)("NroAsiento"))
            Assert.Equal("Nro. de Asiento", Cabecera(ds)("Criterio"))
            ' By entry date the whole last day counts.
            Assert.Equal(2, Detalle(informes.InfLibroDiario(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 2, "20/03/2026", "20/03/2026")).Length)
        Finally
            Borrar()
        End Try
    End Sub

    ' A purchase of 100.000 plus 10.000 of VAT from supplier P15, and a sale of the same to
    ' customer 1500, both of 12/03/2026 and still without an entry.
    Private Sub SembrarComprasVentas()
        ' The purchase books base 100.000 to CUENTAD 1514 (SUELDOS), VAT 10.000 to CUENTAI 1502
        ' (CAJA) and the total to CUENTAH 1505 (PROVEEDORES). The sale uses CUENTAD 1502, CUENTAI
        ' 1505 and CUENTAH 1511 (VENTAS GRAVADAS).
        Ejecutar("INSERT INTO PROVEEDOR (CODPROVEEDOR, NUMPROVEEDOR, NOMBRE, APELLIDO, RUC, CODEMPRESA) VALUES (1500, 'P15', 'PROVEEDORA', 'S.A.', '80000015-1', 95) " &
                 "INSERT INTO CLIENTES (CODCLIENTE, NOMBRE, APELLIDO, RUC) VALUES (1500, 'JUAN', 'PEREZ', '1234567-1') " &
                 "INSERT INTO TIPOCOMPROBANTE (CODCOMPROBANTE, NUMTIPOCOMPRO, DESCOMPROBANTE, CODEMPRESA) VALUES (1500, 'FAC', 'FACTURA', 95) " &
                 "INSERT INTO CONCOMPRAS (CODCONCOMPRA, NUMCOMPRA, NUMCOMPROBANTE, CODCOMPROBANTE, FECCOMPROBANTE, FECGRA, CODPROVEEDOR, CUENTAD, CUENTAI, CUENTAH, " &
                 "IMPORTEEXENTA, IMPORTEBASEIMPO, IMPORTEGRABADA, IMPORTEIVA, COMENTARIOD, COMENTARIOH, CODEMPRESA) " &
                 "VALUES (1500, '15', '0010010000015', 1500, '12/03/2026', '12/03/2026', 1500, 1514, 1502, 1505, 0, 100000, 100000, 10000, 'COMPRA DE INSUMOS', 'A PAGAR', 95) " &
                 "INSERT INTO CONVENTAS (CODCONVENTAS, NUMVENTA, NUMCOMPROBANTE, FECCOMPROBANTE, FECGRA, CODCLIENTE, CUENTAD, CUENTAI, CUENTAH, DESDETICKET, HASTATICKET, " &
                 "IMPORTEEXENTA, IMPORTEBASEIMPO, IMPORTEGRABADA, IMPORTEIVA, COMENTARIOD, COMENTARIOH, CODEMPRESA) " &
                 "VALUES (1500, '16', '0010010000016', '12/03/2026', '12/03/2026', 1500, 1502, 1505, 1511, 'T1', 'T9', 0, 100000, 100000, 10000, 'VENTA CONTADO', 'VENTAS', 95)")
    End Sub

    Private Sub BorrarComprasVentas()
        ' Customers carry no company column, so the seeded customer is removed by its own code.
        Ejecutar("DELETE FROM CONVENTAS WHERE CODEMPRESA = 95 DELETE FROM CONCOMPRAS WHERE CODEMPRESA = 95 DELETE FROM TIPOCOMPROBANTE WHERE CODEMPRESA = 95 " &
                 "DELETE FROM CLIENTES WHERE CODCLIENTE = 1500 DELETE FROM PROVEEDOR WHERE CODEMPRESA = 95")
    End Sub

    <Fact>
    Public Sub InfSubDiarioCompra_da_tres_lineas_por_compra()
        Sembrar()
        SembrarComprasVentas()
        Try
            ' With criterion 2 (by date), the purchase of March is shown as a three-line entry
            ' numbered with its NUMCOMPRA "15".
            Dim ds = informes.InfSubDiarioCompra(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 2, 0, 0, "", "", "01/03/2026", "31/03/2026", 0, 0, 0)
            Dim filas = Detalle(ds)
            Assert.Equal(3, filas.Length)
            Assert.Equal("15", filas(0)("NroAsiento"))
            Assert.Equal(New Date(2026, 3, 12), filas(0)("Fecha"))
            Assert.Equal({1D, 2D, 3D}, filas.Select(Function(r) CDec(r("Linea"))).ToArray())
            Assert.Equal("50101", filas(0)("Codigo"))
            Assert.Equal("COMPRA DE INSUMOS", filas(0)("DetalleAsiento"))
            Assert.Equal({100000D, 0D}, Numeros(filas(0), "Debito", "Haber"))
            Assert.Equal("10101", filas(1)("Codigo"))
            Assert.Equal({10000D, 0D}, Numeros(filas(1), "Debito", "Haber"))
            Assert.Equal("PROVEEDORES", filas(2)("Descripcion"))
            Assert.Equal("A PAGAR", filas(2)("DetalleAsiento"))
            Assert.Equal({0D, 110000D}, Numeros(filas(2), "Debito", "Haber"))
            Assert.Equal("Fecha de Compra", Cabecera(ds)("Criterio"))
        Finally
            BorrarComprasVentas()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfSubDiarioVenta_por_numero_de_venta_da_tres_lineas_por_venta()
        Sembrar()
        SembrarComprasVentas()
        Try
            ' Criterion 1 filters by sale number from 10 to 20, which takes sale "16". The date
            ' range is still passed.
            Dim ds = informes.InfSubDiarioVenta(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 1, 10, 20, "", "", "01/03/2026", "31/03/2026", 0, 2, 1)
            Dim filas = Detalle(ds)
            Assert.Equal(3, filas.Length)
            Assert.Equal("16", filas(0)("NroAsiento"))
            Assert.Equal("10101", filas(0)("Codigo"))
            ' The sale is laid out like the purchase, through its own CUENTAD, CUENTAI and
            ' CUENTAH, but here the 110.000 total is credited to CUENTAH 40101.
            Assert.Equal({100000D, 0D}, Numeros(filas(0), "Debito", "Haber"))
            Assert.Equal("20101", filas(1)("Codigo"))
            Assert.Equal("40101", filas(2)("Codigo"))
            Assert.Equal({0D, 110000D}, Numeros(filas(2), "Debito", "Haber"))
            Dim cab = Cabecera(ds)
            Assert.Equal("Nro. de Venta", cab("Criterio"))
            Assert.Equal("10", cab("Desde"))
            Assert.Equal("20", cab("Hasta"))
        Finally
            BorrarComprasVentas()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfLibroCompra_da_cada_comprobante_con_su_proveedor_y_mes()
        Sembrar()
        SembrarComprasVentas()
        Try
            ' The last argument 2 lists every purchase of the range. Campo4 joins APELLIDO before
            ' NOMBRE, giving "S.A. PROVEEDORA", and the month name comes in lower case.
            Dim ds = informes.InfLibroCompra(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/03/2026", "31/03/2026", 2)
            Dim fila = Detalle(ds).Single()
            Assert.Equal("15", fila("Campo1"))
            Assert.Equal("0010010000015", fila("Campo2"))
            Assert.Equal("S.A. PROVEEDORA", fila("Campo4"))
            Assert.Equal("80000015-1", fila("Campo5"))
            Assert.Equal("marzo", fila("Campo6"))
            Assert.Equal("2026", fila("Campo7"))
            ' These are base 100.000, VAT 10.000, exempt 0 and total 110.000 = base + VAT,
            ' followed by a fifth column with 3.
            Assert.Equal({100000D, 10000D, 0D, 110000D, 3D}, Numeros(fila, "Numero1", "Numero2", "Numero3", "Numero4", "Numero5"))
            Assert.Equal("EMPRESA 95", Cabecera(ds)("Campo1"))
            ' Only those with an entry: none.
            Assert.Empty(Detalle(informes.InfLibroCompra(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/03/2026", "31/03/2026", 1)))
        Finally
            BorrarComprasVentas()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfLibroVenta_da_cada_comprobante_con_su_cliente_y_tickets()
        Sembrar()
        SembrarComprasVentas()
        Try
            ' A range whose start and end are the same day still includes the sale of that day.
            ' Campo8 and Campo9 are its DESDETICKET and HASTATICKET.
            Dim ds = informes.InfLibroVenta(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "12/03/2026", "12/03/2026", 0)
            Dim fila = Detalle(ds).Single()
            Assert.Equal("16", fila("Campo1"))
            Assert.Equal("PEREZ JUAN", fila("Campo4"))
            Assert.Equal("1234567-1", fila("Campo5"))
            Assert.Equal("T1", fila("Campo8"))
            Assert.Equal("T9", fila("Campo9"))
            Assert.Equal({100000D, 10000D, 0D, 110000D, 3D}, Numeros(fila, "Numero1", "Numero2", "Numero3", "Numero4", "Numero5"))
        Finally
            BorrarComprasVentas()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfLibroCompraControl_da_las_cuentas_y_el_asiento_de_cada_compra()
        Sembrar()
        SembrarComprasVentas()
        Try
            ' The last row of the pinned values shows Numero11 as the purchase's own code, 1500,
            ' and Numero4 and Numero5 as the plan numbers of CUENTAD (50101) and CUENTAH (20101),
            ' not their codes.
            Dim ds = informes.InfLibroCompraControl(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/03/2026", "31/03/2026", 0, 0, 10, 20, "", "", 0)
            Dim fila = Detalle(ds).Single()
            Assert.Equal("0010010000015", fila("Campo1"))
            Assert.Equal("S.A. PROVEEDORA", fila("Campo3"))
            Assert.Equal("15", fila("Campo5"))
            Assert.Equal("FACTURA", fila("Campo11"))
            Assert.Equal("marzo", fila("Campo10"))
            Assert.Equal({3D, 1500D, 100000D, 10000D, 0D, 50101D, 20101D, 0D},
                         Numeros(fila, "Numero10", "Numero11", "Numero1", "Numero2", "Numero3", "Numero4", "Numero5", "Numero6"))
            Dim cab = Cabecera(ds)
            ' Heading fields carry a label with their value, as in "Desde Fecha …" and "Hasta Nº
            ' Compra 20", while Campo3 stays DBNull.
            Assert.Equal("Desde Fecha 01/03/2026", cab("Campo1"))
            Assert.Equal("Hasta Nº Compra 20", cab("Campo6"))
            Assert.True(IsDBNull(cab("Campo3")))
            ' A date that does not exist stops the report with its error, not with a report without heading.
            Assert.ThrowsAny(Of Exception)(Function() informes.InfLibroCompraControl(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "31/02/2026", "31/03/2026", 0, 0, 0, 0, "", "", 0))
        Finally
            BorrarComprasVentas()
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Los_libros_rubricados_numeran_una_fila_por_pagina()
        ' No seed is needed. The report numbers pages from the start given, so 101 with a count of
        ' 3 gives 101, 102 and 103, and 7 with 2 gives 7 and 8.
        Dim ds = informes.InfLibroDiarioRubricado(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 101, 3)
        Assert.Equal({"101", "102", "103"}, Detalle(ds).Select(Function(r) CStr(r("Campo1"))).ToArray())
        Assert.Equal("EMPRESA 95", Cabecera(ds)("Campo1"))
        ds = informes.InfLibroMayorRubricado(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 7, 2)
        Assert.Equal({"7", "8"}, Detalle(ds).Select(Function(r) CStr(r("Campo1"))).ToArray())
        Assert.Equal("EMPRESA 95", Cabecera(ds)("Campo1"))
    End Sub

    <Fact>
    Public Sub FormularioDeComunicacion_lleva_los_datos_de_la_empresa_al_formulario()
        Sembrar()
        ' This chain links a department to a city, the city to a zone and the zone to a branch of
        ' company 95, which gives the query the zone, city and department names it returns.
        Ejecutar("INSERT INTO DEPARTAMENTO (CODDEPARTAMENTO, NUMDEPARTAMENTO, DESDEPARTAMENTO, CODEMPRESA) VALUES (1500, 'CEN', 'CENTRAL', 95) " &
                 "INSERT INTO CIUDAD (CODCIUDAD, NUMCIUDAD, DESCIUDAD, CODDEPARTAMENTO, CODEMPRESA) VALUES (1500, 'LUQ', 'LUQUE', 1500, 95) " &
                 "INSERT INTO ZONA (CODZONA, NUMZONA, DESZONA, CODCIUDAD, CODEMPRESA) VALUES (1500, 'Z1', 'ZONA NORTE', 1500, 95) " &
                 "INSERT INTO SUCURSAL (CODSUCURSAL, DESSUCURSAL, CODZONA, CODEMPRESA) VALUES (1500, 'CASA CENTRAL', 1500, 95)")
        Try
            ' The reader must hold exactly one row. All ten columns are read into strings before
            ' it is closed, so the next report call starts without an open reader.
            Dim dr = informes.FormularioDeComunicacion(95)
            Assert.True(dr.Read())
            Dim datos = {"nomcontribuyente", "ruccontribuyente", "direccion", "DESZONA", "DESCIUDAD", "desdepartamento", "telefono", "email", "NOMCONTADOR", "RUCCONTADOR"}.Select(Function(c) CStr(dr(c))).ToArray()
            Assert.False(dr.Read())
            dr.Close()
            Assert.Equal({"CONTRIBUYENTE 95", "80000095-5", "PALMA 95", "ZONA NORTE", "LUQUE", "CENTRAL", "021 950", "e95@empresa.com.py", "CONTADOR 95", "959595-9"}, datos)
            ' The form hands them to InfFormularioDeComunicacion, which lays them out.
            Dim ds = informes.InfFormularioDeComunicacion(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", datos(0), datos(1), datos(2), datos(3), datos(4), datos(5), datos(6), datos(7), datos(8), datos(9), "", "", "", "", "",
                                                          "D1", "D2", "D3", "D4", "D5", "D6", "D7", "D8", "D9", "D10", "D11", "D12", "D13", "D14", 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14)
            Assert.Equal("CONTRIBUYENTE 95", Cabecera(ds)("Campo1"))
            Assert.Equal("959595-9", Cabecera(ds)("Campo10"))
            Dim fila = Detalle(ds).Single()
            Assert.Equal("D14", fila("Campo14"))
            Assert.Equal(14D, CDec(fila("Numero14")))
        Finally
            Ejecutar("DELETE FROM SUCURSAL WHERE CODEMPRESA = 95 DELETE FROM ZONA WHERE CODEMPRESA = 95 DELETE FROM CIUDAD WHERE CODEMPRESA = 95 DELETE FROM DEPARTAMENTO WHERE CODEMPRESA = 95")
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Saldo_suma_la_cuenta_y_sus_subcuentas_del_periodo_segun_su_rubro()
        Sembrar()
        Try
            ' As CalculoAuxiliar and FlujoEfectivo pass the dates: quoted, with their times.
            Dim valores = informes.Saldo("101", 95, 1, "'01/01/2026 00:00:00.000'", "'31/03/2026 23:59:59.999'", "1", "2", "3", "4", "5", "6", "1", "1")
            Assert.Equal({0D, 1300000D, 1500000D, 200000D, 1D, 0D}, valores)
            valores = informes.Saldo("4", 95, 1, "'01/01/2026 00:00:00.000'", "'31/03/2026 23:59:59.999'", "1", "2", "3", "4", "5", "6", "1", "1")
            Assert.Equal({0D, 500000D, 0D, 500000D, 2D, 0D}, valores)
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub CalculoAuxiliar_da_el_saldo_del_periodo_y_del_anterior()
        Sembrar()
        Try
            ' The current period is March, the previous one is January to February, and the last
            ' is 2025. With "Actual", cash for March is 500.000 − 200.000 = 300.000, and for
            ' January to February it is the 1.000.000 contribution.
            Dim actual = informes.CalculoAuxiliar(95, 1, 1, "01/03/2026", "31/03/2026", "01/01/2026", "28/02/2026", "01/01/2025", "31/12/2025", "1", "2", "4", "5", "6", "3", "101", "Actual", "+")
            Assert.Equal({0D, 300000D, 1000000D}, actual)
            ' With "Variacion" and "-", the middle value becomes 1.000.000 − 300.000 = 700.000,
            ' and the previous period comes back negated as −1.000.000.
            Dim variacion = informes.CalculoAuxiliar(95, 1, 1, "01/03/2026", "31/03/2026", "01/01/2026", "28/02/2026", "01/01/2025", "31/12/2025", "1", "2", "4", "5", "6", "3", "101", "Variacion", "-")
            Assert.Equal({0D, 700000D, -1000000D}, variacion)
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub Cuentas_da_las_cuentas_de_activo_y_pasivo_en_orden_de_plan()
        Sembrar()
        Try
            ' Only the chains under 1 and 2 come back, in plan order. The accounts under 3, 4 and
            ' 5 and result account 30102 are left out, even though 30102 is seeded.
            Dim dr = informes.Cuentas(95, "01/01/2026", "31/12/2026")
            Dim numeros As New List(Of String)
            While dr.Read()
                numeros.Add(CStr(dr("numplancuenta")))
            End While
            dr.Close()
            Assert.Equal({"1", "101", "10101", "2", "201", "20101"}, numeros.ToArray())
        Finally
            Borrar()
        End Try
    End Sub

    ' The adapted balance (layout 1): a line that sums account 101 shows its balance, 1.300.000.
    <Fact>
    Public Sub AdecuacionBalanceGeneral_da_el_saldo_de_cada_linea()
        Sembrar()
        ' Layout 1 gets one line with a single sub-line that sums account 101 (ACCION 'S'). These
        ' rows carry no company, so cleanup removes everything with CODADECUACION 1.
        Ejecutar("INSERT INTO DETADECUACION (CODADECUACION, COLADECUACION, DESCRIPCION, LINEA, SIMBOLO) VALUES (1, 1, 'DISPONIBILIDADES', 1, '') " &
                 "INSERT INTO DET2ADECUACION (ACCION, CODADECUACION, COLADECUACION, CUENTA, DESCRIPCION, LINEA, SIMBOLO, SUBLINEA) VALUES ('S', 1, 1, '101', 'DISPONIBILIDADES', 1, '', 1)")
        Try
            ' The line's value is the cash balance up to the end of March: 1.500.000 − 200.000 =
            ' 1.300.000.
            Dim ds = informes.AdecuacionBalanceGeneral(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/01/2026", "31/03/2026", "01/01/2026", "31/12/2026", "1", "2", "3")
            Dim fila = Assert.Single(Detalle(ds))
            Assert.Equal("101", fila("Campo1"))
            Assert.Equal(1300000D, CDec(fila("Numero1")))
        Finally
            Ejecutar("DELETE FROM DET2ADECUACION WHERE CODADECUACION = 1 DELETE FROM DETADECUACION WHERE CODADECUACION = 1")
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfBalanceImpositivo_da_sumas_y_saldos_por_rubro_con_el_resultado()
        Sembrar()
        Try
            ' Rows are the accounts with movement in plan order, plus the result account. For each
            ' one, Numero1 and Numero2 hold the debit and credit sums, and Numero3 and Numero4
            ' hold the debit and credit balances, before the columns that split the balances by
            ' rubro.
            Dim ds = informes.InfBalanceImpositivo(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/01/2026", "31/03/2026", "1", "2", "3", "4", "5", "6", "", "")
            Dim filas = Detalle(ds)
            Assert.Equal({"CAJA", "CAPITAL SOCIAL", "RESULTADO DEL EJERCICIO", "VENTAS GRAVADAS", "SUELDOS"}, filas.Select(Function(r) CStr(r("Campo1"))).ToArray())
            Dim columnas = {"Numero1", "Numero2", "Numero3", "Numero4", "Numero5", "Numero6", "Numero7", "Numero8"}
            Assert.Equal({1500000D, 200000D, 1300000D, 0D, 1300000D, 0D, 0D, 0D}, Numeros(filas(0), columnas))
            Assert.Equal({0D, 1000000D, 0D, 1000000D, 0D, 1000000D, 0D, 0D}, Numeros(filas(1), columnas))
            ' The result row carries 500.000 of sales − 200.000 of wages = 300.000, which appears
            ' only in the by-rubro columns.
            Assert.Equal({0D, 0D, 0D, 0D, 0D, 300000D, 300000D, 0D}, Numeros(filas(2), columnas))
            Assert.Equal({0D, 500000D, 0D, 500000D, 0D, 0D, 0D, 500000D}, Numeros(filas(3), columnas))
            Assert.Equal({200000D, 0D, 200000D, 0D, 0D, 0D, 200000D, 0D}, Numeros(filas(4), columnas))
            Assert.Equal("50101", filas(4)("Campo2"))
            ' The heading mixes EMPRESA data with CONPARAMETRO data: the fiscal start, form number
            ' "500" and order "7".
            Dim cab = Cabecera(ds)
            Assert.Equal("CONTRIBUYENTE 95", cab("Campo2"))
            Assert.Equal("CONTADOR 95", cab("Campo6"))
            Assert.Equal("01/01/2026", cab("Campo8"))
            Assert.Equal("500", cab("Campo10"))
            Assert.Equal("7", cab("Campo11"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfLibroMayor_da_los_movimientos_de_la_cuenta_con_transporte_y_saldo()
        Sembrar()
        Try
            ' The account range 10101 to 10101 over March gives the two March movements of CAJA.
            ' The January contribution becomes the carried-over amount of 1.000.000.
            Dim ds = informes.InfLibroMayor(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/03/2026", "31/03/2026", "1", "2", "4", "5", "6", "3", "", "", "10101", "10101", "01/01/2026", "31/12/2026")
            Dim filas = Detalle(ds)
            Assert.Equal(2, filas.Length)
            Assert.Equal("10101", filas(0)("Campo1"))
            Assert.Equal("CAJA", filas(0)("Campo2"))
            Assert.Equal("VENTA", filas(0)("Campo4"))
            Assert.Equal(New Date(2026, 3, 10), CDate(filas(0)("Campo3")))
            Dim columnas = {"Numero1", "Numero3", "Numero4", "Numero5", "Numero7", "Numero9", "Numero11"}
            ' The running balance starts from the carried-over amount: 1.000.000 + 500.000 =
            ' 1.500.000, then 1.500.000 − 200.000 = 1.300.000. Numero9 shows the carried-over
            ' amount only on the first movement.
            Assert.Equal({2D, 500000D, 0D, 1500000D, 1000000D, 1000000D, 1500000D}, Numeros(filas(0), columnas))
            Assert.Equal({3D, 0D, 200000D, 1300000D, 1000000D, 0D, 1300000D}, Numeros(filas(1), columnas))
            Dim cab = Cabecera(ds)
            Assert.Equal("01/03/2026", cab("Campo2"))
            Assert.Equal("31/03/2026", cab("Campo3"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfBalanceSumasSaldo_da_sumas_y_saldo_de_cada_cuenta_con_movimiento()
        Sembrar()
        Try
            ' Unlike the tax balance, there is no row for the result account: only the four
            ' accounts with movement. Numero1 and Numero2 are zero in every row here.
            Dim ds = informes.InfBalanceSumasSaldo(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/01/2026", "31/03/2026", "1", "2", "4", "5", "6", "3")
            Dim filas = Detalle(ds)
            Assert.Equal({"CAJA", "CAPITAL SOCIAL", "VENTAS GRAVADAS", "SUELDOS"}, filas.Select(Function(r) CStr(r("Campo1"))).ToArray())
            Dim columnas = {"Numero1", "Numero2", "Numero3", "Numero4", "Numero5", "Numero6"}
            ' CAJA has debits of 1.500.000 and credits of 200.000, leaving a debit balance of
            ' 1.300.000, and CAPITAL SOCIAL has a credit balance of 1.000.000.
            Assert.Equal({0D, 0D, 1500000D, 200000D, 1300000D, 0D}, Numeros(filas(0), columnas))
            Assert.Equal({0D, 0D, 0D, 1000000D, 0D, 1000000D}, Numeros(filas(1), columnas))
            Assert.Equal({0D, 0D, 0D, 500000D, 0D, 500000D}, Numeros(filas(2), columnas))
            Assert.Equal({0D, 0D, 200000D, 0D, 200000D, 0D}, Numeros(filas(3), columnas))
            Assert.Equal("01/01/2026", Cabecera(ds)("Campo2"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfBalandeDeSituacion_da_activo_pasivo_y_patrimonio_por_nivel()
        Sembrar()
        Try
            ' Levels 1 to 5 are requested, but only the asset and equity chains appear. The
            ' liability chain has no movement, and result account 30102 is not listed.
            Dim ds = informes.InfBalandeDeSituacion(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/01/2026", "31/03/2026", "1", "2", "4", "5", "6", "3", "", "", "1", "5")
            Dim filas = Detalle(ds)
            Assert.Equal({"1", "101", "10101", "3", "301", "30101"}, filas.Select(Function(r) CStr(r("Campo2"))).ToArray())
            Assert.Equal("ACTIVO", filas(0)("Campo1"))
            ' Campo3 indents the description by level, with four spaces at level 2 and trailing
            ' padding removed by the test.
            Assert.Equal("ACTIVO", Trim(filas(0)("Campo3")))
            Assert.Equal("    DISPONIBILIDADES", CStr(filas(1)("Campo3")).TrimEnd())
            ' Group rows carry their total in Numero1 and Numero2, and leaf rows carry it in
            ' Numero3. DISPONIBILIDADES and CAJA both amount to 1.300.000.
            Assert.Equal({1300000D, 1300000D, 0D}, Numeros(filas(1), "Numero1", "Numero2", "Numero3"))
            Assert.Equal({0D, 0D, 1300000D}, Numeros(filas(2), "Numero1", "Numero2", "Numero3"))
            Assert.Equal("PATRIMONIO", filas(3)("Campo1"))
            Assert.Equal({1000000D, 1000000D}, Numeros(filas(4), "Numero1", "Numero2"))
            Assert.Equal(1000000D, CDec(filas(5)("Numero3")))
            ' The company name and period end ride along on the detail rows, not only in the
            ' heading.
            Assert.Equal("EMPRESA 95", filas(5)("Campo10"))
            Assert.Equal("31/03/2026", filas(5)("Campo12"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfEstadoDeResultados_da_ingresos_y_egresos_por_nivel()
        Sembrar()
        Try
            ' Only the income chain and the expense chain come back. Campo1 repeats the level-1
            ' name on every row of its chain.
            Dim ds = informes.InfEstadoDeResultados(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/01/2026", "31/03/2026", "1", "2", "4", "5", "6", "3", "", "", "01/01/2026", "31/12/2026", "1", "5")
            Dim filas = Detalle(ds)
            Assert.Equal({"4", "401", "40101", "5", "501", "50101"}, filas.Select(Function(r) CStr(r("Campo2"))).ToArray())
            Assert.Equal({"INGRESOS", "INGRESOS", "INGRESOS", "EGRESOS", "EGRESOS", "EGRESOS"}, filas.Select(Function(r) CStr(r("Campo1"))).ToArray())
            ' As in the situation balance, groups take their total in Numero1 and Numero2 and
            ' leaves in Numero3: 500.000 of sales and 200.000 of wages for January to March.
            Assert.Equal({500000D, 500000D}, Numeros(filas(1), "Numero1", "Numero2"))
            Assert.Equal(500000D, CDec(filas(2)("Numero3")))
            Assert.Equal({200000D, 200000D}, Numeros(filas(4), "Numero1", "Numero2"))
            Assert.Equal(200000D, CDec(filas(5)("Numero3")))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfEjecucion_compara_el_presupuesto_con_lo_ejecutado()
        Sembrar()
        ' PRESUPUESTO rows are keyed by the account code (1511 VENTAS GRAVADAS, 1514 SUELDOS) and
        ' the year, with twelve monthly amounts. The May entry credits sales 300.000.
        Ejecutar("INSERT INTO PRESUPUESTO (CODPRESUPUESTO, CODANHO, MES1, MES2, MES3, MES4, MES5, MES6, MES7, MES8, MES9, MES10, MES11, MES12) " &
                 "VALUES (1511, 2026, 400000, 400000, 400000, 400000, 400000, 400000, 400000, 400000, 400000, 400000, 400000, 400000) " &
                 "INSERT INTO PRESUPUESTO (CODPRESUPUESTO, CODANHO, MES1, MES2, MES3, MES4, MES5, MES6, MES7, MES8, MES9, MES10, MES11, MES12) " &
                 "VALUES (1514, 2026, 150000, 150000, 150000, 150000, 150000, 150000, 150000, 150000, 150000, 150000, 150000, 150000) " &
                 "INSERT INTO ASIENTOS (CODASIENTO, NUMASIENTO, FECHAASIENTO, ELIMINADO, MARCACIERRE, CODEMPRESA) VALUES (1503, '4', '05/05/2026', 0, 0, 95) " &
                 "INSERT INTO DETASIENTO (CODASIENTO, CODDETASIENTO, CODPLANCUENTA, COMENTARIO, IMPORTED, IMPORTEH) VALUES (1503, 1, 1511, 'VENTA DE MAYO', 0, 300000)")
        Try
            ' March against its budget and the year's; a sale of May is not yet executed.
            Dim ds = informes.InfEjecucion(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/01/2026", "31/12/2026", 3, 3, "4", "5", "Marzo", "Marzo")
            Dim filas = Detalle(ds)
            Assert.Equal(2, filas.Length)
            Assert.Equal({"40101", "VENTAS GRAVADAS", "INGRESOS"}, {"Campo1", "Campo2", "Campo3"}.Select(Function(c) CStr(filas(0)(c))).ToArray())
            ' For the month, the budget of 400.000 minus the executed 500.000 gives −100.000. The
            ' year's budget is 12 × 400.000 = 4.800.000, less 500.000 executed, leaving 4.300.000.
            ' The executed share of the month's budget is 500.000 / 400.000 × 100 = 125.
            Assert.Equal({400000D, 500000D, -100000D, 4800000D, 500000D, 4300000D, 125D},
                         Numeros(filas(0), "Numero1", "Numero2", "Numero3", "Numero4", "Numero5", "Numero6", "Numero7"))
            ' The executed share of the year's budget is 500.000 / 4.800.000 × 100 ≈ 10.4167,
            ' rounded here to 10.42.
            Assert.Equal(10.42D, Math.Round(CDec(filas(0)("Numero8")), 2))
            Assert.Equal("GASTOS", filas(1)("Campo3"))
            ' For wages, 150.000 − 200.000 = −50.000, the year's budget is 12 × 150.000 =
            ' 1.800.000, and 1.800.000 − 200.000 = 1.600.000 remains.
            Assert.Equal({150000D, 200000D, -50000D, 1800000D, 200000D, 1600000D},
                         Numeros(filas(1), "Numero1", "Numero2", "Numero3", "Numero4", "Numero5", "Numero6"))
            Dim cab = Cabecera(ds)
            Assert.Equal("Marzo", cab("Campo2"))
            Assert.Equal("01/01/2026", cab("Campo4"))
            Assert.Equal(2D, CDec(cab("Numero1")))
        Finally
            ' The budget rows and the May line are removed here. The May entry itself falls to
            ' Borrar's delete by company.
            Ejecutar("DELETE FROM PRESUPUESTO WHERE CODPRESUPUESTO IN (1511, 1514) DELETE FROM DETASIENTO WHERE CODASIENTO = 1503")
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfEmpresa_lista_las_empresas()
        Sembrar()
        Try
            ' Every company is listed, so the test picks company 95 by Campo1 and checks company 1
            ' is there once. Numero1 in the heading must equal the row count.
            Dim ds = informes.InfEmpresa(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Dim fila = ds.Tables("Detalle").Select("Campo1 = '95'").Single()
            Assert.Equal({"EMPRESA 95", "CONTRIBUYENTE 95", "80000095-5", "EMPRESA 95 S.A.", "PALMA 95", "021 950"},
                         {"Campo2", "Campo3", "Campo4", "Campo5", "Campo6", "Campo7"}.Select(Function(c) CStr(fila(c))).ToArray())
            Assert.Equal(CDec(ds.Tables("Detalle").Rows.Count), CDec(Cabecera(ds)("Numero1")))
            Assert.True(ds.Tables("Detalle").Select("Campo1 = '1'").Length = 1)
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfPlanDeCuentas_da_el_plan_en_orden_con_sangria_por_nivel()
        Sembrar()
        Try
            ' All 16 seeded accounts are listed in plan order. Descriptions gain three spaces at
            ' level 2 and seven at level 3.
            Dim ds = informes.InfPlanDeCuentas(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Dim filas = Detalle(ds)
            Assert.Equal(16, filas.Length)
            Assert.Equal({"1", "101", "10101", "2"}, filas.Take(4).Select(Function(r) CStr(r("CodCuenta"))).ToArray())
            Assert.Equal("ACTIVO", filas(0)("DesCuenta"))
            Assert.Equal("   DISPONIBILIDADES", filas(1)("DesCuenta"))
            Assert.Equal("       CAJA", filas(2)("DesCuenta"))
            ' Nivel and Orden are right-aligned text five characters wide, and Imputable eight
            ' wide, turning ASENTABLE 1 into "Sí" and 0 into "No".
            Assert.Equal("    3", filas(2)("Nivel"))
            Assert.Equal("   Sí", filas(2)("Orden"))
            Assert.Equal("      Sí", filas(2)("Imputable"))
            Assert.Equal("      No", filas(1)("Imputable"))
            Dim cab = Cabecera(ds)
            Assert.Equal(95D, CDec(cab("EmpCodigo")))
            Assert.Equal("CASA CENTRAL", cab("SucDescripcion"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfPlanDeCuentasModelo_da_el_plan_modelo_en_orden()
        ' The model's accounts are inserted with 101 before 1, so the report's ordering by account
        ' number is what puts "1" first.
        Ejecutar("INSERT INTO PLANES (CODMODELO, CODPLANCUENTAMOD, NUMPLANCUENTAMOD, DESPLANCUENTAMOD, NIVELCUENTAMOD, TIPOCUENTAMOD, ASENTABLEMOD) VALUES (1500, 1, '101', 'DISPONIBILIDADES', 2, 1, 0) " &
                 "INSERT INTO PLANES (CODMODELO, CODPLANCUENTAMOD, NUMPLANCUENTAMOD, DESPLANCUENTAMOD, NIVELCUENTAMOD, TIPOCUENTAMOD, ASENTABLEMOD) VALUES (1500, 2, '1', 'ACTIVO', 1, 1, 0)")
        Try
            Dim ds = informes.InfPlanDeCuentasModelo(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 1500, "MODELO COMERCIAL")
            Dim filas = Detalle(ds)
            Assert.Equal({"1", "101"}, filas.Select(Function(r) CStr(r("CodCuenta"))).ToArray())
            Assert.Equal("   DISPONIBILIDADES", filas(1)("DesCuenta"))
            Dim cab = Cabecera(ds)
            ' For a model the heading's EmpCodigo and EmpDescripcion hold the model code and the
            ' name passed in, not the company.
            Assert.Equal(1500D, CDec(cab("EmpCodigo")))
            Assert.Equal("MODELO COMERCIAL", cab("EmpDescripcion"))
        Finally
            Ejecutar("DELETE FROM PLANES WHERE CODMODELO = 1500")
        End Try
    End Sub

    ' A cash-flow layout 1500 of company 95: line 1 with the sales (rubro 4) of the current period,
    ' line 2 with the wages (rubro 5).
    Private Sub SembrarAdecuacion(ByVal codigo As Integer)
        ' Each line sums one account with ACCION 'Actual'. Wages use '+' on the sub-line while the
        ' line itself carries '-'.
        Ejecutar("INSERT INTO ADECUACION (CODADECUACION, COLADECUACION, DESADECUACION, CODEMPRESA) VALUES (" & codigo & ", 1, 'FLUJO DE EFECTIVO', 95) " &
                 "INSERT INTO DETADECUACION (CODADECUACION, COLADECUACION, LINEA, DESCRIPCION, SIMBOLO) VALUES (" & codigo & ", 1, 1, 'COBROS POR VENTAS', '+') " &
                 "INSERT INTO DETADECUACION (CODADECUACION, COLADECUACION, LINEA, DESCRIPCION, SIMBOLO) VALUES (" & codigo & ", 1, 2, 'PAGO DE SUELDOS', '-') " &
                 "INSERT INTO DET2ADECUACION (CODADECUACION, COLADECUACION, LINEA, SUBLINEA, CUENTA, ACCION, DESCRIPCION, SIMBOLO) VALUES (" & codigo & ", 1, 1, 1, '4', 'Actual', 'VENTAS', '+') " &
                 "INSERT INTO DET2ADECUACION (CODADECUACION, COLADECUACION, LINEA, SUBLINEA, CUENTA, ACCION, DESCRIPCION, SIMBOLO) VALUES (" & codigo & ", 1, 2, 1, '5', 'Actual', 'SUELDOS', '+')")
    End Sub

    Private Sub BorrarAdecuacion(ByVal codigo As Integer)
        ' Sub-lines go first, then lines, then the layout, so no detail row outlives its parent.
        Ejecutar("DELETE FROM DET2ADECUACION WHERE CODADECUACION = " & codigo & " DELETE FROM DETADECUACION WHERE CODADECUACION = " & codigo &
                 " DELETE FROM ADECUACION WHERE CODADECUACION = " & codigo)
    End Sub

    <Fact>
    Public Sub InfModeloInformes_e_InfFormulas_listan_los_modelos_y_sus_lineas()
        SembrarAdecuacion(1500)
        Try
            ' Only layout 1500 belongs to company 95 here, hence one row, with Campo2 its column.
            ' InfFormulas lists its lines, which the test sorts because their order is not pinned.
            Dim ds = informes.InfModeloInformes(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Dim fila = Detalle(ds).Single()
            Assert.Equal("FLUJO DE EFECTIVO", fila("Campo1"))
            Assert.Equal("1", fila("Campo2"))
            Assert.Equal(1D, CDec(Cabecera(ds)("Numero1")))
            ds = informes.InfFormulas(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 1500)
            Assert.Equal({"COBROS POR VENTAS", "PAGO DE SUELDOS"}, Detalle(ds).Select(Function(r) CStr(r("Campo1"))).OrderBy(Function(s) s).ToArray())
            Assert.Equal(2D, CDec(Cabecera(ds)("Numero1")))
        Finally
            BorrarAdecuacion(1500)
        End Try
    End Sub

    <Fact>
    Public Sub FlujoEfectivo_da_cada_linea_del_modelo_con_el_saldo_de_sus_cuentas()
        Sembrar()
        SembrarAdecuacion(1500)
        Try
            ' Only the March movements count: 200.000 of wages and 500.000 of sales. The January
            ' contribution is outside the period, and nothing was booked in the two earlier
            ' periods.
            Dim ds = informes.FlujoEfectivo(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 1, "01/03/2026", "31/03/2026", "01/01/2026", "28/02/2026", "01/01/2025", "31/12/2025",
                                            1500, "1", "2", "4", "5", "6", "3")
            ' Each line is written with its sub-line's description and symbol: the period's balance
            ' of the sub-line's accounts, and the previous period's (none here).
            Dim filas = Detalle(ds).OrderBy(Function(r) CStr(r("Campo1"))).ToArray()
            Assert.Equal({"SUELDOS", "VENTAS"}, filas.Select(Function(r) CStr(r("Campo1"))).ToArray())
            Assert.Equal({200000D, 0D, 0D, 1D}, Numeros(filas(0), "Numero1", "Numero2", "Numero10", "Numero11"))
            Assert.Equal({500000D, 0D, 0D, 1D}, Numeros(filas(1), "Numero1", "Numero2", "Numero10", "Numero11"))
            Dim cab = Cabecera(ds)
            Assert.Equal("EMPRESA 95", cab("Campo1"))
            Assert.Equal("CONTADOR 95", cab("Campo5"))
            ' These match the day, month and year of INICIO and FIN in CONPARAMETRO, followed by
            ' two more 2026 values.
            Assert.Equal({1D, 1D, 2026D, 31D, 12D, 2026D, 2026D, 2026D}, Numeros(cab, "Numero1", "Numero2", "Numero3", "Numero4", "Numero5", "Numero6", "Numero7", "Numero8"))
        Finally
            BorrarAdecuacion(1500)
            Borrar()
        End Try
    End Sub

    ' A group opened inside another starts from zero: its subtotal is the balance of its own line.
    <Fact>
    Public Sub FlujoEfectivo_da_al_grupo_anidado_solo_sus_lineas()
        Sembrar()
        Dim linea = "INSERT INTO DETADECUACION (CODADECUACION, COLADECUACION, LINEA, DESCRIPCION, SIMBOLO) VALUES (1501, 1, "
        Dim sublinea = "INSERT INTO DET2ADECUACION (CODADECUACION, COLADECUACION, LINEA, SUBLINEA, CUENTA, ACCION, DESCRIPCION, SIMBOLO) VALUES (1501, 1, "
        Ejecutar("INSERT INTO ADECUACION (CODADECUACION, COLADECUACION, DESADECUACION, CODEMPRESA) VALUES (1501, 1, 'FLUJO ANIDADO', 95) " &
                 linea & "1, 'ABRE', '(') " & linea & "2, 'COBROS', '+') " & linea & "3, 'ABRE', '(') " & linea & "4, 'PAGOS', '+') " &
                 linea & "5, 'CIERRA', ')') " & linea & "6, 'SUBTOTAL', 'T') " &
                 sublinea & "2, 1, '4', 'Actual', 'VENTAS', '+') " & sublinea & "4, 1, '5', 'Actual', 'SUELDOS', '+')")
        Try
            Dim ds = informes.FlujoEfectivo(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 1, "01/03/2026", "31/03/2026", "01/01/2026", "28/02/2026", "01/01/2025", "31/12/2025",
                                            1501, "1", "2", "4", "5", "6", "3")
            ' Sales of 500.000 sit in the outer group and wages of 200.000 in the inner one. If
            ' the inner group carried the outer total, the subtotal would be 700.000 instead of
            ' 200.000.
            Dim subtotal = Detalle(ds).Single(Function(r) Convert.ToString(r("Campo2")) = "SUBTOTAL")
            Assert.Equal(200000D, CDec(subtotal("Numero3")))
        Finally
            BorrarAdecuacion(1501)
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub AdecuacionBalanceGeneral_da_las_lineas_del_modelo_de_balance_con_sus_saldos()
        Sembrar()
        ' The balance layout is number 1: a title for assets and the cash line.
        Ejecutar("INSERT INTO DETADECUACION (CODADECUACION, COLADECUACION, LINEA, DESCRIPCION, SIMBOLO) VALUES (1, 1, 1, 'ACTIVO', '') " &
                 "INSERT INTO DETADECUACION (CODADECUACION, COLADECUACION, LINEA, DESCRIPCION, SIMBOLO) VALUES (1, 1, 2, 'CAJA', '') " &
                 "INSERT INTO DET2ADECUACION (CODADECUACION, COLADECUACION, LINEA, SUBLINEA, CUENTA, ACCION) VALUES (1, 1, 1, 1, '1', 'T') " &
                 "INSERT INTO DET2ADECUACION (CODADECUACION, COLADECUACION, LINEA, SUBLINEA, CUENTA, ACCION) VALUES (1, 1, 2, 1, '10101', 'S')")
        Try
            Dim ds = informes.AdecuacionBalanceGeneral(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/01/2026", "31/03/2026", "01/01/2026", "31/12/2026", "1", "2", "3")
            Dim filas = Detalle(ds)
            Assert.Equal(2, filas.Length)
            Assert.Equal(1D, CDec(filas(0)("Numero3")))
            Assert.True(IsDBNull(filas(0)("Campo1")))
            Assert.Equal("10101", filas(1)("Campo1"))
            Assert.Equal("CAJA", filas(1)("Campo2"))
            Assert.Equal({1300000D, 1D}, Numeros(filas(1), "Numero1", "Numero3"))
        Finally
            ' The delete is narrowed by line, account and description so it removes only what this
            ' test inserted into layout 1.
            Ejecutar("DELETE FROM DET2ADECUACION WHERE CODADECUACION = 1 AND LINEA IN (1, 2) AND CUENTA IN ('1', '10101') " &
                     "DELETE FROM DETADECUACION WHERE CODADECUACION = 1 AND DESCRIPCION IN ('ACTIVO', 'CAJA')")
            Borrar()
        End Try
    End Sub
End Class
