Partial Class AnularCheque
    Inherits CambioUbiCheque

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'cmdAnular
        '
        Me.cmdAnular.Location = New System.Drawing.Point(16, 184)
        Me.cmdAnular.Text = "Anular Cheque"
        '
        'BottomRightColor
        '
        Me.BottomRightColor.Location = New System.Drawing.Point(681, 215)
        '
        'TextBox23, Label30, Label29: the cheque's location, not on this screen
        '
        Me.Controls.Remove(Me.TextBox23)
        Me.Controls.Remove(Me.Label30)
        Me.Controls.Remove(Me.Label29)
        '
        'AnularCheque
        '
        Me.ClientSize = New System.Drawing.Size(692, 227)
        Me.Name = "AnularCheque"
        Me.Text = "Anular Cheque"
        Me.ResumeLayout(False)

    End Sub

End Class
