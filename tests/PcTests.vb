Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports Xunit

' A form's settings in ElriVo.xml beside the program: read on opening, written back on closing;
' Configuración PC's printers are those of the print system, and its key takes an IP address.
Public Class PcTests
    Private ReadOnly archivo As String = Path.Combine(Path.GetDirectoryName(GetType(Pc).Assembly.Location), "ElriVo.xml")

    Private Function Valor(ByVal clave As String) As String
        Dim doc As New XmlDocument
        doc.Load(archivo)
        Return doc.SelectSingleNode("configuration/Usuario/add[@key='" & clave & "']/@value").Value
    End Function

    <Fact>
    Public Sub Pc_abre_como_dice_ElriVo_y_al_cerrar_guarda_su_estado_bajo_la_clave_que_lee()
        Dim original As String = File.ReadAllText(archivo)
        Try
            File.WriteAllText(archivo, original.Replace("key=""Pc"" value=""0""", "key=""Pc"" value=""1""").Replace("key=""PcColor1"" value=""SteelBlue""", "key=""PcColor1"" value=""Moccasin"""))
            Principal.EmpCodigo = 96
            Dim ventana As New Pc
            ' What Load does; read before the window shows, since on Xvfb, with no window manager,
            ' a shown window is never maximized.
            ventana.Configuraciones()
            Assert.Equal(FormWindowState.Maximized, ventana.WindowState)
            Assert.Equal("Moccasin", CObj(ventana.Controls.Find("TopLeftColor", True)(0)).Color.Name)
            ventana.Show()
            ' Its printer list is the print system's: CUPS's PDF printer.
            Assert.Contains("PDF", CType(ventana.Controls.Find("ComboBox1", True)(0), ComboBox).Items.Cast(Of String)())
            ' The workstation's key is typed as the sign-in gives it: its IP address, dots included.
            Pulsar(ventana, "cmdNuevo")
            Teclear(ventana, "TextBox1", "10.0.26.9")
            Assert.Equal("10.0.26.9", Caja(ventana, "TextBox1").Text)
            ventana.WindowState = FormWindowState.Normal
            ventana.Close()
            Assert.Equal("0", Valor("Pc"))
            Assert.Equal("Moccasin", Valor("PcColor1"))
            Assert.Equal("PapayaWhip", Valor("PcColor2"))
        Finally
            File.WriteAllText(archivo, original)
        End Try
    End Sub
End Class
