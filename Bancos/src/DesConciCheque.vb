Imports SentBancos
Imports System.Data.SqlClient
Imports SentAjustes
Imports SentConciCheque
Imports TalnoTec
Imports SentDetallePc

Public Class DesConciCheque
    Private sentdetpc As New DetPc
    Private sentConci As New SentConciCheque.SentConciCheque
    Private sentCadena As New Funcion.Cadenas
    Private sentFuncion As New Funcion.Funcion
    Private cnn As New SqlConnection
    Private ann As New Funcion.Sistema
    Private CargarDatos As Boolean = True
    Private dr As SqlDataReader
    Private ds As New DataSet
    Private DsMover As New DataSet
    Private codigo_contable As Long
    Private temp_cuenta As Long
    Private color1 As String
    Private color2 As String
    Private candecimal As Long = CANDECIMALESIMPORTE
    Private Nombre_Reporte As String
    Private controlActual As String

#Region " DESPLAZAMIENTO DE COLOR EN FORMULARIO "

    ''' <summary>
    ''' Also handles Resize, because the gradient depends on the client size and the whole form must
    ''' repaint.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles BottomRightColor.ColorChanged, TopLeftColor.ColorChanged, Me.Resize
        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Paints a diagonal gradient from TopLeftColor to BottomRightColor instead of the default
    ''' background. LinearGradientBrush throws for a zero-width or zero-height client area, such as
    ''' a minimized form; the empty Catch skips painting then.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim myGradientBrush As Drawing.Brush
        Try
            myGradientBrush = New _
            Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
            TopLeftColor.Color, BottomRightColor.Color, _
            Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(myGradientBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not (myGradientBrush Is Nothing) Then
                myGradientBrush.Dispose()
            End If
        End Try
    End Sub

#End Region

#Region " DESPLAZAMIENTO DEL FORMULARIO "

    Private Sub Debitos_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

#End Region
#Region " CONFIGURAR COLOR DEL FORMULARIO "

    ''' <summary>
    ''' Applies window state and gradient colors from the XML settings file beside the assembly. The
    ''' file must exist with a configuration/Usuario section; otherwise Load or the loop throws.
    ''' Every "add" element needs key and value attributes.
    ''' </summary>
    Public Sub Configuraciones()
        Dim objWrite As System.IO.StreamWriter
        Dim Asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Esta_Ruta As String = Asm.Location

        Dim ruta_app_path As String
        ruta_app_path = Esta_Ruta
        ruta_app_path = IO.Path.GetDirectoryName(Esta_Ruta)

        Dim fileXML As New System.IO.FileInfo(ruta_app_path & ("\ElriVo.xml"))
        Dim xmlDoc As New Xml.XmlDocument
        Dim Nodes As Xml.XmlNode
        xmlDoc.Load(fileXML.FullName)

        For Each Nodes In xmlDoc("configuration")("Usuario")
            If Nodes.Name = "add" Then
                If Nodes.Attributes.GetNamedItem("key").Value = "DesConciCheque" Then
                    If Nodes.Attributes.GetNamedItem("value").Value = "1" Then
                        WindowState = FormWindowState.Maximized
                    Else
                        WindowState = FormWindowState.Normal
                    End If
                End If
                If Nodes.Attributes.GetNamedItem("key").Value = "DesConciChequeColor1" Then
                    ' Color.FromName gives a color with ARGB 0 for an unknown name. Only named
                    ' colors round-trip, because Color.Name of a custom color is its hex ARGB
                    ' value.
                    TopLeftColor.Color = System.Drawing.Color.FromName(Nodes.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If Nodes.Attributes.GetNamedItem("key").Value = "DesConciChequeColor2" Then
                    BottomRightColor.Color = System.Drawing.Color.FromName(Nodes.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub

#End Region
#Region "VARIABLES QUE AYUDAN A EL CONTROL DE MDI"

    ''' <summary>
    ''' All data fields are made read-only; only TextBox17, the reconciliation date, is editable.
    ''' TextBox17 is filled last because Limpiar blanks it and no binding sets it.
    ''' </summary>
    Private Sub ConciCheque_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        TextBox14.ReadOnly = True
        TextBox5.ReadOnly = True
        TextBox2.ReadOnly = True
        TextBox3.ReadOnly = True
        TextBox4.ReadOnly = True
        TextBox15.ReadOnly = True
        TxtMoneda1.ReadOnly = True
        TextBox16.ReadOnly = True
        TextBox7.ReadOnly = True
        TextBox8.ReadOnly = True
        TextBox9.ReadOnly = True
        TextBox10.ReadOnly = True
        TextBox11.ReadOnly = True
        TextBox12.ReadOnly = True
        TxtMoneda2.ReadOnly = True
        TxtMoneda3.ReadOnly = True
        TextBox17.Focus()
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
        TextBox17.Text = Date.Today.ToShortDateString
    End Sub
    ''' <summary>
    ''' Moves focus to the next sibling, skipping at most one hidden sibling, and then back. Leaving
    ''' and re-entering runs the active control's Validated and GotFocus handlers again. So if
    ''' TextBox4, TextBox16 or TextBox17 is active, its GotFocus handler runs again on every
    ''' activation. Any failure, such as no active control or an index past the last sibling, is
    ''' swallowed.
    ''' </summary>
    Private Sub ConciCheque_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Dim tb As Control = Me.ActiveControl
        Try
            tb.Focus()
            Dim sigTb As Control
            Dim sNomBusq As String = tb.Name
            sNomBusq = tb.Parent.Name
            Dim indice As Integer = tb.Parent.Controls.IndexOf(tb) + 1
            sigTb = tb.Parent.Controls(indice)
            If sigTb.Visible = False Then
                indice = tb.Parent.Controls.IndexOf(sigTb) + 1
                sigTb = tb.Parent.Controls(indice)
            End If
            sNomBusq = sigTb.Name
            sigTb.Focus()
            tb.Focus()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' When a button holds focus at validation, focus returns to the bank field.
    ''' </summary>
    Private Sub ConciCheque_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Validated
        Try
            If Me.ActiveControl.GetType().Name = "Button" Then
                TextBox14.Select()
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Writes back window state and colors. color1 and color2 are filled only by ColorChanged,
    ''' which also runs on Resize.
    ''' </summary>
    Private Sub ConciCheque_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim objWrite As System.IO.StreamWriter
        Dim Asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim Esta_Ruta As String = Asm.Location

        Dim ruta_app_path As String
        ruta_app_path = Esta_Ruta
        ruta_app_path = IO.Path.GetDirectoryName(Esta_Ruta)

        Dim fileXML As New System.IO.FileInfo(ruta_app_path & ("\ElriVo.xml"))
        Dim xmlDoc As New Xml.XmlDocument
        Dim Nodes As Xml.XmlNode
        xmlDoc.Load(fileXML.FullName)

        For Each Nodes In xmlDoc("configuration")("Usuario")
            If Nodes.Name = "add" Then
                If Nodes.Attributes.GetNamedItem("key").Value = "DesConciCheque" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        Nodes.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        Nodes.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If Nodes.Attributes.GetNamedItem("key").Value = "DesConciChequeColor1" Then
                    Nodes.Attributes.GetNamedItem("value").Value = color1
                End If
                If Nodes.Attributes.GetNamedItem("key").Value = "DesConciChequeColor2" Then
                    Nodes.Attributes.GetNamedItem("value").Value = color2
                End If
            End If
        Next
        ' Saves the whole file each time the form closes, so every key in it is rewritten.
        xmlDoc.Save(fileXML.FullName)
    End Sub
    ''' <summary>
    ''' 27 is Esc.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        If KeyAscii = 27 Then
            Close()
        End If
    End Sub
    ''' <summary>
    ''' Styles only direct children, matching by short type name. Radio buttons inside GroupBox2 and
    ''' GroupBox3 keep their own font and colors and get no Esc handler. Sizes add 0.25 to the
    ''' configured values, so 8 becomes 8.25.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim func As New Funcion.Funcion
        Dim tamano_titulo As Single = TAMANO1 + 0.25
        Dim tamano_texto As Single = TAMANO2 + 0.25
        Dim tamano_botones As Single = TAMANO3 + 0.25
        Dim tamano_letra As Single = TAMANO4 + 0.25

        For Each ctrl As Control In elControl.Controls
            If ctrl.GetType().Name = "TextBox" Or ctrl.GetType().Name = "RadioButton" Or ctrl.GetType().Name = "TxtConta" Or ctrl.GetType().Name = "ComboBox" Or ctrl.GetType().Name = "TxtMoneda" Or ctrl.GetType().Name = "DataGrid" Then
                ctrl.Font = New Font("Microsoft Sans Serif", tamano_titulo, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0))
                ctrl.ForeColor = System.Drawing.Color.FromArgb(func.ColorRed(CONCOLOR1), func.ColorGreen(CONCOLOR1), func.ColorBlue(CONCOLOR1))
            End If
            If ctrl.GetType().Name = "Label" Or ctrl.GetType().Name = "GroupBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", tamano_texto, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0))
                ctrl.ForeColor = System.Drawing.Color.FromArgb(func.ColorRed(CONCOLOR2), func.ColorGreen(CONCOLOR2), func.ColorBlue(CONCOLOR2))
            End If
            If ctrl.GetType().Name = "CheckBox" Then
                ctrl.Font = New Font("Microsoft Sans Serif", tamano_titulo, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0))
                ctrl.ForeColor = System.Drawing.Color.FromArgb(func.ColorRed(CONCOLOR4), func.ColorGreen(CONCOLOR4), func.ColorBlue(CONCOLOR4))
            End If
            If ctrl.GetType().Name = "Button" Then
                ctrl.Font = New Font("Microsoft Sans Serif", tamano_botones, FontStyle.Regular, GraphicsUnit.Point, System.Convert.ToByte(0))
                ctrl.ForeColor = System.Drawing.Color.FromArgb(func.ColorRed(CONCOLOR3), func.ColorGreen(CONCOLOR3), func.ColorBlue(CONCOLOR3))
            End If
            ' Every direct child closes the form on Esc through Salir.
            AddHandler ctrl.KeyPress, AddressOf Salir
        Next
    End Sub
