' Runs a maintenance form: it paints its background as a diagonal gradient from two color pickers,
' styles and wires its child controls, and switches its buttons between a browse set and an edit
' set. On load it reads the window state, the two colors and a check type from ElriVo.xml beside
' the running assembly, and on close it writes the window state and colors back to the same file.
' color1 and color2 carry the chosen colors from the color pickers to the save step. Detail lines
' are kept in an in-memory table, where Linea and EstadoDetalle decide whether typed values
' overwrite an existing row or append a new one.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Public Class debitos
    Inherits System.Windows.Forms.Form
   
#Region " Codigo generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Also handles Resize. It repaints the gradient and records the current color names, which
    ''' Debitos_Closing later writes to the configuration file.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged, Me.Resize
        Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' If the brush cannot be built or used, the exception is swallowed and the background is left
    ''' unpainted instead of breaking the paint cycle.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim b As Brush
        Try
            b = New LinearGradientBrush(ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(b, Me.ClientRectangle)
        Catch
            'error
        Finally
            ' b stays Nothing when the LinearGradientBrush constructor throws, so this check keeps
            ' Finally from failing.
            If Not b Is Nothing Then
                b.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Forces a full repaint so the gradient is recomputed for the new client size, not just drawn
    ''' into the newly exposed area.
    ''' </summary>
    Private Sub Debitos_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Reads key/value pairs from the add elements under configuration/Usuario. A missing file, a
    ''' missing element, or an add element without a key or value attribute raises an exception
    ''' here, because GetNamedItem returns Nothing for an absent attribute.
    ''' </summary>
    Public Sub Configuraciones()
        Dim CArch As Reflection.Assembly
        Dim Carchivo As String
        Dim Instalacion As String

        CArch = System.Reflection.Assembly.GetExecutingAssembly
        Carchivo = CArch.Location
        Instalacion = Carchivo
        ' Only the folder is kept, so the file is looked up next to the assembly whatever the
        ' current directory is.
        Instalacion = System.IO.Path.GetDirectoryName(Carchivo)

        Dim Archivo As New IO.FileInfo(Instalacion & "\ElriVo.xml")
        Dim conf As XmlNode
        Dim doc As New XmlDocument()
        ' With no resolver, external DTDs or entities referenced by the file are not fetched while
        ' loading.
        doc.XmlResolver = Nothing
        doc.Load(Archivo.FullName)
        For Each conf In doc.Item("configuration").Item("Usuario")

            If conf.Name = "add" Then

                ' Only the exact value "1" maximizes the form. Any other value, including an empty
                ' one, gives a normal window.
                If conf.Attributes.GetNamedItem("key").Value = "Debitos" Then
                    If conf.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If conf.Attributes.GetNamedItem("key").Value = "DebitosColor1" Then
                    ' The stored text must be a color name in the form produced by Color.Name,
                    ' matching what Debitos_Closing saves.
                    TopLeftColor.Color = Color.FromName(conf.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If conf.Attributes.GetNamedItem("key").Value = "DebitosColor2" Then
                    BottomRightColor.Color = Color.FromName(conf.Attributes.GetNamedItem("value").Value.ToString)
                End If

                ' TipoCh is read here but is not written back on close.
                If conf.Attributes.GetNamedItem("key").Value = "TipoCh" Then
                    Tcheque = conf.Attributes.GetNamedItem("value").Value.ToString
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Limpiar runs before VerificarDatos so the grid and fields are reset before any data is
    ''' bound, and HabilitarBotones leaves the form in browse mode.
    ''' </summary>
    Private Sub Debitos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
        CargarDetalle()
        cmdNuevo.Focus()
    End Sub

    ''' <summary>
    ''' Rewrites only the values of keys that already exist in the file. A missing key is not added,
    ''' and the file is saved on every close even when nothing changed.
    ''' </summary>
    Private Sub Debitos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim CArch As Reflection.Assembly
        Dim Carchivo As String
        Dim Instalacion As String

        CArch = System.Reflection.Assembly.GetExecutingAssembly
        Carchivo = CArch.Location
        Instalacion = Carchivo
        Instalacion = System.IO.Path.GetDirectoryName(Carchivo)

        Dim Archivo As New IO.FileInfo(Instalacion & "\ElriVo.xml")
        Dim conf As XmlNode
        Dim doc As New XmlDocument()
        doc.XmlResolver = Nothing
        doc.Load(Archivo.FullName)
        For Each conf In doc.Item("configuration").Item("Usuario")

            If conf.Name = "add" Then
                If conf.Attributes.GetNamedItem("key").Value = "Debitos" Then
                    If WindowState = FormWindowState.Maximized Then
                        conf.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        conf.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If conf.Attributes.GetNamedItem("key").Value = "DebitosColor1" Then
                    ' color1 and color2 hold whatever ColorChanged last stored.
                    conf.Attributes.GetNamedItem("value").Value = color1
                End If
                If conf.Attributes.GetNamedItem("key").Value = "DebitosColor2" Then
                    conf.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        doc.Save(Archivo.FullName)
    End Sub

#End Region
    ''' <summary>
    ''' Attached to controls by AsignarEventos. Pressing Esc (character code 27) closes the form,
    ''' which in turn triggers the settings save in Debitos_Closing.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Visits only the direct children of elControl, with no recursion, so controls nested inside a
    ''' GroupBox or panel keep their own style and get no Esc handler. Matching uses the exact
    ''' runtime class name, so a subclass under another name is skipped. Font sizes are the
    ''' configured sizes plus 0.25 point; for example, TAMANO1 = 8 gives 8.25 pt.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        'para cada control en el formulario
        Dim f As New Funcion.Funcion
        Dim t1 As Single = CType(TAMANO1, Double) + 0.25
        Dim t2 As Single = CType(TAMANO2, Double) + 0.25
        Dim t3 As Single = CType(TAMANO3, Double) + 0.25
        Dim t4 As Single = CType(TAMANO4, Double) + 0.25
        Dim oControl As Control
        For Each oControl In elControl.Controls
            ' Input controls use size t1 and color CONCOLOR1, which Funcion splits into red, green
            ' and blue parts.
            If oControl.GetType.Name = "TextBox" Or oControl.GetType.Name = "RadioButton" Or oControl.GetType.Name = "TxtConta" Or oControl.GetType.Name = "ComboBox" Or oControl.GetType.Name = "TxtMoneda" Or oControl.GetType.Name = "DataGrid" Then
                oControl.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                oControl.ForeColor = Color.FromArgb(f.ColorRed(CONCOLOR1), f.ColorGreen(CONCOLOR1), f.ColorBlue(CONCOLOR1))
            End If

            If oControl.GetType.Name = "Label" Or oControl.GetType.Name = "GroupBox" Then
                oControl.Font = New Font("Microsoft Sans Serif", t2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                oControl.ForeColor = Color.FromArgb(f.ColorRed(CONCOLOR2), f.ColorGreen(CONCOLOR2), f.ColorBlue(CONCOLOR2))
            End If

            If oControl.GetType.Name = "CheckBox" Then
                oControl.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                oControl.ForeColor = Color.FromArgb(f.ColorRed(CONCOLOR4), f.ColorGreen(CONCOLOR4), f.ColorBlue(CONCOLOR4))
            End If

            If oControl.GetType.Name = "Button" Then
                oControl.Font = New Font("Microsoft Sans Serif", t3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                oControl.ForeColor = Color.FromArgb(f.ColorRed(CONCOLOR3), f.ColorGreen(CONCOLOR3), f.ColorBlue(CONCOLOR3))
            End If

            ' Added for every direct child, whatever its type, so Esc works from any focused
            ' control.
            AddHandler oControl.KeyPress, AddressOf Salir

            If oControl.GetType.Name = "TxtConta" Then
                ' Account boxes take the configured FORMATOCUENTA mask and are refreshed so it
                ' shows at once.
                CType(oControl, TextConta.TxtConta).Mask = FORMATOCUENTA
                oControl.Refresh()
            End If
        Next
    End Sub
    Public Sub HabilitarBotones()
        'habilita los botones nuevo y modificar y deshabilita guardar y cancelar
        Me.cmdNuevo.Enabled = True
        Me.cmdModificar.Enabled = True
        ' limpiarDetalle reads cmdGrabar.Enabled to tell browse mode from edit mode, so these
        ' enabled states also steer how detail fields are cleared.
        Me.cmdGrabar.Enabled = False
        Me.cmdCancelar.Enabled = False
        Me.cmdEliminar.Enabled = True
        Me.cmdBuscar.Enabled = True
        Me.cmdPrimero.Enabled = True
        Me.cmdAnterior.Enabled = True
        Me.cmdSiguiente.Enabled = True
        Me.cmdUltimo.Enabled = True
        Me.cmdReporte.Enabled = True
    End Sub

    Public Sub DeshabilitarBotones()
        'deshabilita los botones nuevo y modificar y habilita guardar y cancelar
        Me.cmdNuevo.Enabled = False
        Me.cmdModificar.Enabled = False
        Me.cmdGrabar.Enabled = True
        Me.cmdCancelar.Enabled = True
        Me.cmdEliminar.Enabled = False
        Me.cmdBuscar.Enabled = False
        Me.cmdPrimero.Enabled = False
        Me.cmdAnterior.Enabled = False
        Me.cmdSiguiente.Enabled = False
        Me.cmdUltimo.Enabled = False
        Me.cmdReporte.Enabled = False
    End Sub
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        ' "0" acts as a no-message marker. Any other text is shown in a popup that appears by
        ' itself, fades at speed 25 and hides automatically.
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"  'Asigna Ttulo
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True       ' Se Auto desaparesca
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
    ''' <summary>
    ''' Frames control a with six thin line controls brought to the front. a is late-bound, so it
    ''' must expose Location, Width and Height. For example, a at (100,50), 80 wide: Linea2 runs
    ''' along y = 69 from x = 98, 84 wide; Linea6 runs along y = 25, 64 wide; Linea1 drops from y =
    ''' 25 down to y = 70.
    ''' </summary>
    Public Sub MoverLinea(ByVal a As Object, ByVal Mostrar As Boolean)
        Linea1.BringToFront()
        Linea2.BringToFront()
        Linea3.BringToFront()
        Linea4.BringToFront()
        Linea5.BringToFront()
        Linea6.BringToFront()

        Linea1.Visible = Mostrar
        Linea2.Visible = Mostrar
        Linea3.Visible = Mostrar
        Linea4.Visible = Mostrar
        Linea5.Visible = Mostrar
        Linea6.Visible = Mostrar

        Linea1.SetBounds(a.Location.X - 2, a.Location.Y - 25, 3, 45)
        Linea2.SetBounds(a.Location.X - 2, a.Location.Y + 19, a.Width + 4, 3)
        Linea3.SetBounds(a.Location.X + a.Width - 1, a.Location.Y - 2, 3, a.Height + 2)
        Linea4.SetBounds(a.Location.X + a.Width - 16, a.Location.Y - 2, 15, 3)
        Linea5.SetBounds(a.Location.X + a.Width - 18, a.Location.Y - 25, 3, 25)
        Linea6.SetBounds(a.Location.X - 2, a.Location.Y - 25, a.Width - 16, 3)
    End Sub

    Public Sub VerificarDatos()
        ' Reloads only while the CargarDatos flag is set. The flag is then reset, so later calls
        ' do nothing until something sets it again.
        If CargarDatos = True Then
            ds.Clear()
            ' ds is replaced by the new data set for EmpCodigo and rebound to the form fields.
            ds = sentDebitos.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
    Public Sub Limpiar()
        'Limpia todos los campos de texto
        TextBox1.Visible = False
        TextBox1.Text = ""
        TextBox5.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TxtMoneda1.Text = ""
        TextBox6.Visible = False
        TextBox13.Visible = False
        TextBox20.Visible = False
        TextBox21.Visible = False
        TxtMoneda5.Visible = False
        TextBox14.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox15.Text = ""
        TextBox16.Text = ""
        TextBox20.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        TextBox17.Text = ""
        TextBox18.Text = ""
        TextBox19.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda8.Text = ""
        TxtMoneda9.Text = ""
        Label7.Text = ""
        Label15.Text = ""
        Label16.Text = ""
        Label17.Text = ""
        Label21.Text = ""
        numMoneda = ""

        'Inicializar las variables para manejar el detalle
        DataGrid1.DataSource = Nothing
        DataGrid1.TableStyles.Clear()


        ' Linea = 0 and EstadoDetalle = 0 make the next detail save append a new row instead of
        ' editing one.
        Linea = 0
        EstadoDetalle = 0
        ' UnSelect can fail when no row is current, so the error is ignored.
        Try
            DataGrid1.UnSelect(DataGrid1.CurrentRowIndex)
        Catch ex As Exception
        End Try
        TxtMoneda6.Visible = False
        TxtMoneda7.Visible = False
        TextBox9.Visible = False
    End Sub
    ''' <summary>
    ''' While cmdGrabar is enabled (edit mode), the provider fields and their tags are kept, so the
    ''' next line starts with the same provider. Otherwise they are cleared too.
    ''' </summary>
    Private Sub limpiarDetalle()
        If cmdGrabar.Enabled = False Then
            TextBox17.Text = ""
            TextBox18.Text = ""
            TextBox17.Tag = 0
            TextBox18.Tag = 0
        End If
        TextBox19.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda8.Text = ""
        TextBox22.Text = ""

        'inicializar las variables para manejar el detalle
        Linea = 0
        EstadoDetalle = 0
    End Sub

    ''' <summary>
    ''' Creates a new, empty detail table each time it is called. Every column, amounts included, is
    ''' typed as String.
    ''' </summary>
    Private Sub MakeTable()

        detordenpago = New DataTable("DetOrdenPago")

        Dim column0 As New DataColumn("NumProveedor", GetType(System.String))
        Dim column1 As New DataColumn("CodProveedor", GetType(System.String))
        Dim column2 As New DataColumn("DesProveedor", GetType(System.String))
        Dim column3 As New DataColumn("nrorden", GetType(System.String))
        Dim column4 As New DataColumn("NUMMONEDA", GetType(System.String))
        Dim column5 As New DataColumn("IMPORTEPAGO", GetType(System.String))
        Dim column7 As New DataColumn("importe", GetType(System.String))

        detordenpago.Columns.Add(column0)
        detordenpago.Columns.Add(column1)
        detordenpago.Columns.Add(column2)
        detordenpago.Columns.Add(column3)
        detordenpago.Columns.Add(column4)
        detordenpago.Columns.Add(column5)
        detordenpago.Columns.Add(column7)

    End Sub

    Private Sub MakeDataSetOriginal27072020()

        ' The table is added only once by name. Later calls reuse whichever DetOrdenPago table the
        ' data set already holds.
        If myDataSet.Tables.Contains("DetOrdenPago") = False Then
            myDataSet.Tables.Add(detordenpago)
        End If
        ' EstadoDetalle = 2 means row Linea is being edited. Linea is 1-based, so Linea = 3
        ' overwrites Rows(2).
        If EstadoDetalle = 2 Then
            ' Column lookups by name ignore case here ("desProveedor" finds DesProveedor), because
            ' each name matches only one column.
            detordenpago.Rows(CInt(Linea - 1))("NumProveedor") = TextBox17.Text.Trim
            detordenpago.Rows(CInt(Linea - 1))("desProveedor") = TextBox18.Text.Trim
            detordenpago.Rows(CInt(Linea - 1))("Nrorden") = TextBox19.Text.Trim
            detordenpago.Rows(CInt(Linea - 1))("NUMMONEDA") = TextBox22.Text.Trim
            detordenpago.Rows(CInt(Linea - 1))("IMPORTEPAGO") = TxtMoneda4.Text
            detordenpago.Rows(CInt(Linea - 1))("Importe") = TxtMoneda8.Text
            ' CodProveedor comes from sentFuncion.Validar_Tabla, called with the PROVEEDOR table
            ' and column names, the typed provider number and EmpCodigo.
            detordenpago.Rows(CInt(Linea - 1))("CodProveedor") = sentFuncion.Validar_Tabla("CODPROVEEDOR", "PROVEEDOR", "NUMPROVEEDOR", TextBox17.Text, EmpCodigo)

            ' Resets the edit state so the following save appends.
            Linea = 0
            EstadoDetalle = 0
        Else
            ' Row position counted from 1. With 3 existing rows, linearegistro = 4 and the new row
            ' is filled at index 3.
            Dim linearegistro As Integer = detordenpago.Rows.Count + 1
            Dim nuevarow As DataRow
            nuevarow = detordenpago.NewRow
            detordenpago.Rows.Add(nuevarow)
            detordenpago.Rows(linearegistro - 1)("NumProveedor") = TextBox17.Text.Trim
            detordenpago.Rows(linearegistro - 1)("desProveedor") = TextBox18.Text.Trim
            detordenpago.Rows(linearegistro - 1)("Nrorden") = TextBox19.Text.Trim
            detordenpago.Rows(linearegistro - 1)("NUMMONEDA") = TextBox22.Text.Trim
            detordenpago.Rows(linearegistro - 1)("IMPORTEPAGO") = TxtMoneda4.Text
            detordenpago.Rows(linearegistro - 1)("IMPORTE") = TxtMoneda8.Text
            detordenpago.Rows(linearegistro - 1)("CodProveedor") = sentFuncion.Validar_Tabla("CODPROVEEDOR", "PROVEEDOR", "NUMPROVEEDOR", TextBox17.Text, EmpCodigo)
        End If


    End Sub
End Class
