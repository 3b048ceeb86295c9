Imports Xunit

' The fixed-asset reports of TalnoTec.Informes (useful lives, legal coefficients, the revaluation
' worksheet), each over rows of company 95 that the test puts in.
Public Class InformesActivoFijoTests
    Inherits InformesPrueba

    ''' <summary>
    ''' Seeds a single useful life of 5 years. The report gives these columns back as text, so the
    ''' code and the years are compared as strings.
    ''' </summary>
    <Fact>
    Public Sub InfVidaUtil_lista_las_vidas_utiles_en_anios()
        Ejecutar("INSERT INTO VIDAUTIL (CODVIDAUTIL, DESVIDAUTIL, CANTIDADANHO, CODUSUARIO, CODEMPRESA) VALUES (1500, 'RODADOS', 5, 1, 95)")
        Try
            ' User 1 is not among the seeded rows, so its name, admin, must already be in the
            ' database for Campo4 to match.
            Dim ds = informes.InfVidaUtil(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Dim fila = ds.Tables("Detalle").Rows.Cast(Of DataRow).Single()
            Assert.Equal("1500", fila("Campo1"))
            Assert.Equal("RODADOS", fila("Campo2"))
            Assert.Equal("admin", fila("Campo4"))
            Assert.Equal("5", fila("Campo5"))
            ' Header Numero1 equals the number of detail rows for this report: one row is seeded
            ' and one is counted.
            Assert.Equal(1D, CDec(ds.Tables("Cabecera").Rows(0)("Numero1")))
        Finally
            ' The Finally removes the company 95 rows even when an assertion fails, so later tests
            ' do not find this useful life.
            Ejecutar("DELETE FROM VIDAUTIL WHERE CODEMPRESA = 95")
        End Try
    End Sub

    <Fact>
    Public Sub InfCoeficientes_da_anio_nombre_del_mes_y_tasa()
        ' Seeds one coefficient: month 9 of 2026 at a rate of 1.05.
        Ejecutar("INSERT INTO DEPRECIACION (ANHODEPRE, MESDEPRE, TASADEPRE, CODUSUARIO, CODEMPRESA) VALUES (2026, 9, 1.05, 1, 95)")
        Try
            Dim ds = informes.InfCoeficientes(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Dim fila = ds.Tables("Detalle").Rows.Cast(Of DataRow).Single()
            Assert.Equal("2026", fila("Campo1"))
            ' The month number 9 is printed by its name, with the spelling Setiembre. The year
            ' stays the text 2026.
            Assert.Equal("Setiembre", fila("Campo2"))
            Assert.Equal("admin", fila("Campo4"))
            ' The rate is numeric, unlike the year and the month, so it is compared as a decimal.
            Assert.Equal(1.05D, CDec(fila("Campo5")))
            Assert.Equal(1D, CDec(ds.Tables("Cabecera").Rows(0)("Numero1")))
        Finally
            Ejecutar("DELETE FROM DEPRECIACION WHERE CODEMPRESA = 95")
        End Try
    End Sub

    ''' <summary>
    ''' Seeds one account, one useful life, and two assets that share them. Each asset has a 2026
    ''' revaluation row with the same previous figures, so the assets differ only in purchase date.
    ''' </summary>
    <Fact>
    Public Sub InfHojaTrabajo_revalua_y_deprecia_cada_activo_del_periodo()
        ' A van bought on 15/04/2023 for 900, with a 10-year life, revalued by 1,05 for 2026: the
        ' previous revaluation of 1000 and depreciation of 400.
        Ejecutar("INSERT INTO PLANCUENTAS (CODPLANCUENTA, NUMPLANCUENTA, DESPLANCUENTA, CODEMPRESA) VALUES (1500, '1030101', 'RODADOS', 95) " &
                 "INSERT INTO VIDAUTIL (CODVIDAUTIL, DESVIDAUTIL, CANTIDADANHO, CODEMPRESA) VALUES (1500, 'RODADOS', 10, 95) " &
                 "INSERT INTO ACTIVOFIJO (CODACTIVO, DESACTIVO, FECADQUISICION, COSTO, COHEFIACTUAL, CUENTAACTIVO, CODVIDAUTIL) VALUES (1500, 'CAMIONETA', '15/04/2023', 900, 1.05, 1500, 1500) " &
                 "INSERT INTO REVALUO (CODREVALUO, CODACTIVO, INICIO, FIN, RAVALUOANTERIOR, DEPRECIAACUMULADA, CODEMPRESA) VALUES (1500, 1500, '01/01/2026', '31/12/2026', 1000, 400, 95) " &
                 "INSERT INTO ACTIVOFIJO (CODACTIVO, DESACTIVO, FECADQUISICION, COSTO, COHEFIACTUAL, CUENTAACTIVO, CODVIDAUTIL) VALUES (1501, 'MOTO', '15/12/2023', 900, 1.05, 1500, 1500) " &
                 "INSERT INTO REVALUO (CODREVALUO, CODACTIVO, INICIO, FIN, RAVALUOANTERIOR, DEPRECIAACUMULADA, CODEMPRESA) VALUES (1501, 1501, '01/01/2026', '31/12/2026', 1000, 400, 95)")
        ' The period given to the report matches the INICIO and FIN of both REVALUO rows.
        Try
            Dim ds = informes.InfHojaTrabajo(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "01/01/2026", "31/12/2026")
            ' One bought in December has no share of this year's revaluation left.
            Assert.Equal(0D, CDec(ds.Tables("Detalle").Rows.Cast(Of DataRow).Single(Function(r) CStr(r("Campo1")) = "MOTO")("Numero13")))
            ' Single also fails if the van came out twice or not at all.
            Dim fila = ds.Tables("Detalle").Rows.Cast(Of DataRow).Single(Function(r) CStr(r("Campo1")) = "CAMIONETA")
            Assert.Equal("CAMIONETA", fila("Campo1"))
            Assert.Equal("RODADOS", fila("Campo2"))
            Assert.Equal("", fila("Campo3"))
            ' Numero1 to Numero3 are the day, month and year of 15/04/2023. They are followed by
            ' the cost, the life in years, the previous revaluation, the previous depreciation and
            ' the coefficient. The coefficient turns 1000 into 1050 and 400 into 420 in the next
            ' check.
            Assert.Equal({15D, 4D, 2023D, 900D, 10D, 1000D, 400D, 1.05D},
                         {"Numero1", "Numero2", "Numero3", "Numero4", "Numero5", "Numero6", "Numero7", "Numero8"}.Select(Function(c) CDec(fila(c))).ToArray())
            ' Revalued 1050 (50 more); depreciation 420 (20 more); this year's share 61,25, expense
            ' 103,25, 6,33 years left, net 946,75.
            Assert.Equal({1050D, 50D, 420D, 20D, 61.25D, 103.25D},
                         {"Numero9", "Numero10", "Numero11", "Numero12", "Numero13", "Numero14"}.Select(Function(c) CDec(fila(c))).ToArray())
            ' The years left form a repeating decimal, so the value is rounded to four places
            ' before it is compared with 6.3333.
            Assert.Equal(6.3333D, Math.Round(CDec(fila("Numero15")), 4))
            ' Net is the revalued 1050 less the period's expense: 1050 − 103.25 = 946.75.
            Assert.Equal(946.75D, CDec(fila("Numero16")))
            ' Numero17 is 1500, the code the seed gives both to the asset account and to the
            ' useful life.
            Assert.Equal(1500D, CDec(fila("Numero17")))
            Dim cab = ds.Tables("Cabecera").Rows(0)
            Assert.Equal("01/01/2026", cab("Campo2"))
            Assert.Equal("31/12/2026", cab("Campo3"))
            ' Header Numero1 is 2 because both assets of the period are listed, including the
            ' motorbike whose share is zero.
            Assert.Equal(2D, CDec(cab("Numero1")))
        Finally
            ' The ACTIVOFIJO rows were seeded without a company column, so they are removed by
            ' their codes. REVALUO rows go first, before the assets they refer to.
            Ejecutar("DELETE FROM REVALUO WHERE CODEMPRESA = 95 DELETE FROM ACTIVOFIJO WHERE CODACTIVO IN (1500, 1501) " &
                     "DELETE FROM VIDAUTIL WHERE CODEMPRESA = 95 DELETE FROM PLANCUENTAS WHERE CODEMPRESA = 95")
        End Try
    End Sub
End Class
