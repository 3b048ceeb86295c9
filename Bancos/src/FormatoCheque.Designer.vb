<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormatoCheque
    Inherits Chequera

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'cmdNuevo
        '
        Me.cmdNuevo.Visible = False
        '
        'cmdEliminar
        '
        Me.cmdEliminar.Visible = False
        '
        'cmdReporte
        '
        Me.cmdReporte.Visible = False
        '
        'TextBox3
        '
        Me.TextBox3.ReadOnly = True
        '
        'NOMREPORT
        '
        Me.NOMREPORT.Visible = True
        '
        'FormatoCheque
        '
        Me.Name = "FormatoCheque"
        Me.Text = "Formato de Cheque"
        Me.ResumeLayout(False)

    End Sub

End Class