#End Region
#Region "HABILITAR BOTONES"

    ''' <summary>
    ''' Browse mode. Throughout the form, cmdGrabar.Enabled is the test for editing mode.
    ''' </summary>
    Public Sub HabilitarBotones()
        ' activa botones 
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
    ''' Edit mode: only save and cancel stay available.
    ''' </summary>
    Public Sub DeshabilitarBotones()
        ' desactiva botones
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
    ''' A message of "0" shows nothing, so helpers that return "0" when there is nothing to report
    ''' can be passed straight in.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        If mensaje_desplegar <> "0" Then
            WinPopup1.WinPopupTitulo = "ElriVo"
            WinPopup1.WinPopupMensaje = mensaje_desplegar
            WinPopup1.WinPopupAutoHide = True
            WinPopup1.WinPopupGosthSpeed = 25
            WinPopup1.WinPopupAutoShow = True
            WinPopup1.WinPopupGosth = True
        End If
    End Sub
    ''' <summary>
    ''' Reloads the key list only when CargarDatos is set. Save, cancel and delete set it so the
    ''' next navigation sees fresh data.
    ''' </summary>
    Public Sub VerificarDatos()
        ' si hay datos en el DataReader los muestra
        If CargarDatos Then
            ds.Clear()
            ds = sentConci.DsRecorrerCodigo(EmpCodigo)
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
#End Region
#Region "BOTON NUEVO"
    ''' <summary>
    ''' TextBox1, TextBox6 and TextBox13 stay hidden. They hold the record key, the bank code and
    ''' the currency code used by lookups.
    ''' </summary>
    Public Sub Limpiar()
        ' blanquea los TextBox
        TextBox1.Visible = False
        TextBox1.Text = ""
        TextBox5.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TxtMoneda1.Text = ""
        TextBox6.Visible = False
        TextBox13.Visible = False
        TextBox14.Text = ""
        TextBox7.Text = ""
        TextBox8.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TextBox11.Text = ""
        TextBox15.Text = ""
        TextBox16.Text = ""
        TextBox17.Text = ""
        TextBox12.Text = ""
        TextBox14.Text = ""
        TxtMoneda2.Text = ""
        TxtMoneda3.Text = ""
        Label7.Text = ""
        Label15.Text = ""
        Label16.Text = ""
        Label17.Text = ""
        Label21.Text = ""
    End Sub
    Public Sub texto()
        'textos de variables de campos en la base de datos
        Label1.Text = "Nº de Cuenta"
        Label2.Text = "Tipo de Documento"
        Label3.Text = "NºBoleta/Cheque"
        Label4.Text = "Fecha"
        Label5.Text = "Importe"
        Label6.Text = "Nº de Cédula"
        Label8.Text = "Nombre"
        Label9.Text = "Apellido"
        Label10.Text = "Autorizado"
        Label11.Text = "C.I Autorizado"
        Label12.Text = "Nombre Beneficiario"
        Label13.Text = "Cotización1"
        Label14.Text = "Cotización2"
        Label18.Text = "Banco"
        Label20.Text = "Tipo de Cheque"
        Label22.Text = "Fecha de Vencimiento"
        Label23.Text = "Fecha de Conciliacion"

        '****textos de botones
        cmdNuevo.Text = "&Nuevo"
        cmdModificar.Text = "&Modificar"
        cmdGrabar.Text = "&Grabar"
        cmdCancelar.Text = "&Cancelar"
        cmdEliminar.Text = "&Eliminar"
        cmdBuscar.Text = "&Buscar"
        cmdPrimero.Text = "&Primero"
        cmdAnterior.Text = "&Anterior"
        cmdSiguiente.Text = "&Siguiente"
        cmdUltimo.Text = "&Ultimo"

        '****mensajes con que cuentan los botones
        Tool.SetToolTip(cmdNuevo, "Crea un registro nuevo")
        Tool.SetToolTip(cmdModificar, "Modifica un registro")
        Tool.SetToolTip(cmdGrabar, "Graba los datos introducidos")
        Tool.SetToolTip(cmdCancelar, "Cancela la acción actual")
        Tool.SetToolTip(cmdEliminar, "Elimina un registro")
        Tool.SetToolTip(cmdPrimero, "Se ubica en el primer registro")
        Tool.SetToolTip(cmdAnterior, "Se ubica en el registro anterior al actual")
        Tool.SetToolTip(cmdSiguiente, "Se ubica en el siguiente registro al actual")
        Tool.SetToolTip(cmdUltimo, "Se ubica en el último registro")
        Tool.SetToolTip(cmdBuscar, "Busca registros")
    End Sub
    Private Sub cmdNuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        ' nuevo registro
        Nuevo()
    End Sub
#End Region

#Region "BOTONES DE LA BARRA DE HERRAMIENTAS"
    Private Sub cmdModificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        ' modificar un registro
        If TextBox1.Text.Trim = "" Then Exit Sub
        Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        ' grabar
        If validaciones() Then Grabar()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        ' cancelar
        Cancelar()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        ' eliminar
        Eliminar()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        ' primer registro
        Primero()
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        ' registro anterior con respecto al actual
        Anterior()
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        ' siguiente registro al actual
        Siguiente()
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        ' último registro en la BBDD
        Ultimo()
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        ' buscar
        Buscar()
    End Sub
#End Region
#Region "FUNCIONES ASOCIADAS A LOS BOTONES DE LA BARRA DE HERRAMIENTAS --------------------------------"
    Public Sub Nuevo()
        Try
            'llama las funcion deshabilitar botones, llama a la funcion limpiar de datos 
            ' y hace el enfoque cuando presiona el boton nuevo
            DeshabilitarBotones()
            Limpiar()
            TextBox14.Focus()
        Catch ex As Exception
            'Mensaje y obtencion de la ayuda con el usuario(uso de la aplicacion)
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub
    Public Sub Modificar()
        Try
            ' modificar un registro
            DeshabilitarBotones()
            ' This caption is the modify-mode flag read by Grabar, Cancelar, validaciones and
            ' MonedaCotizacion.
            cmdGrabar.Text = "&Grabar Mod."
            TextBox17.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Sets the conciliado flag sent to DModificar. If the due date (TextBox16) is after the
    ''' document date (TextBox4), type "1" gives 1 and any other type gives 2. Otherwise any type
    ''' other than "1" gives 2, and type "1" stays 0. An empty due date counts as not after the
    ''' document date; otherwise CDate needs both fields to hold dates, or it raises an exception
    ''' that is not caught here.
    ''' </summary>
    Public Sub Grabar()
        Dim conciliado As Integer = 0
        If TextBox16.Text.Trim <> "" AndAlso CDate(TextBox16.Text) > CDate(TextBox4.Text) Then
            If TextBox2.Text = "1" Then
                conciliado = 1
            Else
                conciliado = 2
            End If
        Else
            If TextBox2.Text <> "1" Then
                conciliado = 2
            End If
        End If

        ' The cmdGrabar caption doubles as the mode flag. Only the "&Grabar Mod." caption reaches
        ' DModificar. Grabar, Cancelar, validaciones, MonedaCotizacion and TextBox16_GotFocus all
        ' compare this exact text, so renaming the caption changes every one of them.
        If cmdGrabar.Text = "&Grabar Mod." Then
            ' modificación de un registro
            If sentConci.DModificar(TextBox14.Tag, TextBox1.Text, TextBox5.Text, TextBox3.Text, TextBox2.Tag, TextBox4.Text, TxtMoneda1.Text, _
                                    TextBox7.Text, TextBox8.Text, TextBox9.Text, TextBox10.Text, TextBox11.Text, TextBox12.Text, TxtMoneda2.Text, TxtMoneda3.Text, UsuCodigo, EmpCodigo, TextBox15.Text, TextBox16.Text, conciliado, TextBox17.Text) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If

        TextBox1.ReadOnly = False

        HabilitarBotones()
        cmdNuevo.Focus()
        ' Forces the next VerificarDatos to reload ds from the database.
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)
        End If

    End Sub
    Public Sub Cancelar()
        ' cancela la acción en curso
        'Asignacion de  un valor a una nueva propieda (readonly /)
        TextBox1.ReadOnly = False

        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
        End If
    End Sub
    Public Sub Eliminar()
        ' Val of an empty or non-numeric key is 0, meaning no record is loaded.
        If Val(TextBox1.Text) = 0 Then Exit Sub
        Dim msg As New frmMensaje
        'Eliminacion  de un registro de la base , llamando 
        'al formulario frmMensaje donde li indicamos por donde 
        'rueta debe ir a armar el mensaje de eliminacion
        msg.lblMensaje.Text = "Esta seguro de eliminar el Nro de Boleta/Cheque &" + TextBox3.Text + "?"
        msg.ShowDialog()
        If msg.DialogResult = Windows.Forms.DialogResult.Yes Then
            ' eliminación de un registro c
            If sentConci.Eliminar(TextBox1.Text, EmpCodigo) Then
                Limpiar()
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
        msg.Dispose()
    End Sub
    Public Sub Primero()
        ' muestra el primer registro
        VerificarDatos()
        BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub
    Public Sub Anterior()
        ' muestra el registro anterior al actual
        VerificarDatos()
        ' The CurrencyManager clamps Position, so Anterior on the first row and Siguiente on the
        ' last row stay where they are.
        BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub
    Public Sub Siguiente()
        ' muestra el registro siguiente al actual
        VerificarDatos()
        BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub
    Public Sub Ultimo()
        ' muestra el último registro
        VerificarDatos()
        ' On an empty list Count - 1 is -1, which leaves the manager with no current row.
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub
#End Region
#Region "VALIDACIONES ASOCIADAS AL FORMULARIO PARA PODER REGISTRAR CAMPOS CLAVES"

    Public Function validaciones() As Boolean
        ' valida que el código no esté repetido.
        If TextBox14.Text.Trim = "" Then
            Mensaje("Debe cargar un Banco")
            TextBox14.Focus()
            Return False
        ElseIf TextBox5.Text.Trim = "" Then
            Mensaje("Debe cargar un numero de cuenta")
            TextBox5.Focus()
            Return False
        ElseIf TextBox2.Text.Trim = "" Then
            Mensaje("Debe cargar un Código de TipoDebito")
            TextBox2.Focus()
            Return False
        ElseIf TextBox3.Text.Trim = "" Then
            Mensaje("Debe cargar un numero de Boleta")
            TextBox3.Focus()
            Return False
        ElseIf TextBox4.Text.Trim = "" Then
            Mensaje("Debe cargar una Fecha")
            TextBox4.Focus()
            Return False
        ElseIf TxtMoneda1.Text.Trim = "" Then
            Mensaje("Debe cargar un importe")
            TxtMoneda1.Focus()
            Return False
        ElseIf TextBox12.Text.Trim = "" Then
            Mensaje("Debe cargar un nombre de beneficiario")
            TextBox12.Focus()
            Return False
        ElseIf TxtMoneda2.Text.Trim = "" Then
            Mensaje("Debe cargar Cotización1")
            TxtMoneda2.Focus()
            Return False
        ElseIf TxtMoneda3.Text.Trim = "" Then
            Mensaje("Debe cargar Cotización2")
            TxtMoneda3.Focus()
            Return False
        ElseIf sentFuncion.Validar_Tabla("CODDEBITO", "DEBITOS", "NUMBOLETA", TextBox3.Text, EmpCodigo & "  and CODBANCO = " & CodigoNumerico(TextBox14.Tag) & "" & "  and NUMCUENTA = " & "'" & TextBox5.Text.Replace("'", "''") & "'") <> 0 And cmdGrabar.Text <> "&Grabar Mod." Then
            Mensaje("Ya Comprobante ya Existe..")
            TextBox5.Focus()
            Return False
        Else
            Return True
        End If
    End Function
