' Runs an entry form for product adjustment vouchers: a header with branch, voucher type, number
' and date, a direction chosen as more (+) or less (-), and a grid of product lines held in the
' in-memory table detAjustes inside myDataSet. Loading puts the form in browse mode, sets captions
' and decimal places, and clears the fields. A line typed into TextBox9, TextBox10 and
' TxtMoneda3/4 goes through agregarDetalle, which validates it. MakeDataSet then appends it, or
' overwrites the row that CargarLinea chose through Linea and EstadoDetalle, and the grid is
' restyled and rebound. The txtFocus box sequences these steps: its Text names the step, and
' focusing it runs that step.
Imports System.Data.OleDb
Partial Public Class Ajustes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True by agregarDetalle only after a line was stored; txtFocus_GotFocus reads it to
    ''' decide whether to go on and clear the fields for the next line.
    ''' </summary>
    Private detalleAgregado As Boolean

    Public Sub Mensaje(ByVal mensaje_a_desplegar As String)

        ' Every call reconfigures the same WinPopup1 instance, so each message replaces the
        ' previous popup's text rather than opening a second one.
        WinPopup1.WinPopupAutoShow = True
        WinPopup1.WinPopupTitulo = "ElriVo"
        WinPopup1.WinPopupMensaje = mensaje_a_desplegar
        WinPopup1.WinPopupGosthSpeed = 25
        WinPopup1.WinPopupGosth = True
        WinPopup1.WinPopupAutoHide = True
    End Sub

    Private Sub ColorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        ' Refresh forces OnPaintBackground to run again, so the gradient picks up the newly chosen
        ' color at once; the color names are then kept in Color1 and Color2.
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

        ' Fill the background with a ForwardDiagonal gradient.
        Dim lgBrush As Brush
        ' A zero-size client area, such as when the form is minimized, makes the gradient brush
        ' constructor throw. The empty Catch skips painting in that case, and lgBrush stays
        ' Nothing, so Finally disposes only a brush that was created.
        Try
            lgBrush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(lgBrush, Me.ClientRectangle)

        Catch
        Finally
            If Not lgBrush Is Nothing Then lgBrush.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Resets the header and detail for a new voucher. Bindings are cleared as well as text,
    ''' because a bound TxtMoneda would otherwise be refilled from its data source.
    ''' </summary>
    Public Sub limpiar()
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""
        TextBox4.Text = ""
        TextBox5.Text = ""
        TextBox7.Text = ""
        TextBox9.Text = ""
        TextBox10.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda6.Text = ""
        TxtMoneda12.Text = ""
        TxtMoneda15.Text = ""
        TxtMoneda18.Text = ""
        TxtMoneda19.Text = ""
        TxtMoneda20.Text = ""
        TxtMoneda21.Text = ""

        Label1.Text = ""
        Label20.Text = ""
        Label29.Text = ""
        ' The button caption is emptied rather than disabled; HabilitarBotones and
        ' DeshabilitarBotones govern whether it can be pressed.
        cmdGrabar.Text = "" 'Para una Nuevo Registro'
        'borro los bindings de los detalles'
        TxtMoneda1.DataBindings.Clear()
        TxtMoneda2.DataBindings.Clear()
        TxtMoneda3.DataBindings.Clear()
        TxtMoneda4.DataBindings.Clear()
        TxtMoneda6.DataBindings.Clear()
        TxtMoneda12.DataBindings.Clear()
        TxtMoneda15.DataBindings.Clear()
        TxtMoneda18.DataBindings.Clear()
        TxtMoneda19.DataBindings.Clear()
        TxtMoneda20.DataBindings.Clear()
        TxtMoneda21.DataBindings.Clear()
        TextBox1.Visible = False
        TextBox13.Visible = False
        TextBox6.Visible = False
        TxtMoneda1.Visible = False
        TxtMoneda2.Visible = False
        TxtMoneda15.Visible = False
        TxtMoneda18.Visible = False
        TxtMoneda19.Visible = False
        TxtMoneda20.Visible = False
        TxtMoneda21.Visible = False
        ' CargarFormaPago is set to 3 on every reset; limpiar is the only place here that assigns
        ' it.
        Me.CargarFormaPago = 3
        cmdNuevo.Focus()
    End Sub
    ''' <summary>
    ''' Clears only the line-entry fields and restores the stacking of each Nuevo, Copiar, Zoom and
    ''' Volcar pair, with the 1 control placed on top of its 2 twin.
    ''' </summary>
    Private Sub limpiarDetalle()
        Nuevo1.BringToFront()
        Nuevo2.SendToBack()
        Copiar1.BringToFront()
        Copiar2.SendToBack()
        Zoom1.BringToFront()
        Zoom2.SendToBack()
        Volcar1.BringToFront()
        Volcar2.SendToBack()
        TextBox9.Text = ""
        TextBox10.Text = ""
        TxtMoneda3.Text = ""
        TxtMoneda4.Text = ""
        TxtMoneda6.Text = ""
    End Sub
    ''' <summary>
    ''' Besides captions, fixes decimal places: TxtMoneda1 to 3 use the quantity setting and the
    ''' amount boxes use the amount setting, matching MakeDataSet, where TxtMoneda3 is quantity,
    ''' TxtMoneda4 cost and TxtMoneda6 the line total.
    ''' </summary>
    Private Sub Texto()
        Label5.Text = "Sucursal"
        Label2.Text = "Tipo de Comprobante"
        Label3.Text = "Numero"
        Label4.Text = "Fecha"

        Label8.Text = "Codigo"
        Label9.Text = "Descripcion"
        Label10.Text = "Cantidad"
        Label11.Text = "Costo"
        Label13.Text = "Total"

        Label18.Text = "Total Comprobante"


        Label28.Text = "Concepto"
        RadioButton1.Text = "En más (+)"
        RadioButton2.Text = "En menos (-)"

        TxtMoneda1.TxtMonedaDecimales = Principal.CANDECIMALESCANTIDAD
        TxtMoneda2.TxtMonedaDecimales = Principal.CANDECIMALESCANTIDAD
        TxtMoneda3.TxtMonedaDecimales = Principal.CANDECIMALESCANTIDAD
        TxtMoneda4.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        TxtMoneda6.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        TxtMoneda12.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        TxtMoneda15.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        TxtMoneda18.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        TxtMoneda19.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE
        ' The only box given a fixed count (2) instead of a Principal setting.
        TxtMoneda20.TxtMonedaDecimales = 2
        TxtMoneda21.TxtMonedaDecimales = Principal.CANDECIMALESIMPORTE

    End Sub


    ''' <summary>
    ''' Builds today's date as day/month/year with a two-digit day, a two-digit month and a
    ''' four-digit year, regardless of the machine's regional date format.
    ''' </summary>
    Private Function funFecha() As String
        Dim Fecha As String

        Fecha = Format(Now, "dd")
        Fecha = Fecha + "/" + Format(Now, "MM")
        Fecha = Fecha + "/" + Format(Now, "yyyy")

        Return Fecha
    End Function
    ''' <summary>
    ''' Browse mode: navigation and record commands are on, Grabar and Cancelar are off, and the
    ''' line-editing icon pairs are hidden. DeshabilitarBotones is its exact mirror for edit mode.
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
        Nuevo1.Visible = False
        Nuevo2.Visible = False
        Volcar1.Visible = False
        Volcar2.Visible = False
        Zoom1.Visible = False
        Zoom2.Visible = False
        Copiar1.Visible = False
        Copiar2.Visible = False
        Borrar1.Visible = False
        Borrar2.Visible = False
    End Sub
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
        Nuevo1.Visible = True
        Nuevo2.Visible = True
        Volcar1.Visible = True
        Volcar2.Visible = True
        Zoom1.Visible = True
        Zoom2.Visible = True
        Copiar1.Visible = True
        Copiar2.Visible = True
        Borrar1.Visible = True
        Borrar2.Visible = True
    End Sub

    ''' <summary>
    ''' The order matters: limpiar and limpiarDetalle run after Texto has set decimal places, and
    ''' MoverLinea receives the form itself with Mostrar False, so the six highlight lines start
    ''' hidden.
    ''' </summary>
    Private Sub Ajustes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        HabilitarBotones()
        Texto()
        limpiar()
        limpiarDetalle()
        MoverLinea(Me, False)
        CargarDatos = True
        Principal.Configuraciones()
        MonedaPredeterminada()
        cmdNuevo.Select()

    End Sub
    ''' <summary>
    ''' Quantity, costs and total are stored as strings, so the grid shows the text exactly as
    ''' formatted by the TxtMoneda boxes; only Lin, CodProducto and Eliminado are numeric.
    ''' </summary>
    Private Sub MakeTable()
        detAjustes = New DataTable("detAjustes")
        ' create DataColumn objects
        Dim LinDetColumn As New DataColumn("Lin", GetType(Int64))
        Dim CodigoColumn As New DataColumn("Codigo", GetType(String))
        Dim CodProductoColumn As New DataColumn("CodProducto", GetType(Int64))
        Dim DescripcionColumn As New DataColumn("Descripcion", GetType(String))
        Dim CantidadColumn As New DataColumn("Cantidad", GetType(String))
        Dim EliminadoColumn As New DataColumn("Eliminado", GetType(Int16))
        Dim Columna7 As New DataColumn("UltimoCosto", GetType(String))
        Dim Columna8 As New DataColumn("Costopromedio", GetType(String))
        Dim PrecioColumn As New DataColumn("Costo", GetType(String))
        Dim TotalColumn As New DataColumn("Total", GetType(String))

        ' add Columns objects to Columns collection

        detAjustes.Columns.Add(LinDetColumn)
        detAjustes.Columns.Add(CodigoColumn)
        detAjustes.Columns.Add(DescripcionColumn)
        detAjustes.Columns.Add(CantidadColumn)
        detAjustes.Columns.Add(EliminadoColumn)
        ' Column order in the table differs from the order of declaration, but the grid shows
        ' columns in the order set by MakeDataStyle, so this order does not affect display.
        detAjustes.Columns.Add(CodProductoColumn)
        detAjustes.Columns.Add(Columna8)
        detAjustes.Columns.Add(Columna7)
        detAjustes.Columns.Add(PrecioColumn)
        detAjustes.Columns.Add(TotalColumn)

    End Sub
    ''' <summary>
    ''' Computes the line total and writes one row of detAjustes. With quantity 3 and cost 2.5,
    ''' Total is 7.5 and goes to TxtMoneda6 before being stored. Costopromedio is always stored as 0
    ''' here.
    ''' </summary>
    Private Sub MakeDataSet()

        Dim Cantidad As Decimal
        Dim Precio As Decimal
        Dim UltimoCosto As Decimal
        Dim UltimoCosto1 As Decimal
        Dim Costopromedio As Decimal
        Dim Total As Decimal
        Dim Iva1 As Decimal
        Dim IvaR As Decimal


        Cantidad = CDec(TxtMoneda3.Text)
        Precio = CDec(TxtMoneda4.Text)
        UltimoCosto1 = CDec(TxtMoneda18.Text)
        Costopromedio = 0.0

        Total = Cantidad * Precio
        TxtMoneda6.Text = CStr(Total)
        TxtMoneda3.TextoSQL(Cantidad)
        TxtMoneda4.TextoSQL(Precio)
        TxtMoneda6.TextoSQL(Total)

        If TextBox10.Tag <> TextBox6.Tag Then 'Nuevo'
        End If
        ' The table is attached to myDataSet on first use only; adding a table with the same name
        ' twice would raise an error.
        If myDataSet.Tables.Contains("detAjustes") = False Then
            myDataSet.Tables.Add(detAjustes)
        End If
        ' Edit path: CargarLinea left EstadoDetalle at 2 and Linea at a 1-based row number, so row
        ' Linea-1 is overwritten. Both are reset afterwards, so the next line appends.
        If EstadoDetalle = 2 Then
            detAjustes.Rows(Linea - 1)("Codigo") = TextBox9.Text
            detAjustes.Rows(Linea - 1)("Descripcion") = TextBox10.Text
            detAjustes.Rows(Linea - 1)("Cantidad") = TxtMoneda3.Text
            detAjustes.Rows(Linea - 1)("UltimoCosto") = UltimoCosto1
            detAjustes.Rows(Linea - 1)("Costopromedio") = Costopromedio
            detAjustes.Rows(Linea - 1)("Costo") = TxtMoneda4.Text
            detAjustes.Rows(Linea - 1)("Total") = TxtMoneda6.Text
            detAjustes.Rows(Linea - 1)("Eliminado") = 0
            ' The product key is obtained from sentFuncion.Validar_Tabla, given the product table,
            ' the key and barcode column names, the entered code and the company code.
            detAjustes.Rows(Linea - 1)("CodProducto") = sentFuncion.Validar_Tabla("CODPRODUCTO", "PRODUCTOS", "CODIGOBARRA", TextBox9.Text, Principal.EmpCodigo)
            Linea = 0
            EstadoDetalle = 0
        Else
            Dim newRow As DataRow       ' creamos un nuevo row para modificar Insert(New)

            ' Lin is 1-based and follows the row count: with 4 rows, the new row gets Lin 5 and is
            ' then addressed at index 4.
            Dim NuevaLinea As Integer = detAjustes.Rows.Count + 1
            newRow = detAjustes.NewRow()
            newRow("Lin") = NuevaLinea
            detAjustes.Rows.Add(newRow)
            detAjustes.Rows(NuevaLinea - 1)("Codigo") = TextBox9.Text
            detAjustes.Rows(NuevaLinea - 1)("Descripcion") = TextBox10.Text
            detAjustes.Rows(NuevaLinea - 1)("Cantidad") = TxtMoneda3.Text
            detAjustes.Rows(NuevaLinea - 1)("UltimoCosto") = UltimoCosto1
            detAjustes.Rows(NuevaLinea - 1)("Costopromedio") = Costopromedio
            detAjustes.Rows(NuevaLinea - 1)("Costo") = TxtMoneda4.Text
            detAjustes.Rows(NuevaLinea - 1)("Total") = TxtMoneda6.Text
            detAjustes.Rows(NuevaLinea - 1)("Eliminado") = 0
            detAjustes.Rows(NuevaLinea - 1)("CodProducto") = sentFuncion.Validar_Tabla("CODPRODUCTO", "PRODUCTOS", "CODIGOBARRA", TextBox9.Text, Principal.EmpCodigo)
        End If
        MakeTotales()
    End Sub
    ''' <summary>
    ''' Rebuilt on every added line. MappingName must equal the table name "detAjustes" for the
    ''' style to apply, and only six columns are listed, so Eliminado, CodProducto, UltimoCosto and
    ''' Costopromedio stay hidden. Clearing first leaves a single style for that name.
    ''' </summary>
    Private Sub MakeDataStyle()

        Dim TableStyleDet As DataGridTableStyle = New DataGridTableStyle()

        TableStyleDet.MappingName = "detAjustes"
        TableStyleDet.AlternatingBackColor = Color.LightGray
        Dim TextColLin As DataGridTextBoxColumn = New DataGridTextBoxColumn()
        'Lin Detalle
        TextColLin.MappingName = "Lin"
        TextColLin.HeaderText = "Lin"
        TextColLin.Width = 20
        TableStyleDet.GridColumnStyles.Add(TextColLin)
        'Id Producto
        TextColLin = New DataGridTextBoxColumn()
        TextColLin.MappingName = "Codigo"
        TextColLin.HeaderText = "Codigo"
        TextColLin.Width = 90
        TableStyleDet.GridColumnStyles.Add(TextColLin)
        TextColLin = New DataGridTextBoxColumn()
        TextColLin.MappingName = "Descripcion"
        TextColLin.HeaderText = "Descripción"
        TextColLin.Width = 286
        TableStyleDet.GridColumnStyles.Add(TextColLin)
        TextColLin = New DataGridTextBoxColumn()
        TextColLin.MappingName = "Cantidad"
        TextColLin.HeaderText = "Cantidad"
        TextColLin.Width = 104
        TableStyleDet.GridColumnStyles.Add(TextColLin)
        TextColLin = New DataGridTextBoxColumn()
        TextColLin.MappingName = "Costo"
        TextColLin.HeaderText = "Costo"
        TextColLin.Width = 96
        TableStyleDet.GridColumnStyles.Add(TextColLin)
        TextColLin = New DataGridTextBoxColumn()
        TextColLin.MappingName = "Total"
        TextColLin.HeaderText = "Total"
        TextColLin.Width = 90
        TableStyleDet.GridColumnStyles.Add(TextColLin)

        TableStyleDet.SelectionBackColor = Color.PaleGreen

        dgDetalle.ReadOnly = True
        dgDetalle.TableStyles.Clear()
        dgDetalle.TableStyles.Add(TableStyleDet)
    End Sub
    Public Sub agregarNuevoDetalle()
        limpiarDetalle()
        TextBox9.Focus()
    End Sub

    ''' <summary>
    ''' Precondition: Linea holds the 1-based number of an existing row. Setting EstadoDetalle to 2
    ''' makes the next MakeDataSet overwrite this row instead of adding one.
    ''' </summary>
    Private Sub CargarLinea()
        TextBox9.Text = detAjustes.Rows(Linea - 1)("Codigo")
        TextBox10.Text = detAjustes.Rows(Linea - 1)("Descripcion")
        TxtMoneda3.Text = detAjustes.Rows(Linea - 1)("Cantidad")
        TxtMoneda4.Text = detAjustes.Rows(Linea - 1)("Costo")
        TxtMoneda6.Text = detAjustes.Rows(Linea - 1)("Total")
        MakeTotales()
        TextBox9.Focus()
        EstadoDetalle = 2
    End Sub
    ''' <summary>
    ''' Empty boxes are set to 0 first, so CDbl does not fail on empty text. Quantity is checked
    ''' before cost, so a line with both at zero reports the missing quantity.
    ''' </summary>
    Public Sub agregarDetalle()
        detalleAgregado = False
        If TextBox9.TextLength = 0 Then
            Mensaje("Debe cargar un Producto")
            TextBox9.Focus()
            Exit Sub
        End If
        If TxtMoneda3.Text = "" Then TxtMoneda3.Text = 0
        If TxtMoneda4.Text = "" Then TxtMoneda4.Text = 0


        If CDbl(TxtMoneda3.Text) = 0 Then
            Mensaje("Ingrese la cantidad")
            TxtMoneda3.Focus()
            Exit Sub
        ElseIf CDbl(TxtMoneda4.Text) = 0 Then
            Mensaje("Ingrese el Costo")
            TxtMoneda4.Focus()
            Exit Sub
        ElseIf CDbl(TxtMoneda3.Text) = 0 And CDbl(TxtMoneda4.Text) = 0 Then
            Mensaje("Debe cargar valores numéricos en una columna")
            TxtMoneda3.Focus()
            Exit Sub

        Else
            MakeDataSet()

            MakeDataStyle()
            ' agregamos la tabla de detalle a la grilla

            dgDetalle.DataSource = myDataSet.tables("detAjustes")
            detalleAgregado = True

        End If

    End Sub

    ''' <summary>
    ''' Keeps only the characters of text found in ValidChars, in their order, using 1-based Mid$
    ''' positions; "12a3" with digits as ValidChars gives "123". If no character matches, X was
    ''' never assigned and the function returns Nothing.
    ''' </summary>
    Public Shared Function FilterString(ByRef text As String, ByRef ValidChars As String) As String
        Dim i As Integer
        Dim testchar As Char
        Dim X As String
        For i = 1 To Len(text)
            If InStr(ValidChars, Mid$(text, i, 1)) <> 0 Then
                X = X & (Mid$(text, i, 1))
            End If
        Next
        Return X
    End Function



    ''' <summary>
    ''' Sets the command text and then focuses txtFocus, so its GotFocus handler performs
    ''' agregarNuevoDetalle.
    ''' </summary>
    Private Sub Nuevo2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        txtFocus.Text = "agregarNuevoDetalle()"
        txtFocus.Focus()
    End Sub
    ''' <summary>
    ''' txtFocus carries a command in its Text, and focusing it runs that command. When "linea" adds
    ''' a line, the Text changes to "agregarNuevoDetalle()", so the second If also runs in the same
    ''' call and clears the detail fields for the next entry.
    ''' </summary>
    Private Sub txtFocus_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFocus.GotFocus
        If txtFocus.Text = "linea" Then
            agregarDetalle()
            If Not detalleAgregado Then Exit Sub
            txtFocus.Text = "agregarNuevoDetalle()"
            txtFocus.Focus()
        End If
        If txtFocus.Text = "agregarNuevoDetalle()" Then
            agregarNuevoDetalle()
            TextBox9.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Draws six thin controls as a frame around the control a. For a at (100,50) with width 80,
    ''' Linea2 runs along y 69 from x 98, 84 wide and 3 high. Because a is typed Object, Location,
    ''' Width and Height are resolved at run time, so a must be a control that has them.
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

        ' The offsets are fixed: the frame rises 25 pixels above a's top, while Linea2 lies 19
        ' pixels below it, whatever a's actual height.
        Linea1.SetBounds(a.Location.X - 2, a.Location.Y - 25, 3, 45)
        Linea2.SetBounds(a.Location.X - 2, a.Location.Y + 19, a.Width + 4, 3)
        Linea3.SetBounds(a.Location.X + a.Width - 1, a.Location.Y - 2, 3, a.Height + 2)
        Linea4.SetBounds(a.Location.X + a.Width - 16, a.Location.Y - 2, 15, 3)
        Linea5.SetBounds(a.Location.X + a.Width - 18, a.Location.Y - 25, 3, 25)
        Linea6.SetBounds(a.Location.X - 2, a.Location.Y - 25, a.Width - 16, 3)

    End Sub


End Class
