<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChequesEmitidosXProveedor
    Inherits ChequesEmitidos

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.MaxLength = 20
        '
        'TextBox2
        '
        Me.TextBox2.MaxLength = 20
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(288, 40)
        '
        'ChequesEmitidosXProveedor
        '
        Me.Name = "ChequesEmitidosXProveedor"
        Me.Text = "Listado de Cheques Emitidos por Proveedor"
        Me.ResumeLayout(False)

    End Sub
End Class
