' Stand-in for vbWindowsUI.VSNetMenuProvider (the vbWindowsUI library is not in the tree): the
' component that gave the menus of MDIBancos and Ajustes their look. The forms only create it in
' their container; the menus keep the Windows Forms look, so it draws nothing.

Public Class VSNetMenuProvider
    Inherits System.ComponentModel.Component

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        Me.New()
        If Not container Is Nothing Then container.Add(Me)
    End Sub
End Class
