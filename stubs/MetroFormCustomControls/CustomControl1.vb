' Stand-in for MetroFormCustomControls.CustomControl1, the bordered label of the main window's
' status bar (MDIBancos: lblEmpresa, lblDatosSucursal, lblUsuario, lblVersion); the library is
' not in the tree. A Label that also draws a border in BorderColor (none when it is Empty).

Public Class CustomControl1
    Inherits Label

    Private colorBorde As Color = Color.Empty

    Public Property BorderColor() As Color
        Get
            Return colorBorde
        End Get
        Set(ByVal value As Color)
            colorBorde = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If colorBorde <> Color.Empty Then
            Using lapiz As New Pen(colorBorde)
                e.Graphics.DrawRectangle(lapiz, 0, 0, Width - 1, Height - 1)
            End Using
        End If
    End Sub
End Class
