''' <summary>
''' The About box of the menu's Ayuda › Acerca de...: the program's name and version, as its
''' assembly carries them. Aceptar (or Enter, or Escape) closes it.
''' </summary>
Public Class AcercaDe

    Private Sub AcercaDe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nombre As System.Reflection.AssemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName
        Label1.Text = nombre.Name
        Label2.Text = "Versión " & nombre.Version.ToString
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
