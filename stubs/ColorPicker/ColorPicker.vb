' Stand-in for LaMarvin.Windows.Forms.ColorPicker (the library is not in the tree): the small
' colour swatch in a corner of each form (TopLeftColor, BottomRightColor) whose colours paint the
' form's gradient background. It shows its Color (and its name when TextDisplayed); a click opens
' the colour dialog, and a new colour raises ColorChanged, on which the forms repaint.

Public Class ColorPicker
    Inherits Control

    Private elColor As Color = Color.Black
    Private conTexto As Boolean = True

    Public Event ColorChanged As EventHandler

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    Public Property Color() As Color
        Get
            Return elColor
        End Get
        Set(ByVal value As Color)
            If value = elColor Then Return
            elColor = value
            Invalidate()
            RaiseEvent ColorChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Public Property TextDisplayed() As Boolean
        Get
            Return conTexto
        End Get
        Set(ByVal value As Boolean)
            conTexto = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        Using dialogo As New ColorDialog()
            dialogo.Color = elColor
            If dialogo.ShowDialog(FindForm()) = DialogResult.OK Then Color = dialogo.Color
        End Using
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Using relleno As New SolidBrush(elColor), borde As New Pen(SystemColors.ControlDark)
            e.Graphics.FillRectangle(relleno, ClientRectangle)
            e.Graphics.DrawRectangle(borde, 0, 0, Width - 1, Height - 1)
            If conTexto Then
                Using letra As New SolidBrush(ForeColor)
                    e.Graphics.DrawString(elColor.Name, Font, letra, 2, 2)
                End Using
            End If
        End Using
        MyBase.OnPaint(e)
    End Sub
End Class
