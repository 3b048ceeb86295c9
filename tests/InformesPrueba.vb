Imports Xunit

' What the tests of TalnoTec.Informes share: the report layout DsBalance.xsd beside the program, as
' the program reads it, the statements that put in and remove the rows of company 95, and the
' tables of the DataSet a report gives.
Public MustInherit Class InformesPrueba
    Inherits CierraMensajes
    ' The company whose rows the tests put in, as the reports head it.
    Protected Const Empresa As String = "EMPRESA 95"

    Protected ReadOnly f As New Funcion.Funcion
    Protected ReadOnly xsd As String = New Funcion.Sistema().AppPath() & "\DsBalance.xsd"
    Protected ReadOnly informes As New TalnoTec.Informes

    Protected Sub Ejecutar(ByVal sql As String)
        Assert.True(f.Insertar(sql), sql)
    End Sub

    Protected Shared Function Detalle(ByVal ds As DataSet) As DataRow()
        Return ds.Tables("Detalle").Rows.Cast(Of DataRow).ToArray()
    End Function

    Protected Shared Function Fila(ByVal ds As DataSet, ByVal campo1 As String) As DataRow
        Return ds.Tables("Detalle").Select("Campo1 = '" & campo1 & "'").Single()
    End Function

    Protected Shared Function Cabecera(ByVal ds As DataSet) As DataRow
        Return ds.Tables("Cabecera").Rows.Cast(Of DataRow).Single()
    End Function

    ' The heading names the company and counts the listed rows, as many as Detalle holds.
    Protected Shared Sub Cabecera(ByVal ds As DataSet, ByVal filas As Integer)
        Dim cab = Cabecera(ds)
        Assert.Equal(Empresa, cab("Campo1"))
        Assert.Equal(CDec(filas), CDec(cab("Numero1")))
        Assert.Equal(filas, ds.Tables("Detalle").Rows.Count)
    End Sub
End Class