#End Region
#Region "BUSCADOR"

    ''' <summary>
    ''' Lists only reconciled debits (FECHACONCILIACION not null) of the company. A key of 0 means
    ''' nothing was chosen.
    ''' </summary>
    Private Sub Buscar()
        'Buscador que se usa para ir a buscar numeros, para verificar si existe y llamar a la carga del formulario
        MdBuscador.Buscar_Tabla("DEBITOS", "NUMCUENTA", "CODDEBITO", "CONVERT(VARCHAR(25),NUMBOLETA)", "Buscar Débito", "FECHACONCILIACION IS NOT NULL AND CODEMPRESA = ", "", "", _
        "CONVERT(VARCHAR(10),FECHA,103)", "Fecha", "", "", "", "", "", "", "")
        If MdBuscador.Campo_clave_tablas <> 0 Then
            TextBox1.Text = MdBuscador.Campo_clave_tablas
            AsignarDataBindsBuscar(MdBuscador.Campo_clave_tablas)
        End If
    End Sub
#End Region
#Region "BUSCAR APRETANDO ASTERISCO PARA CADA CASILLA"

    ''' <summary>
    ''' Sets the shared lookup globals before ShowDialog, so they must not change while the dialog
    ''' is open. The bank filter uses the bank code in the Tag.
    ''' </summary>
    Public Sub Buscar_Cuenta()

        Dim buscador As New BuscarProducto
        CodigoBus = "Numcuenta"
        NumCodigoBus = "Numcuenta"
        DescripcionBus = "Descripcion"
        NombretablaBus = "CUENTABANCARIA"
        buscador.sentencia_where = " CODBANCO = " & CodigoNumerico(TextBox14.Tag) & " and CODEMPRESA = "
        buscador.Text = "CUENTABANCARIA"
        buscador.ShowDialog()

        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim buscacodigo As Parametros = buscador.ResultadoBusqueda
            TextBox5.Tag = buscacodigo.CodBuscar
            ' A Tag of 0 means the lookup returned no row.
            If TextBox5.Tag <> 0 Then
                TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Tag & "", EmpCodigo & "")
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Tag & "", EmpCodigo & "")
                ' These follow-up lookups key on the account number just written to TextBox5.Text,
                ' not on the Tag.
                TextBox6.Text = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "")
                Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox6.Text, EmpCodigo & "")
                TextBox13.Text = sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "")
                Label17.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox13.Text, EmpCodigo & "")
            End If
        End If
        buscador.Dispose()
    End Sub
    Public Sub Buscar_TipoDebito()
        Dim buscador As New BuscarProducto
        CodigoBus = "CODTipoDebito"
        NumCodigoBus = "NUMTipoDebito"
        DescripcionBus = "DESTipoDebito"
        NombretablaBus = "TIPODEBITO"
        buscador.Text = "TIPODEBITO"
        buscador.ShowDialog()

        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim buscacodigo As Parametros = buscador.ResultadoBusqueda
            TextBox2.Tag = buscacodigo.CodBuscar
            If TextBox2.Tag <> 0 Then
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", TextBox2.Tag & "", EmpCodigo & "")
                Label15.Text = sentFuncion.Descripcion_Tabla("DESTIPODEBITO", "TIPODEBITO", "CODTIPODEBITO", TextBox2.Tag & "", EmpCodigo & "")
            End If
        End If
        buscador.Dispose()
    End Sub
