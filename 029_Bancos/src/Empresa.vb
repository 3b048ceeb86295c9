Imports System.Xml
Imports System.ComponentModel
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient

''' <summary>
''' "Empresa": the companies (EMPRESA), browsed one at a time as TipoCuenta browses its types, in
''' the order of Funcion.Empresa (by trade name). No data class keeps this table, so its SQL is
''' here, with parameters.
''' </summary>
Public Class Empresa
    Dim sentFuncion As New Funcion.Funcion
    Dim CargarDatos As Boolean = True
    Dim ds As New DataSet
    Dim DsMover As New DataSet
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
    ''' Window state and colours from ElriVo.xml beside the program (keys Empresa, EmpresaColor1,
    ''' EmpresaColor2); "1" opens the window maximized.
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
                    Case "Empresa"
                        If nodo.Attributes.GetNamedItem("value").Value = "1" Then
                            WindowState = FormWindowState.Maximized
                        Else
                            WindowState = FormWindowState.Normal
                        End If
                    Case "EmpresaColor1"
                        Me.TopLeftColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                    Case "EmpresaColor2"
                        Me.BottomRightColor.Color = Color.FromName(nodo.Attributes.GetNamedItem("value").Value.ToString)
                End Select
            End If
        Next
    End Sub
    Private Sub Empresa_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim AsamPaths As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim archivo As New System.IO.FileInfo(AsamPaths & "\ElriVo.xml")
        Dim documento As New System.Xml.XmlDocument
        documento.Load(archivo.FullName)
        Dim nodo As Xml.XmlNode
        For Each nodo In documento.Item("configuration").Item("Usuario")
            If nodo.Name = "add" Then
                Select Case nodo.Attributes.GetNamedItem("key").Value
                    Case "Empresa"
                        If Me.WindowState = FormWindowState.Maximized Then
                            nodo.Attributes.GetNamedItem("value").Value = "1"
                        Else
                            nodo.Attributes.GetNamedItem("value").Value = "0"
                        End If
                    Case "EmpresaColor1"
                        nodo.Attributes.GetNamedItem("value").Value = color1
                    Case "EmpresaColor2"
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
            If Ctrl.GetType().Name = "TextBox" Or Ctrl.GetType().Name = "RadioButton" Then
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
    End Sub
    Sub Mensaje(ByVal mensaje_desplegar As String)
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
    ''' The boxes of TextBox2 to TextBox10, in the order of the columns they show.
    ''' </summary>
    Private Function Cajas() As TextBox()
        Return New TextBox() {TextBox2, TextBox3, TextBox4, TextBox5, TextBox6, TextBox7, TextBox8, TextBox9, TextBox10}
    End Function
    Private ReadOnly columnas() As String = {"NOMFANTASIA", "DESEMPRESA", "NOMCONTRIBUYENTE", "RUCCONTRIBUYENTE", "NOMREPRESENTANTE", "RUCREPRESENTANTE", "DIRECCION", "TELEFONO", "EMAIL"}

    Sub VerificarDatos()
        If CargarDatos Then
            ds.Clear()
            ds = sentFuncion.Empresa()
            AsignarDataBinds(ds)
            CargarDatos = False
        End If
    End Sub
    Sub Limpiar()
        TextBox1.Text = ""
        For Each caja As TextBox In Cajas()
            caja.Text = ""
        Next
        ' The code is given by Grabar, never typed.
        TextBox1.ReadOnly = True
        TextBox2.TabIndex = 1
    End Sub
    Sub texto()
        Label1.Text = "Código"
        Label2.Text = "Nombre de Fantasía"
        Label3.Text = "Descripción"
        Label4.Text = "Contribuyente"
        Label5.Text = "RUC"
        Label6.Text = "Representante"
        Label7.Text = "RUC Representante"
        Label8.Text = "Dirección"
        Label9.Text = "Teléfono"
        Label10.Text = "E-mail"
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
    Private Sub Empresa_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()
        VerificarDatos()
    End Sub

    Private Sub cmdNuevo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNuevo.Click
        DeshabilitarBotones()
        Limpiar()
        TextBox2.Focus()
    End Sub
    Private Sub cmdModificar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdModificar.Click
        DeshabilitarBotones()
        cmdGrabar.Text = "&Grabar Mod."
        TextBox2.Focus()
    End Sub
    Private Sub cmdGrabar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Grabar()
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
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
    ''' <summary>
    ''' The search lists every company: the condition ends, as the search expects, in the value it
    ''' appends (the session's company), and keeps all rows.
    ''' </summary>
    Private Sub cmdBuscar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar_Tabla("EMPRESA", "NOMFANTASIA", "CODEMPRESA", "CODEMPRESA", "Buscar Empresa", "CODEMPRESA IS NOT NULL OR CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
        If Campo_clave_tablas <> 0 Then
            AsignarDataBindsBuscar(CLng(Campo_clave_tablas))
        End If
    End Sub

    ''' <summary>
    ''' As in TipoCuenta, the caption of cmdGrabar tells an insert ("&amp;Grabar") from a
    ''' modification ("&amp;Grabar Mod."). A new company takes the next code after the highest.
    ''' </summary>
    Sub Grabar()
        If TextBox2.Text.Trim.Length = 0 Then
            Mensaje("El Nombre no puede quedar en blanco")
            TextBox2.Focus()
            Exit Sub
        End If
        Dim codigo As Long
        If cmdGrabar.Text = "&Grabar" Then
            codigo = Insertar()
            If codigo <> 0 Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("Registro no se guardado correctamente")
            End If
        Else
            codigo = CLng(Val(TextBox1.Text))
            If Modificar(codigo) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If
        HabilitarBotones()
        cmdNuevo.Focus()
        cmdGrabar.Text = "&Grabar"
        CargarDatos = True
        VerificarDatos()
        If codigo <> 0 Then AsignarDataBindsBuscar(codigo)
    End Sub
    Sub Eliminar()
        If Val(TextBox1.Text) <> 0 Then
            Dim FrmMsg As New frmMensaje
            FrmMsg.lblMensaje.Text = "Esta seguro de eliminar la Empresa " & TextBox2.Text & "?"
            FrmMsg.ShowDialog()
            If FrmMsg.DialogResult = Windows.Forms.DialogResult.Yes Then
                If Borrar(CLng(TextBox1.Text)) Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the company of the current row of ds (its CODIGO, as Funcion.Empresa names it).
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)
        TextBox1.DataBindings.Clear()
        TextBox1.DataBindings.Add(New Binding("Text", ds, "Table.CODIGO"))
        TextBox1.DataBindings.Clear()
        AsignarDataBindsBuscar(CLng(Val(TextBox1.Text)))
    End Sub
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As Long)
        DsMover.Dispose()
        DsMover.Clear()
        DsMover = DsRecorrerDescripcion(parametro_busqueda)
        Dim cajas() As TextBox = Me.Cajas()
        If DsMover.Tables("Table").Rows.Count = 0 Then Exit Sub
        Dim fila As DataRow = DsMover.Tables("Table").Rows(0)
        TextBox1.Text = fila.Item("CODEMPRESA").ToString
        For i As Integer = 0 To cajas.Length - 1
            cajas(i).Text = fila.Item(columnas(i)).ToString
        Next
    End Sub

    Private Function DsRecorrerDescripcion(ByVal codigo_empresa As Long) As DataSet
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        Dim sql As String = "SELECT CODEMPRESA, RTRIM(NOMFANTASIA) AS NOMFANTASIA, RTRIM(DESEMPRESA) AS DESEMPRESA, " &
                            "RTRIM(NOMCONTRIBUYENTE) AS NOMCONTRIBUYENTE, RTRIM(RUCCONTRIBUYENTE) AS RUCCONTRIBUYENTE, " &
                            "RTRIM(NOMREPRESENTANTE) AS NOMREPRESENTANTE, RTRIM(RUCREPRESENTANTE) AS RUCREPRESENTANTE, " &
                            "RTRIM(DIRECCION) AS DIRECCION, RTRIM(TELEFONO) AS TELEFONO, RTRIM(EMAIL) AS EMAIL " &
                            "FROM EMPRESA WHERE CODEMPRESA = @CODEMPRESA"
        Dim da As New SqlDataAdapter(sql, cnn)
        da.SelectCommand.Parameters.AddWithValue("@CODEMPRESA", codigo_empresa)
        Dim ds As New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' The boxes' values as the parameters @NOMFANTASIA ... @EMAIL of cmd.
    ''' </summary>
    Private Sub AsignarParametros(ByVal cmd As SqlCommand)
        Dim cajas() As TextBox = Me.Cajas()
        For i As Integer = 0 To cajas.Length - 1
            cmd.Parameters.AddWithValue("@" & columnas(i), cajas(i).Text.Trim)
        Next
    End Sub
    ''' <summary>
    ''' Inserts the company under the next code; gives that code, or 0 when it could not.
    ''' </summary>
    Private Function Insertar() As Long
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        Try
            Dim codigo As Long = sentFuncion.Maximo("CODEMPRESA", "EMPRESA") + 1
            Dim cmd As New SqlCommand("INSERT INTO EMPRESA (CODEMPRESA, NOMFANTASIA, DESEMPRESA, NOMCONTRIBUYENTE, RUCCONTRIBUYENTE, NOMREPRESENTANTE, RUCREPRESENTANTE, DIRECCION, TELEFONO, EMAIL) " &
                                      "VALUES (@CODEMPRESA, @NOMFANTASIA, @DESEMPRESA, @NOMCONTRIBUYENTE, @RUCCONTRIBUYENTE, @NOMREPRESENTANTE, @RUCREPRESENTANTE, @DIRECCION, @TELEFONO, @EMAIL)", cnn)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codigo)
            AsignarParametros(cmd)
            cmd.ExecuteNonQuery()
            Return codigo
        Catch ex As Exception
            Return 0
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    Private Function Modificar(ByVal codigo_empresa As Long) As Boolean
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        Try
            Dim cmd As New SqlCommand("UPDATE EMPRESA SET NOMFANTASIA = @NOMFANTASIA, DESEMPRESA = @DESEMPRESA, NOMCONTRIBUYENTE = @NOMCONTRIBUYENTE, " &
                                      "RUCCONTRIBUYENTE = @RUCCONTRIBUYENTE, NOMREPRESENTANTE = @NOMREPRESENTANTE, RUCREPRESENTANTE = @RUCREPRESENTANTE, " &
                                      "DIRECCION = @DIRECCION, TELEFONO = @TELEFONO, EMAIL = @EMAIL WHERE CODEMPRESA = @CODEMPRESA", cnn)
            AsignarParametros(cmd)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codigo_empresa)
            Return cmd.ExecuteNonQuery() > 0
        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function
    Private Function Borrar(ByVal codigo_empresa As Long) As Boolean
        Dim ser As New BD.ABD
        Dim cnn As SqlConnection = ser.Abrir
        Try
            Dim cmd As New SqlCommand("DELETE FROM EMPRESA WHERE CODEMPRESA = @CODEMPRESA", cnn)
            cmd.Parameters.AddWithValue("@CODEMPRESA", codigo_empresa)
            Return cmd.ExecuteNonQuery() > 0
        Catch ex As Exception
            Return False
        Finally
            ser.Cerrar(cnn)
        End Try
    End Function

End Class
