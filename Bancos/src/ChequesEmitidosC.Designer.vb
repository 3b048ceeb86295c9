<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChequesEmitidosC
    Inherits ChequesEmitidos

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ChequesEmitidosC
        '
        Me.Name = "ChequesEmitidosC"
        Me.Text = "Listado de Cheques Emitidos por Concepto"
        Me.ResumeLayout(False)

    End Sub
End Class
