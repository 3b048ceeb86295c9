''' <summary>
''' The confirmation the forms ask before they change or delete: the caller writes the question
''' into lblMensaje, shows the dialog and goes on only when DialogResult is Yes. Enter answers Si,
''' Escape answers No.
''' </summary>
Public Class frmMensaje

End Class