#End Region
#Region "DATABINDING"

    ''' <summary>
    ''' Binds TextBox1 to the current row of ds, the list of CODDEBITO keys, and uses that key to
    ''' fetch the whole record into DsMover. The bindings are then cleared, so the controls keep
    ''' plain values and edits are never written back into either DataSet. TextBox1 must be bound
    ''' before DsRecorrerDescripcion, because Val(TextBox1.Text) is the key; an empty list gives
    ''' Val("") = 0.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        ' asigna un DataBinding a cada control del formulario, para poder
        ' acceder a los datos del registro actual del DataReader
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox15.DataBindings.Clear()
        TextBox16.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()
        Label21.DataBindings.Clear()

        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODDEBITO"))
        'Asignar datos
        DsMover.Dispose()
        'Optener datos de la base de datos.
        DsMover.Clear()
        DsMover = sentConci.DsRecorrerDescripcion(Val(TextBox1.Text), EmpCodigo)
        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBOLETA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA"))
        'Despliegue por medio de binding, los datos de un archivo de la tabla que es usado para ver la información
        If TextBox4.Text.Trim.Length > 0 Then TextBox4.Text = Global.Funcion.Cadenas.Truncar(TextBox4.Text, 10)
        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPODEBITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPODEBITO"))
        Label15.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPODEBITO"))
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))
        TextBox8.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBRE"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.APELLIDO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.AUTORIZADO"))
        TextBox11.DataBindings.Add(New Binding("Text", DsMover, "Table.CIAUTORIZADO"))
        TextBox12.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBREBENE"))
        TextBox14.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox14.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox15.DataBindings.Add(New Binding("Text", DsMover, "Table.TIPOCHEQUE"))
        TextBox16.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAVENCIMIENTO"))
        ' Converting to Date and back to String drops a midnight time part, leaving the short
        ' date.
        If Trim(TextBox16.Text) <> "" Then TextBox16.Text = CDate(TextBox16.Text)
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))
        Label16.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        Label17.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        Label21.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCHEQUE"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))

        ' TextBox15 and TextBox16 are not in this clearing list. They stay bound to DsMover until
        ' the next call clears them at the top.
        TextBox1.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()
        Label21.DataBindings.Clear()
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)

        ' The report name is looked up only when the document type equals Tcheque. Otherwise it
        ' stays empty, and PrintReport would build a path ending in "\.rpt". The filter adds bank
        ' code and check type to the account number; CodigoNumerico turns a missing or non-numeric
        ' value into 0.
        Nombre_Reporte = ""
        If Tcheque = TextBox2.Text Then
            Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & CodigoNumerico(TextBox14.Tag) & "" & "  and CODTIPOCHEQUE = " & CodigoNumerico(TextBox15.Text) & "")
        End If
    End Sub

    ''' <summary>
    ''' Same loading as AsignarDataBinds, but keyed on the search result instead of the ds row.
    ''' TextBox1 is set by the caller. Label21 is neither cleared nor rebound here, so it keeps the
    ''' text of the previous record, and TextBox16 keeps the raw bound date text.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)
        ' asigna un DataBinding a cada control del formulario, para poder
        ' acceder a los datos del registro actual del DataReader
        TextBox5.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()
        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TextBox15.DataBindings.Clear()
        TextBox16.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()

        DsMover.Dispose()
        DsMover.Clear()
        DsMover = sentConci.DsRecorrerDescripcion(Val(parametro_busqueda), EmpCodigo)

        TextBox3.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBOLETA"))
        TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHA"))
        If TextBox4.Text.Trim.Length > 0 Then TextBox4.Text = Global.Funcion.Cadenas.Truncar(TextBox4.Text, 10)
        TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.IMPORTE"))
        TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPODEBITO"))
        TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPODEBITO"))
        Label15.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPODEBITO"))
        TextBox7.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCEDULA"))
        TextBox8.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBRE"))
        TextBox9.DataBindings.Add(New Binding("Text", DsMover, "Table.APELLIDO"))
        TextBox10.DataBindings.Add(New Binding("Text", DsMover, "Table.AUTORIZADO"))
        TextBox11.DataBindings.Add(New Binding("Text", DsMover, "Table.CIAUTORIZADO"))
        TextBox12.DataBindings.Add(New Binding("Text", DsMover, "Table.NOMBREBENE"))
        TextBox14.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        TextBox14.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        TextBox15.DataBindings.Add(New Binding("Text", DsMover, "Table.TIPOCHEQUE"))
        TextBox16.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAVENCIMIENTO"))
        TxtMoneda2.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION1"))
        TxtMoneda3.DataBindings.Add(New Binding("Text", DsMover, "Table.COTIZACION2"))
        Label16.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        Label17.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMCUENTA"))
        Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
        TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        TxtMoneda3.TextoSQL(TxtMoneda3.Text)

        TextBox1.DataBindings.Clear()
        TextBox5.DataBindings.Clear()
        TextBox2.DataBindings.Clear()
        TextBox3.DataBindings.Clear()
        TextBox4.DataBindings.Clear()

        TextBox7.DataBindings.Clear()
        TextBox8.DataBindings.Clear()
        TextBox9.DataBindings.Clear()
        TextBox10.DataBindings.Clear()
        TextBox11.DataBindings.Clear()
        TextBox12.DataBindings.Clear()
        TextBox14.DataBindings.Clear()
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        Label7.DataBindings.Clear()
        Label15.DataBindings.Clear()
        Label16.DataBindings.Clear()
        Label17.DataBindings.Clear()

        Nombre_Reporte = ""
        If Tcheque = TextBox2.Text Then
            Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & CodigoNumerico(TextBox14.Tag) & "" & "  and CODTIPOCHEQUE = " & CodigoNumerico(TextBox15.Text) & "")
        End If
    End Sub
