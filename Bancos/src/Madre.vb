Imports System.Xml
Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' "Madre" (Bancos › Madre, beside Empresa): the company's main branches, those that belong to no
''' other (SUCURSAL with no CODSUCURSALPERTENECE), as Funcion.Sucursal lists them. Nothing in the
''' program says more of this entry, so the screen only shows them.
''' </summary>
Public Class Madre
    Dim sentFuncion As New Funcion.Funcion
    Dim color1 As String
    Dim color2 As String

    ''' <summary>
    ''' Runs when either colour picker changes and on every resize. Refresh repaints the gradient
    ''' through OnPaintBackground, and the colour names kept in color1 and color2 are what
    ''' Madre_Closing writes back to the file.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, Me.Resize, BottomRightColor.ColorChanged
        Me.Refresh()
        color1 = Me.TopLeftColor.Color.Name.ToString
        color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints the whole client area as a diagonal gradient from TopLeftColor to BottomRightColor. A
    ''' zero-sized client area, as when minimized, makes the brush constructor throw; the error is
    ''' swallowed, backgroundBrush stays Nothing, and so Finally checks it before disposing.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim backgroundBrush As Brush
        Try
            backgroundBrush = New LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(backgroundBrush, ClientRectangle)
        Catch
        Finally
            If backgroundBrush IsNot Nothing Then
                backgroundBrush.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Window state and colours from ElriVo.xml beside the program (keys Madre, MadreColor1,
    ''' MadreColor2); "1" opens the window maximized.
    ''' </summary>
    Sub Configuraciones()
        ' The file is looked for in the folder of the running assembly, not in the current
        ' directory; Load throws if it is missing.
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        ' Only "add" children of configuration/Usuario are read, and each of the three keys sets
        ' one setting; any other key is ignored.
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case "Madre"
                        If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                            WindowState = FormWindowState.Maximized
                        Else
                            WindowState = FormWindowState.Normal
                        End If
                    Case "MadreColor1"
                        Me.TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                    Case "MadreColor2"
                        Me.BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End Select
            End If
        Next
    End Sub
    ''' <summary>
    ''' Saves the same three keys on close, so that the next Configuraciones restores them. Only
    ''' "add" nodes already in the file are updated; none are created.
    ''' </summary>
    Private Sub Madre_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case "Madre"
                        ' Any state other than maximized, minimized included, is stored as "0" and
                        ' reopens as Normal.
                        If Me.WindowState = FormWindowState.Maximized Then
                            nodo.Attributes.GetNamedItem("value").Value = "1"
                        Else
                            nodo.Attributes.GetNamedItem("value").Value = "0"
                        End If
                    Case "MadreColor1"
                        nodo.Attributes.GetNamedItem("value").Value = color1
                    Case "MadreColor2"
                        nodo.Attributes.GetNamedItem("value").Value = color2
                End Select
            End If
        Next
        documento.Save(archivo.FullName)
    End Sub

    ''' <summary>
    ''' Character code 27 is Escape, so pressing Escape in any control that AsignarEventos hooked
    ''' closes the screen.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Walks only the direct children of elControl, not nested ones. Labels and data grids get a
    ''' font 0.25 point larger than TAMANO2 and a fore colour built from the red, green and blue
    ''' parts of CONCOLOR2. Matching is by exact type name, so subclasses of Label or DataGrid are
    ''' left out.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim auxclase As New Funcion.Funcion()
        Dim taMayorControlL As Single = TAMANO2 + 0.25
        For Each Ctrl As Control In elControl.Controls
            AddHandler Ctrl.KeyPress, AddressOf Salir
            If Ctrl.GetType().Name = "Label" Or Ctrl.GetType().Name = "DataGrid" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControlL, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR2)), CByte(auxclase.ColorGreen(CONCOLOR2)), CByte(auxclase.ColorBlue(CONCOLOR2)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs in order: key handlers and fonts first, then the saved window state and colours, then
    ''' the branches of the session company, bound to the grid from the data set's "Table" table.
    ''' </summary>
    Private Sub Madre_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Label1.Text = "Empresa: " & EmpDescripcion
        Configuraciones()
        DataGrid1.DataSource = sentFuncion.Sucursal(EmpCodigo).Tables("Table")
    End Sub

End Class
