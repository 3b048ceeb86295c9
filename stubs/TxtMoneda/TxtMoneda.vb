' Stand-in for the in-house amount box TxtMoneda.TxtMoneda (its library is not in the tree).
' Written from its callers in Bancos and TalnoTec, with only the members they use:
'  - TextoSQL(valor): shows an amount with "." for thousands, "," for decimals and as many
'    decimals as TxtMonedaDecimales says. With no decimals the text still ends in the decimal
'    separator ("1.500,"): TalnoTec's cheque reports (Informes.ImpresionCheques and
'    Informes.ImpresionChequesPorRango) drop that last character
'    before printing the figure. The value may come from SQL ("1500.0000"), from the current
'    culture ("1500,5", a bound column; "300.000", typed) or be a number or the box's own
'    formatted text.
'  - TxtMonedaBase: the same amount in the form the data classes put into SQL: no thousands
'    separator, "." for decimals ("1500" or "1500.50"; "0" for an empty box). It follows every
'    change of Text (Ajustes.Registro reads it right after setting Text).
'  - TxtMonedaDecimales: the number of decimals, as text (Nothing or "" mean none).
Imports System.Globalization

Public Class TxtMoneda
    Inherits TextBox

    Private decimales As String
    Private baseSql As String = "0"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        Me.New()
        If Not container Is Nothing Then container.Add(Me)
    End Sub

    Public Property TxtMonedaDecimales() As String
        Get
            Return decimales
        End Get
        Set(ByVal value As String)
            decimales = value
        End Set
    End Property

    Public Property TxtMonedaBase() As String
        Get
            Return baseSql
        End Get
        Set(ByVal value As String)
            baseSql = value
        End Set
    End Property

    ' Puts the amount into the box, formatted; a value that is not a number leaves it as text.
    Public Sub TextoSQL(ByVal valor As Object)
        Dim importe As Decimal
        If LeerImporte(valor, importe) Then
            Text = Formatear(importe)
        ElseIf valor Is Nothing OrElse IsDBNull(valor) Then
            Text = ""
        Else
            Text = CStr(valor).Trim()
        End If
    End Sub

    ' An amount typed by hand is formatted when the user leaves the box.
    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        Dim importe As Decimal
        If LeerImporte(Text, importe) Then Text = Formatear(importe)
        MyBase.OnLeave(e)
    End Sub

    ' Mono keeps a Binding removed from DataBindings listening to the box's Validating (.NET lets
    ' it go), and that binding cannot read an amount back from the box's text ("150.000,"), so it
    ' cancels: a form that bound an amount and then cleared its bindings, as the browse screens do,
    ' could never be left or closed again. Nothing in the program handles Validating itself, so a
    ' box with no binding raises none.
    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        If DataBindings.Count > 0 Then MyBase.OnValidating(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        Dim importe As Decimal
        If LeerImporte(Text, importe) Then
            baseSql = Math.Round(importe, CantidadDecimales(), MidpointRounding.AwayFromZero).ToString("F" & CantidadDecimales(), CultureInfo.InvariantCulture)
        Else
            baseSql = "0"
        End If
        MyBase.OnTextChanged(e)
    End Sub

    Private Function CantidadDecimales() As Integer
        Dim n As Integer
        If Integer.TryParse(If(decimales, "").Trim(), n) AndAlso n > 0 Then Return n
        Return 0
    End Function

    Private Function Formatear(ByVal importe As Decimal) As String
        Dim cultura As CultureInfo = CultureInfo.CurrentCulture
        Dim n As Integer = CantidadDecimales()
        importe = Math.Round(importe, n, MidpointRounding.AwayFromZero)
        If n > 0 Then Return importe.ToString("N" & n, cultura)
        Return importe.ToString("N0", cultura) & cultura.NumberFormat.NumberDecimalSeparator
    End Function

    ' Reads an amount given as a number or as text in the current culture or in SQL's form.
    Private Shared Function LeerImporte(ByVal valor As Object, ByRef importe As Decimal) As Boolean
        If valor Is Nothing OrElse IsDBNull(valor) Then Return False
        If Not TypeOf valor Is String Then
            Try
                importe = Convert.ToDecimal(valor, CultureInfo.InvariantCulture)
                Return True
            Catch
                Return False
            End Try
        End If
        Dim texto As String = CStr(valor).Replace(" ", "").Trim()
        If texto = "" Then Return False
        Dim formato As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
        Dim estilo As NumberStyles = NumberStyles.Number
        ' Without the culture's decimal separator, a single "." is SQL's decimal point
        ' ("1500.00", "7300.0000": the database gives 2 or 4 decimals, or none), unless three
        ' digits follow it: then it separates the thousands, as typed in es-PY ("300.000").
        Dim punto As Integer = texto.IndexOf(".")
        If texto.IndexOf(formato.NumberDecimalSeparator) < 0 AndAlso formato.NumberGroupSeparator = "." _
            AndAlso punto >= 0 AndAlso punto = texto.LastIndexOf(".") AndAlso texto.Length - punto - 1 <> 3 Then
            Return Decimal.TryParse(texto, estilo, CultureInfo.InvariantCulture, importe)
        End If
        Return Decimal.TryParse(texto, estilo, formato, importe)
    End Function
End Class