#End Region

#Region "LLAMADO AL BUSCAR"
    Private Sub TextBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox3.Focus()
            End If
        End If

        ' This test comes after the allowed-character test, so * opens the lookup only when
        ' StringCadena contains "*". Otherwise KeyAscii is already 0 and the lookup never runs.
        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_TipoDebito()
        End If
        If KeyAscii = 0 Then
            e.Handled = True
        End If

    End Sub
    Private Sub TextBox3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox4.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = "/" & "0123456789" & Chr(8) + Chr(13)
        ' Dates accept only digits, "/", backspace and Enter.
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox15.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox2.Focus()
            End If
        End If

        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_Cuenta()
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox7_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox8.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox8_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox8.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox9.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox9_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox9.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox10.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox10_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox10.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox11.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox11_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox12.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox12_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox12.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda2.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtMoneda1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox16.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub TxtMoneda2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda2.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda3.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other KeyPress handlers, this one never sets e.Handled, so characters outside
    ''' StringCadena are not blocked here; only Enter is acted on.
    ''' </summary>
    Private Sub TxtMoneda3_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda3.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                If cmdGrabar.Enabled Then
                    cmdGrabar.Focus()
                Else
                    cmdNuevo.Focus()
                End If
            End If
        End If
    End Sub

#End Region

#Region "LLAMADO AL PRESIONADO DE UNA TECLA DEL FOCUS"

    ' asociamos un nuevo evento KeyDown a nuestros controles 
    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox3.Focus()
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox4.Focus()
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox3.Focus()
            Case Keys.Down
                TextBox15.Focus()
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox14.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox16.Focus()
            Case Keys.Down
                TextBox8.Focus()
        End Select
    End Sub
    Private Sub TextBox8_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
            Case Keys.Down
                TextBox9.Focus()
        End Select
    End Sub
    Private Sub TextBox9_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox8.Focus()
            Case Keys.Down
                TextBox10.Focus()
        End Select
    End Sub
    Private Sub TextBox10_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TextBox11.Focus()
        End Select
    End Sub
    Private Sub TextBox11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox11.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
            Case Keys.Down
                TextBox12.Focus()
        End Select
    End Sub
    Private Sub TextBox12_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox12.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox11.Focus()
            Case Keys.Down
                TxtMoneda2.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox15.Focus()
            Case Keys.Down
                TextBox16.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox12.Focus()
            Case Keys.Down
                TxtMoneda3.Focus()
        End Select
    End Sub
    Private Sub TxtMoneda3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda3.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda2.Focus()
            Case Keys.Down
                TextBox5.Focus()
        End Select
    End Sub
