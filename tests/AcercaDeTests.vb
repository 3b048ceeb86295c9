Imports System.Windows.Forms
Imports Xunit

' The About box (AcercaDe): the program's name and version, closed with Aceptar.
Public Class AcercaDeTests
    ''' <summary>
    ''' ShowDialog blocks until the form closes, so the Shown handler reads both labels and presses
    ''' Aceptar.
    ''' </summary>
    <Fact>
    Public Sub Muestra_el_nombre_y_la_version_del_programa()
        Using acerca As New AcercaDe
            Dim textos As String = ""
            AddHandler acerca.Shown, Sub()
                                         textos = Control(acerca, "Label1").Text & " " & Control(acerca, "Label2").Text
                                         Pulsar(acerca, "cmdAceptar")
                                         ' If Aceptar set no result, the handler closes the form
                                         ' anyway, so the test fails on the OK check instead of
                                         ' hanging.
                                         If acerca.DialogResult = DialogResult.None Then acerca.Close()
                                     End Sub
            Assert.Equal(DialogResult.OK, acerca.ShowDialog())
            ' The expected text is built from the version of the assembly that holds AcercaDe, so
            ' it follows any version change.
            Assert.Equal("Bancos Versión " & GetType(AcercaDe).Assembly.GetName().Version.ToString(), textos)
        End Using
    End Sub
End Class
