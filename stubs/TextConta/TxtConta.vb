' Stand-in for the in-house ledger-account box TextConta.TxtConta (its library is not in the tree).
' Written from its callers (Bancos CuentaBancaria, TipoDebito, debitos.Pantalla), with only the
' members they use. The account is typed as digits; Mask gives the digits of each level: "#" is
' a digit, "&" (shown as ".") or any other character separates two levels, so with
' "#&##&##&##&###" the account 10101001 shows as "1.01.01.001". Cuenta is the account as the
' PLANCUENTAS table keeps it (NUMPLANCUENTA, digits only), "0" when the box is empty.

Public Class TxtConta
    Inherits TextBox

    Private mascara As String = ""
    Private nivel As Long
    Private limpiar As Boolean

    Public Property Mask() As String
        Get
            Return mascara
        End Get
        Set(ByVal value As String)
            mascara = If(value, "")
            ' Assigning the mask again redraws the account with it (or an empty box after Reset).
            SetText(Digitos(Text))
        End Set
    End Property

    Public Property Cuenta() As String
        Get
            Dim numero As String = Digitos(Text)
            If numero = "" Then Return "0"
            Return numero
        End Get
        Set(ByVal value As String)
            If Digitos(value) = "" OrElse Digitos(value) = "0" Then
                Text = ""
            Else
                SetText(value)
            End If
        End Set
    End Property

    ' Level of the account in the box: how many groups of the mask it reaches.
    Public Property NivelCuenta() As Long
        Get
            Return nivel
        End Get
        Set(ByVal value As Long)
            nivel = value
        End Set
    End Property

    ' True empties the box.
    Public Property Reset() As Boolean
        Get
            Return limpiar
        End Get
        Set(ByVal value As Boolean)
            limpiar = value
            If value Then Text = ""
        End Set
    End Property

    ' Shows an account number (digits, with or without separators) through the mask.
    Public Sub SetText(ByVal texto As String)
        Dim numero As String = Digitos(texto)
        If mascara.IndexOf("#"c) < 0 Then
            Text = numero
            Return
        End If
        Dim salida As New System.Text.StringBuilder
        Dim usados As Integer = 0
        For Each c As Char In mascara
            If usados >= numero.Length Then Exit For
            If c = "#"c Then
                salida.Append(numero(usados))
                usados += 1
            ElseIf c = "&"c Then
                salida.Append(".")
            Else
                salida.Append(c)
            End If
        Next
        ' Digits beyond the mask are kept rather than lost.
        If usados < numero.Length Then salida.Append(numero.Substring(usados))
        Text = salida.ToString()
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        nivel = ContarNiveles(Digitos(Text).Length)
        MyBase.OnTextChanged(e)
    End Sub

    ' Only digits (and control keys) are typed; the form's own KeyPress handler runs first.
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        If e.Handled OrElse Char.IsControl(e.KeyChar) Then Return
        If Not Char.IsDigit(e.KeyChar) Then
            e.Handled = True
        ElseIf mascara.IndexOf("#"c) >= 0 AndAlso SelectionLength = 0 _
            AndAlso Digitos(Text).Length >= mascara.Split("#"c).Length - 1 Then
            e.Handled = True
        End If
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        If Digitos(Text) <> "" Then SetText(Text)
        MyBase.OnLeave(e)
    End Sub

    Private Function ContarNiveles(ByVal cantidad As Integer) As Long
        If cantidad = 0 Then Return 0
        Dim niveles As Long = 1
        Dim vistos As Integer = 0
        Dim anterior As Char = "#"c
        For Each c As Char In mascara
            If c = "#"c Then
                If anterior <> "#"c Then niveles += 1
                vistos += 1
                If vistos >= cantidad Then Exit For
            End If
            anterior = c
        Next
        Return niveles
    End Function

    Private Shared Function Digitos(ByVal texto As String) As String
        Dim salida As New System.Text.StringBuilder
        For Each c As Char In If(texto, "")
            If Char.IsDigit(c) Then salida.Append(c)
        Next
        Return salida.ToString()
    End Function
End Class