#End Region

#Region "LLAMADO DEL VALIDATED(qV)"

    Private Sub TextBox2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente _
        (cmdGrabar, TextBox2, Label15, "CODTIPODEBITO", "TIPODEBITO", "DESTIPODEBITO", "NUMTIPODEBITO", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Informs only; a repeated number does not block leaving the field.
    ''' </summary>
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        If cmdGrabar.Enabled Then
            If sentFuncion.Validar_Tabla("CODDEBITO", "DEBITOS", "NUMBOLETA", TextBox3.Text, EmpCodigo & "  and CODBANCO = " & CodigoNumerico(TextBox14.Tag) & "" & "  and NUMCUENTA = " & "'" & TextBox5.Text.Replace("'", "''") & "'") <> 0 Then
                Mensaje("Nro. de Boleta ya existe!!")
            Else
                Mensaje("Nro. de Boleta/cheque NUEVA!!")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills an empty document date with today on focus; a loaded record keeps its date.
    ''' </summary>
    Private Sub TextBox4_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.GotFocus

        If TextBox4.Text.Trim = "" Then TextBox4.Text = Date.Today.ToShortDateString
    End Sub
    ''' <summary>
    ''' In edit mode, a non-empty account must resolve to a bank code. A result of 0 shows a message
    ''' and sends focus back, otherwise currency, description and bank labels are refreshed.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        'Busca datos relacionados con el numero de cuenta
        If cmdGrabar.Enabled And TextBox5.Text.Trim <> "" Then
            TextBox6.Text = sentFuncion.Validar_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "")
            If TextBox6.Text = 0 Then
                Mensaje("La Cuenta no coincide con el Banco")
                TextBox5.Focus()
                Exit Sub
            Else
                TextBox13.Text = sentFuncion.Validar_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "")
                Label7.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "")
                Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox6.Text, EmpCodigo & "")
                Label17.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", TextBox13.Text, EmpCodigo & "")
            End If
        End If
    End Sub
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        If cmdGrabar.Enabled Then
            If TextBox7.Text.Length = 0 Then
                Mensaje("El numero de cédula no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TextBox8_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox8.Validated
        If cmdGrabar.Enabled Then
            If TextBox8.Text.Length = 0 Then
                Mensaje("El nombre no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TextBox9_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Validated
        If cmdGrabar.Enabled Then
            If TextBox9.Text.Length = 0 Then
                Mensaje("El apellido no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TextBox10_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.Validated
        If cmdGrabar.Enabled Then
            If TextBox10.Text.Length = 0 Then
                Mensaje("Autorizado no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TextBox11_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox11.Validated
        If cmdGrabar.Enabled Then
            If TextBox11.Text.Length = 0 Then
                Mensaje("CIAutorizado no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TextBox12_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Validated
        If cmdGrabar.Enabled Then
            If TextBox12.Text.Length = 0 Then
                Mensaje("NombreBene no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TxtMoneda1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda1.Validated
        If cmdGrabar.Enabled Then
            If TxtMoneda1.Text.Length = 0 Then
                Mensaje("El importe no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TxtMoneda2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda2.Validated
        If cmdGrabar.Enabled Then
            If TxtMoneda2.Text.Length = 0 Then
                Mensaje("La cotización1 no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub TxtMoneda3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda3.Validated
        If cmdGrabar.Enabled Then
            If TxtMoneda3.Text.Length = 0 Then
                Mensaje("La cotización2 no puede quedar en blanco....")
            End If
        End If
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InformeDebitos()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows the company's debits (InfDebitos), each with its debit type and the user who saved it.
    ''' </summary>
    Public Sub InformeDebitos()
        Dim path As String
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        path = objSistema.AppPath(False)
        ' DsBalance.xsd sits beside the program, or one folder up when it runs from a "bin" folder.
        If path.EndsWith("bin") Then path = path.Substring(0, path.Length - 4)
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfDebitos
        reporte.SetDataSource(sentInf.InfDebitos(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub


#End Region
#Region "COTIZACION,MONEDA Y CHEQUERA"

    ''' <summary>
    ''' Loads the buy and sell rates for the company, the account currency (TextBox13) and the
    ''' document date into the radio button tags, then defaults both rates to Venta. Checking a
    ''' radio button also runs its CheckedChanged handler, which writes the same tag into the field.
    ''' An empty TextBox13 makes CLng throw; the empty Catch skips to Finally.
    ''' </summary>
    Private Sub MonedaCotizacion()
        Try
            Dim dsCotizacion As New DataSet
            dsCotizacion = sentFuncion.Moneda_Cotizacion(EmpCodigo, CLng(TextBox13.Text), TextBox4.Text)
            TxtMoneda3.DataBindings.Clear()
            TxtMoneda2.DataBindings.Clear()
            rbcotizacion1compra.DataBindings.Clear()
            rbcotizacion1venta.DataBindings.Clear()
            rbcotizacion2compra.DataBindings.Clear()
            rbcotizacion2venta.DataBindings.Clear()
            rbcotizacion1compra.DataBindings.Add(New Binding("Tag", dsCotizacion, "Table.Cotizacion1Compra"))
            rbcotizacion1venta.DataBindings.Add(New Binding("Tag", dsCotizacion, "Table.Cotizacion1Venta"))
            rbcotizacion2compra.DataBindings.Add(New Binding("Tag", dsCotizacion, "Table.Cotizacion2Compra"))
            rbcotizacion2venta.DataBindings.Add(New Binding("Tag", dsCotizacion, "Table.Cotizacion2Venta"))
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar" Then
                rbcotizacion1venta.Checked = True
                TxtMoneda2.Text = CStr(rbcotizacion1venta.Tag)
                rbcotizacion2venta.Checked = True
                TxtMoneda3.Text = CStr(rbcotizacion2venta.Tag)
            End If
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar Mod." Then
                rbcotizacion1venta.Checked = True
                rbcotizacion2venta.Checked = True
                TxtMoneda2.Text = CStr(rbcotizacion1venta.Tag)
                TxtMoneda3.Text = CStr(rbcotizacion2venta.Tag)
            End If
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        Catch
        Finally
            If cmdGrabar.Enabled = True And cmdGrabar.Text = "&Grabar" Then
                ' A tag that is Nothing compares equal to 0 here, so a failed load is reported the
                ' same way as a missing rate. Only new-entry mode resets both rates to "0".
                If (rbcotizacion1compra.Tag = 0) Or (rbcotizacion2compra.Tag = 0) Or rbcotizacion1venta.Tag = 0 Or rbcotizacion2venta.Tag = 0 Then
                    Mensaje("No existe una cotización cargada para la fecha " & TextBox4.Text & " , por favor ingrese una")
                    TxtMoneda3.Text = "0"
                    TxtMoneda2.Text = "0"
                    TxtMoneda3.TextoSQL(TxtMoneda3.Text)
                    TxtMoneda2.TextoSQL(TxtMoneda2.Text)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Also fires when the button is unchecked, and does not test Checked. A zero tag leaves the
    ''' rate unchanged.
    ''' </summary>
    Private Sub rbCotizacion1Compra_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbcotizacion1compra.CheckedChanged
        If cmdGrabar.Enabled And rbcotizacion1compra.Tag <> 0 Then
            TxtMoneda2.Text = CStr(rbcotizacion1compra.Tag)
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        End If
    End Sub
    Private Sub rbCotizacion1Venta_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbcotizacion1venta.CheckedChanged
        If cmdGrabar.Enabled And rbcotizacion1venta.Tag <> 0 Then
            TxtMoneda2.Text = CStr(rbcotizacion1venta.Tag)
            TxtMoneda2.TextoSQL(TxtMoneda2.Text)
        End If
    End Sub
    Private Sub rbCotizacion2Compra_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbcotizacion2compra.CheckedChanged
        If cmdGrabar.Enabled And rbcotizacion2compra.Tag <> 0 Then
            TxtMoneda3.Text = CStr(rbcotizacion2compra.Tag)
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        End If
    End Sub
    Private Sub rbCotizacion2Venta_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbcotizacion2venta.CheckedChanged
        If cmdGrabar.Enabled And rbcotizacion2venta.Tag <> 0 Then
            TxtMoneda3.Text = CStr(rbcotizacion2venta.Tag)
            TxtMoneda3.TextoSQL(TxtMoneda3.Text)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' In edit mode an empty date becomes today and a valid one is normalized. An invalid date only
    ''' shows a message and its text stays.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated

        If cmdGrabar.Enabled Then
            If TextBox4.Text.Trim = "" Then
                TextBox4.Text = Now.ToShortDateString
            Else
                If IsDate(TextBox4.Text) Then
                    TextBox4.Text = CDate(TextBox4.Text)
                Else
                    Mensaje("La fecha introducida no es válida")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Up from the first field wraps to the last rate field.
    ''' </summary>
    Private Sub TextBox14_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox14.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda3.Focus()
            Case Keys.Down
                TextBox5.Focus()
        End Select
    End Sub
    Private Sub TextBox14_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox5.Focus()
            End If
        End If

        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_Banco()
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Public Sub Buscar_Banco()
        Dim buscador As New BuscarProducto
        buscador.Text = "BANCOS"
        CodigoBus = "Codbanco"
        NumCodigoBus = "NumBanco"
        DescripcionBus = "Desbanco"
        NombretablaBus = "Banco"
        buscador.ShowDialog()

        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim buscacodigo As Parametros = buscador.ResultadoBusqueda
            TextBox14.Tag = buscacodigo.CodBuscar

            If TextBox14.Tag <> 0 Then
                TextBox14.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", TextBox14.Tag & "", EmpCodigo & "")
                Label16.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox14.Tag & "", EmpCodigo & "")

            End If
        End If
        buscador.Dispose()
    End Sub
    ''' <summary>
    ''' Runs even outside edit mode, replacing the Tag with the code found for the typed bank
    ''' number.
    ''' </summary>
    Private Sub TextBox14_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox14.Validated
        TextBox14.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox14.Text, EmpCodigo & "")
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente _
                   (cmdGrabar, TextBox14, Label16, "CODBANCO", "BANCO", "DESBANCO", "NUMBANCO", EmpCodigo))
    End Sub

    ''' <summary>
    ''' Printing is allowed only when the document type text equals Tcheque, the cheque's debit type
    ''' that the program reads from ElriVo.xml (TipoCh) into Principal.
    ''' </summary>
    Private Sub CmdImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debi.Click
        If Tcheque = TextBox2.Text Then
            ImprimirCheque()
        Else
            Mensaje("El Tipo de documento no es cheque")

            Me.cmdNuevo.Focus()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Prints only after a Yes answer. The printer comes from the workstation detail rows for the
    ''' voucher type of the account's chequebook (as in debitos), IP, company and branch. When
    ''' several rows come back, the last one read wins.
    ''' </summary>
    Private Sub ImprimirCheque()

        Dim msg As New frmMensaje
        msg.lblMensaje.Text = "Desea imprimir este Comprobante"
        msg.ShowDialog()
        If msg.DialogResult = Windows.Forms.DialogResult.Yes Then
            ' impresión de un registro
            nomImpresora = ""
            Try
                dr = sentdetpc.Ultimo(Val(sentFuncion.Descripcion_Tabla("CODCOMPROBANTE", "CHEQUERA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & CodigoNumerico(TextBox14.Tag))), IpMaquina, EmpCodigo, SucCodigo)
                Try
                    While dr.Read()
                        ' CStr of a DBNull value throws. The empty Catch leaves nomImpresora as it
                        ' was, and the Finally block still decides whether to print.
                        nomImpresora = CStr(dr("impresora"))
                    End While
                Catch
                Finally
                    dr.Close()
                    ' With no printer found, the whole form closes after the message, not just the
                    ' print action.
                    If nomImpresora = "" Then
                        Mensaje("No ha seleccionado una impresora")
                        Me.Close()
                    Else
                        PrintReport(nomImpresora, Nombre_Reporte)
                        Mensaje("El Cheque se Impimio Correctamente")
                    End If
                End Try
            Catch
                Mensaje("No ha seleccionado una impresora")
                msg.Dispose()
                Exit Sub
            End Try
        End If
        msg.Dispose()
    End Sub
    'imprimir un reporte 
    Private Sub PrintReport(ByVal printerName As String, ByVal nombreArchivoReporte As String)
        Dim ruta As String
        Dim Asignar As New Funcion.Sistema
        ruta = Asignar.AppPath(False)
        Dim PageMargins As New CrystalDecisions.Shared.PageMargins

        Try
            Dim subCadena As String = ruta.Substring(ruta.Length - 3, 3)
            If subCadena = "bin" Then
                ruta = ruta.Substring(0, ruta.Length - 4)
            End If
        Finally
        End Try

        ruta = ruta + "\" & nombreArchivoReporte & ".rpt"


        Dim rptDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try
        rptDocument.Load(ruta)
        PageMargins = rptDocument.PrintOptions.PageMargins
        ' Crystal Reports page margins are in twips (1440 per inch), so 350 is about 0.24 inch on
        ' every side.
        PageMargins.bottomMargin = 350
        PageMargins.leftMargin = 350
        PageMargins.rightMargin = 350
        PageMargins.topMargin = 350
        rptDocument.PrintOptions.ApplyPageMargins(PageMargins)
        rptDocument.SetDataSource(ImpCheque)
        rptDocument.PrintOptions.PrinterName = printerName
        ' One copy, not collated; start and end page 0 print all pages.
        rptDocument.PrintToPrinter(1, False, 0, 0)
        Finally
            rptDocument.Close()
            rptDocument.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Builds the check data from the DsBalance.xsd schema, using the same "bin" trimming as
    ''' PrintReport. The check is identified by boleta number, bank number text and account number,
    ''' with candecimal decimals for amounts.
    ''' </summary>
    Public Function ImpCheque() As DataSet
        Dim ruta_xsd As String
        Dim Asignar As New Funcion.Sistema
        Dim d As New TalnoTec.Informes
        Dim ver As New VerInformes
        ruta_xsd = Asignar.AppPath(False)
        Try
            Dim subCadena As String = ruta_xsd.Substring(ruta_xsd.Length - 3, 3)
            If subCadena = "bin" Then
                ruta_xsd = ruta_xsd.Substring(0, ruta_xsd.Length - 4)
            End If
        Finally
        End Try
        ruta_xsd = ruta_xsd & "\DsBalance.xsd"
        Return d.ImpCheque(ruta_xsd, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox3.Text, TextBox14.Text, TextBox5.Text, candecimal)
    End Function

    Private Sub TextBox15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox15.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
            Case Keys.Down
                TxtMoneda1.Focus()
        End Select
    End Sub
    Private Sub TextBox15_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox15.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TxtMoneda1.Focus()
            End If
        End If

        If KeyAscii = 42 Then
            KeyAscii = 0
            Buscar_TipoCheque()
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    Private Sub Buscar_TipoCheque()

        Dim buscador As New BuscarProducto
        CodigoBus = "CODTIPOCHEQUE"
        NumCodigoBus = "NUMTIPOCHEQUE"
        DescripcionBus = "DESTIPOCHEQUE"
        NombretablaBus = "TIPOCHEQUE"
        Dim f As New Funcion.Funcion
        buscador.Text = "Buscar Tipo Cheque"
        buscador.ShowDialog()
        If buscador.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim buscacodigo As Parametros = buscador.ResultadoBusqueda
            TextBox15.Tag = buscacodigo.CodBuscar

            If TextBox15.Tag <> 0 Then
                TextBox15.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", TextBox15.Tag & "", EmpCodigo & "")
                Label21.Text = sentFuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", TextBox15.Tag & "", EmpCodigo & "")

            End If

        End If

        buscador.Dispose()
    End Sub
    ''' <summary>
    ''' Here the report lookup filters on TextBox14.Tag, the bank code, as AsignarDataBinds does.
    ''' </summary>
    Private Sub TextBox15_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox15.Validated
        If cmdGrabar.Enabled Then
            Nombre_Reporte = ""
            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente _
        (cmdGrabar, TextBox15, Label21, "CODTIPOCHEQUE", "TIPOCHEQUE", "DESTIPOCHEQUE", "NUMTIPOCHEQUE", EmpCodigo))
            Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", TextBox5.Text, EmpCodigo & "  and CODBANCO = " & CodigoNumerico(TextBox14.Tag) & "  and CODTIPOCHEQUE = " & CodigoNumerico(TextBox15.Text) & "")
            MonedaCotizacion()
        End If
    End Sub
    Private Sub TextBox16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox16.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
            Case Keys.Down
                TextBox7.Focus()
        End Select
    End Sub

    Private Sub TextBox16_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox16.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = StringCadena
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                TextBox7.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Only in new-entry mode: the due date becomes the document date plus 30 days, so the 1st
    ''' gives the 31st in a 31-day month.
    ''' </summary>
    Private Sub TextBox16_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox16.GotFocus

        If Me.cmdGrabar.Text = "&Grabar" AndAlso IsDate(TextBox4.Text) Then
            TextBox16.Text = CDate(TextBox4.Text).AddDays(30D).ToShortDateString
            Dim a As Object = ""
            a = TextBox4.Text
        End If
    End Sub
    ''' <summary>
    ''' Any non-empty text must be a date, or CDate throws.
    ''' </summary>
    Private Sub TextBox16_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox16.Validated
        If Trim(TextBox16.Text) <> "" Then TextBox16.Text = CDate(TextBox16.Text)

    End Sub
    ''' <summary>
    ''' Resets to today on every focus. A typed reconciliation date survives only until the field
    ''' loses and regains focus, including form activation.
    ''' </summary>
    Private Sub TextBox17_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox17.GotFocus
        TextBox17.Text = Date.Today.ToShortDateString
    End Sub
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        ' se controla las teclas presionadas en un TextBox cualquiera
        ' se utiliza la variable Keyascii para controlar los 
        ' caracteres aceptados por el control
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))
        ' los caracteres -si existen- se asocian al evento,
        ' acá hay dos posibilidades; uno limita los datos en como q el usuario 
        ' solamenmte puede ingresar numeros mediente despacio de sus variables
        'ESTE CODIGO ES PARA EL CONTROL DE SI EXISTE UNA TABLA V REFERENCIAL SI
        ' EXISTE NO PERMITE
        ' o filtra los datos ingresados por el usuario.
        Dim a1 As Object = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) + Chr(13) & " "
        If InStr(a1, Chr(KeyAscii)) = 0 Then
            KeyAscii = 0
        Else
            If KeyAscii = 13 Then
                cmdGrabar.Focus()
            End If
        End If

        If KeyAscii = 0 Then
            e.Handled = True
        End If
        ' Auto-inserts the date separators. KeyPress fires before the typed character is inserted,
        ' so keys 1 2 3 4 give "12/34". It is skipped for keys rejected above and for Enter, and
        ' otherwise runs whenever the trimmed length is 2 or 5.
        If KeyAscii <> 0 And KeyAscii <> 13 And KeyAscii <> 8 And e.KeyChar <> "/" And (TextBox17.Text.Trim.Length = 2 Or TextBox17.Text.Trim.Length = 5) Then
            TextBox17.AppendText("/")
        End If

    End Sub
    ''' <summary>
    ''' Returns 0 for Nothing, empty or non-numeric input. " 12 " gives 12 and "12A" gives 0, so the
    ''' result can be joined into a filter as a bare number.
    ''' </summary>
    Private Function CodigoNumerico(ByVal valor As Object) As Long
        Dim numero As Long
        If valor IsNot Nothing AndAlso Long.TryParse(valor.ToString().Trim(), numero) Then Return numero
        Return 0
    End Function
    Private Sub TextBox17_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox17.TextChanged

    End Sub
    Private Sub TxtMoneda1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda1.TextChanged

    End Sub
End Class
