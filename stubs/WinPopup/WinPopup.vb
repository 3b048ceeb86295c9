' Stand-in for the in-house pop-up message control WinPopup.WinPopup (its library is not in the
' tree). Written from its callers (every form's Mensaje sub in Bancos), with only the members
' they use: the form sets the title and the message and turns WinPopupAutoShow on, and the box
' shows them in its corner of the form. With WinPopupAutoHide it goes away by itself after a few
' seconds; with WinPopupGosth it first fades out, one step every WinPopupGosthSpeed milliseconds.

Public Class WinPopup
    Inherits UserControl

    Private titulo As String = ""
    Private mensaje As String = ""
    Private mostrarSolo As Boolean
    Private ocultarSolo As Boolean
    Private fantasma As Boolean
    Private velocidad As Integer = 25
    Private opacidad As Integer = 255
    Private quedan As Integer
    Private WithEvents reloj As New Timer()

    Private Const EsperaMs As Integer = 4000

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        Size = New Size(230, 100)
        ' Nothing shows until there is a message.
        Visible = False
    End Sub

    Public Property WinPopupTitulo() As String
        Get
            Return titulo
        End Get
        Set(ByVal value As String)
            titulo = If(value, "")
            Invalidate()
        End Set
    End Property

    Public Property WinPopupMensaje() As String
        Get
            Return mensaje
        End Get
        Set(ByVal value As String)
            mensaje = If(value, "")
            If mostrarSolo Then Mostrar() Else Invalidate()
        End Set
    End Property

    ' Turning it on shows the message that was given.
    Public Property WinPopupAutoShow() As Boolean
        Get
            Return mostrarSolo
        End Get
        Set(ByVal value As Boolean)
            mostrarSolo = value
            If value Then Mostrar()
        End Set
    End Property

    Public Property WinPopupAutoHide() As Boolean
        Get
            Return ocultarSolo
        End Get
        Set(ByVal value As Boolean)
            ocultarSolo = value
            If Visible Then Programar()
        End Set
    End Property

    Public Property WinPopupGosth() As Boolean
        Get
            Return fantasma
        End Get
        Set(ByVal value As Boolean)
            fantasma = value
        End Set
    End Property

    Public Property WinPopupGosthSpeed() As Integer
        Get
            Return velocidad
        End Get
        Set(ByVal value As Integer)
            velocidad = Math.Max(1, value)
        End Set
    End Property

    Private Sub Mostrar()
        If mensaje = "" AndAlso titulo = "" Then Return
        opacidad = 255
        Visible = True
        BringToFront()
        Invalidate()
        Programar()
    End Sub

    Private Sub Programar()
        reloj.Stop()
        If Not ocultarSolo Then Return
        quedan = -1
        reloj.Interval = EsperaMs
        reloj.Start()
    End Sub

    Private Sub reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles reloj.Tick
        If Not fantasma Then
            Ocultar()
        ElseIf quedan < 0 Then
            ' Time is up: fade out in 20 steps.
            quedan = 20
            reloj.Interval = velocidad
        ElseIf quedan = 0 Then
            Ocultar()
        Else
            quedan -= 1
            opacidad = 255 * quedan \ 20
            Invalidate()
        End If
    End Sub

    Private Sub Ocultar()
        reloj.Stop()
        Visible = False
        opacidad = 255
    End Sub

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        Ocultar()
        MyBase.OnClick(e)
    End Sub

    ' Mixes a colour with the form behind the box, for the fade.
    Private Function Mezcla(ByVal c As Color) As Color
        Dim fondo As Color = If(Parent Is Nothing, SystemColors.Control, Parent.BackColor)
        Return Color.FromArgb((c.R * opacidad + fondo.R * (255 - opacidad)) \ 255, _
            (c.G * opacidad + fondo.G * (255 - opacidad)) \ 255, _
            (c.B * opacidad + fondo.B * (255 - opacidad)) \ 255)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim alto As Integer = Font.Height + 6
        Dim cabecera As New Rectangle(0, 0, Width - 1, alto)
        Dim cuerpo As New Rectangle(0, alto, Width - 1, Height - alto - 1)
        Using fondo As New SolidBrush(Mezcla(SystemColors.Info)), barra As New SolidBrush(Mezcla(BackColor)), _
              letra As New SolidBrush(Mezcla(ForeColor)), letraBarra As New SolidBrush(Mezcla(SystemColors.ActiveCaptionText)), _
              borde As New Pen(Mezcla(SystemColors.WindowFrame)), negrita As New Font(Font, FontStyle.Bold)
            g.FillRectangle(fondo, cuerpo)
            g.FillRectangle(barra, cabecera)
            g.DrawString(titulo, negrita, letraBarra, New RectangleF(4, 3, Width - 8, alto - 3))
            g.DrawString(mensaje, Font, letra, New RectangleF(6, alto + 6, Width - 12, Height - alto - 12))
            g.DrawRectangle(borde, 0, 0, Width - 1, Height - 1)
        End Using
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then reloj.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
