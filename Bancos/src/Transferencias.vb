Imports System.Reflection
Imports System.Xml
Imports System.IO


Partial Public Class Transferencia
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the Color.Name of TopLeftColor as of the last ColorChanged event; _Closing writes it
    ''' back to the "&lt;form name&gt;Color1" key of ElriVo.xml.
    ''' </summary>
    Dim color1 As String
    ''' <summary>
    ''' Same as color1, but for BottomRightColor and the "&lt;form name&gt;Color2" key.
    ''' </summary>
    Dim color2 As String
    ''' <summary>
    ''' Navigation (Primero, Anterior, Siguiente, Ultimo) resets this to 0 before moving.
    ''' </summary>
    Dim EstadoDetalle As Integer
    ''' <summary>
    ''' The two pickers' colors are the corners of the diagonal gradient that OnPaintBackground
    ''' draws. TopLeftColor is the start and BottomRightColor the end.
    ''' </summary>
    Friend WithEvents TopLeftColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents BottomRightColor As LaMarvin.Windows.Forms.ColorPicker
    ''' <summary>
    ''' Grabar and Cancelar both need cmdGrabar's Text, because the label set on it ("&amp;Grabar"
    ''' or "&amp;Grabar Mod.") is how they tell a new record from a modification.
    ''' </summary>
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdSiguiente As System.Windows.Forms.Button
    Friend WithEvents cmdAnterior As System.Windows.Forms.Button
    Friend WithEvents cmdUltimo As System.Windows.Forms.Button
    Friend WithEvents cmdEliminar As System.Windows.Forms.Button
    Friend WithEvents cmdPrimero As System.Windows.Forms.Button
    Friend WithEvents cmdModificar As System.Windows.Forms.Button
    Friend WithEvents cmdNuevo As System.Windows.Forms.Button
    Friend WithEvents cmdBuscar As System.Windows.Forms.Button
    Friend WithEvents Tool As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Mensaje drives this popup for every status and error message on the form.
    ''' </summary>
    Friend WithEvents WinPopup1 As WinPopup.WinPopup

#Region "   Sub ColorChanged"

    ''' <summary>
    ''' Both pickers share this handler. Any change repaints the gradient at once and stores both
    ''' names, so _Closing can save them even if only one color moved.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Volvemos a dibujar el formulario
        Me.Refresh()

        ' Guardamos los datos de Color en el Color1 y Color2 Temporales
        color1 = TopLeftColor.Color.Name.ToString
        color2 = BottomRightColor.Color.Name.ToString
    End Sub

#End Region

