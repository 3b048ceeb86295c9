''' <summary>
''' "Banco": the company's banks (BANCO) through SentBancos.SentBancos, browsed one at a time as
''' TipoCuenta browses its types: code, description, address, telephone, web and e-mail, each
''' insert, modification and deletion saved with its audit row; Reporte lists them (InfBanco).
''' </summary>
Public Class Banco
    Dim sentBancos As New SentBancos.SentBancos

    ''' <summary>
    ''' The key (CODBANCO), then the columns of SentBancos.DsRecorrerDescripcion: NUMBANCO,
    ''' DESBANCO, DIRECCION, TELEFONO, WEB, EMAIL. SentBancos finds the bank to modify or delete by
    ''' its code, NUMBANCO.
    ''' </summary>
    Protected Overrides Function CajasRegistro() As TextBox()
        Return New TextBox() {TextBox1, TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7}
    End Function
    Protected Overrides Function Recorrer() As DataSet
        Return sentBancos.DsRecorrerCodigo(EmpCodigo)
    End Function
    Protected Overrides Function Leer(ByVal codigo As Long) As DataSet
        Return sentBancos.DsRecorrerDescripcion(CStr(codigo), EmpCodigo)
    End Function
    Protected Overrides Sub Buscar()
        Buscar("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco")
    End Sub

    Protected Overrides Function InsertarRegistro() As Boolean
        Return sentBancos.Insertar(TextBox2.Text, TextBox3.Text, TextBox4.Text, TextBox5.Text, TextBox6.Text, TextBox7.Text, UsuCodigo, EmpCodigo)
    End Function
    Protected Overrides Function ModificarRegistro() As Boolean
        Return sentBancos.Modificar(TextBox2.Text, TextBox3.Text, TextBox4.Text, TextBox5.Text, TextBox6.Text, TextBox7.Text, UsuCodigo, EmpCodigo)
    End Function
    Protected Overrides Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then ConfirmarEliminar("Esta seguro de eliminar el Banco " & TextBox3.Text & "?")
    End Sub
    Protected Overrides Function Borrar() As Boolean
        Return sentBancos.Eliminar(TextBox2.Text, TextBox2.Text, TextBox3.Text, EmpCodigo, UsuCodigo)
    End Function
    Protected Overrides Sub Informe()
        VerInformes.Mostrar(New Reportes.InfBanco, Function(xsd) New TalnoTec.Informes().InfBanco(xsd, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.crear_validated_codigo(cmdGrabar, TextBox2, TextBox3, "CODBANCO", "BANCO", "NUMBANCO", EmpCodigo))
    End Sub

End Class
