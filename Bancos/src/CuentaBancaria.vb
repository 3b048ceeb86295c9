Imports System.Drawing.Drawing2D

Public Class CuentaBancaria
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Data layer for bank accounts. DsRecorrerCodigo gives the navigable list,
    ''' DsRecorrerDescripcion gives the detail row of one account, and Insertar, Modificar and
    ''' Eliminar write changes.
    ''' </summary>
    Dim objCuentaBancaria As New SentCuentaBancaria.SentCuentaBancaria
    Dim sentCadena As New Funcion.Cadenas
    Dim sentFuncion As New Funcion.Funcion()
    Dim cnn As New SqlClient.SqlConnection
    Dim ann As New Funcion.Sistema
    ''' <summary>
    ''' While True, the next VerificarDatos call queries the list again. Grabar, Cancelar and
    ''' Eliminar set it after changing data.
    ''' </summary>
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' ds holds the list of accounts in table "Table", and BindingContext tracks the current
    ''' position in it. DsMover holds only the detail row of the account being shown and is replaced
    ''' on each AsignarDataBinds.
    ''' </summary>
    Dim ds As New DataSet
    Dim DsMover As New DataSet
    ''' <summary>
    ''' Filled by the ledger-account searches (Buscar_Cuenta and the '*' key in TxtConta1). The
    ''' value actually saved is TxtConta1.Tag.
    ''' </summary>
    Dim codigo_contable As Long
    Dim CodCuenta As Long
    Dim temp_cuenta As Long
    Dim color1 As String
    Dim color2 As String
    ''' <summary>
    ''' Bank code that TextBox5_Validated resolves from the typed bank number. Insertar and the
    ''' duplicate check in TextBox7_Validated use it. Modificar and Eliminar use TextBox5.Tag
    ''' instead.
    ''' </summary>
    Dim CodigoBanco As Long
    ''' <summary>
    ''' Decimal places used by TxtMoneda1. It starts at the global default and becomes 0 when the
    ''' chosen currency's DECIMALES is 0; TextBox4_Validated restores the default for any other
    ''' currency.
    ''' </summary>
    Dim candecimal As Long = CANDECIMALESIMPORTE

    ''' <summary>
    ''' Repaints with the new colours and records their names for CuentaBancaria_Closing to save.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged

        Me.Refresh()
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub

    ''' <summary>
    ''' Fills the client area with a diagonal gradient between the two pickers' colours. Any drawing
    ''' exception is swallowed, and the brush is disposed in every case.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

        Dim FillBrush As System.Drawing.Brush = Nothing
        Try
            FillBrush = New LinearGradientBrush(Me.ClientRectangle, Me.TopLeftColor.Color, Me.BottomRightColor.Color, LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(FillBrush, Me.ClientRectangle)
        Catch
        Finally
            If Not FillBrush Is Nothing Then FillBrush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' A repaint is needed because the gradient is computed from the current client size.
    ''' </summary>
    Private Sub CuentaBancaria_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads ElriVo.xml beside the assembly. The key CuentaBancaria with value "1" opens the form
    ''' maximised, and any other value opens it normal. CuentaBancariaColor1 and
    ''' CuentaBancariaColor2 set the gradient colours. Any add node missing a key or value attribute
    ''' raises an exception.
    ''' </summary>
    Sub Configuraciones()
        Dim myAssembly As System.Reflection.Assembly
        Dim rutaEnsamblado As String
        Dim directorio As String
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        rutaEnsamblado = myAssembly.Location
        directorio = rutaEnsamblado
        directorio = System.IO.Path.GetDirectoryName(rutaEnsamblado)

        Dim fi As New System.IO.FileInfo(directorio & "\ElriVo.xml")
        Dim doc5 As New Xml.XmlDocument
        doc5.Load(fi.FullName)
        Dim nodes5 As Xml.XmlNode
        For Each nodes5 In doc5("configuration")("Usuario")
            If nodes5.Name = "add" Then
                If nodes5.Attributes.GetNamedItem("key").Value = "CuentaBancaria" Then
                    If nodes5.Attributes.GetNamedItem("value").Value = "1" Then

                        Me.WindowState = FormWindowState.Maximized
                    Else

                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If nodes5.Attributes.GetNamedItem("key").Value = "CuentaBancariaColor1" Then

                    TopLeftColor.Color = System.Drawing.Color.FromName(nodes5.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If nodes5.Attributes.GetNamedItem("key").Value = "CuentaBancariaColor2" Then

                    BottomRightColor.Color = System.Drawing.Color.FromName(nodes5.Attributes.GetNamedItem("value").Value.ToString)

                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Writes the current state back to the same keys: "1" if maximised, otherwise "0" (a minimised
    ''' form saves "0"), plus the two colour names. It then saves the file. Keys not already present
    ''' are not created.
    ''' </summary>
    Private Sub CuentaBancaria_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim myAssembly As System.Reflection.Assembly
        Dim rutaEnsamblado As String
        Dim directorio As String
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        rutaEnsamblado = myAssembly.Location
        directorio = rutaEnsamblado
        directorio = System.IO.Path.GetDirectoryName(rutaEnsamblado)

        Dim fi As New System.IO.FileInfo(directorio & "\ElriVo.xml")
        Dim doc5 As New Xml.XmlDocument
        doc5.Load(fi.FullName)
        Dim nodes5 As Xml.XmlNode
        For Each nodes5 In doc5("configuration")("Usuario")
            If nodes5.Name = "add" Then
                If nodes5.Attributes.GetNamedItem("key").Value = "CuentaBancaria" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        nodes5.Attributes.GetNamedItem("value").Value = "1"
                    Else

                        nodes5.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If nodes5.Attributes.GetNamedItem("key").Value = "CuentaBancariaColor1" Then

                    nodes5.Attributes.GetNamedItem("value").Value = color1
                End If
                If nodes5.Attributes.GetNamedItem("key").Value = "CuentaBancariaColor2" Then
                    nodes5.Attributes.GetNamedItem("value").Value = color2
                End If
            End If

        Next
        doc5.Save(fi.FullName)
    End Sub

    ''' <summary>
    ''' Escape (ASCII 27) in any wired control closes the form.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim tecla As Short
        tecla = Asc(e.KeyChar)
        If tecla = 27 Then Me.Close()
    End Sub

    ''' <summary>
    ''' Walks only the direct children of elControl, choosing font size and colour by the type's
    ''' short name. Sizes are the TAMANO globals plus 0.25 point. CByte raises OverflowException if
    ''' a colour component from the helpers falls outside 0 to 255. Every child, styled or not, gets
    ''' the Escape-to-close handler.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)
        Dim objFunciones As New Funcion.Funcion
        Dim tamanoFuente1 As Single
        Dim tamanoFuente2 As Single
        Dim tamanoFuente3 As Single
        Dim tamanoFuente4 As Single
        tamanoFuente1 = TAMANO1 + 0.25
        tamanoFuente2 = TAMANO2 + 0.25
        tamanoFuente3 = TAMANO3 + 0.25
        tamanoFuente4 = TAMANO4 + 0.25
        Dim otroControl As System.Windows.Forms.Control
        For Each otroControl In elControl.Controls
            If otroControl.GetType.Name = "TextBox" Or otroControl.GetType.Name = "RadioButton" Or otroControl.GetType.Name = "TxtConta" Or otroControl.GetType.Name = "ComboBox" Or otroControl.GetType.Name = "TxtMoneda" Or otroControl.GetType.Name = "DataGrid" Then
                otroControl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanoFuente1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                otroControl.ForeColor = Color.FromArgb(CByte(objFunciones.ColorRed(CONCOLOR1)), CByte(objFunciones.ColorGreen(CONCOLOR1)), CByte(objFunciones.ColorBlue(CONCOLOR1)))
            End If
            If otroControl.GetType.Name = "Label" Or otroControl.GetType.Name = "GroupBox" Then
                otroControl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanoFuente2, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                otroControl.ForeColor = Color.FromArgb(CByte(objFunciones.ColorRed(CONCOLOR2)), CByte(objFunciones.ColorGreen(CONCOLOR2)), CByte(objFunciones.ColorBlue(CONCOLOR2)))
            End If
            If otroControl.GetType.Name = "CheckBox" Then
                otroControl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanoFuente1, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                otroControl.ForeColor = Color.FromArgb(CByte(objFunciones.ColorRed(CONCOLOR4)), CByte(objFunciones.ColorGreen(CONCOLOR4)), CByte(objFunciones.ColorBlue(CONCOLOR4)))
            End If
            If otroControl.GetType.Name = "Button" Then
                otroControl.Font = New System.Drawing.Font("Microsoft Sans Serif", tamanoFuente3, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                otroControl.ForeColor = Color.FromArgb(CByte(objFunciones.ColorRed(CONCOLOR3)), CByte(objFunciones.ColorGreen(CONCOLOR3)), CByte(objFunciones.ColorBlue(CONCOLOR3)))
            End If
            AddHandler otroControl.KeyPress, AddressOf Salir

        Next
    End Sub

    ''' <summary>
    ''' Browse mode. cmdGrabar.Enabled doubles as the edit-mode test in the KeyPress and Validated
    ''' handlers below, so those validations run only between Nuevo or Modificar and Grabar or
    ''' Cancelar.
    ''' </summary>
    Sub HabilitarBotones()

        Me.cmdNuevo.Enabled = True
        Me.cmdModificar.Enabled = True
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

    ''' <summary>
    ''' Edit mode, the inverse of HabilitarBotones.
    ''' </summary>
    Sub DeshabilitarBotones()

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
    '-----------------------------------------------------------------
    ' Mostrar el Mensaje
    '-----------------------------------------------------------------
    Sub Mensaje(ByVal mensaje_desplegar As String)
        ' The string "0" means "nothing to report". The Validated handlers pass the lookup
        ' helper's result straight in, so a "0" result shows no popup. Any other text shows an
        ' auto-hiding popup titled with the program name.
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
    ''' Loads the account list only when CargarDatos is set, binds the current row, then clears the
    ''' flag so navigation does not query again.
    ''' </summary>
    Sub VerificarDatos()

        If CargarDatos = True Then

            ds.Clear()

            ds = objCuentaBancaria.DsRecorrerCodigo(EmpCodigo)

            AsignarDataBinds(ds)

            CargarDatos = False

        End If

    End Sub
    '-----------------------------------------------------------------
    ' Limpia Controles
    '-----------------------------------------------------------------
    Sub Limpiar()
        ' Clears the fields and labels and hides TextBox3. TxtConta1 is reset to an empty mask and
        ' its bindings are dropped, so a stale ledger account cannot survive into a new record.
        Me.TextBox7.Text = ""
        Me.TextBox2.Text = ""
        Me.TxtConta1.Text = ""
        Me.TxtConta1.Tag = 0
        Me.TextBox4.Text = ""
        Me.TextBox5.Text = ""
        Me.TextBox6.Text = ""
        Me.TextBox1.Text = ""
        Me.TextBox3.Visible = False
        Me.TxtMoneda1.Text = ""

        ' Assigning Mask to itself after Reset makes the control re-apply its empty mask.
        Me.TxtConta1.Reset = True
        Me.TxtConta1.Mask = Me.TxtConta1.Mask

        Me.TxtConta1.DataBindings.Clear()
        Me.Label7.Text = ""
        Me.Label12.Text = ""
        Me.Label13.Text = ""
        Me.Label14.Text = ""

    End Sub

    Sub texto()
        ' Sets captions (an asterisk marks a field Grabar requires), command texts and tooltips.
        ' It also gives TxtMoneda1 the current decimal count.
        Me.Label1.Text = "Nº de Cuenta"
        Me.Label2.Text = "Tipo Cuenta*"
        Me.Label3.Text = "Cuenta Contable*"
        Me.Label4.Text = "Moneda*"
        Me.Label5.Text = "Banco*"
        Me.Label6.Text = "Descripción"
        Me.Label8.Text = "Fecha Apertura"
        Me.Label9.Text = "Saldo Minímo"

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

        Me.TxtMoneda1.TxtMonedaDecimales = candecimal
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
    ''' Runs in order: styling and Escape wiring, clearing, captions, saved window state and
    ''' colours, browse mode, then loading and showing the first record.
    ''' </summary>
    Private Sub CuentaBancaria_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
        HabilitarBotones()

        VerificarDatos()

    End Sub

    ''' <summary>
    ''' Whenever the form is activated, briefly focuses the control after the active one among its
    ''' siblings, and skips one more if that control is hidden. It then returns focus to the
    ''' originally active control. Example: with the active control at index 2, index 3 gets focus,
    ''' then the original does. Any exception is swallowed, such as no active control or no next
    ''' sibling.
    ''' </summary>
    Private Sub CuentaBancaria_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Dim pControl As System.Windows.Forms.Control

        Dim pControl1 As System.Windows.Forms.Control

        Dim NombreControl As String
        Dim NumeroControl As Integer

        pControl1 = Me.ActiveControl
        Try

            pControl1.Focus()
            NombreControl = pControl1.Name
            pControl = pControl1.Parent
            NombreControl = pControl.Name

            NumeroControl = pControl.Controls.IndexOf(pControl1) + 1

            pControl = pControl.Controls.Item(NumeroControl)

            If pControl.Visible = False Then
                NumeroControl = pControl.Parent.Controls.IndexOf(pControl) + 1
                pControl = pControl.Parent.Controls.Item(NumeroControl)
            End If

            NombreControl = pControl.Name
            pControl.Focus()
            pControl1.Focus()

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' When validation leaves a button active, the cursor moves to the bank field. Any exception is
    ''' ignored.
    ''' </summary>
    Private Sub CuentaBancaria_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated

        Try
            If Me.ActiveControl.GetType.Name = "Button" Then Me.TextBox5.Select()
        Catch

        End Try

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
        Primero()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        Anterior()
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        Siguiente()
    End Sub

    Private Sub cmdUltimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUltimo.Click
        Ultimo()
    End Sub

    Private Sub cmdBuscar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBuscar.Click
        Buscar()
    End Sub

    '-----------------------------------------------------------------
    ' Modo Nuevo
    '-----------------------------------------------------------------
    Sub Nuevo()
        ' The save caption stays "&Grabar", which makes Grabar insert. Focus starts on the bank
        ' field, the first field in the entry order.
        Try

            DeshabilitarBotones()
            Limpiar()
            TextBox5.Focus()

        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub

    '-----------------------------------------------------------------
    ' Modo Modificación
    '-----------------------------------------------------------------
    Sub Modificar()
        Try
            ' The account number and bank identify the record (the detail query and Eliminar are
            ' keyed on them), so they are locked while editing. The "&Grabar Mod." caption makes
            ' Grabar call Modificar instead of Insertar.
            Me.TextBox7.ReadOnly = True
            Me.TextBox5.ReadOnly = True
            DeshabilitarBotones()
            cmdGrabar.Text = "&Grabar Mod."
            TextBox2.Focus()
        Catch
            Mensaje("Ha ocurrido un error grave!!")

        Finally

        End Try
    End Sub

    '-----------------------------------------------------------------
    ' Grabar
    '-----------------------------------------------------------------
    Sub Grabar()

        ' Required fields are checked in on-screen order. The first blank one shows a message,
        ' takes focus and stops the save with the form still in edit mode.
        If TextBox5.Text.Trim = "" Then
            Mensaje("Debe cargar un Banco")
            TextBox5.Focus()
            Exit Sub
        End If
        If TextBox7.Text.Trim = "" Then
            Mensaje("Debe cargar un numero de cuenta")
            TextBox7.Focus()
            Exit Sub
        End If
        If TextBox2.Text.Trim = "" Then
            Mensaje("Debe cargar un Tipo de Cuenta")
            TextBox2.Focus()
            Exit Sub
        End If
        If TextBox4.Text.Trim = "" Then
            Mensaje("Debe cargar una Moneda")
            TextBox4.Focus()
            Exit Sub
        End If
        If TextBox1.Text.Trim = "" Then
            Mensaje("Debe cargar una Fecha de apertura")
            TextBox1.Focus()
            Exit Sub
        End If
        If TextBox6.Text.Trim = "" Then
            Mensaje("Debe cargar una Descripcion")
            TextBox6.Focus()
            Exit Sub
        End If
        If TxtMoneda1.Text.Trim = "" Then
            Mensaje("Debe cargar una Saldo Minímo")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        ' The caption chooses the operation. A failed insert exits here and stays in edit mode for
        ' correction. A failed modify only reports and still returns to browse mode below.
        If cmdGrabar.Text = "&Grabar" Then
            If objCuentaBancaria.Insertar(TextBox7.Text, Val(TextBox2.Tag), Val(TxtConta1.Tag), Val(TextBox4.Tag), Val(CodigoBanco), TextBox6.Text, CDate(TextBox1.Text), TxtMoneda1.Text, RTrim(Label12.Text), RTrim(Label13.Text), UsuCodigo, EmpCodigo) = True Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                Exit Sub
            End If
        End If
        If cmdGrabar.Text = "&Grabar Mod." Then
            If objCuentaBancaria.Modificar(TextBox7.Text, Val(TextBox2.Tag), Val(TxtConta1.Tag), Val(TextBox4.Tag), Val(TextBox5.Tag), TextBox6.Text, CDate(TextBox1.Text), TxtMoneda1.Text, RTrim(Label12.Text), RTrim(Label13.Text), UsuCodigo, EmpCodigo) = True Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
            End If
        End If
        ' Unlocks the key fields, returns to browse mode and marks the list for reload.
        TextBox7.ReadOnly = False
        Me.TextBox5.ReadOnly = False

        HabilitarBotones()
        cmdNuevo.Focus()
        CargarDatos = True
        ' After a modify only the caption is restored, and the list is reloaded on the next
        ' navigation. After an insert the form reloads at once and moves to the last row of the
        ' refreshed list. Example: a list of 4 rows goes to position 3.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
            AsignarDataBinds(ds)
        End If

    End Sub


    '-----------------------------------------------------------------
    ' Cancelar
    '-----------------------------------------------------------------
    Sub Cancelar()
        ' Leaves edit mode without saving. A cancelled modify only restores the caption and keeps
        ' the displayed values. A cancelled new record clears the form and reloads the list.
        Me.TextBox5.ReadOnly = False

        Me.TextBox7.ReadOnly = False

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

    '-----------------------------------------------------------------
    ' Eliminar
    '-----------------------------------------------------------------
    Sub Eliminar()

        ' Runs only when an account number is shown, and deletes only after the confirmation
        ' dialog returns Yes. On success the form clears, the list is requeried and the current
        ' row is shown again. The dialog is disposed whether or not the user confirmed.
        If TextBox7.Text <> "" Then
            Dim F As New frmMensaje
            F.lblMensaje.Text = "Esta seguro de eliminar el Nro de Cuenta & " & TextBox7.Text & "?"
            F.ShowDialog()
            If F.DialogResult = DialogResult.Yes Then
                If objCuentaBancaria.Eliminar(TextBox7.Text, TextBox5.Tag, RTrim(TextBox7.Text), RTrim(TextBox6.Text), RTrim(Label12.Text), RTrim(Label13.Text), UsuCodigo, EmpCodigo) = True Then
                    Limpiar()
                    CargarDatos = True
                    VerificarDatos()
                    Mensaje("Registro Eliminado")
                Else
                    Mensaje("Registro no fue Eliminado")
                End If
            End If
            F.Dispose()
        End If


    End Sub

    ''' <summary>
    ''' Each navigation command first makes sure ds is loaded, then moves the CurrencyManager for
    ''' "Table" and copies the row to the fields. The manager clamps positions, so Anterior on the
    ''' first row or Siguiente on the last row leaves the position unchanged.
    ''' </summary>
    Sub Primero()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub
    Sub Anterior()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub
    Sub Siguiente()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)

    End Sub
    Sub Ultimo()
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count - 1
        AsignarDataBinds(ds)

    End Sub

    Private Sub Buscar()

        ' The shared search dialog reports its choice through globals: Campo_clave_tablas receives
        ' the bank code and Campo_numero_tablas the account number, with 0 meaning nothing was
        ' chosen.
        MdBuscador.Buscar_Tabla("CUENTABANCARIA C, BANCO B", "C.DESCRIPCION", "C.CODBANCO", "C.NUMCUENTA", "Buscar Cuenta", " C.CODBANCO = B.CODBANCO AND C.CODEMPRESA = ", "", "", "B.DESBANCO", "Banco", "", "", "", "", "", "", "")

        If Campo_clave_tablas = 0 Then
        Else
            ' The bank code must be in TextBox5.Tag before AsignarDataBindsBuscar runs, because
            ' the detail query uses it together with the account number.
            Me.TextBox5.Tag = Campo_clave_tablas
            Me.TextBox7.Text = Campo_numero_tablas
            AsignarDataBindsBuscar(CStr(Campo_numero_tablas))


        End If
    End Sub


    ''' <summary>
    ''' Sets the shared search globals for the MONEDA table before opening the dialog. On OK it
    ''' stores the chosen code in the Tag and shows that code's number and description from the
    ''' lookup helper. Buscar_Banco and Buscar_TipoCuenta follow the same pattern for their tables.
    ''' </summary>
    Sub Buscar_Moneda()
        Dim B As New BuscarProducto
        CodigoBus = "CODMONEDA"
        NumCodigoBus = "NUMMONEDA"
        DescripcionBus = "DESMONEDA"
        NombretablaBus = "MONEDA"

        B.Text = "MONEDA"
        B.ShowDialog()
        If B.DialogResult = DialogResult.OK Then

            Dim PARAMETRO As Parametros
            PARAMETRO = B.ResultadoBusqueda

            Me.TextBox4.Tag = PARAMETRO.CodBuscar
            Me.TextBox4.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", CStr(Me.TextBox4.Tag), EmpCodigo)
            Me.Label7.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", CStr(Me.TextBox4.Tag), EmpCodigo)

        End If
        B.Dispose()
    End Sub

    Sub Buscar_Banco()

        Dim B As New BuscarProducto

        CodigoBus = "CODBANCO"
        NumCodigoBus = "NUMBANCO"
        DescripcionBus = "DESBANCO"
        NombretablaBus = "BANCO"

        B.Text = "BANCO"
        B.ShowDialog()

        If B.DialogResult = DialogResult.OK Then

            Dim PARAMETRO As Parametros
            PARAMETRO = B.ResultadoBusqueda

            Me.TextBox5.Tag = PARAMETRO.CodBuscar
            Me.TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", CStr(Me.TextBox5.Tag), EmpCodigo)
            Me.Label14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", CStr(Me.TextBox5.Tag), EmpCodigo)

        End If
        B.Dispose()
    End Sub

    Sub Buscar_TipoCuenta()
        Dim B As New BuscarProducto
        CodigoBus = "CODTIPOCUENTA"
        NumCodigoBus = "NUMTIPOCUENTA"
        DescripcionBus = "DESTIPOCUENTA"
        NombretablaBus = "TIPOCUENTA"

        B.Text = "TIPOCUENTA"
        B.ShowDialog()
        If B.DialogResult = DialogResult.OK Then

            Dim PARAMETRO As Parametros
            PARAMETRO = B.ResultadoBusqueda

            Me.TextBox2.Tag = PARAMETRO.CodBuscar
            Me.TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCUENTA", "TIPOCUENTA", "CODTIPOCUENTA", CStr(Me.TextBox2.Tag), EmpCodigo)
            Me.Label12.Text = sentFuncion.Descripcion_Tabla("DESTIPOCUENTA", "TIPOCUENTA", "CODTIPOCUENTA", CStr(Me.TextBox2.Tag), EmpCodigo)

        End If
        B.Dispose()
    End Sub

    ''' <summary>
    ''' Loads company-1 ledger accounts into the account search dialog. On OK the chosen code and
    ''' number go to temp_cuenta and codigo_contable, and the number is shown in TxtConta1.
    ''' </summary>
    Sub Buscar_Cuenta()
        Dim B As New BuscarCuenta
        Dim objFunciones As New Funcion.Funcion
        B.Text = "Buscar cuenta contable"
        B.Cargar_Datos(objFunciones.BuscarCuenta(EmpCodigo, 1, "CODPLANCUENTA", "NUMPLANCUENTA", "DESPLANCUENTA", "SUBCUENTA", "PLANCUENTAS", "CODEMPRESA"))
        B.ShowDialog()
        If B.DialogResult = DialogResult.OK Then

            Dim PARAMETRO As Parametros
            PARAMETRO = B.ResultadoBusqueda

            temp_cuenta = Val(PARAMETRO.CodBuscarCuenta)
            codigo_contable = PARAMETRO.NumBuscarCuenta
            TxtConta1.SetText(PARAMETRO.NumBuscarCuenta)


        End If
        B.Dispose()
    End Sub

    ''' <summary>
    ''' Bindings are used as a one-shot copy. Binding TextBox7 and TextBox5.Tag to the current row
    ''' of ds pushes that row's account number and bank code into them at once. Those values drive
    ''' the DsMover detail query, whose first row is then bound into the remaining fields. Every
    ''' binding is then cleared, so the fields hold plain values the user can edit without writing
    ''' back to a dataset.
    ''' </summary>
    Private Sub AsignarDataBinds(ByVal ds As DataSet)

        TxtMoneda1.TxtMonedaDecimales = candecimal

        Me.TextBox7.DataBindings.Clear()
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TxtConta1.DataBindings.Clear()
        Me.TextBox4.DataBindings.Clear()
        Me.TextBox5.DataBindings.Clear()
        Me.TextBox6.DataBindings.Clear()
        Me.TxtMoneda1.DataBindings.Clear()
        Me.Label7.DataBindings.Clear()
        Me.Label12.DataBindings.Clear()
        Me.Label13.DataBindings.Clear()
        Me.Label14.DataBindings.Clear()

        Me.TextBox7.DataBindings.Add(New Binding("Text", ds, "Table.NUMCUENTA"))

        Me.TextBox5.DataBindings.Add(New Binding("Tag", ds, "Table.CODBANCO"))

        ' The previous detail dataset is released before the new query result replaces it.
        Me.DsMover.Dispose()
        Me.DsMover.Clear()

        Me.DsMover = objCuentaBancaria.DsRecorrerDescripcion(TextBox7.Text, TextBox5.Tag, EmpCodigo)

        Me.TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCUENTA"))
        Me.TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCUENTA"))
        Me.Label12.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCUENTA"))
        Me.TxtConta1.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMPLANCUENTA"))
        ' The ledger account's code, which Modificar saves.
        Me.TxtConta1.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODPLANCUENTA"))
        Me.Label13.DataBindings.Add(New Binding("Text", DsMover, "Table.DESPLANCUENTA"))
        Me.TextBox4.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA"))
        Me.TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA"))
        Me.Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        Me.TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        Me.TextBox6.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))
        Me.Label14.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        Me.TextBox1.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAAPERTURA"))
        Me.TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.SALDOMINIMO"))

        ' Decimals are set again before the bound amount is passed to TextoSQL, so the amount uses
        ' the count chosen for this account's currency.
        TxtMoneda1.TxtMonedaDecimales = candecimal
        Me.TxtMoneda1.TextoSQL(Me.TxtMoneda1.Text)
        Me.TxtMoneda1.DataBindings.Clear()
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox7.DataBindings.Clear()
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox4.DataBindings.Clear()
        Me.TextBox5.DataBindings.Clear()
        Me.TextBox6.DataBindings.Clear()
        Me.Label7.DataBindings.Clear()
        Me.Label12.DataBindings.Clear()
        Me.Label13.DataBindings.Clear()
        Me.Label14.DataBindings.Clear()

        ' TxtConta1's bindings are cleared last so the bound account number is still available
        ' here. A Cuenta of 0 means the account has no ledger account and the mask is reset.
        ' Otherwise SetText re-applies the bound number through the control's own formatting.
        If TxtConta1.Cuenta = 0 Then
            TxtConta1.Reset = True
        Else
            TxtConta1.SetText(TxtConta1.Text)
        End If
        TxtConta1.DataBindings.Clear()

    End Sub

    ''' <summary>
    ''' Works like AsignarDataBinds, but the account number comes from the search and the bank code
    ''' from TextBox5.Tag (already set by Buscar), so ds and its position are not used. The bank
    ''' fields are rebound from DsMover, and TextBox7 keeps the text Buscar put there. TxtConta1's
    ''' bindings are not cleared here; they stay until the next AsignarDataBinds or Limpiar.
    ''' </summary>
    Private Sub AsignarDataBindsBuscar(ByVal parametro_busqueda As String)
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox7.DataBindings.Clear()
        Me.TextBox1.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TxtConta1.DataBindings.Clear()

        Me.TextBox4.DataBindings.Clear()
        Me.TextBox5.DataBindings.Clear()

        Me.TextBox6.DataBindings.Clear()
        Me.TxtMoneda1.DataBindings.Clear()
        Me.Label7.DataBindings.Clear()
        Me.Label12.DataBindings.Clear()
        Me.Label13.DataBindings.Clear()
        Me.Label14.DataBindings.Clear()

        Me.DsMover.Dispose()
        Me.DsMover.Clear()

        Me.DsMover = objCuentaBancaria.DsRecorrerDescripcion(parametro_busqueda, TextBox5.Tag, EmpCodigo)

        Me.TextBox2.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODTIPOCUENTA"))
        Me.TextBox2.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMTIPOCUENTA"))
        Me.Label12.DataBindings.Add(New Binding("Text", DsMover, "Table.DESTIPOCUENTA"))
        Me.TxtConta1.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMPLANCUENTA"))
        ' The ledger account's code, which Modificar saves.
        Me.TxtConta1.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODPLANCUENTA"))
        Me.Label13.DataBindings.Add(New Binding("Text", DsMover, "Table.DESPLANCUENTA"))
        Me.TextBox4.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODMONEDA"))
        Me.TextBox4.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMMONEDA"))
        Me.Label7.DataBindings.Add(New Binding("Text", DsMover, "Table.DESMONEDA"))
        Me.TextBox5.DataBindings.Add(New Binding("Tag", DsMover, "Table.CODBANCO"))
        Me.TextBox5.DataBindings.Add(New Binding("Text", DsMover, "Table.NUMBANCO"))
        Me.TextBox6.DataBindings.Add(New Binding("Text", DsMover, "Table.DESCRIPCION"))
        Me.Label14.DataBindings.Add(New Binding("Text", DsMover, "Table.DESBANCO"))
        Me.TextBox1.DataBindings.Add(New Binding("Text", DsMover, "Table.FECHAAPERTURA"))
        Me.TxtMoneda1.DataBindings.Add(New Binding("Text", DsMover, "Table.SALDOMINIMO"))

        Me.TextBox1.DataBindings.Clear()
        Me.TextBox7.DataBindings.Clear()
        Me.TextBox2.DataBindings.Clear()
        Me.TextBox4.DataBindings.Clear()
        Me.TextBox5.DataBindings.Clear()
        Me.TextBox6.DataBindings.Clear()
        Me.TxtMoneda1.DataBindings.Clear()
        Me.Label7.DataBindings.Clear()
        Me.Label12.DataBindings.Clear()
        Me.Label13.DataBindings.Clear()
        Me.Label14.DataBindings.Clear()

        TxtConta1.SetText(TxtConta1.Text)
    End Sub


    ''' <summary>
    ''' Setting tecla to 0 marks a rejected key, and Handled = True then drops it. Example: '%' is
    ''' not in the allowed set, so it never reaches the box. This field alone also allows '-'. Enter
    ''' moves to the account type.
    ''' </summary>
    Private Sub TextBox7_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox7.KeyPress


        Dim tecla As Short
        Dim str As Object
        tecla = Asc(e.KeyChar)
        str = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*-" + Chr(8) + Chr(13) + " "
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then TextBox2.Focus()
        If tecla = 0 Then
            e.Handled = True
        End If

    End Sub


    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short
        Dim str As Object
        tecla = Asc(e.KeyChar)
        str = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" + Chr(8) + Chr(13) + " "
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then TxtConta1.Focus()

        ' '*' (ASCII 42) opens the account-type search instead of being typed. Choosing nothing
        ' clears the code, number and description. Either way tecla becomes 0, so the '*' itself
        ' is discarded.
        If tecla = 42 Then
            MdBuscador.Buscar_Tabla("TIPOCUENTA", "DESTIPOCUENTA", "CODTIPOCUENTA", "NUMTIPOCUENTA", "Buscar Tipo de Cuenta", "", "", "", "", "", "", "", "", "", "", "", "")

            If Campo_clave_tablas = 0 Then
                Me.TextBox2.Tag = 0
                Me.TextBox2.Text = ""
                Me.Label12.Text = ""
            Else
                Me.TextBox2.Tag = Campo_clave_tablas
                Me.TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCUENTA", "TIPOCUENTA", "CODTIPOCUENTA", Campo_clave_tablas, EmpCodigo)
                Me.Label12.Text = sentFuncion.Descripcion_Tabla("DESTIPOCUENTA", "TIPOCUENTA", "CODTIPOCUENTA", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0
        End If

        If tecla = 0 Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' '*' opens the ledger-account search limited to accounts with asentable = 1, and the '*' is
    ''' not typed. Enter moves to the currency field only while editing. No character filter applies
    ''' here.
    ''' </summary>
    Private Sub TxtConta1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtConta1.KeyPress
        Dim tecla As Short
        tecla = Asc(e.KeyChar)

        If tecla = 42 Then

            Dim X As New BuscarCuenta
            Dim objFunciones As New Funcion.Funcion
            X.Text = "Buscar cuenta contable"
            X.CargarConoSinAsentables("  and asentable = 1")
            X.ShowDialog()

            If X.DialogResult = DialogResult.OK Then

                Dim PARAMETRO As Parametros
                PARAMETRO = X.ResultadoBusqueda
                temp_cuenta = Val(PARAMETRO.CodBuscarCuenta)
                codigo_contable = PARAMETRO.NumBuscarCuenta
                TxtConta1.SetText(PARAMETRO.NumBuscarCuenta)


            End If
            X.Dispose()
            e.Handled = True

        End If

        If tecla = 13 Then
            If cmdGrabar.Enabled = True Then
                TextBox4.Focus()
            End If
        End If

        If tecla = 0 Then
            e.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' Same filter and '*' currency search as the account-type box, nested so that rejected keys
    ''' are handled in the first branch. Enter moves to the description.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        Dim tecla As Short
        Dim str As Object
        tecla = Asc(e.KeyChar)
        str = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" + Chr(8) + Chr(13) + " "
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
            e.Handled = True
        Else
            If tecla = 13 Then TextBox6.Focus()
            If tecla = 42 Then
                MdBuscador.Buscar_Tabla("MONEDA", "DESMONEDA", "CODMONEDA", "NUMMONEDA", "Buscar Moneda", "", "", "", "", "", "", "", "", "", "", "", "")

                If Campo_clave_tablas = 0 Then
                    TextBox4.Tag = 0
                    TextBox4.Text = ""
                    Label7.Text = ""
                Else
                    Me.TextBox4.Tag = Campo_clave_tablas
                    Me.TextBox4.Text = sentFuncion.Descripcion_Tabla("NUMMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
                    Me.Label7.Text = sentFuncion.Descripcion_Tabla("DESMONEDA", "MONEDA", "CODMONEDA", Campo_clave_tablas, EmpCodigo)
                End If
                tecla = 0

            End If


            If tecla = 0 Then
                e.Handled = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' '*' opens the bank search. A chosen bank sets the Tag, the bank number and Label14. Choosing
    ''' nothing clears all three.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        Dim tecla As Short
        Dim str As Object
        tecla = Asc(e.KeyChar)
        str = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" + Chr(8) + Chr(13) + " "
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then TextBox7.Focus()
        If tecla = 42 Then
            MdBuscador.Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                Me.TextBox5.Tag = 0
                Me.TextBox5.Text = ""
                Me.Label14.Text = ""
            Else
                Me.TextBox5.Tag = Campo_clave_tablas
                Me.TextBox5.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Me.Label14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0

        End If

        If tecla = 0 Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The description accepts letters, digits, space and a few symbols but not '*', so no search
    ''' is triggered here. Enter moves to the opening date.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        Dim tecla As Short
        Dim str As Object
        tecla = Asc(e.KeyChar)
        str = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" + Chr(8) + Chr(13) + " "
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
        End If
        If tecla = 13 Then TextBox1.Focus()
        If tecla = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Only digits, '/', Backspace and Enter pass. A '/' is appended when the trimmed text already
    ''' has 2 or 5 characters, and KeyPress fires before the typed character is inserted. Example:
    ''' with "15" typed, pressing '0' produces "15/0". Typing '/' yourself at that point skips the
    ''' automatic one.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short
        Dim str As Object
        tecla = Asc(e.KeyChar)
        str = "/0123456789" + Chr(8) + Chr(13)
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
        End If

        If tecla = 13 Then TxtMoneda1.Focus()

        If tecla = 0 Then
            e.Handled = True
        End If

        If tecla <> 8 And tecla <> 0 And tecla <> 13 And e.KeyChar <> "/" And (TextBox1.Text.Trim.Length = 2 Or TextBox1.Text.Trim.Length = 5) Then
            TextBox1.AppendText("/")
        End If

    End Sub

    Private Sub TxtMoneda1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMoneda1.KeyPress
        Dim tecla As Short
        Dim str As Object
        tecla = Asc(e.KeyChar)
        str = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789" + Chr(8) + Chr(13) + " " + "*"
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
        End If

        ' Enter on the last field goes to Grabar while editing, or to Nuevo while browsing.
        If tecla = 13 Then
            If cmdGrabar.Enabled = True Then
                cmdGrabar.Focus()
            Else
                Me.cmdNuevo.Focus()
            End If
        End If


    End Sub


    ''' <summary>
    ''' Up and Down arrows step through the fields in this order: bank, account number, account
    ''' type, ledger account, currency, description, opening date, minimum balance. Down from the
    ''' minimum balance returns to the account number, and Up from the bank goes to the minimum
    ''' balance.
    ''' </summary>
    Private Sub TextBox7_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox5.Focus()
            Case Keys.Down
                TextBox2.Focus()
        End Select
    End Sub


    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox6.Focus()
            Case Keys.Down
                TxtMoneda1.Focus()
        End Select
    End Sub


    Private Sub TextBox2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox7.Focus()
            Case Keys.Down
                TxtConta1.Focus()
        End Select
    End Sub

    Private Sub TxtConta1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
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
                TxtConta1.Focus()
            Case Keys.Down
                TextBox6.Focus()
        End Select
    End Sub


    Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda1.Focus()
            Case Keys.Down
                TextBox7.Focus()
        End Select
    End Sub

    Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox4.Focus()
            Case Keys.Down
                TextBox1.Focus()
        End Select
    End Sub

    Private Sub TxtMoneda1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtMoneda1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox1.Focus()
            Case Keys.Down
                TextBox7.Focus()
        End Select
    End Sub


    ''' <summary>
    ''' A blank account number shows a message and takes focus back. While a new record is being
    ''' entered, the number is uppercased and an existing account with the same number supplies a
    ''' currency. If that currency's DECIMALES is 0, candecimal becomes 0. The duplicate check only
    ''' reports "Codigo ya existe" or "Codigo Nuevo" and does not block saving.
    ''' </summary>
    Private Sub TextBox7_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.Validated
        Dim NumeroCuenta As Long
        Dim decimales As Long


        If RTrim(TextBox7.Text) = "" Then
            Mensaje("Ingrese un Nro de Cuenta")
            TextBox7.Focus()
            Exit Sub
        End If
        If cmdGrabar.Enabled = True Then

            TextBox7.Text = TextBox7.Text.ToUpper
            If cmdGrabar.Text = "&Grabar" Then
                Me.TextBox3.Text = sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox7.Text, EmpCodigo)
                If Me.TextBox3.Text.Trim <> "" Then
                    decimales = Val(sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Me.TextBox3.Text, EmpCodigo))
                    If Val(decimales) = 0 Then
                        candecimal = 0
                    End If
                End If
                ' The extra bank condition is appended to the company argument, so the lookup
                ' matches number, company and the bank resolved in TextBox5_Validated.
                NumeroCuenta = sentFuncion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox7.Text, EmpCodigo & "  and CODBANCO = " & CodigoBanco & "")
                If NumeroCuenta <> 0 Then
                    Mensaje("Codigo ya existe")
                Else
                    Mensaje("Codigo Nuevo")
                End If
            End If
        End If

    End Sub


    Private Sub TextBox2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        If cmdGrabar.Enabled = True Then
            ' The helper resolves the typed account-type number into the Tag and label. Its
            ' returned text becomes the popup, and "0" shows none.
            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox2, Label12, "CODTIPOCUENTA", "TIPOCUENTA", "DESTIPOCUENTA", "NUMTIPOCUENTA", EmpCodigo))
        End If
    End Sub

    ''' <summary>
    ''' A Cuenta of "0" means nothing was entered, so nothing is checked. Otherwise only accounts
    ''' marked asentable = 1 are accepted. A match sets Label13 and the Tag that Grabar saves. A
    ''' miss shows a message and resets the control and Tag to 0.
    ''' </summary>
    Private Sub TxtConta1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtConta1.Validated
        Dim codigo As Long
        If TxtConta1.Cuenta <> "0" Then

            codigo = sentFuncion.Validar_Tabla("CODPLANCUENTA", "PLANCUENTAS", "NUMPLANCUENTA", TxtConta1.Cuenta, EmpCodigo & "  and asentable = 1")

            If codigo <> 0 Then
                Label13.Text = sentFuncion.Descripcion_Tabla("DESPLANCUENTA", "PLANCUENTAS", "CODPLANCUENTA", codigo.ToString, EmpCodigo)
                TxtConta1.Tag = codigo
            Else
                Mensaje("La cuenta contable no existe, ingrese otra")
                TxtConta1.Cuenta = "0"
                TxtConta1.Reset = True
                TxtConta1.Mask = TxtConta1.Mask
                TxtConta1.Tag = 0


            End If
        End If


    End Sub

    ''' <summary>
    ''' Validates the currency, then sets decimals from its DECIMALES column: 0 gives 0 decimals,
    ''' and any other value gives the global default. Example: a currency with DECIMALES 0 makes the
    ''' minimum balance whole numbers only.
    ''' </summary>
    Private Sub TextBox4_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.Validated
        Dim decimales As Long
        If cmdGrabar.Enabled = True Then

            Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox4, Label7, "CODMONEDA", "MONEDA", "DESMONEDA", "NUMMONEDA", EmpCodigo))
            Me.TextBox3.Text = sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", Me.TextBox5.Tag, EmpCodigo)

            decimales = sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", Me.TextBox4.Tag, EmpCodigo)
            If Val(decimales) = 0 Then
                candecimal = 0
            Else
                candecimal = CANDECIMALESIMPORTE
            End If

            TxtMoneda1.TxtMonedaDecimales = candecimal

        End If

    End Sub

    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        If cmdGrabar.Enabled = True Then

            ' The same bank lookup fills both TextBox5.Tag (used by Modificar and Eliminar) and
            ' CodigoBanco (used by Insertar). A result of 0 means the bank number does not exist.
            TextBox5.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox5.Text, EmpCodigo)
            CodigoBanco = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox5.Text, EmpCodigo)
            If CodigoBanco = 0 Then
                Mensaje("Codigo no existe")
            Else
                Label14.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox5.Tag, EmpCodigo)
            End If

        End If

    End Sub


    Private Sub TextBox6_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Validated
        If cmdGrabar.Enabled = True Then
            ' Only warns; Grabar is what refuses a blank description.
            If TextBox6.Text.Length = 0 Then
                Mensaje("La descripción no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If cmdGrabar.Enabled = True Then
            ' In edit mode a blank date becomes the current date and time. A valid date is
            ' rewritten in the system date format through CDate. Anything else shows a message and
            ' refocuses the field.
            If TextBox1.Text.Trim = "" Then
                TextBox1.Text = Now
            Else
                If IsDate(TextBox1.Text) Then
                    TextBox1.Text = CDate(TextBox1.Text)
                Else
                    Mensaje("La fecha introducida no es válida")
                    TextBox1.Focus()
                End If
            End If
        End If
    End Sub


    Private Sub TxtMoneda1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda1.Validated
        If cmdGrabar.Enabled = True Then

            ' Only warns; Grabar refuses a blank minimum balance.
            If TxtMoneda1.Text.Length = 0 Then
                Mensaje(" El Saldo Minímo no puede quedar en blanco....")
            End If
        End If
    End Sub

    Private Sub cmdReporte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReporte.Click
        InformeCuentaBancaria()
    End Sub

    ''' <summary>
    ''' Shows the company's bank accounts (InfCuentaBancaria) with their type, ledger account,
    ''' currency and bank.
    ''' </summary>
    Public Sub InformeCuentaBancaria()
        ' Builds the bank-account report from the schema file, with company and branch, and shows
        ' it maximised in a viewer window that is not modal.
        Dim path As String
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        path = objSistema.AppPath(False)
        ' DsBalance.xsd sits beside the program, or one folder up when it runs from a "bin" folder.
        If path.EndsWith("bin") Then path = path.Substring(0, path.Length - 4)
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfCuentaBancaria
        reporte.SetDataSource(sentInf.InfCuentaBancaria(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub


    ''' <summary>
    ''' The arrow handler actually wired to TxtConta1: Up goes to the account type, Down to the
    ''' currency.
    ''' </summary>
    Private Sub TxtConta1_KeyDown1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtConta1.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox2.Focus()
            Case Keys.Down
                TextBox4.Focus()
        End Select

    End Sub

    Private Sub TxtConta1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtConta1.TextChanged

    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged

    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub TxtMoneda1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtMoneda1.TextChanged

    End Sub

    Private Sub TextBox1_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.ParentChanged

    End Sub

    ''' <summary>
    ''' Entering a blank opening-date field pre-fills today's date in short format.
    ''' </summary>
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        If Me.TextBox1.Text.Trim = "" Then Me.TextBox1.Text = Date.Today.ToShortDateString
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged


    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged

    End Sub

End Class
