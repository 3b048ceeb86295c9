Imports Xunit

' The geography listings of TalnoTec.Informes (countries, departments, cities, zones), the
' filtered versions of Informes.vb and the plain ones of Informes.TablasGenerales.vb, over two chains of company
' 95: PARAGUAY > CENTRAL > LUQUE > ZONA NORTE and ARGENTINA > BUENOS AIRES > LA PLATA > ZONA SUR.
Public Class InformesGeografiaTests
    Inherits InformesPrueba

    ''' <summary>
    ''' Checks the geography listings of the Informes class against two chains of company 95, each a
    ''' country holding a department, a city and a zone. It covers both the overloads that take
    ''' filters and the plain ones. Each test seeds rows in Sembrar and removes them in Borrar from
    ''' a Finally. The shared Cabecera check confirms that the heading's row count matches the
    ''' detail rows.
    ''' </summary>
    Private Sub Sembrar()
        Ejecutar("INSERT INTO PAIS (CODPAIS, NUMPAIS, DESPAIS, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'PY', 'PARAGUAY', 1, 1, 95) " &
                 "INSERT INTO PAIS (CODPAIS, NUMPAIS, DESPAIS, PRIORIDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'AR', 'ARGENTINA', 0, 1, 95) " &
                 "INSERT INTO DEPARTAMENTO (CODDEPARTAMENTO, NUMDEPARTAMENTO, DESDEPARTAMENTO, CODPAIS, CODUSUARIO, CODEMPRESA) VALUES (1500, 'CEN', 'CENTRAL', 1500, 1, 95) " &
                 "INSERT INTO DEPARTAMENTO (CODDEPARTAMENTO, NUMDEPARTAMENTO, DESDEPARTAMENTO, CODPAIS, CODUSUARIO, CODEMPRESA) VALUES (1501, 'BA', 'BUENOS AIRES', 1501, 1, 95) " &
                 "INSERT INTO CIUDAD (CODCIUDAD, NUMCIUDAD, DESCIUDAD, CODDEPARTAMENTO, CODUSUARIO, CODEMPRESA) VALUES (1500, 'LUQ', 'LUQUE', 1500, 1, 95) " &
                 "INSERT INTO CIUDAD (CODCIUDAD, NUMCIUDAD, DESCIUDAD, CODDEPARTAMENTO, CODUSUARIO, CODEMPRESA) VALUES (1501, 'LP', 'LA PLATA', 1501, 1, 95) " &
                 "INSERT INTO ZONA (CODZONA, NUMZONA, DESZONA, CODCIUDAD, CODUSUARIO, CODEMPRESA) VALUES (1500, 'Z1', 'ZONA NORTE', 1500, 1, 95) " &
                 "INSERT INTO ZONA (CODZONA, NUMZONA, DESZONA, CODCIUDAD, CODUSUARIO, CODEMPRESA) VALUES (1501, 'Z2', 'ZONA SUR', 1501, 1, 95)")
    End Sub

    Private Sub Borrar()
        ' Removes children before parents, zones first and countries last, the reverse of
        ' Sembrar's inserts.
        Ejecutar("DELETE FROM ZONA WHERE CODEMPRESA = 95 DELETE FROM CIUDAD WHERE CODEMPRESA = 95 " &
                 "DELETE FROM DEPARTAMENTO WHERE CODEMPRESA = 95 DELETE FROM PAIS WHERE CODEMPRESA = 95")
    End Sub

    <Fact>
    Public Sub Infpaisr_lista_los_paises_con_su_predeterminado()
        Sembrar()
        Try
            Dim ds = informes.Infpaisr(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            ' PRIORIDAD 1 lists as SI and 0 as NO. User code 1, which no test inserts, shows as
            ' admin.
            Cabecera(ds, 2)
            Assert.Equal("PARAGUAY", Fila(ds, "PY")("Campo2"))
            Assert.Equal("admin", Fila(ds, "PY")("Campo4"))
            Assert.Equal("SI", Fila(ds, "PY")("Campo5"))
            Assert.Equal("NO", Fila(ds, "AR")("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfDepartamento_de_un_pais_da_sus_departamentos()
        Sembrar()
        Try
            ' The company and country are passed as strings here. With country 1500 and False,
            ' only its department, CENTRAL, is listed, and Campo3 names its country.
            Dim ds = informes.InfDepartamento(xsd, "95", "EMPRESA 95", 1, "CASA CENTRAL", "1500", False)
            Cabecera(ds, 1)
            Assert.Equal("CENTRAL", Fila(ds, "CEN")("Campo2"))
            Assert.Equal("PARAGUAY", Fila(ds, "CEN")("Campo3"))
            Assert.Equal("admin", Fila(ds, "CEN")("Campo5"))
            ' Every country.
            Cabecera(informes.InfDepartamento(xsd, "95", "EMPRESA 95", 1, "CASA CENTRAL", "", True), 2)
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfCiudad_de_un_pais_da_sus_ciudades_con_departamento()
        Sembrar()
        Try
            ' Country 1500 with False and True lists only LUQUE, with its department in Campo3 and
            ' its country in Campo4.
            Dim ds = informes.InfCiudad(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 1500, 0, False, True)
            Cabecera(ds, 1)
            Assert.Equal("LUQUE", Fila(ds, "LUQ")("Campo2"))
            Assert.Equal("CENTRAL", Fila(ds, "LUQ")("Campo3"))
            Assert.Equal("PARAGUAY", Fila(ds, "LUQ")("Campo4"))
            ' Of one department.
            ds = informes.InfCiudad(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", 0, 1501, True, False)
            ' The second call passes department 1501 with True and False; that department holds
            ' only LA PLATA, so the count is 1.
            Cabecera(ds, 1)
            Assert.Equal("LA PLATA", Fila(ds, "LP")("Campo2"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfZona_de_un_pais_da_sus_zonas_con_ciudad_y_departamento()
        Sembrar()
        Try
            ' Country 1501 selects ZONA SUR, and its row walks up the chain: city in Campo3,
            ' department in Campo4, country in Campo5.
            Dim ds = informes.InfZona(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "1501", "", "", False, True, True)
            Cabecera(ds, 1)
            Dim zona = Fila(ds, "Z2")
            Assert.Equal("ZONA SUR", zona("Campo2"))
            Assert.Equal("LA PLATA", zona("Campo3"))
            Assert.Equal("BUENOS AIRES", zona("Campo4"))
            Assert.Equal("ARGENTINA", zona("Campo5"))
            Assert.Equal("admin", zona("Campo7"))
            ' Of one city.
            Cabecera(informes.InfZona(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL", "", "", "1500", True, True, False), 1)
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfDepartamento_sin_filtro_lista_todos()
        Sembrar()
        Try
            ' The plain overload takes the company as a number and no filter, so both departments
            ' appear.
            Dim ds = informes.InfDepartamento(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("BUENOS AIRES", Fila(ds, "BA")("Campo2"))
            Assert.Equal("admin", Fila(ds, "BA")("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfCiudad_sin_filtro_lista_todas()
        Sembrar()
        Try
            ' There is no filter here either, so both cities are listed, LUQUE among them, with
            ' the user in Campo5.
            Dim ds = informes.InfCiudad(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("LUQUE", Fila(ds, "LUQ")("Campo2"))
            Assert.Equal("admin", Fila(ds, "LUQ")("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub

    <Fact>
    Public Sub InfZona_sin_filtro_lista_todas()
        Sembrar()
        Try
            ' Both zones are listed. The plain zone listing puts the user in Campo5, while the
            ' filtered InfZona puts it in Campo7, so the two layouts differ.
            Dim ds = informes.InfZona(xsd, 95, "EMPRESA 95", 1, "CASA CENTRAL")
            Cabecera(ds, 2)
            Assert.Equal("ZONA NORTE", Fila(ds, "Z1")("Campo2"))
            Assert.Equal("admin", Fila(ds, "Z1")("Campo5"))
        Finally
            Borrar()
        End Try
    End Sub
End Class