#Region "   OnPaintBackground"

    ''' <summary>
    ''' The whole background is replaced by the gradient. MyBase.OnPaintBackground is not called, so
    ''' the default BackColor fill never shows.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Dibujamos el Fondo del Formulario (Fondo Degradado)
        Dim fondo As Brush
        ' If the brush can't be built or the fill fails, the empty Catch swallows the error and
        ' the background is left unpainted for that pass. A LinearGradientBrush rejects a
        ' zero-size rectangle, as happens when the form is minimized.
        Try
            fondo = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, _
                                                              TopLeftColor.Color, _
                                                              BottomRightColor.Color, _
                                                              System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(fondo, Me.ClientRectangle)
        Catch
        Finally
            ' fondo starts as Nothing, so it is disposed only when the constructor succeeded.
            If Not fondo Is Nothing Then
                fondo.Dispose()
            End If
        End Try
    End Sub

#End Region

#Region "   Resize"

    ''' <summary>
    ''' The gradient is stretched over ClientRectangle, so a resize must repaint the whole client
    ''' area, not just the newly exposed strip.
    ''' </summary>
    Private Sub _Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub

#End Region

#Region "   Configuraciones"

    ''' <summary>
    ''' Reads the two gradient colors from ElriVo.xml in the folder of the running assembly. It
    ''' looks at the add children of configuration/Usuario and matches their key against the form's
    ''' Name plus "Color1" or "Color2". For example, if Name were "Transferencia", the keys would be
    ''' "TransferenciaColor1" and "TransferenciaColor2".
    ''' </summary>
    Private Sub Configuraciones()
        ' Recuperamos las configuraciones del Formulario
        ' 1- Colores
        '       1.1 - Color1
        '       1.2 - Color2
        Dim MiEnsamblado As Assembly = Assembly.GetExecutingAssembly
        Dim NombreArchivo As String = MiEnsamblado.Location
        Dim NombreDirectorio As String = NombreArchivo
        NombreDirectorio = System.IO.Path.GetDirectoryName(NombreArchivo)

        Dim Archivo As New FileInfo(NombreDirectorio & "\ElriVo.xml")
        Dim doc As New XmlDocument
        ' Nothing here catches errors. A missing or malformed file makes Load throw out of
        ' Configuraciones.
        doc.Load(Archivo.FullName)

        Dim node As XmlNode
        For Each node In doc.Item("configuration").Item("Usuario")

            ' Only add elements count; comments and other nodes under Usuario are skipped. Each
            ' add node must carry a key attribute, since GetNamedItem returns Nothing and the
            ' .Value read then throws.
            If node.Name = "add" Then

                ' 1- Colores
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                End If

                '   1.1 - Color1
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' Setting the picker's Color raises ColorChanged, which repaints the form and
                    ' refreshes color1 and color2.
                    TopLeftColor.Color = Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If

                '   1.2 - Color2
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    BottomRightColor.Color = Color.FromName(node.Attributes.GetNamedItem("value").Value.ToString)
                End If

            End If

        Next

    End Sub

#End Region

#Region "   _Closing"

    ''' <summary>
    ''' Saves the current color names into the same ElriVo.xml entries that Configuraciones reads.
    ''' Only add nodes whose key already exists are rewritten; no new node is created for a missing
    ''' key.
    ''' </summary>
    Private Sub _Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Grabamos las configuraciones del Formulario
        ' 1- Colores
        '       1.1 - Color1
        '       1.2 - Color2
        Dim MiEnsamblado As Assembly = Assembly.GetExecutingAssembly
        Dim NombreArchivo As String = MiEnsamblado.Location
        Dim NombreDirectorio As String = NombreArchivo
        NombreDirectorio = System.IO.Path.GetDirectoryName(NombreArchivo)

        Dim Archivo As New FileInfo(NombreDirectorio & "\ElriVo.xml")
        Dim doc As New XmlDocument
        doc.Load(Archivo.FullName)

        Dim node As XmlNode
        For Each node In doc.Item("configuration").Item("Usuario")

            If node.Name = "add" Then

                ' 1- Colores
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString Then
                End If

                '   1.1 - Color1
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color1" Then
                    ' This writes the value ColorChanged last stored, not a fresh reading of the
                    ' picker.
                    node.Attributes.GetNamedItem("value").Value = color1
                End If

                '   1.2 - Color2
                If node.Attributes.GetNamedItem("key").Value = Me.Name.ToString & "Color2" Then
                    node.Attributes.GetNamedItem("value").Value = color2
                End If

            End If

        Next

        ' Grabamos todos los cambios en las configuraciones de archivo
        doc.Save(Archivo.FullName)

    End Sub

#End Region

