''' <summary>
''' "Configuración del Sistema": the company's systems (SISTEMAS: code and description) through
''' SentSistemas.Sistemas, browsed one at a time as TipoCuenta browses its types. NumSistemas (this
''' program's, BANCOS), Bancos › Módulos and every permission check read them; Reporte lists them
''' (InfSistemas).
''' </summary>
Public Class Sistemas
    Dim sentSistemas As New SentSistemas.Sistemas

    ''' <summary>
    ''' The key (CODSISTEMAS), then the columns of SentSistemas.DsRecorrerDescripcion: NUMSISTEMAS,
    ''' DESSISTEMAS. SentSistemas finds the system to modify by its code, NUMSISTEMAS.
    ''' </summary>
    Protected Overrides Function CajasRegistro() As TextBox()
        Return New TextBox() {TextBox1, TextBox2, TextBox3}
    End Function
    Protected Overrides Function Recorrer() As DataSet
        Return sentSistemas.DsRecorrerCodigo(EmpCodigo)
    End Function
    Protected Overrides Function Leer(ByVal codigo As Long) As DataSet
        Return sentSistemas.DsRecorrerDescripcion(codigo, EmpCodigo)
    End Function
    Protected Overrides Sub Buscar()
        Buscar("SISTEMAS", "DESSISTEMAS", "CODSISTEMAS", "NUMSISTEMAS", "Buscar Sistema")
    End Sub

    Protected Overrides Function InsertarRegistro() As Boolean
        Return sentSistemas.Insertar(TextBox2.Text, TextBox3.Text, UsuCodigo, EmpCodigo)
    End Function
    Protected Overrides Function ModificarRegistro() As Boolean
        Return sentSistemas.Modificar(TextBox2.Text, TextBox3.Text, UsuCodigo, EmpCodigo)
    End Function
    Protected Overrides Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then ConfirmarEliminar("Esta seguro de eliminar el Sistema " & TextBox3.Text & "?")
    End Sub
    Protected Overrides Function Borrar() As Boolean
        Return sentSistemas.Eliminar(CLng(TextBox1.Text))
    End Function
    Protected Overrides Sub Informe()
        VerInformes.Mostrar(New Reportes.InfSistemas, Function(xsd) New TalnoTec.Informes().InfSistemas(xsd, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox2, TextBox3, "CODSISTEMAS", "SISTEMAS", "NUMSISTEMAS", EmpCodigo))
    End Sub

End Class
