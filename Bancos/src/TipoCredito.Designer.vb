<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TipoCredito
    Inherits TipoDebito

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Visible = False
        '
        'TipoCredito
        '
        Me.Name = "TipoCredito"
        Me.Text = "Tipos de Créditos"
        Me.ResumeLayout(False)

    End Sub

End Class