#Region "   AsignarEventos"

    ''' <summary>
    ''' Styles the direct children of elControl by the exact runtime type name, so a subclass with
    ''' another name is not matched. Nested controls inside a GroupBox are reached only if the
    ''' caller passes that container too. Every child, styled or not, gets Salir on KeyPress; each
    ''' call adds another handler.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As Control)
        Dim Funciones As New Funcion.Funcion

        ' Each size is a quarter point above its base. For example, a TAMANO1 of 8 gives 8.25
        ' points.
        Dim tamanoSub1 As Single = TAMANO1 + 0.25
        Dim tamanoSub2 As Single = TAMANO2 + 0.25
        Dim tamanoSub3 As Single = TAMANO3 + 0.25
        Dim tamanoSub4 As Single = TAMANO4 + 0.25

        Dim Control As Control
        For Each Control In elControl.Controls

            If Control.GetType.Name = "TextBox" Or _
               Control.GetType.Name = "RadioButton" Or _
               Control.GetType.Name = "TxtConta" Or _
               Control.GetType.Name = "ComboBox" Or _
               Control.GetType.Name = "TxtMoneda" Or _
               Control.GetType.Name = "DataGrid" Then

                Control.Font = New Font("Microsoft Sans Serif", tamanoSub1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                ' The three components that Funciones computes from CONCOLOR1 go through CByte, so
                ' any value outside 0–255 raises an OverflowException here.
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(Funciones.ColorRed(CONCOLOR1)), CByte(Funciones.ColorGreen(CONCOLOR1)), CByte(Funciones.ColorBlue(CONCOLOR1)))
            End If

            If Control.GetType.Name = "Label" Or Control.GetType.Name = "GroupBox" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub2, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(Funciones.ColorRed(CONCOLOR2)), CByte(Funciones.ColorGreen(CONCOLOR2)), CByte(Funciones.ColorBlue(CONCOLOR2)))
            End If

            If Control.GetType.Name = "CheckBox" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub1, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(Funciones.ColorRed(CONCOLOR4)), CByte(Funciones.ColorGreen(CONCOLOR4)), CByte(Funciones.ColorBlue(CONCOLOR4)))
            End If

            If Control.GetType.Name = "Button" Then
                Control.Font = New Font("Microsoft Sans Serif", tamanoSub3, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                Control.ForeColor = System.Drawing.Color.FromArgb(CByte(Funciones.ColorRed(CONCOLOR3)), CByte(Funciones.ColorGreen(CONCOLOR3)), CByte(Funciones.ColorBlue(CONCOLOR3)))
            End If

            ' Hooking KeyPress on every child lets Escape close the form whichever control has
            ' focus.
            AddHandler Control.KeyPress, AddressOf Salir

        Next
    End Sub

    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' 27 is the ASCII Escape character. Any other key passes through untouched, since
        ' e.Handled is never set.
        Dim KeyAscii As Short = CShort(Asc(e.KeyChar))

        If KeyAscii = 27 Then
            Me.Close()
        End If

    End Sub

#End Region

#Region "   Mensaje"
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        ' A message of exactly "0" is dropped silently, so callers can pass a "0" result through
        ' without a popup.
        If mensaje_desplegar = "0" Then
            Exit Sub
        End If
        WinPopup1.WinPopupTitulo = "ElriVo"
        WinPopup1.WinPopupMensaje = mensaje_desplegar
        WinPopup1.WinPopupAutoHide = True
        ' The popup fades out at this speed and hides itself (AutoHide), so messages never block
        ' the user.
        WinPopup1.WinPopupGosthSpeed = 25
        WinPopup1.WinPopupAutoShow = True
        WinPopup1.WinPopupGosth = True
    End Sub
#End Region

#Region "   Habilitar_Botones / Deshabilitar_Botones"

    ''' <summary>
    ''' Browse state: record navigation and actions are on, Grabar and Cancelar are off.
    ''' DeshabilitarBotones is the exact mirror for edit state, so at any moment only one of the two
    ''' groups can be used.
    ''' </summary>
    Private Sub HabilitarBotones()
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
    ''' <summary>
    ''' Edit state, entered by Nuevo and Modificar. Only Grabar or Cancelar, which call
    ''' HabilitarBotones, lead back to browsing.
    ''' </summary>
    Private Sub DeshabilitarBotones()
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
#End Region

#Region "   Texto"

    Sub texto()
        ' The "&" marks the Alt+letter mnemonic of each button. Grabar and Cancelar compare
        ' cmdGrabar.Text against "&Grabar", so this caption must stay in step with those checks.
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
#End Region

