''' <summary>
''' "Tipo de Crédito": the company's deposit types (TIPOCREDITO) through
''' SentTipoCredito.SentTipoCredito. It is TipoDebito's screen for debit types over the twin table:
''' code, description, ledger account and default, browsed, searched, saved with their audit row
''' and listed (InfTipoCredito) in the same way; deposit types print no cheque, so that flag is
''' not shown.
''' </summary>
Public Class TipoCredito
    Dim sentTipoCredito As New SentTipoCredito.SentTipoCredito

    Protected Overrides Function Tabla() As String
        Return "TIPOCREDITO"
    End Function
    Protected Overrides Function Titulo() As String
        Return "Tipo de Crédito"
    End Function
    Protected Overrides Function Recorrer() As DataSet
        Return sentTipoCredito.DsRecorrerCodigo(EmpCodigo)
    End Function
    Protected Overrides Function Leer(ByVal codigo As Long) As DataSet
        Return sentTipoCredito.DsRecorrerDescripcion(codigo, EmpCodigo)
    End Function
    Protected Overrides Function Insertar() As Long
        Return sentTipoCredito.Insertar(TextBox2.Text, TextBox3.Text, Val(TxtConta1.Tag), TextBox4.Text, RTrim(Label13.Text), UsuCodigo, EmpCodigo)
    End Function
    ''' <summary>
    ''' SentTipoCredito finds the type to modify by its code (TextBox2, read-only while modifying)
    ''' and gives -1 when it saved it.
    ''' </summary>
    Protected Overrides Function Actualizar() As Long
        Return sentTipoCredito.Modificar(RTrim(TextBox2.Text), TextBox3.Text, Val(TxtConta1.Tag), TextBox4.Text, RTrim(Label13.Text), UsuCodigo, EmpCodigo)
    End Function
    Protected Overrides Function Borrar() As Boolean
        Return sentTipoCredito.Eliminar(CLng(TextBox1.Text), RTrim(TextBox2.Text), RTrim(TextBox3.Text), RTrim(Label13.Text), UsuCodigo, EmpCodigo)
    End Function
    Protected Overrides Sub Informe()
        VerInformes.Mostrar(New Reportes.InfTipoCredito, Function(xsd) New TalnoTec.Informes().InfTipoCredito(xsd, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
    End Sub

End Class
