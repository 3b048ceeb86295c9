Imports System.Xml
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Drawing2D

''' <summary>
''' What the maintenance screens Moneda, Billetes, Comprobante, Empresa, Banco and Sistemas share:
''' the ten buttons that browse one record at a time as TipoCuenta does (first, previous, next,
''' last, search) and edit it (new, modify, save, cancel, delete), the report button of those that
''' list their records, the gradient background, the window's settings in ElriVo.xml under the
''' screen's own name, the pop-up messages and the fonts and colours of the session. Each screen
''' inherits it and keeps its boxes, its captions and its data calls, in overrides of the hooks
''' below (which do nothing for a screen that names no boxes and no data calls, so the form stays
''' one the designer can show).
''' </summary>
Public Class Mantenimiento
    Protected sentFuncion As New Funcion.Funcion
    Protected CargarDatos As Boolean = True
    Protected ds As New DataSet
    Protected DsMover As New DataSet
    Dim color1 As String
    Dim color2 As String

    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, Me.Resize, BottomRightColor.ColorChanged
        Me.Refresh()
        color1 = Me.TopLeftColor.Color.Name.ToString
        color2 = Me.BottomRightColor.Color.Name.ToString
    End Sub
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
    ''' Window state and colours from ElriVo.xml beside the program, under the screen's name (keys
    ''' Moneda, MonedaColor1, MonedaColor2 for Moneda); "1" opens the window maximized.
    ''' </summary>
    Sub Configuraciones()
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case Me.Name
                        If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                            WindowState = FormWindowState.Maximized
                        Else
                            WindowState = FormWindowState.Normal
                        End If
                    Case Me.Name & "Color1"
                        Me.TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                    Case Me.Name & "Color2"
                        Me.BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End Select
            End If
        Next
    End Sub
    Private Sub Mantenimiento_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case Me.Name
                        If Me.WindowState = FormWindowState.Maximized Then
                            nodo.Attributes.GetNamedItem("value").Value = "1"
                        Else
                            nodo.Attributes.GetNamedItem("value").Value = "0"
                        End If
                    Case Me.Name & "Color1"
                        nodo.Attributes.GetNamedItem("value").Value = color1
                    Case Me.Name & "Color2"
                        nodo.Attributes.GetNamedItem("value").Value = color2
                End Select
            End If
        Next
        documento.Save(archivo.FullName)
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = 27 Then Me.Close()
    End Sub

    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim auxclase As New Funcion.Funcion()
        Dim taMayorControl As Single = TAMANO1 + 0.25
        Dim taMayorControlL As Single = TAMANO2 + 0.25
        Dim taMayorControlB As Single = TAMANO3 + 0.25
        For Each Ctrl As Control In elControl.Controls
            AddHandler Ctrl.KeyPress, AddressOf Salir
            If Ctrl.GetType().Name = "TextBox" Or Ctrl.GetType().Name = "RadioButton" Or Ctrl.GetType().Name = "TxtMoneda" Or Ctrl.GetType().Name = "TxtConta" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControl, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR1)), CByte(auxclase.ColorGreen(CONCOLOR1)), CByte(auxclase.ColorBlue(CONCOLOR1)))
            End If
            If Ctrl.GetType().Name = "Label" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControlL, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR2)), CByte(auxclase.ColorGreen(CONCOLOR2)), CByte(auxclase.ColorBlue(CONCOLOR2)))
            End If
            If Ctrl.GetType().Name = "CheckBox" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControl, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR4)), CByte(auxclase.ColorGreen(CONCOLOR4)), CByte(auxclase.ColorBlue(CONCOLOR4)))
            End If
            If Ctrl.GetType().Name = "Button" Then
                Ctrl.Font = New Drawing.Font("Microsoft Sans Serif", taMayorControlB, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Ctrl.ForeColor = Drawing.Color.FromArgb(CByte(auxclase.ColorRed(CONCOLOR3)), CByte(auxclase.ColorGreen(CONCOLOR3)), CByte(auxclase.ColorBlue(CONCOLOR3)))
            End If
        Next
    End Sub

    Sub HabilitarBotones()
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
    Sub DeshabilitarBotones()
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
    Sub Mensaje(ByVal mensaje_desplegar As String)
        Principal.Mensaje(mensaje_desplegar, WinPopup1)
    End Sub
    Sub VerificarDatos()
        If CargarDatos Then
            ds.Clear()
            ds = Recorrer()
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub

    ''' <summary>The screen's rows, in the order the buttons browse them (a "Table").</summary>
    Protected Overridable Function Recorrer() As DataSet
        Return New DataSet
    End Function
    ''' <summary>
    ''' The boxes of the record, as far as the screen names them here: its key (hidden), its code,
    ''' its description, then any other that Mostrar fills. Nuevo starts at the code; Modificar
    ''' leaves the code as it is (read-only until Grabar or Cancelar end), as the data classes find
    ''' the record by it or keep it, and goes on to the description.
    ''' </summary>
    Protected Overridable Function CajasRegistro() As TextBox()
        Return New TextBox() {}
    End Function
    Private Function Caja(ByVal indice As Integer) As TextBox
        Dim cajas() As TextBox = CajasRegistro()
        If indice < cajas.Length Then Return cajas(indice)
        Return Nothing
    End Function
    ''' <summary>The record of key codigo, its columns in the order of CajasRegistro after the key.</summary>
    Protected Overridable Function Leer(ByVal codigo As Long) As DataSet
        Return New DataSet
    End Function
    ''' <summary>Shows the record of the current row of ds (its key, the first column).</summary>
    Protected Overridable Sub AsignarDataBinds(ByVal ds As DataSet)
        Dim filas As CurrencyManager = CType(BindingContext(ds, "Table"), CurrencyManager)
        If filas.Count > 0 Then Mostrar(CLng(Val(CType(filas.Current, DataRowView)(0))))
    End Sub
    ''' <summary>
    ''' Shows the record of key codigo, as Leer reads it (kept in DsMover), in CajasRegistro; with
    ''' no such record the boxes stay as they are.
    ''' </summary>
    Protected Sub Mostrar(ByVal codigo As Long)
        DsMover.Dispose()
        DsMover = Leer(codigo)
        If DsMover.Tables("Table").Rows.Count = 0 Then Exit Sub
        Dim fila As DataRow = DsMover.Tables("Table").Rows(0)
        Dim cajas() As TextBox = CajasRegistro()
        cajas(0).Text = CStr(codigo)
        For i As Integer = 1 To cajas.Length - 1
            cajas(i).Text = fila.Item(i - 1).ToString
        Next
    End Sub
    Protected Overridable Sub Limpiar()
        For Each caja As TextBox In CajasRegistro()
            caja.Text = ""
        Next
    End Sub
    ''' <summary>Opens the screen's search and shows the record chosen.</summary>
    Protected Overridable Sub Buscar()
    End Sub
    ''' <summary>
    ''' The search of tabla (BuscadoresGrilla, by its columns of description, key and code) under
    ''' the caption titulo; the record chosen is shown.
    ''' </summary>
    Protected Sub Buscar(ByVal tabla As String, ByVal descripcion As String, ByVal clave As String, ByVal codigo As String, ByVal titulo As String)
        Buscar_Tabla(tabla, descripcion, clave, codigo, titulo)
        If Campo_clave_tablas <> 0 Then Mostrar(CLng(Campo_clave_tablas))
    End Sub
    ''' <summary>
    ''' Saves the record shown once Completo lets it: InsertarRegistro a new one, ModificarRegistro
    ''' a modification, as the caption of cmdGrabar tells ("&amp;Grabar", "&amp;Grabar Mod.", as in
    ''' TipoCuenta); says how it went and ends as Grabado. A new record that was not saved empties
    ''' the boxes.
    ''' </summary>
    Protected Overridable Sub Grabar()
        If Not Completo() Then Exit Sub
        If cmdGrabar.Text = "&Grabar" Then
            If InsertarRegistro() Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("Registro no se guardado correctamente")
                Limpiar()
            End If
        End If
        If cmdGrabar.Text = "&Grabar Mod." Then
            If ModificarRegistro() Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If
        Grabado()
    End Sub
    ''' <summary>
    ''' Whether the record may be saved: its code and its description (CajasRegistro) may not be
    ''' blank; the first one that is says so and takes the focus.
    ''' </summary>
    Protected Overridable Function Completo() As Boolean
        Return Lleno(Caja(1), "El Código no puede quedar en blanco") AndAlso Lleno(Caja(2), "La Descripción no puede quedar en blanco")
    End Function
    Protected Function Lleno(ByVal caja As Control, ByVal aviso As String) As Boolean
        If caja Is Nothing OrElse caja.Text.Length > 0 Then Return True
        Mensaje(aviso)
        caja.Focus()
        Return False
    End Function
    ''' <summary>Inserts the record shown; True when it was.</summary>
    Protected Overridable Function InsertarRegistro() As Boolean
        Return False
    End Function
    ''' <summary>Saves the modification of the record shown; True when it was.</summary>
    Protected Overridable Function ModificarRegistro() As Boolean
        Return False
    End Function
    ''' <summary>Deletes the record shown, once confirmed; True when it was.</summary>
    Protected Overridable Function Borrar() As Boolean
        Return False
    End Function
    ''' <summary>Shows the listing of the screen's records (cmdReporte, shown by those that have one).</summary>
    Protected Overridable Sub Informe()
    End Sub

    Protected Overridable Sub texto()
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
    Private Sub Mantenimiento_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        Nuevo()
    End Sub
    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        Modificar()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Cancelar()
    End Sub
    Private Sub cmdEliminar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEliminar.Click
        Eliminar()
    End Sub
    Private Sub cmdPrimero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrimero.Click
        VerificarDatos()
        BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub
    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        VerificarDatos()
        BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub
    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        VerificarDatos()
        BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub
    Private Sub cmdUltimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        VerificarDatos()
        BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)
    End Sub
    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub
    Private Sub cmdReporte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        Informe()
    End Sub

    Protected Overridable Sub Nuevo()
        DeshabilitarBotones()
        Limpiar()
        If Caja(1) IsNot Nothing Then Caja(1).Focus()
    End Sub
    Protected Overridable Sub Modificar()
        If Caja(1) IsNot Nothing Then Caja(1).ReadOnly = True
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        If Caja(2) IsNot Nothing Then Caja(2).Focus()
    End Sub
    ''' <summary>
    ''' The buttons back as they were, and the record shown read again: a modification keeps it,
    ''' anything else empties the boxes. Grabar ends so too, a new record then shown as the last.
    ''' </summary>
    Protected Overridable Sub Cancelar()
        If Caja(1) IsNot Nothing Then Caja(1).ReadOnly = False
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
    ''' <summary>After Grabar saved a record: as Cancelar, a new record then shown as the last.</summary>
    Protected Sub Grabado()
        Dim nuevo As Boolean = cmdGrabar.Text <> "&Grabar Mod."
        Cancelar()
        If nuevo Then
            BindingContext(ds, "Table").Position = BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)
        End If
    End Sub
    ''' <summary>
    ''' Asks pregunta; on Yes deletes the record through Borrar and shows the rows read again.
    ''' </summary>
    Protected Sub ConfirmarEliminar(ByVal pregunta As String)
        Dim FrmMsg As New frmMensaje
        FrmMsg.lblMensaje.Text = pregunta
        FrmMsg.ShowDialog()
        If FrmMsg.DialogResult = Windows.Forms.DialogResult.Yes Then
            If Borrar() = True Then
                Limpiar()
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
    End Sub
    Protected Overridable Sub Eliminar()
    End Sub

End Class
