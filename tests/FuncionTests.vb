Imports System.Windows.Forms
Imports Xunit

' Funcion.Funcion, the shared data helpers, as the forms and data classes call them. Rows of their
' own: company 94, codes 1400-1499.
Public Class FuncionTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Empresa_y_Sucursal_listan_lo_que_se_elige_al_entrar()
        ' Empresa() lists companies with CODIGO and NOMBRE columns, and company 1 must be EMPRESA
        ' PRINCIPAL.
        Dim empresa = f.Empresa().Tables(0).Select("CODIGO = 1")(0)
        Assert.Equal("EMPRESA PRINCIPAL", empresa("NOMBRE"))
        ' Sucursal returns Codigo and Nombre, with the number and the description joined in
        ' Nombre.
        Assert.Equal("1 CASA CENTRAL", f.Sucursal(1).Tables(0).Select("Codigo = 1")(0)("Nombre"))
        ' Only main branches: not those that belong to another.
        Assert.True(f.Insertar("INSERT INTO SUCURSAL (CODSUCURSAL, CODEMPRESA, NUMSUCURSAL, DESSUCURSAL) VALUES (1400, 94, '1', 'CENTRAL H') " &
            "INSERT INTO SUCURSAL (CODSUCURSAL, CODEMPRESA, NUMSUCURSAL, DESSUCURSAL, CODSUCURSALPERTENECE) VALUES (1401, 94, '2', 'CAJA H', 1400)"))
        ' Company 94 has branch 1400 and branch 1401, which points to 1400 through
        ' CODSUCURSALPERTENECE. Only 1400 may come back.
        Dim sucursales = f.Sucursal(94).Tables(0)
        Assert.Equal(1, sucursales.Rows.Count)
        Assert.Equal(1400, CInt(sucursales.Rows(0)("Codigo")))
        Assert.True(f.Insertar("DELETE FROM SUCURSAL WHERE CODEMPRESA = 94"))
    End Sub

    ' A module of its own in the system BANCOS, with user 1400's flags in MODULOUSUARIO:
    ' SELECT, INSERT, UPDATE, DELETE, PRINT, VENCIDAS, LIMITECREDITO, DESC, ANULAR.
    Private Sub Modulo(ByVal codigo As Integer, ByVal nombre As String, ByVal permisos As String)
        ' Adds a module under system 1 of company 1 plus user 1400's MODULOUSUARIO row. permisos
        ' is nine comma-separated 0 or 1 values pasted into VALUES in the column order listed.
        Assert.True(f.Insertar("INSERT INTO MODULOS (CODMODULO, CODSISTEMAS, CODEMPRESA, DESMODULO, USUARIO) VALUES (" & codigo & ", 1, 1, '" & nombre & "', 1) " &
            "INSERT INTO MODULOUSUARIO (CODUSUARIO, CODEMPRESA, CODMODULO, [SELECT], [INSERT], [UPDATE], [DELETE], [PRINT], VENCIDAS, LIMITECREDITO, [DESC], ANULAR) " &
            "VALUES (1400, 1, " & codigo & ", " & permisos & ")"))
    End Sub

    <Fact>
    Public Sub Los_permisos_del_usuario_muestran_u_ocultan_los_botones()
        ' Module 1400 grants only SELECT, UPDATE and ANULAR. Module 1401 grants nothing, and 1403
        ' grants only DESC.
        Modulo(1400, "Prueba H", "1, 0, 1, 0, 0, 0, 0, 0, 1")
        Modulo(1401, "Prueba H sin derechos", "0, 0, 0, 0, 0, 0, 0, 0, 0")
        Modulo(1403, "Prueba H descuentos", "0, 0, 0, 0, 0, 0, 0, 1, 0")
        Dim anterior As New Button, primero As New Button, siguiente As New Button, ultimo As New Button
        Dim borrar As New Button, buscar As New Button, nuevo As New Button, modificar As New Button, anular As New Button, mostrar As New Button

        ' SELECT 1 shows the navigation and search buttons, INSERT 0 hides Nuevo, UPDATE 1 shows
        ' Modificar and DELETE 0 hides Borrar. The arguments run anterior, primero, siguiente,
        ' ultimo, borrar, buscar, nuevo, modificar, then company 1.
        Assert.True(f.Otorgarpermisos_sin_reporte("Prueba H", "BANCOS", 1400, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", anterior, primero, siguiente, ultimo, borrar, buscar, nuevo, modificar, 1))
        Assert.True(primero.Visible And anterior.Visible And siguiente.Visible And ultimo.Visible And buscar.Visible)
        Assert.False(nuevo.Visible)
        Assert.True(modificar.Visible)
        Assert.False(borrar.Visible)
        ' PRINT 0 hides the report button, and the call returns False.
        Assert.False(f.Otorgarpermisos_reportes("Prueba H", "BANCOS", 1400, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", mostrar, 1))
        Assert.False(mostrar.Visible)
        ' Nuevo is shown and anular hidden first, so the call must change both: INSERT 0 hides
        ' Nuevo again and ANULAR 1 shows anular.
        nuevo.Visible = True : anular.Visible = False
        Assert.True(f.Otorgarpermisos_sin_reporte_anular("Prueba H", "BANCOS", 1400, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", anterior, primero, siguiente, ultimo, borrar, buscar, nuevo, modificar, anular, 1))
        Assert.False(nuevo.Visible)
        Assert.True(anular.Visible)
        ' The variant without a Modificar button still returns True for the same rights.
        Assert.True(f.Otorgarpermisos_sin_AlgunBoton("Prueba H", "BANCOS", 1400, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", anterior, primero, siguiente, ultimo, borrar, buscar, nuevo, 1))
        ' For a module the user may enter, Entrar_OpciondeMenu returns the module code, 1400.
        Assert.Equal(1400L, f.Entrar_OpciondeMenu(1400, "Prueba H", 1, "BANCOS"))

        ' Any one right opens the menu option; none at all keeps it shut and hides every button.
        Assert.Equal(1403L, f.Entrar_OpciondeMenu(1400, "Prueba H descuentos", 1, "BANCOS"))
        ' The module with no rights returns 0 instead of its code 1401.
        Assert.Equal(0L, f.Entrar_OpciondeMenu(1400, "Prueba H sin derechos", 1, "BANCOS"))
        Assert.False(f.Otorgarpermisos_sin_reporte_anular("Prueba H sin derechos", "BANCOS", 1400, "MODULOS", "USUARIO", "SISTEMAS", "MODULOUSUARIO", anterior, primero, siguiente, ultimo, borrar, buscar, nuevo, modificar, anular, 1))
        ' Combined with Or, a single button still visible fails this check.
        Assert.False(primero.Visible Or anterior.Visible Or siguiente.Visible Or ultimo.Visible Or buscar.Visible Or modificar.Visible Or anular.Visible)
        ' Cleanup removes user 1400's rights and the three test modules.
        Assert.True(f.Insertar("DELETE FROM MODULOUSUARIO WHERE CODUSUARIO = 1400 DELETE FROM MODULOS WHERE CODMODULO IN (1400, 1401, 1403)"))
    End Sub

    <Fact>
    Public Sub Sistemas_y_modulos_se_registran_una_vez_y_se_modifican()
        ' The next key on the caller's connection, which stays open for its insert: 1 in an empty table.
        Dim cnn = New BD.ABD().Abrir()
        ' The table argument can carry a WHERE clause, as here, so the maximum is taken over
        ' company 94 only.
        Assert.Equal(1L, f.MaximoMas1("CODSISTEMAS", "SISTEMAS WHERE CODEMPRESA = 94", cnn))
        Assert.Equal(ConnectionState.Open, cnn.State)
        cnn.Close()
        ' SistemasExiste looks a system up by description within one company; "Bancos" exists
        ' under company 1.
        Assert.True(f.SistemasExiste("Bancos", 1))
        ' The new system belongs only to company 94, so the lookup under company 1 below fails.
        Assert.True(f.InsertarSistemas(1, 94, "PRUEBAH", "Sistema H"))
        Assert.True(f.SistemasExiste("Sistema H", 94))
        Assert.False(f.SistemasExiste("Sistema H", 1))
        ' Descripcion_Tabla returns CODSISTEMAS for NUMSISTEMAS PRUEBAH in company 94. That key is
        ' used for the module calls.
        Dim sistema = CLng(f.Descripcion_Tabla("CODSISTEMAS", "SISTEMAS", "NUMSISTEMAS", "PRUEBAH", 94))

        Assert.True(f.InsertarModulo(1402, sistema, "Modulo H", 1400))
        ' The third argument must match as well: 1400 finds the module and 1 does not.
        Assert.True(f.ModulosExiste(1402, sistema, 1400))
        Assert.False(f.ModulosExiste(1402, sistema, 1))
        ' The same code again breaks the key: the insert is undone and reported.
        Assert.False(f.InsertarModulo(1402, sistema, "Otro modulo H", 1400))
        ' CONTADOR returns, as text, the count of rows meeting the condition. Only the first
        ' description is present, once.
        Assert.Equal("1", f.CONTADOR("CODMODULO", "MODULOS", "CODMODULO = 1402 AND DESMODULO = 'Modulo H'"))

        ' After module, system and 1400 come nine flags in MODULOUSUARIO's column order, then
        ' company 94. The check below shows SELECT, INSERT, PRINT and ANULAR set and FECGRA
        ' stamped.
        Assert.True(f.ModificarModulos(1402, sistema, 1400, 1, 1, 0, 0, 1, 0, 0, 0, 1, 94))
        Assert.Equal("1", f.CONTADOR("CODMODULO", "MODULOS", "CODMODULO = 1402 AND [SELECT] = 1 AND [INSERT] = 1 AND [UPDATE] = 0 AND [DELETE] = 0 AND [PRINT] = 1 AND ANULAR = 1 AND FECGRA IS NOT NULL"))
        ' Removes the test module and every system of company 94.
        Assert.True(f.Insertar("DELETE FROM MODULOS WHERE CODMODULO = 1402 DELETE FROM SISTEMAS WHERE CODEMPRESA = 94"))
    End Sub

    ' Currencies of company 94: 1400 ('9', the default, two decimals) and 1401 ('10').
    Private Sub Monedas()
        ' CONFIGURACION pairs 1400 as MONEDA1 and 1401 as MONEDA2. The rate rows accordingly name
        ' REAL H as currency 1 and EUR as currency 2.
        Assert.True(f.Insertar("INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, CODUSUARIO, NUMMONEDA, DESMONEDA, SIMBOLO, PRIORIDAD, DECIMALES) VALUES (1400, 94, 1, '9', 'REAL H', 'R$', 1, 2) " &
            "INSERT INTO MONEDA (CODMONEDA, CODEMPRESA, CODUSUARIO, NUMMONEDA, DESMONEDA, SIMBOLO, PRIORIDAD, DECIMALES) VALUES (1401, 94, 1, '10', 'EURO H', 'EUR', 0, 2) " &
            "INSERT INTO CONFIGURACION (CODEMPRESA, MONEDA1, MONEDA2) VALUES (94, 1400, 1401)"))
    End Sub

    Private Sub BorrarMonedas()
        ' Also clears COTIZACION, since the rate test adds rows there.
        Assert.True(f.Insertar("DELETE FROM MONEDA WHERE CODEMPRESA = 94 DELETE FROM CONFIGURACION WHERE CODEMPRESA = 94 DELETE FROM COTIZACION WHERE CODEMPRESA = 94"))
    End Sub

    <Fact>
    Public Sub Validar_y_describir_un_codigo_de_la_empresa()
        Monedas()
        ' Validar_Tabla returns the CODMONEDA of the row whose NUMMONEDA is '10' in the given
        ' company, as a Long. The same number under company 1 gives 0.
        Assert.Equal(1401L, f.Validar_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", "10", "94"))
        Assert.Equal(0L, f.Validar_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", "10", "1"))
        ' Forms add conditions after the company code.
        Assert.Equal(0L, f.Validar_Tabla("CODMONEDA", "MONEDA", "NUMMONEDA", "10", "94  and PRIORIDAD = 1"))
        ' Or a whole condition in the searched field, the rest left out by a comment.
        Assert.Equal(1400L, f.Validar_Tabla("CODMONEDA", "MONEDA", "CODEMPRESA = 94 AND PRIORIDAD = 1 --", "0", "1"))
        ' Validar_Tabla1 does the same lookup but returns text, with "0" when nothing matches.
        Assert.Equal("1401", f.Validar_Tabla1("CODMONEDA", "MONEDA", "NUMMONEDA", "10", "94"))
        Assert.Equal("0", f.Validar_Tabla1("CODMONEDA", "MONEDA", "NUMMONEDA", "11", "94"))
        ' The lookup without a company matches on the description alone.
        Assert.Equal(1401L, f.Validar_Tabla_Sin_Empresa("CODMONEDA", "MONEDA", "DESMONEDA", "EURO H"))
        ' Validar_Tabla_cod_string only reports whether the number exists in that company.
        Assert.True(f.Validar_Tabla_cod_string("CODMONEDA", "MONEDA", "NUMMONEDA", "9", "94"))
        Assert.False(f.Validar_Tabla_cod_string("CODMONEDA", "MONEDA", "NUMMONEDA", "9", "1"))
        ' The expression in the first argument is selected under the name NUMCODIGO.
        Assert.Equal("10", f.DsRecorrerTabla(" RTRIM (NUMMONEDA)", "MONEDA", "CODMONEDA", "1401", 94).Tables(0).Rows(0)("NUMCODIGO"))
        BorrarMonedas()
    End Sub

    Private Shared Function Codigos(ByVal dr As SqlClient.SqlDataReader, ByVal campo As String) As String
        ' Collects the trimmed column of every row in read order, so the joined string shows the
        ' query's sort, and closes the reader once done.
        Dim l As New List(Of String)
        While dr.Read()
            l.Add(CStr(dr(campo)).Trim())
        End While
        dr.Close()
        Return String.Join(" ", l)
    End Function

    <Fact>
    Public Sub Las_listas_de_busqueda_traen_las_filas_de_la_empresa_en_su_orden()
        Monedas()
        ' The last argument picks the sort: 0 lists 1400 before 1401 and 1 lists them the other
        ' way round.
        Assert.Equal("1400 1401", Codigos(f.Buscar("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", "94", 0), "Codigo"))
        Assert.Equal("1401 1400", Codigos(f.Buscar("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", "94", 1), "Codigo"))
        ' ConBuscar takes its WHERE inside the table argument and gives the same order as Buscar's
        ' mode 1.
        Assert.Equal("1401 1400", Codigos(f.ConBuscar("CODMONEDA", "DESMONEDA", "MONEDA WHERE CODEMPRESA = 94", 1), "Codigo"))
        ' Number codes in number order: '9' before '10'.
        Dim datos = f.Buscar_Datos("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", "", 94, 0)
        Assert.Equal("9", datos.Rows(0)("NUMCODIGO"))
        Assert.Equal("10", datos.Rows(1)("NUMCODIGO"))
        ' The condition text "CODEMPRESA =" is completed by the company code, and mode 1 puts EURO
        ' H first.
        Assert.Equal("EURO H", f.Buscar_Datos("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", "CODEMPRESA =", 94, 1).Rows(0)("DESCRIPCION"))
        ' The extra field SIMBOLO comes back as CAMPO1. Mode 2 puts EUR first and returns both
        ' currencies.
        Dim grilla = f.CargarBuscadorGrilla("MONEDA", "CODMONEDA", "NUMMONEDA", "DESMONEDA", "94", 2, Campo1:="SIMBOLO")
        Assert.Equal("EUR", grilla.Rows(0)("CAMPO1"))
        Assert.Equal(2, grilla.Rows.Count)
        ' Here '10' comes before '9', which is the order of the numbers taken as text.
        Assert.Equal("10 9", Codigos(f.Buscar_Where("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", "CODEMPRESA =", 94, 0), "NumCodigo"))
        Assert.Equal("1401 1400", Codigos(f.Buscar_Tabla("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", "CODEMPRESA =", 94, 1), "Codigo"))
        ' Given explicit fields, BuscarMovimiento mode 2 returns the codes in column Orden with
        ' 1401 first.
        Assert.Equal("1401 1400", Codigos(f.BuscarMovimiento(94, 2, "CODMONEDA", "NUMMONEDA", "DESMONEDA", "CODMONEDA", "MONEDA", "CODEMPRESA"), "Orden"))

        ' Seeds account 1.01 CAJA, posting and under 1401, and account 1 ACTIVO. It also adds
        ' supplier 1400 with two purchases on different days and supplier 1401 with none.
        Assert.True(f.Insertar("INSERT INTO PLANCUENTAS (CODPLANCUENTA, CODEMPRESA, NUMPLANCUENTA, DESPLANCUENTA, SUBCUENTA, ASENTABLE) VALUES (1400, 94, '1.01', 'CAJA', 1401, 1) " &
            "INSERT INTO PLANCUENTAS (CODPLANCUENTA, CODEMPRESA, NUMPLANCUENTA, DESPLANCUENTA, SUBCUENTA, ASENTABLE) VALUES (1401, 94, '1', 'ACTIVO', 0, 0) " &
            "INSERT INTO PROVEEDOR (CODPROVEEDOR, CODEMPRESA, NUMPROVEEDOR, APELLIDO, NOMBRE) VALUES (1400, 94, '1400', 'GOMEZ', 'ANA') " &
            "INSERT INTO PROVEEDOR (CODPROVEEDOR, CODEMPRESA, NUMPROVEEDOR, APELLIDO, NOMBRE) VALUES (1401, 94, '1401', 'SIN COMPRAS', 'H') " &
            "INSERT INTO CONCOMPRAS (CODCONCOMPRA, CODEMPRESA, CODPROVEEDOR, CODASIENTO, FECCOMPROBANTE) VALUES (1400, 94, 1400, 1400, '20261215') " &
            "INSERT INTO CONCOMPRAS (CODCONCOMPRA, CODEMPRESA, CODPROVEEDOR, CODASIENTO, FECCOMPROBANTE) VALUES (1401, 94, 1400, 1405, '20261201')"))
        ' Mode 1 sorts accounts by description, mode 2 by number, and mode 3 returns codes in the
        ' same order as mode 2.
        Assert.Equal("ACTIVO CAJA", Codigos(f.BuscarCuenta("94", 1), "DesCuenta"))
        Assert.Equal("1 1.01", Codigos(f.BuscarCuenta("94", 2), "NumCuenta"))
        Assert.Equal("1401 1400", Codigos(f.BuscarCuenta("94", 3), "CodCuenta"))
        ' Only suppliers with purchases appear, as "surname, name", so SIN COMPRAS H is absent.
        Assert.Equal("GOMEZ, ANA", Codigos(f.BuscarMovimiento(94, 1), "Descripcion"))
        Dim fechas = f.BuscarMovimiento(94, 3)
        ' Mode 3's first row carries the earlier of the two purchase dates.
        Assert.True(fechas.Read())
        Assert.Equal(New Date(2026, 12, 1), CDate(fechas("FECCOMPROBANTE")))
        fechas.Close()
        Assert.True(f.Insertar("DELETE FROM PLANCUENTAS WHERE CODEMPRESA = 94 DELETE FROM PROVEEDOR WHERE CODEMPRESA = 94 DELETE FROM CONCOMPRAS WHERE CODEMPRESA = 94"))
        BorrarMonedas()
    End Sub

    <Fact>
    Public Sub Moneda_predeterminada_cotizacion_y_decimales()
        Monedas()
        ' The default currency is the one with PRIORIDAD 1, and its row comes in the DataSet table
        ' named "Table".
        Dim fila = f.Predeterminado("CODMONEDA", "NUMMONEDA", "DESMONEDA", "MONEDA", 94).Tables("Table").Rows(0)
        Assert.Equal(1400, CInt(fila("CODMONEDA")))
        Assert.Equal("REAL H", fila("DESMONEDA"))
        Assert.Equal("R$", f.Moneda_Predeterminada(94).Tables(0).Rows(0)("SIMBOLO"))
        ' Company 94's default currency has two decimals and gives True; company 1 gives False.
        Assert.True(f.DecimalPrincipal(94))
        Assert.False(f.DecimalPrincipal(1))

        ' Currency 1401 gets an earlier rate of 7500 sale and 7400 collection and a later one of
        ' 7600 and 7450.
        Assert.True(f.Insertar("INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (94, 1401, '20200101', 7500, 7400) " &
            "INSERT INTO COTIZACION (CODEMPRESA, CODMONEDA, FECHAMOVIMIENTO, FACTORVENTA, FACTORCOBRO) VALUES (94, 1401, '20200601', 7600, 7450)"))
        ' The rate of the last day up to the given date: the form's date text, or now.
        Dim cot = f.Moneda_Cotizacion(94, 1401, "15/03/2020").Tables("Table").Rows(0)
        Assert.Equal("REAL H", cot("DesMoneda1"))
        Assert.Equal("EUR", cot("SimMoneda2"))
        ' A date between the two rates picks the earlier one. Venta fields come from FACTORVENTA
        ' and Compra fields from FACTORCOBRO.
        Assert.Equal(7500D, CDec(cot("Cotizacion1Venta")))
        Assert.Equal(7400D, CDec(cot("Cotizacion2Compra")))
        ' Without a date the current day is used, which falls after both, so the later collection
        ' rate of 7450 applies.
        cot = f.Moneda_Cotizacion(94, 1401).Tables("Table").Rows(0)
        Assert.Equal(7450D, CDec(cot("Cotizacion1Compra")))
        ' A date before any rate gives 0 rather than an error or an empty table.
        Assert.Equal(0D, CDec(f.Moneda_Cotizacion(94, 1401, "31/12/2019").Tables("Table").Rows(0)("Cotizacion1Venta")))
        BorrarMonedas()
    End Sub

    <Fact>
    Public Sub EstablerPrioridad_quita_la_predeterminada_de_la_empresa()
        Monedas()
        ' Other companies' defaults are counted first to show the change stays within company 94.
        Dim otras = f.CONTADOR("CODMONEDA", "MONEDA", "CODEMPRESA <> 94 AND PRIORIDAD = 1")
        Assert.True(f.ExistePrioridad("MONEDA", "CODMONEDA", 94, "codempresa", "prioridad"))
        ' The second argument is the user stamped on every company 94 row with a FECGRA, and
        ' PRIORIDAD is cleared on them. The count below expects both currencies.
        Assert.True(f.EstablerPrioridad("MONEDA", 1400, 94, "CODUSUARIO", "FECGRA", "codempresa", "prioridad"))
        Assert.False(f.ExistePrioridad("MONEDA", "CODMONEDA", 94, "codempresa", "prioridad"))
        Assert.Equal("2", f.CONTADOR("CODMONEDA", "MONEDA", "CODEMPRESA = 94 AND CODUSUARIO = 1400 AND FECGRA IS NOT NULL"))
        Assert.Equal(otras, f.CONTADOR("CODMONEDA", "MONEDA", "CODEMPRESA <> 94 AND PRIORIDAD = 1"))
        ' An unknown table makes the call return False.
        Assert.False(f.EstablerPrioridad("NOEXISTE", 1400, 94))
        BorrarMonedas()
    End Sub

    <Fact>
    Public Sub Periodo_contable_y_asientos()
        ' Seeds company 94's accounting period plus one purchase with entry 1400 and one sale with
        ' entry 1410.
        Assert.True(f.Insertar("INSERT INTO CONPARAMETRO (CODEMPRESA, INICIO, FIN) VALUES (94, '20250701', '20260630') " &
            "INSERT INTO CONCOMPRAS (CODCONCOMPRA, CODEMPRESA, CODASIENTO) VALUES (1400, 94, 1400) " &
            "INSERT INTO CONVENTAS (CODCONVENTA, CODEMPRESA, CODASIENTO) VALUES (1401, 94, 1410)"))
        Assert.Equal(New Date(2025, 7, 1), CDate(f.Periodo_Fecha_Inicio(94)))
        Assert.Equal(New Date(2026, 6, 30), CDate(f.Periodo_Fecha_Fin(94)))
        ' Dates are dd/mm/yyyy text: a day inside the period gives True and one after its end
        ' gives False.
        Assert.True(f.FechaEnPeriodo("15/12/2025", 94))
        Assert.False(f.FechaEnPeriodo("15/12/2026", 94))
        ' A company without a period gives "0" as text.
        Assert.Equal("0", f.Periodo_Fecha_Inicio(95))

        ' UltimoAsiento returns the company's highest entry as text, and "0" when it has none.
        Assert.Equal("1410", f.UltimoAsiento("CODASIENTO", "CONVENTAS", "94"))
        Assert.Equal("0", f.UltimoAsiento("CODASIENTO", "CONVENTAS", "95"))
        ' AsientoDeDonde names the table the entry came from, with a leading space.
        Assert.Equal(" Compras", f.AsientoDeDonde(94, 1400))
        Assert.Equal(" Ventas", f.AsientoDeDonde(94, 1410))
        Assert.True(f.Insertar("DELETE FROM CONPARAMETRO WHERE CODEMPRESA = 94 DELETE FROM CONCOMPRAS WHERE CODEMPRESA = 94 DELETE FROM CONVENTAS WHERE CODEMPRESA = 94"))
    End Sub

    <Fact>
    Public Sub Colores_y_fechas_de_texto()
        ' Each channel is read by its position in "R,G,B" text.
        Assert.Equal(255, f.ColorRed("255,128,0"))
        Assert.Equal(128, f.ColorGreen("255,128,0"))
        Assert.Equal(0, f.ColorBlue("255,128,0"))
        ' The first two slash-separated parts swap places and the year stays.
        Assert.Equal("12/05/2026", f.MMddyyyy("05/12/2026"))
    End Sub
End Class