#Region "   Load"

    ''' <summary>
    ''' Captions come first, then the form is cleared, then it enters browse state, and
    ''' VerificarDatos runs last.
    ''' </summary>
    Private Sub _Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        texto()
        Limpiar()
        CargarCotizacion()
        HabilitarBotones()
        VerificarDatos()
    End Sub
#End Region

#Region "    Cuerpo"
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

#End Region

#Region "   New"
    ''' <summary>
    ''' DeshabilitarBotones runs before anything that can fail. If a lookup throws, only the generic
    ''' popup appears, and Cancelar stays available to return to browsing.
    ''' </summary>
    Sub Nuevo()
        Try
            DeshabilitarBotones()
            Limpiar()
            If UsuNivel = 1 Then
            Else
            End If
            Dim codUbicacion As Long
            Dim numUbicacion As String
            ' Looks up the CODUBICACION of the UBICACIONCHEQUE row whose PRIORIDAD is "1", then
            ' that location's NUMUBICACION.
            codUbicacion = funcion.Validar_Tabla("CODUBICACION", "UBICACIONCHEQUE", "PRIORIDAD", "1", EmpCodigo)
            numUbicacion = funcion.Descripcion_Tabla("NUMUBICACION", "UBICACIONCHEQUE", "CODUBICACION", CStr(codUbicacion), EmpCodigo)

            DeshabilitarBotones()
            TextBox14.Focus()
        Catch ex As Exception
            Mensaje("Ha ocurrido un error grave!!")
        Finally
        End Try
    End Sub
#End Region

