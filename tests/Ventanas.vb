Imports System.Reflection
Imports System.Windows.Forms

' What the screen tests share: a form's controls by name (its designer declares them Friend), the
' message its pop-up shows, typing into a box and leaving it as a user does (which runs the box's
' Validated), the dialogs it opens answered as a user would, and the data of the report it shows
' in VerInformes.
Friend Module Ventanas

    Function Control(Of T As Control)(ByVal ventana As Control, ByVal nombre As String) As T
        Return CType(ventana.Controls.Find(nombre, True).Single(), T)
    End Function

    Function Caja(ByVal ventana As Control, ByVal nombre As String) As TextBox
        Return Control(Of TextBox)(ventana, nombre)
    End Function

    Sub Pulsar(ByVal ventana As Control, ByVal nombre As String)
        Control(Of Button)(ventana, nombre).PerformClick()
        ' What the click left pending (the focus it moved) happens before the user's next step.
        Application.DoEvents()
    End Sub

    ' Clicks the link of a LinkLabel.
    Sub Seguir(ByVal ventana As Control, ByVal nombre As String)
        Dim enlace = Control(Of LinkLabel)(ventana, nombre)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(enlace, New Object() {New LinkLabelLinkClickedEventArgs(enlace.Links(0))})
    End Sub

    ' Types texto into the box and leaves it: its Validating and Validated run, as when the focus
    ' moves on (on Xvfb, with no window manager, the form never gets the focus to move).
    Sub Escribir(ByVal ventana As Control, ByVal nombre As String, ByVal texto As String)
        Dim c = Control(Of Control)(ventana, nombre)
        c.Text = texto
        Salir(c)
    End Sub

    Sub Salir(ByVal c As Control)
        Dim validando As New System.ComponentModel.CancelEventArgs
        Protegido(c, "OnValidating", validando)
        If Not validando.Cancel Then Protegido(c, "OnValidated", EventArgs.Empty)
    End Sub

    Private Sub Protegido(ByVal c As Control, ByVal metodo As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    ' Presses a key in the box, as the "*" that opens a search.
    Sub Tecla(ByVal ventana As Control, ByVal nombre As String, ByVal letra As Char)
        Protegido(Control(Of Control)(ventana, nombre), "OnKeyPress", New KeyPressEventArgs(letra))
    End Sub

    ' Types texto key by key as the keyboard does (WM_CHAR): each key goes through the box's
    ' KeyPress handlers, and the box takes those they do not swallow.
    Sub Teclear(ByVal ventana As Control, ByVal nombre As String, ByVal texto As String)
        Dim caja = Control(Of Control)(ventana, nombre)
        For Each letra In texto
            GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(caja, New Object() {Message.Create(caja.Handle, &H102, New IntPtr(AscW(letra)), IntPtr.Zero)})
        Next
    End Sub

    ' The last message of the form's pop-up (its Mensaje).
    Function Aviso(ByVal ventana As Control) As String
        Return Control(Of WinPopup.WinPopup)(ventana, "WinPopup1").WinPopupMensaje
    End Function

    ' Runs accion, answering with responder each dialog of type T that opens meanwhile (a timer of
    ' the test's thread, which the dialog's own message loop runs); a dialog still open afterwards
    ' is closed, so that the test fails instead of waiting. Returns how many opened. cual, if
    ' given, picks the dialogs among the forms of type T.
    Function Respondiendo(Of T As Form)(ByVal responder As Action(Of T), ByVal accion As Action, Optional ByVal cual As Func(Of T, Boolean) = Nothing) As Integer
        Dim vistos As New HashSet(Of Form)
        Using reloj As New Timer With {.Interval = 50}
            AddHandler reloj.Tick, Sub()
                                       For Each dialogo In Application.OpenForms.OfType(Of T)().ToList()
                                           If cual IsNot Nothing AndAlso Not cual(dialogo) Then Continue For
                                           If dialogo.Visible AndAlso vistos.Add(dialogo) Then
                                               responder(dialogo)
                                               If dialogo.Visible Then dialogo.Close()
                                           End If
                                       Next
                                   End Sub
            reloj.Start()
            accion()
        End Using
        Return vistos.Count
    End Function

    ' Answers frmMensaje's question with Yes (Enter) or No (Escape).
    Function Contestar(ByVal si As Boolean) As Action(Of frmMensaje)
        Return Sub(m)
                   Dim boton = If(si, m.AcceptButton, m.CancelButton)
                   boton.PerformClick()
               End Sub
    End Function

    ' Runs accion answering Yes each question (frmMensaje) it asks, as the user confirming a delete
    ' or an annulment; returns the questions asked.
    Function ContestandoSi(ByVal accion As Action) As List(Of String)
        Dim preguntas As New List(Of String)
        Respondiendo(Of frmMensaje)(Sub(m)
                                        preguntas.Add(Control(Of Label)(m, "lblMensaje").Text)
                                        Contestar(True)(m)
                                    End Sub, accion)
        Return preguntas
    End Function

    ' Chooses in a search dialog (BuscadoresGrilla, BuscarProducto) the row whose shown code is
    ' codigo, as a click on it, and accepts. The codes listed are added to listadas, if given.
    Function Elegir(ByVal codigo As String, Optional ByVal listadas As List(Of String) = Nothing) As Action(Of Form)
        Return Sub(dialogo)
                   Dim grilla = Control(Of DataGridView)(dialogo, "dgBuscar")
                   Dim columna = grilla.Columns.Cast(Of DataGridViewColumn)().First(Function(c) c.DataPropertyName.ToUpper = "NUMCODIGO")
                   Dim codigos = grilla.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(columna.Index).Value)).ToList()
                   If listadas IsNot Nothing Then listadas.AddRange(codigos)
                   If codigos.Contains(codigo) Then grilla.CurrentCell = grilla.Rows(codigos.IndexOf(codigo)).Cells(columna.Index)
                   dialogo.AcceptButton.PerformClick()
               End Sub
    End Function

    ' The report windows open now.
    Function Informes() As List(Of VerInformes)
        Return Application.OpenForms.OfType(Of VerInformes)().ToList()
    End Function

    ' The data of the report in the last VerInformes window opened, as its viewer holds it (the
    ' ReportDocument's DataSet); the window is closed.
    Function Informe() As DataSet
        Dim ventana = Informes().Last()
        Dim fuente = Control(Of CrystalDecisions.Windows.Forms.CrystalReportViewer)(ventana, "MyCrystalReportViewer1").ReportSource
        Dim datos = GetType(CrystalDecisions.CrystalReports.Engine.ReportDocument).GetProperty("Datos", BindingFlags.NonPublic Or BindingFlags.Instance)
        ventana.Close()
        Return CType(datos.GetValue(fuente), DataSet)
    End Function

    Function Filas(ByVal ds As DataSet, Optional ByVal tabla As String = "Detalle") As DataRow()
        Return ds.Tables(tabla).Rows.Cast(Of DataRow)().ToArray()
    End Function
    Function Control(ByVal ventana As Control, ByVal nombre As String) As Control
        Return ventana.Controls.Find(nombre, True)(0)
    End Function

    ' Types into caja and moves the focus to siguiente, as the user's Tab does.
    Sub Escribir(ByVal ventana As Control, ByVal caja As String, ByVal texto As String, ByVal siguiente As String)
        Control(ventana, caja).Focus()
        Control(ventana, caja).Text = texto
        Control(ventana, siguiente).Focus()
    End Sub

    ' The rows of a table (Cabecera, Detalle, ...) as the open report window (VerInformes) shows
    ' them, one grid per table; Nothing when no report window is open.
    Function Informe(ByVal tabla As String) As DataTable
        Dim ventana As VerInformes = Application.OpenForms.OfType(Of VerInformes)().LastOrDefault()
        If ventana Is Nothing Then Return Nothing
        For Each pagina As TabPage In ventana.Controls.Find("MyCrystalReportViewer1", True)(0).Controls.OfType(Of TabControl)().Single().TabPages
            If pagina.Text.StartsWith(tabla & " (") Then Return CType(pagina.Controls.OfType(Of DataGridView)().Single().DataSource, DataTable)
        Next
        Return Nothing
    End Function

    ' Closes the report windows left open.
    Sub CerrarInformes()
        For Each ventana As VerInformes In Application.OpenForms.OfType(Of VerInformes)().ToList()
            ventana.Close()
        Next
    End Sub

    ' Clicks the entry of the main menu with that name.
    Sub ElegirEnElMenu(ByVal ventana As MDIBancos, ByVal entrada As String)
        Buscar(Control(Of MenuStrip)(ventana, "msMenuPrincipal").Items, entrada).PerformClick()
    End Sub

    Private Function Buscar(ByVal items As ToolStripItemCollection, ByVal nombre As String) As ToolStripItem
        For Each item As ToolStripItem In items
            If item.Name = nombre Then Return item
            If TypeOf item Is ToolStripMenuItem Then
                Dim hallado As ToolStripItem = Buscar(CType(item, ToolStripMenuItem).DropDownItems, nombre)
                If hallado IsNot Nothing Then Return hallado
            End If
        Next
        Return Nothing
    End Function

    ' Runs accion and returns the text (pdftotext) of the PDF file that it printed on the PDF
    ' printer: CUPS writes it to ~/PDF a moment after the job is sent. "" when none came.
    Function Impreso(ByVal accion As Action) As String
        Dim carpeta = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim Archivos = Function() If(IO.Directory.Exists(carpeta), IO.Directory.GetFiles(carpeta, "*.pdf"), New String() {})
        Dim antes = Archivos()
        accion()
        For intento = 1 To 100
            For Each nuevo In Archivos().Except(antes)
                Using texto = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & nuevo & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
                    Dim salida = texto.StandardOutput.ReadToEnd()
                    texto.WaitForExit()
                    If texto.ExitCode = 0 AndAlso salida.Trim() <> "" Then Return salida
                End Using
            Next
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function
End Module
