' Windows form for browsing and maintaining EstadoCivil records of the current company
' (EmpCodigo), each with a code and a description, through sentEstadoCivil. On load it styles the
' controls, reads the window state and gradient colours from ElriVo.xml, and fills ds with the
' record codes. Navigation moves the binding position in ds, and AsignarDataBinds then fetches
' that code's row into DsMover and copies it into the text boxes. Nuevo and Modificar switch the
' buttons into edit mode, Grabar or Cancelar switch back, and the caption of cmdGrabar decides
' between insert and update. The CargarDatos flag marks ds as stale so the next VerificarDatos
' call refetches it, and closing writes the window state and colours back to the XML file.
Imports System.IO
Imports System.Xml

Public Class EstadoCivil

    ''' <summary>
    ''' Data access object used for every list fetch, row lookup, insert, update and delete on this
    ''' form.
    ''' </summary>
    Private sentEstadoCivil As New SentEstadoCivil.EstadoCivil

    Private sentFuncion As New Funcion.Funcion
    Private ann As New Funcion.Sistema
    ''' <summary>
    ''' True means ds must be refetched; VerificarDatos sets it False after loading, and Grabar,
    ''' Cancelar and Eliminar set it True again after data may have changed.
    ''' </summary>
    Private CargarDatos As Boolean = True
    ''' <summary>
    ''' List of record codes for the company; the currency manager that BindingContext keeps for its
    ''' "Table" is the navigation position.
    ''' </summary>
    Dim ds As New DataSet
    ''' <summary>
    ''' Rows fetched for the code at the current position; it is replaced on every move or search.
    ''' </summary>
    Dim DsMover As New DataSet

    ''' <summary>
    ''' Names of the two gradient colours, refreshed by ColorChanged and written to ElriVo.xml when
    ''' the form closes.
    ''' </summary>
    Dim color1 As String
    Dim color2 As String

    Public Sub New()
        MyBase.New()
        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged, Me.Resize
        ' Color.Name gives a known-colour name such as Red, or an ARGB hex string for other
        ' colours, and LeerColor can read either form back.
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Paints a diagonal gradient from TopLeftColor to BottomRightColor over the client area in
    ''' place of the plain background. The empty Catch skips painting when the brush cannot be
    ''' built, as with a zero-size client area while minimized.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim br As Brush
        Try
            br = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(br, Me.ClientRectangle)
        Catch
        Finally
            ' br is still Nothing if the constructor threw, so it is disposed only when it was
            ' actually created.
            If Not br Is Nothing Then br.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The gradient is stretched over the whole ClientRectangle, so a resize must repaint
    ''' everything, not only the newly exposed strip.
    ''' </summary>
    Private Sub EstadoCivil_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Reads ElriVo.xml from the folder of the executing assembly. Under configuration/Usuario,
    ''' the add element with key "EstadoCivil" and value "1" maximizes the window, and any other
    ''' value gives Normal. "EstadoCivilColor1" and "EstadoCivilColor2" hold colour names for the
    ''' gradient. XmlDocument.Load throws if the file is missing.
    ''' </summary>
    Public Sub Configuraciones()

        Dim Assembly_A As System.Reflection.Assembly
        Assembly_A = System.Reflection.Assembly.GetExecutingAssembly
        Dim texto As String = Assembly_A.Location

        Dim DirectoriodelPrograma As String = texto

        ' Uses the folder of the running assembly, so the file is found whatever the current
        ' working directory is.
        DirectoriodelPrograma = System.IO.Path.GetDirectoryName(texto)


        Dim file As New FileInfo(DirectoriodelPrograma + "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(file.FullName)
        Dim node As XmlNode
        ' Walks only the direct children of configuration/Usuario; keys may come in any order, and
        ' if a key is repeated the later element wins.
        For Each node In xmlDoc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "EstadoCivil" Then
                    If node.Attributes.GetNamedItem("value").Value = "1" Then

                        Me.WindowState = FormWindowState.Maximized

                    Else
                        Me.WindowState = FormWindowState.Normal

                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "EstadoCivilColor1" Then
                    Me.TopLeftColor.Color = LeerColor(node.Attributes.GetNamedItem("value").Value.ToString)

                End If
                If node.Attributes.GetNamedItem("key").Value = "EstadoCivilColor2" Then
                    Me.BottomRightColor.Color = LeerColor(node.Attributes.GetNamedItem("value").Value.ToString)

                End If

            End If
        Next
    End Sub


    ''' <summary>
    ''' First tries the text as a known colour name; when FromName gives a colour that is not known,
    ''' the text is parsed as hex ARGB. Example: "ff336699" parses to 0xFF336699, giving alpha 255,
    ''' red 51, green 102 and blue 153. Text that is neither is returned as the colour FromName
    ''' produced.
    ''' </summary>
    Private Function LeerColor(ByVal valor As String) As Color
        Dim c As Color = Color.FromName(valor)
        Dim argb As Integer
        If Not c.IsKnownColor AndAlso Integer.TryParse(valor, Globalization.NumberStyles.HexNumber, Globalization.CultureInfo.InvariantCulture, argb) Then
            c = Color.FromArgb(argb)
        End If
        Return c
    End Function

    ''' <summary>
    ''' Writes the window state and colours back into ElriVo.xml. Only add elements already present
    ''' with these keys are updated, and a missing key is not created.
    ''' </summary>
    Private Sub EstadoCivil_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Dim Assembly_A As System.Reflection.Assembly
        Assembly_A = System.Reflection.Assembly.GetExecutingAssembly
        Dim texto As String = Assembly_A.Location

        Dim DirectoriodelPrograma As String = texto

        DirectoriodelPrograma = System.IO.Path.GetDirectoryName(texto)

        Dim file As New FileInfo(DirectoriodelPrograma + "\ElriVo.xml")
        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(file.FullName)
        Dim node As XmlNode
        ' Only matching add elements are changed in place; everything else in the document is
        ' saved back as it was loaded.
        For Each node In xmlDoc("configuration")("Usuario")
            If node.Name = "add" Then
                If node.Attributes.GetNamedItem("key").Value = "EstadoCivil" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        node.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        ' Any state other than Maximized, including Minimized, is stored as "0"
                        ' and so reopens as Normal.
                        node.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If node.Attributes.GetNamedItem("key").Value = "EstadoCivilColor1" Then
                    node.Attributes.GetNamedItem("value").Value = Me.color1
                End If
                If node.Attributes.GetNamedItem("key").Value = "EstadoCivilColor2" Then
                    node.Attributes.GetNamedItem("value").Value = Me.color2
                End If
            End If

        Next
        xmlDoc.Save(file.FullName)

    End Sub


    ''' <summary>
    ''' Styles only the direct children of elControl, without descending into containers such as a
    ''' GroupBox's contents. Types are matched by exact runtime name, so derived controls under
    ''' other names are left untouched. Each font size is the TAMANO value plus 0.25 points, so a
    ''' value of 8 gives 8.25.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)

        Dim sentFun As New Funcion.Funcion
        Dim c As Control
        Dim t1 As Single = TAMANO1 + 0.25
        Dim t2 As Single = TAMANO2 + 0.25
        Dim t3 As Single = TAMANO3 + 0.25
        Dim t4 As Single = TAMANO4 + 0.25


        For Each c In elControl.Controls

            If c.GetType.Name = "TextBox" Or c.GetType.Name = "RadioButton" Or c.GetType.Name = "TxtConta" Or c.GetType.Name = "ComboBox" Then

                c.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ' The colour is assembled from the red, green and blue values that Funcion.Funcion
                ' returns for the CONCOLOR setting.
                c.ForeColor = Color.FromArgb(sentFun.ColorRed(CONCOLOR1), sentFun.ColorGreen(CONCOLOR1), sentFun.ColorBlue(CONCOLOR1))
            End If

            If c.GetType.Name = "Label" Or c.GetType.Name = "GroupBox" Then

                c.Font = New Font("Microsoft Sans Serif", t2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(sentFun.ColorRed(CONCOLOR2), sentFun.ColorGreen(CONCOLOR2), sentFun.ColorBlue(CONCOLOR2))
            End If

            If c.GetType.Name = "CheckBox" Then
                c.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(sentFun.ColorRed(CONCOLOR4), sentFun.ColorGreen(CONCOLOR4), sentFun.ColorBlue(CONCOLOR4))
            End If
            If c.GetType.Name = "Button" Then
                c.Font = New Font("Microsoft Sans Serif", t3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.ForeColor = Color.FromArgb(sentFun.ColorRed(CONCOLOR3), sentFun.ColorGreen(CONCOLOR3), sentFun.ColorBlue(CONCOLOR3))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Browse state: everything except Grabar and Cancelar is enabled; DeshabilitarBotones sets
    ''' each of these eleven buttons to the opposite value.
    ''' </summary>
    Public Sub HabilitarBotones()

        cmdNuevo.Enabled = True
        cmdModificar.Enabled = True
        cmdGrabar.Enabled = False
        cmdCancelar.Enabled = False
        cmdEliminar.Enabled = True
        cmdBuscar.Enabled = True
        cmdPrimero.Enabled = True
        cmdAnterior.Enabled = True
        cmdSiguiente.Enabled = True
        cmdUltimo.Enabled = True
        cmdReporte.Enabled = True

    End Sub
    ''' <summary>
    ''' Edit state: only Grabar and Cancelar stay enabled, so an edit must be saved or cancelled
    ''' before navigating, searching or deleting.
    ''' </summary>
    Public Sub DeshabilitarBotones()

        cmdNuevo.Enabled = False
        cmdModificar.Enabled = False
        cmdGrabar.Enabled = True
        cmdCancelar.Enabled = True
        cmdEliminar.Enabled = False
        cmdBuscar.Enabled = False
        cmdPrimero.Enabled = False
        cmdAnterior.Enabled = False
        cmdSiguiente.Enabled = False
        cmdUltimo.Enabled = False
        cmdReporte.Enabled = False
    End Sub
    ''' <summary>
    ''' "0" means there is nothing to show; TextBox2_Validated relies on this because it passes the
    ''' validator's result straight in. Any other text, empty included, is handed to WinPopup1 with
    ''' its title and display settings.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)

        If mensaje_desplegar = "0" Then
        Else

            Me.WinPopup1.WinPopupTitulo = "ElriVo"
            Me.WinPopup1.WinPopupMensaje = mensaje_desplegar
            Me.WinPopup1.WinPopupAutoHide = True
            Me.WinPopup1.WinPopupGosthSpeed = 25
            Me.WinPopup1.WinPopupAutoShow = True
            Me.WinPopup1.WinPopupGosth = True
        End If
    End Sub

    ''' <summary>
    ''' Refetches the code list only when CargarDatos is set, then shows a record. Because ds
    ''' becomes a new object, BindingContext gives it a fresh currency manager, so after a reload
    ''' the display starts at the first row.
    ''' </summary>
    Public Sub VerificarDatos()

        If Me.CargarDatos = True Then
            Me.ds.Clear()
            ds = sentEstadoCivil.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            Me.CargarDatos = False
        End If
    End Sub
    ''' <summary>
    ''' Clears the boxes and hides TextBox1, which carries the code used for the row lookup and by
    ''' Eliminar; the tab order then runs TextBox2, TextBox3.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox1.Visible = False
        TextBox2.TabIndex = 1
        TextBox3.TabIndex = 2
    End Sub
    ''' <summary>
    ''' Captions with &amp; prefixes give each button its Alt-key accelerator.
    ''' </summary>
    Public Sub texto()

        Me.Label1.Text = "Código"
        Me.Label2.Text = "Descripcion"
        Me.cmdNuevo.Text = "&Nuevo"
        Me.cmdModificar.Text = "&Modificar"
        Me.cmdGrabar.Text = "&Grabar"
        Me.cmdCancelar.Text = "&Cancelar"
        Me.cmdEliminar.Text = "&Eliminar"
        Me.cmdBuscar.Text = "&Buscar"
        Me.cmdPrimero.Text = "&Primero"
        Me.cmdAnterior.Text = "&Anterior"
        Me.cmdSiguiente.Text = "&Siguiente"
        Me.cmdUltimo.Text = "&Ultimo"
        Me.Tool.SetToolTip(Me.cmdNuevo, "Crea un registro nuevo")
        Me.Tool.SetToolTip(Me.cmdModificar, "Modifica un registro")
        Me.Tool.SetToolTip(Me.cmdGrabar, "Graba los datos introducidos")
        Me.Tool.SetToolTip(Me.cmdCancelar, "Cancela la acción actual")
        Me.Tool.SetToolTip(Me.cmdEliminar, "Elimina un registro")
        Me.Tool.SetToolTip(Me.cmdPrimero, "Se ubica en el primer registro")
        Me.Tool.SetToolTip(Me.cmdAnterior, "Se ubica en el registro anterior al actual")
        Me.Tool.SetToolTip(Me.cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Me.Tool.SetToolTip(Me.cmdUltimo, "Se ubica en el último registro")
        Me.Tool.SetToolTip(Me.cmdBuscar, "Busca registros")


    End Sub

    ''' <summary>
    ''' Order matters: Limpiar must run before VerificarDatos or the loaded record would be wiped,
    ''' and if Configuraciones throws, the calls after it do not run.
    ''' </summary>
    Private Sub EstadoCivil_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()

    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click

        Nuevo()

    End Sub

    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()

    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()

    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()

    End Sub

    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()

    End Sub

    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        Primero()

    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()

    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()

    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()

    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()

    End Sub

    ''' <summary>
    ''' The cmdGrabar caption stays "&amp;Grabar", which Grabar reads as insert mode.
    ''' </summary>
    Public Sub Nuevo()
        Try
            DeshabilitarBotones()
            Limpiar()
            TextBox2.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        End Try

    End Sub

    Public Sub Modificar()

        ' The caption "&Grabar Mod." is the only marker of modify mode; Grabar and Cancelar both
        ' compare against it.
        Try
            'Desactivo el textbox
            TextBox2.ReadOnly = True
            'Deshabilito todo con lo que no quiero que lo modifique
            DeshabilitarBotones()
            'Al botón grabar le pongo otro texto.
            Me.cmdGrabar.Text = "&Grabar Mod."
            'Llevo el foco a la descripción.
            TextBox3.Focus()

        Catch
            Mensaje("Ha ocurrido un error grave!!")

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Both boxes must be non-empty before anything is saved; then the cmdGrabar caption chooses
    ''' insert or update. Afterwards the form returns to browse mode and CargarDatos forces a later
    ''' reload.
    ''' </summary>
    Public Sub Grabar()

        If TextBox2.Text.Length = 0 Then
            Mensaje("El Código no puede quedar en blanco")
            TextBox2.Focus()

        ElseIf TextBox3.Text.Length = 0 Then
            Mensaje("La Descripción no puede quedar en blanco")
            TextBox3.Focus()



        Else

            If cmdGrabar.Text = "&Grabar" Then

                ' On failure the boxes are cleared; on success they keep their text until the
                ' reload below.
                If sentEstadoCivil.Insertar(TextBox2.Text, TextBox3.Text, UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registro guardado correctamente")


                Else
                    Mensaje("Registro no se guardado correctamente")
                    Limpiar()

                End If
            End If

            ' An insert leaves the caption at "&Grabar", so this second check cannot also fire
            ' after an insert.
            If cmdGrabar.Text = "&Grabar Mod." Then

                If sentEstadoCivil.Modificar(TextBox2.Text, TextBox3.Text, UsuCodigo, EmpCodigo) = True Then
                    Mensaje("Registro Modificado")


                Else

                    Mensaje("Registro No se Modifico")
                End If
            End If


            'Activo la cajas de texto nuevamente 
            Me.TextBox2.ReadOnly = False
            'Activo los botones que estan en desactivado (Los que no se pueden utilizar )
            Me.HabilitarBotones()
            'Ubico el foco en el botón Nuevo
            Me.cmdNuevo.Focus()
            Me.CargarDatos = True

            'Pongo el boton Grabar en su Estado original
            If cmdGrabar.Text = "&Grabar Mod." Then
                ' After an update only the caption is reset; the boxes keep the saved values and
                ' ds is refetched at the next navigation.
                Me.cmdGrabar.Text = "&Grabar"
            Else
                'Limpio las casillas
                Limpiar()
                'Cargo nuevamente los Datos y me posiciono en el último.
                Me.VerificarDatos()

                ' VerificarDatos showed the first row of the reloaded list; this moves to the last
                ' row and shows it instead.
                Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1

                Me.AsignarDataBinds(ds)

            End If

        End If


    End Sub

    ''' <summary>
    ''' Leaves edit mode without saving. In modify mode only the caption and buttons are restored
    ''' and the boxes keep their contents; in new mode the boxes are cleared and the reloaded list
    ''' is shown from its first row.
    ''' </summary>
    Private Sub Cancelar()

        'Activo la cajas de texto nuevamente
        Me.TextBox2.ReadOnly = False
        'Activo los botones que estan en desactivado (Los que no se pueden utilizar )
        Me.HabilitarBotones()
        'Ubico el foco en el botón Nuevo
        Me.cmdNuevo.Focus()
        Me.CargarDatos = True

        'Pongo el boton Grabar en su Estado original
        If cmdGrabar.Text = "&Grabar Mod." Then
            Me.cmdGrabar.Text = "&Grabar"
        Else
            'Limpio las casillas
            Limpiar()
            'Cargo nuevamente los Datos
            Me.VerificarDatos()
        End If
    End Sub

    Public Sub Eliminar()
        ' Val of an empty box is 0, so after Limpiar nothing can be deleted until navigation or
        ' Buscar puts a code into TextBox1.
        If Val(TextBox1.Text) <> 0 Then
            Dim vmen As New frmMensaje
            vmen.lblMensaje.Text = "Esta seguro de eliminar la Descripcion &" & TextBox3.Text & "?"
            vmen.ShowDialog()

            ' Only an explicit Yes deletes; the dialog is disposed whatever the answer.
            If vmen.DialogResult = Windows.Forms.DialogResult.Yes Then
                If sentEstadoCivil.Eliminar(TextBox1.Text) = True Then
                    Limpiar()
                    CargarDatos = True
                    ' The list is refetched at once, so the display jumps to the first remaining
                    ' row.
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else

                    Mensaje("Registro no fue Eliminado")

                End If
            End If
            vmen.Dispose()
        End If
    End Sub
    Public Sub Primero()
        ' VerificarDatos runs first so any pending reload happens before the position changes; the
        ' record at the new position is then fetched.
        VerificarDatos()
        Me.BindingContext(Me.ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub

    Public Sub Siguiente()
        VerificarDatos()
        ' CurrencyManager keeps Position within the list, so on the last row this leaves the
        ' record unchanged.
        Me.BindingContext(Me.ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub

    Public Sub Anterior()
        VerificarDatos()
        ' On the first row the position stays at 0 and the same record is shown again.
        Me.BindingContext(Me.ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub

    Public Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(Me.ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)

    End Sub

    ''' <summary>
    ''' Opens the search dialog over the CODCivil, NUMCivil and DESCivil columns of EstadoCivil for
    ''' the company. On OK the chosen code goes into TextBox1, so Eliminar can use it, and its row
    ''' is loaded directly; the position in ds is not moved, so the next navigation continues from
    ''' where it was.
    ''' </summary>
    Public Sub Buscar()
        Dim parametro As Parametros
        Dim bus As New BuscarProducto
        Dim fun As New Funcion.Funcion

        bus.Text = "Buscar Estado Civil"
        bus.Cargar_Datos(fun.Buscar("CODCivil", "NUMCivil", "DESCivil", "EstadoCivil", EmpCodigo, 0))
        bus.ShowDialog()
        If bus.DialogResult = Windows.Forms.DialogResult.OK Then
            parametro = bus.ResultadoBusqueda
            Me.TextBox1.Text = parametro.CodBuscar
            AsignarDataBindsBuscar(parametro.CodBuscar)
        End If
        bus.Dispose()
    End Sub


    ''' <summary>
    ''' Binding TextBox1 to ds copies the CODCivil of the current position into its Text, and that
    ''' value is then used to fetch DsMover, whose first row fills the other two boxes. Clearing
    ''' every binding at the end leaves the copied text but detaches the boxes, so typing never
    ''' writes back into ds or DsMover and the next call can bind again.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)


        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox3.DataBindings.Clear()

        Me.TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODCivil"))

        ' The previous DsMover is released before the new lookup result replaces it.
        Me.DsMover.Dispose()
        Me.DsMover.Clear()

        ' Val turns an empty or non-numeric code into 0.
        Me.DsMover = sentEstadoCivil.DsRecorrerDescripcion(Val(Me.TextBox1.Text), EmpCodigo)

        Me.TextBox2.DataBindings.Add(New Binding("Text", Me.DsMover, "Table.NUMCivil"))
        Me.TextBox3.DataBindings.Add(New Binding("Text", Me.DsMover, "Table.DESCivil"))

        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox3.DataBindings.Clear()


    End Sub

    ''' <summary>
    ''' Same lookup as AsignarDataBinds, but the code comes from the search result instead of the
    ''' position in ds.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)

        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox3.DataBindings.Clear()

        Me.DsMover.Dispose()
        Me.DsMover.Clear()

        Me.DsMover = sentEstadoCivil.DsRecorrerDescripcion(Val(parametro_busqueda), EmpCodigo)

        Me.TextBox2.DataBindings.Add(New Binding("Text", Me.DsMover, "Table.NUMCivil"))
        Me.TextBox3.DataBindings.Add(New Binding("Text", Me.DsMover, "Table.DESCivil"))

        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox3.DataBindings.Clear()


    End Sub

    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        ' Up and Down both move to the other editable box, so the arrows simply toggle between the
        ' two fields.
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' The validator gets the buttons, boxes, table and column names; whatever text it returns
        ' is shown, unless it is "0".
        Mensaje(sentFuncion.crear_validated_codigo(Me.cmdGrabar, Me.TextBox2, Me.TextBox3, "CodCivil", "EstadoCivil", "NumCivil", EmpCodigo))
    End Sub

    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        ' The description is always stored in upper case; leaving it empty pulls focus back.
        TextBox3.Text = TextBox3.Text.ToUpper
        If TextBox3.Text.Length = 0 Then
            Mensaje("Descripcion no puede quedar en blanco")
            TextBox3.Focus()
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        Dim keyascii As Short = Asc(e.KeyChar)
        ' Any character outside this list, control characters other than Backspace, Enter and
        ' Space included, is swallowed by setting e.Handled.
        Dim correcto As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(Keys.Back) & Chr(Keys.Enter) & Chr(Keys.Space)

        If InStr(correcto, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            ' Enter moves on to the description instead of inserting anything.
            If keyascii = 13 Then
                TextBox3.Focus()
            End If
        End If
        If keyascii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        Dim keyascii As Short = Asc(e.KeyChar)
        ' Same filter as the code box, with "*" also allowed in descriptions.
        Dim correcto As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" & Chr(Keys.Back) & Chr(Keys.Enter) & Chr(Keys.Space) & "*"
        If InStr(correcto, Chr(keyascii)) = 0 Then
            keyascii = 0
        Else
            If keyascii = 13 Then
                ' Enter goes to Grabar while editing, otherwise back to Nuevo.
                If Me.cmdGrabar.Enabled = True Then
                    Me.cmdGrabar.Focus()
                Else
                    Me.cmdNuevo.Focus()
                End If
            End If

        End If
        If keyascii = 0 Then
            e.Handled = True
        End If

    End Sub

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InformeEstadoCivil()
    End Sub

    ''' <summary>
    ''' Shows the marital statuses (InfEstadoCivil).
    ''' </summary>
    Public Sub InformeEstadoCivil()
        Dim path As String
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        path = objSistema.AppPath(False)
        ' DsBalance.xsd sits beside the program, or one folder up when it runs from a "bin" folder.
        If path.EndsWith("bin") Then path = path.Substring(0, path.Length - 4)
        ' Example: an AppPath of D:\App\bin loses its last four characters, \bin, giving
        ' D:\App\DsBalance.xsd.
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfEstadoCivil
        ' The report is filled from TalnoTec.Informes for the current company and branch, using
        ' the schema path above, and shown in a maximized viewer that does not block this form.
        reporte.SetDataSource(sentInf.InfEstadoCivil(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub
End Class
