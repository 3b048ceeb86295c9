Imports System.Windows.Forms
Imports Xunit

' "Madre": the main branches of the session's company (86), not the ones that belong to another.
Public Class MadreTests
    Private ReadOnly f As New Funcion.Funcion

    <Fact>
    Public Sub Muestra_las_sucursales_madre_de_la_empresa()
        ' Branches 2601 and 2603 have no parent (CODSUCURSALPERTENECE NULL) and 2602 belongs to
        ' 2601, so only 2601 and 2603 should reach the grid.
        Assert.True(f.Insertar("INSERT INTO SUCURSAL (CODSUCURSAL, CODEMPRESA, NUMSUCURSAL, DESSUCURSAL, CODSUCURSALPERTENECE) VALUES (2601, 86, '1', 'CASA MATRIZ', NULL) " &
                               "INSERT INTO SUCURSAL (CODSUCURSAL, CODEMPRESA, NUMSUCURSAL, DESSUCURSAL, CODSUCURSALPERTENECE) VALUES (2602, 86, '2', 'SUCURSAL CENTRO', 2601) " &
                               "INSERT INTO SUCURSAL (CODSUCURSAL, CODEMPRESA, NUMSUCURSAL, DESSUCURSAL, CODSUCURSALPERTENECE) VALUES (2603, 86, '3', 'DEPOSITO', NULL)"))
        Principal.EmpCodigo = 86
        Principal.EmpDescripcion = "EMPRESA 86"
        ' Created before Try so that Finally can always close it.
        Dim ventana As New Madre
        Try
            ventana.Show()
            ' Find with True searches nested controls too; the grid's DataSource has to be a
            ' DataTable with Nombre and Codigo columns.
            Dim filas = CType(CType(ventana.Controls.Find("DataGrid1", True)(0), DataGrid).DataSource, DataTable).Rows.Cast(Of DataRow)()
            ' Nombre already joins number and description: "1 CASA MATRIZ 2601" is Nombre "1 CASA
            ' MATRIZ" plus Codigo 2601.
            Assert.Equal({"1 CASA MATRIZ 2601", "3 DEPOSITO 2603"}, filas.Select(Function(r) r("Nombre") & " " & r("Codigo")).ToArray())
            Assert.Equal("Empresa: EMPRESA 86", ventana.Controls.Find("Label1", True)(0).Text)
        Finally
            ventana.Close()
            f.Insertar("DELETE FROM SUCURSAL WHERE CODEMPRESA = 86")
        End Try
    End Sub
End Class
