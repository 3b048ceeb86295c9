' Stand-in for vbWindowsUI.FlatComboBox (the vbWindowsUI library is not in the tree): a ComboBox
' drawn flat. Pc and PlanillaServicioFennobex use it as a plain ComboBox (Items, Text,
' SelectedIndex, DropDownStyle, Sorted).

Public Class FlatComboBox
    Inherits ComboBox

    Public Sub New()
        MyBase.New()
        FlatStyle = FlatStyle.Flat
    End Sub
End Class