#Region "    Modificar"
    ''' <summary>
    ''' Runs the gate checks in order before unlocking editing: payment receipt, payment sheet, then
    ''' the two accounting links. A receipt only warns and lets the flow go on; each of the other
    ''' checks shows a popup and leaves the form in browse state.
    ''' </summary>
    Sub Modificar()
        Try
            Dim codpagos As String
            codpagos = "0"
            'Modificar registro
            codpagos = funcion.Descripcion_Tabla("CODPAGANZAS", "CHEQUEEMITIDO", "CODBANCO = " & Val(TextBox14.Tag) & " AND NUMEROCHEQUE", TextBox3.Text.Trim, EmpCodigo)
            If Val(codpagos) <> 0 Then
                Mensaje("Existe un Recibo de pago con este cheque," & vbNewLine & "solo se puede modificar el tipo de movimiento ")
            End If
            Dim codplanilla As Long
            Dim numplanilla As String
            ' Val turns the code text into a number, stopping at the first non-digit. For example,
            ' "17" gives 17 and an empty box gives 0.
            codplanilla = sentFuncion.Validar_Tabla("codplanilla", "debitos", "CODCREDITO", Val(TextBox1.Text), EmpCodigo)
            If codplanilla > 0 Then
                numplanilla = sentFuncion.Validar_Tabla("numplanilla", "planilla", "codplanilla = " & codplanilla & "--", Val(TextBox1.Text), EmpCodigo)
                Mensaje("No puede modificar este cheque porque esta asociado a la Planilla de Pagos Nº " & numplanilla & ".")
                Exit Sub
            End If
            ' The receipt code found above is kept on the button's Tag, and is 0 when there is
            ' none.
            cmdModificar.Tag = Val(codpagos)

            ' The debit row linked to this credit is checked by its own code, then the credit
            ' itself. A hit in MOVIASIENTOMOVI for either one blocks the change.
            Dim CodResult As String = funcion.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE CODCREDITO = " & Val(TextBox1.Text) & "")
            If sentFuncion.Validar_Tabla("CODDEBITO", "MOVIASIENTOMOVI", "CODDEBITO", CodResult, EmpCodigo) <> 0 Then
                Mensaje("Este movimiento ya fue integrado a la Contabilidad!")
                Exit Sub
            End If
            If sentFuncion.Validar_Tabla("CODCREDITO", "MOVIASIENTOMOVI", "CODCREDITO", Val(TextBox1.Text), EmpCodigo) <> 0 Then
                Mensaje("Este Movimiento ya paso a Contabilidad!!")
                Exit Sub
            End If

            ' These fields keep their values during a modification. Cancelar and Grabar later
            ' clear ReadOnly on their own sets of fields.
            TextBox14.ReadOnly = True
            TextBox9.ReadOnly = True
            TextBox5.ReadOnly = True
            TextBox6.ReadOnly = True
            TextBox2.ReadOnly = True
            TextBox16.ReadOnly = True
            TextBox15.ReadOnly = True
            TextBox4.ReadOnly = True
            TextBox7.ReadOnly = True
            TxtMoneda2.ReadOnly = True
            TxtMoneda4.ReadOnly = True
            DeshabilitarBotones()
            ' This caption is the mode flag: Grabar calls Modificar instead of Insertar, and
            ' Grabar and Cancelar both restore "&Grabar" afterwards.
            cmdGrabar.Text = "&Grabar Mod."
            TextBox14.Focus()
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
        End Try
    End Sub
#End Region

#Region "    Grabar"

    Sub Grabar()
        ' Both amounts must be positive before any database work. In either case focus goes to
        ' TxtMoneda1.
        If Val(TxtMoneda3.Text) <= 0 Then
            Mensaje("El importe debe ser mayor a cero")
            TxtMoneda1.Focus()
            Exit Sub
        End If
        If Val(TxtMoneda1.Text) <= 0 Then
            Mensaje("El importe debe ser mayor a cero")
            TxtMoneda1.Focus()
            Exit Sub
        End If

        ' Gets the sale factor of the currency configured as CONFIGURACION.MONEDA2, for CODEMPRESA
        ' 1. The correlated subquery picks that currency's row with the latest FECHAMOVIMIENTO.
        ' The scalar result is passed as a string to Insertar or Modificar.
        Dim resultado As String = funcion.ExecuteScalar("Select CAST(FACTORVENTA as NUMERIC) AS FACTORVENTA FROM COTIZACION C, " + _
                                                                                           "MONEDA M, " + _
                                                                                           "CONFIGURACION CF  " + _
                                                                                           "WHERE " + _
                                                                                           "(M.CODMONEDA = C.CODMONEDA) " + _
                                                                                           "AND M.CODEMPRESA = 1 " + _
                                                                                           "AND CF.MONEDA2 = M.CODMONEDA " + _
                                                                                           "AND C.FECHAMOVIMIENTO =  (SELECT " + _
                                                                                                                     "MAX(CO.FECHAMOVIMIENTO) " + _
                                                                                                                     "FROM COTIZACION CO " + _
                                                                                                                     "WHERE CO.CODMONEDA = M.CODMONEDA)")

        ' The mode is chosen by caption: "&Grabar" inserts, anything else modifies the record
        ' whose code is in TextBox1.
        If cmdGrabar.Text = "&Grabar" Then
            If sentTransferencia.Insertar(TextBox14.Tag, TextBox5.Text, TextBox2.Tag, TextBox15.Tag, TextBox7.Tag, TxtMoneda2.TxtMonedaBase, TextBox9.Tag, TextBox6.Text, TextBox16.Tag, TextBox4.Tag, TextBox3.Text, Me.Fecha1.FechaCadena, TxtMoneda1.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, UsuCodigo, EmpCodigo, SucCodigo, resultado, TxtMoneda4.TxtMonedaBase, TextBox8.Text) Then
                Mensaje("Registro guardado correctamente")
            Else
                Mensaje("El registro no se ha guardado")
                ' On failure the form stays in edit state with its data, so the user can retry or
                ' cancel.
                Exit Sub
            End If
        Else
            If sentTransferencia.Modificar(TextBox14.Tag, TextBox5.Text, TextBox2.Tag, TextBox15.Tag, TextBox7.Tag, TxtMoneda2.TxtMonedaBase, TextBox9.Tag, TextBox6.Text, TextBox16.Tag, TextBox4.Tag, TextBox3.Text, Me.Fecha1.FechaCadena, TxtMoneda1.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, UsuCodigo, EmpCodigo, SucCodigo, resultado, TxtMoneda4.TxtMonedaBase, TextBox1.Text, TextBox8.Text) Then
                Mensaje("Registro Modificado")
            Else
                Mensaje("Registro No se Modifico")
                Exit Sub
            End If
        End If
        TextBox1.ReadOnly = False
        HabilitarBotones()
        CargarDatos = True
        ' HabilitarBotones leaves the caption alone, so it still tells the mode here. After a
        ' modification the edited record stays on screen; after an insert the data is reloaded and
        ' the view jumps to the last row.
        If cmdGrabar.Text = "&Grabar Mod." Then
            cmdGrabar.Text = "&Grabar"
        Else
            Limpiar()
            VerificarDatos()
            ' CurrencyManager clamps Position, so an empty table lands on -1 and not on an error.
            Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count() - 1
            AsignarDataBinds(ds)
        End If
        cmdNuevo.Focus()
    End Sub
#End Region

#Region "    Cancelar"

    ''' <summary>
    ''' Leaves edit state without saving. A modification only restores the caption and keeps the
    ''' record shown, while a new record is discarded by clearing and reloading.
    ''' </summary>
    Sub Cancelar()
        TextBox3.ReadOnly = False
        TextBox4.ReadOnly = False
        TxtMoneda1.ReadOnly = False
        TxtMoneda2.ReadOnly = False
        TxtMoneda3.ReadOnly = False
        TextBox14.ReadOnly = False
        TextBox5.ReadOnly = False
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
#End Region

#Region "   Eliminar"
    ''' <summary>
    ''' Checks, in order: the accounting link of the debit, then of the credit, then membership in a
    ''' payment sheet. Only then does it read the exchange rate and ask for confirmation. Any
    ''' blocking check ends with a popup and nothing deleted.
    ''' </summary>
    Sub Eliminar()
        Dim codplanilla As Long
        Dim numplanilla As String
        Dim resultado As String
        Dim codproveedor As Long

        Dim codigodebito As Long
        Dim resultados As String
        resultados = funcion.ExecuteScalar("SELECT CODDEBITO FROM DEBITOS WHERE CODCREDITO = " & Val(TextBox1.Text) & "")
        If sentFuncion.Validar_Tabla("CODDEBITO", "MOVIASIENTOMOVI", "CODDEBITO", resultados, EmpCodigo) <> 0 Then
            Mensaje("Este movimiento ya fue integrado a la Contabilidad!")
            Exit Sub
        End If
        If sentFuncion.Validar_Tabla("CODCREDITO", "MOVIASIENTOMOVI", "CODCREDITO", Val(TextBox1.Text), EmpCodigo) <> 0 Then
            Mensaje("Este Movimiento ya paso a Contabilidad!!")
            Exit Sub
        End If

        codplanilla = sentFuncion.Validar_Tabla("codplanilla", "debitos", "CODCREDITO", Val(TextBox1.Text), EmpCodigo)
        codproveedor = sentFuncion.Validar_Tabla("codproveedor", "debitos", "CODCREDITO", Val(TextBox1.Text), EmpCodigo)
        ' The sheet check goes through planilladetalle, using the sheet and supplier taken from
        ' the debit linked to this credit. The sheet number is looked up only for the message.
        codigodebito = sentFuncion.Validar_Tabla("codplanilla", "planilladetalle", "codplanilla = " & codplanilla & " and codproveedor = " & codproveedor & " --", Val(TextBox1.Text), EmpCodigo)
        If codigodebito > 0 Then
            numplanilla = sentFuncion.Validar_Tabla("numplanilla", "planilla", "codplanilla = " & codigodebito & "--", Val(TextBox1.Text), EmpCodigo)
            Mensaje("No puede eliminar este cheque porque esta asociado a la Planilla de Pagos Nº " & numplanilla & ".")
            Exit Sub
        End If
        ' This is the same latest-sale-factor query as in Grabar, passed to
        ' sentTransferencia.Eliminar.
        resultado = funcion.ExecuteScalar("Select CAST(FACTORVENTA as NUMERIC) AS FACTORVENTA FROM COTIZACION C, " + _
                                                                                            "MONEDA M, " + _
                                                                                            "CONFIGURACION CF  " + _
                                                                                            "WHERE " + _
                                                                                            "(M.CODMONEDA = C.CODMONEDA) " + _
                                                                                            "AND M.CODEMPRESA = 1 " + _
                                                                                            "AND CF.MONEDA2 = M.CODMONEDA " + _
                                                                                            "AND C.FECHAMOVIMIENTO =  (SELECT " + _
                                                                                                                     "MAX(CO.FECHAMOVIMIENTO) " + _
                                                                                                                     "FROM COTIZACION CO " + _
                                                                                                                     "WHERE CO.CODMONEDA = M.CODMONEDA)")
        ' In VB, comparing a number with Nothing compares it with 0. So an empty or zero code ends
        ' here without the dialog, after the lookups above have already run.
        If Val(TextBox1.Text) = Nothing Then
            Exit Sub
        End If
        Dim btn As New frmMensaje
        btn.lblMensaje.Text = "Esta seguro de eliminar el Nro de Boleta/Cheque &" & TextBox3.Text & "?"
        btn.ShowDialog()
        ' Only an explicit Yes deletes; any other way of closing frmMensaje does nothing.
        If btn.DialogResult = DialogResult.Yes Then
            If sentTransferencia.Eliminar(Val(TextBox1.Text), TextBox14.Tag, TextBox5.Text, TextBox2.Tag, TextBox15.Tag, TextBox7.Tag, TxtMoneda2.TxtMonedaBase, TextBox9.Tag, TextBox6.Text, TextBox16.Tag, TextBox4.Tag, TextBox3.Text, Me.Fecha1.FechaCadena, TxtMoneda1.TxtMonedaBase, TxtMoneda3.TxtMonedaBase, UsuCodigo, EmpCodigo, SucCodigo, resultado, TxtMoneda4.TxtMonedaBase) Then
                Limpiar()
                ' On success the form is cleared and the data reloaded before the popup, so the
                ' deleted row no longer shows.
                CargarDatos = True
                VerificarDatos()
                Mensaje("Registro Eliminado")
            Else
                Mensaje("Registro no fue Eliminado")
            End If
        End If
    End Sub
