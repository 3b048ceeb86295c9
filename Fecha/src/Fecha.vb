' A masked date text box that limits typing to digits, '*', Backspace and Enter, and inserts the
' separator automatically. It can also open a linked MonthCalendar. The fields strSeparador and
' strMascara are shared by every handler: strMascara is the blank placeholder shown when no valid
' date is present. The Refresh, TextChanged and Validated handlers all rewrite any non-digit
' character of a parseable date into strSeparador. The Mensaje property reports the outcome of the
' last action, and "0" means there is nothing to report. AsignaCalendario must be called before
' the 'c' key does anything.
Partial Public Class Fecha

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' NOTA: el Diseñador de Windows Forms es necesario para Fecha
        strCadena = "0123456789*" & Chr(8) & Chr(13)
        strSeparador = "/"
        strMensaje = "0"
        strMascara = ""
        utilizaCalendario = False
        Me.BorderStyle = BorderStyle.FixedSingle
        Me.MaxLength = 10
        ' With "/" the mask is two spaces, slash, two spaces, slash and four spaces. That is 10
        ' characters, which matches MaxLength.
        CrearMascara(strSeparador)
    End Sub

    Private strMascara As String
    Private strCadena As String
    Private strSeparador As String
    Private strMensaje As String
    Private utilizaCalendario As Boolean

    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
        ' A parseable date gets its separators normalized. Anything else is replaced by the mask
        ' through ResetText.
        If IsDate(Me.Text) Then
            Dim i As Integer
            For i = 0 To Me.Text.Length - 1
                If Not IsNumeric(Me.Text.Substring(i, 1)) Then
                    If Not (Me.Text.Substring(i, 1) = strSeparador) Then
                        Me.Text = Me.Text.Replace(Me.Text.Substring(i, 1), strSeparador)
                    End If
                End If
            Next
        Else
            Me.ResetText()
        End If
    End Sub

    Private Sub Fecha_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyCode As Short = Asc(e.KeyChar)
        strMensaje = "0"
        If InStr(strCadena, e.KeyChar) = 0 Then
            ' 99 is the 'c' key. The calendar opens just below the box, preset to the current date
            ' or the fallback, but only when one was assigned.
            If KeyCode = 99 And utilizaCalendario Then
                MiCalendario.Top = Me.Top + Me.Height
                MiCalendario.Left = Me.Left
                MiCalendario.SetDate(FechaDate)
                MiCalendario.Visible = True
                MiCalendario.Focus()
            End If
            e.Handled = True
            Exit Sub
        Else
            ' A box that still shows the mask is cleared, so the first typed digit does not land
            ' among the placeholder spaces.
            If Text = strMascara Then Text = ""
            If KeyCode = 42 Then  ' Introducimos la fecha de hoy
                ' '*' fills in today's date in the culture's short format and swaps any "/" for
                ' the custom separator. Setting e.Handled keeps the '*' itself out of the text.
                Text = Now.ToShortDateString
                Text = Text.Replace("/", strSeparador)
                Me.SelectionStart = Text.Length
                strMensaje = "Fecha de hoy"
                e.Handled = True
            End If
            ' KeyPress fires before the character is inserted, so the separator goes in first.
            ' Typing 1, 2, 0 yields "12/0". Backspace is excluded so that deleting does not add
            ' separators back.
            If KeyCode <> 8 And (Me.Text.Length = 2 Or Me.Text.Length = 5) Then
                Me.AppendText(strSeparador)
            End If
        End If
    End Sub

    Private Sub Fecha_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        If IsDate(Me.Text) Then
            Dim i As Integer
            For i = 0 To Me.Text.Length - 1
                If Not IsNumeric(Me.Text.Substring(i, 1)) Then
                    If Not (Me.Text.Substring(i, 1) = strSeparador) Then
                        Me.Text = Me.Text.Replace(Me.Text.Substring(i, 1), strSeparador)
                    End If
                End If
            Next
            strMensaje = "0"
        Else
            ' An emptied box quietly returns to the mask. Other invalid text is also replaced by
            ' the mask, and Mensaje is set to report it.
            If Me.Text = "" Then
                Me.Text = strMascara
                strMensaje = "0"
            ElseIf Me.Text <> strMascara Then
                Me.Text = strMascara
                strMensaje = "Fecha no valida"
            ElseIf Me.Text = strMascara Then
                strMensaje = "0"
            Else
                strMensaje = "Fecha no valida"
            End If
        End If
    End Sub

    Private Sub Fecha_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged

        ' The same normalization runs on every change, so dates set from code or pasted also show
        ' the chosen separator.
        If IsDate(Me.Text) Then
            Dim i As Integer
            For i = 0 To Me.Text.Length - 1
                If Not IsNumeric(Me.Text.Substring(i, 1)) Then
                    If Not (Me.Text.Substring(i, 1) = strSeparador) Then
                        Me.Text = Me.Text.Replace(Me.Text.Substring(i, 1), strSeparador)
                    End If
                End If
            Next
        End If

    End Sub

    Public Overloads Overrides Sub ResetText()
        ' Resetting shows the mask rather than an empty box, which keeps the placeholder visible.
        Text = strMascara
        strMensaje = "0"
    End Sub

    Private Sub CrearMascara(ByVal value As String)
        strMascara = "  " & strSeparador & "  " & strSeparador & "    "
    End Sub

    ''' <summary>
    ''' Assigning a calendar stores it and enables the 'c' key shortcut in KeyPress.
    ''' </summary>
    Public Sub AsignaCalendario(ByRef Calendario As MonthCalendar)
        MiCalendario = Calendario
        utilizaCalendario = True
    End Sub

    Private Sub Fecha_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Focusing the box hides any open calendar and selects all text, so typing replaces the
        ' whole value.
        MiCalendario.Visible = False
        Me.SelectionStart = 0
        Me.SelectionLength = Text.Length
    End Sub

    Private Sub MiCalendario_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MiCalendario.DateChanged
        ' The chosen date arrives in the culture's short format, and its "/" characters are
        ' converted to the active separator.
        Me.Text = e.Start
        Me.Text = Me.Text.Replace("/", strSeparador)
    End Sub

#Region "Declaracion de Propiedades"

    <System.ComponentModel.DescriptionAttribute("Permite definir el separador de fechas"), _
     System.ComponentModel.CategoryAttribute("Control de Fecha"), _
     System.ComponentModel.DefaultValueAttribute("/")> Public Property Separador() As String
        Get
            Return strSeparador
        End Get
        Set(ByVal Value As String)
            ' An empty separator falls back to "/". The mask is rebuilt so the placeholder shows
            ' the new separator.
            If Value = "" Then
                strSeparador = "/"
            Else
                strSeparador = Value
            End If
            CrearMascara(strSeparador)
        End Set
    End Property

    <System.ComponentModel.DescriptionAttribute("Devuelve un Mensaje que depende de la accion realizada en el control"), _
     System.ComponentModel.CategoryAttribute("Control de Fecha"), System.ComponentModel.DefaultValueAttribute("")> Public ReadOnly Property Mensaje() As String
        Get
            Return strMensaje
        End Get
    End Property

    <System.ComponentModel.DescriptionAttribute("Devuelve el valor de fecha en formato de cadena"), _
     System.ComponentModel.CategoryAttribute("Control de Fecha"), System.ComponentModel.DefaultValueAttribute("")> Public ReadOnly Property FechaCadena() As String
        Get
            If IsDate(Text) Then
                ' The value is returned in the culture's own short date format, not with the
                ' custom separator.
                Return CDate(Text).ToShortDateString
            Else
                Return ""
            End If
        End Get
    End Property

    <System.ComponentModel.DescriptionAttribute("Devuelve el valor de fecha en formato de cadena estándar"), _
     System.ComponentModel.CategoryAttribute("Control de Fecha"), System.ComponentModel.DefaultValueAttribute("")> Public ReadOnly Property FechaANSI() As String
        Get
            If IsDate(Me.Text) Then
                Dim Fe As String = ""
                ' Reads the date in the current culture and writes it
                ' as yyyymmdd 00:00:00.
                Fe += CDate(Me.Text).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) + " 00:00:00"
                Return Fe
            Else
                Return ""
            End If
        End Get
    End Property

    <System.ComponentModel.DescriptionAttribute("Devuelve el valor de fecha en formato de DateTime"), _
     System.ComponentModel.CategoryAttribute("Control de Fecha"), System.ComponentModel.DefaultValueAttribute("01/01/1900")> Public Property FechaDate() As Date
        Get
            ' When the text is not a date, the getter returns a fixed fallback date instead of
            ' failing.
            If IsDate(Text) Then
                Return CDate(Text)
            Else
                Return CDate("01/01/1900")
            End If
        End Get
        Set(ByVal Value As Date)
            ' Text is written in the culture's short format. TextChanged then converts its
            ' separators to strSeparador.
            Me.Text = Value.ToShortDateString
        End Set
    End Property
#End Region

End Class