#End Region

#Region "   Primero"

    ''' <summary>
    ''' Each navigation resets EstadoDetalle and calls VerificarDatos before moving, then rebinds
    ''' the controls through AsignarDataBinds.
    ''' </summary>
    Sub Primero()
        EstadoDetalle = 0
        VerificarDatos()
        Me.BindingContext(ds, "Table").Position = 0
        AsignarDataBinds(ds)
    End Sub
#End Region

#Region "   Anterior"

    Sub Anterior()
        EstadoDetalle = 0
        VerificarDatos()
        ' CurrencyManager clamps Position to the valid range, so pressing Anterior on the first
        ' row stays there.
        Me.BindingContext(ds, "Table").Position -= 1
        AsignarDataBinds(ds)
    End Sub
#End Region

#Region "   Siguiente"

    Sub Siguiente()
        EstadoDetalle = 0
        VerificarDatos()
        ' For the same reason, pressing Siguiente on the last row stays on the last row.
        Me.BindingContext(ds, "Table").Position += 1
        AsignarDataBinds(ds)
    End Sub
#End Region

#Region "   Ultimo"

    Sub Ultimo()
        EstadoDetalle = 0
        VerificarDatos()
        ' Count() - 1 is the last row. For example, with 10 rows Position becomes 9.
        Me.BindingContext(ds, "Table").Position = Me.BindingContext(ds, "Table").Count() - 1
        AsignarDataBinds(ds)
    End Sub
#End Region

End Class
