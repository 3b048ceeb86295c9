' Handles the debit form's printing and its grid of payment-order lines. ImprimirCheque asks for
' confirmation, reads the printer name for this machine, company and branch, and calls
' PrintReport. PrintReport builds the .rpt path in Dire and loads the report, whose data comes
' from ImpCheque; ImpCheque reads that same path, so Dire must be set first. A detail line is
' typed into TextBox17, TextBox19 and TxtMoneda4 and checked by agregarDetalle, which calls
' MakeDataset to append it to detordenpago. CargarDetalle reloads saved lines through those same
' fields, and agregarNuevoDetalle clears them after each line.
Imports BD.Datos
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class debitos
    Inherits System.Windows.Forms.Form

#Region " Definición de Variables "

#Region " DataSet"
    Dim sentdetpc As New SentDetallePc.DetPc
    Dim sentDebitos As New SentDebitos.SentDebitos
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Shared reader filled by ImprimirCheque and closed in its Finally, whether or not reading
    ''' failed.
    ''' </summary>
    Dim dr As SqlClient.SqlDataReader
    ''' <summary>
    ''' Name of the .rpt file, without extension, that ImprimirCheque hands to PrintReport; it also
    ''' picks the ImpCheque branch.
    ''' </summary>
    Dim Nombre_Reporte As String
    ''' <summary>
    ''' The codes of the company's debits, that Primero, Anterior, Siguiente and Ultimo move through
    ''' (BindingContext(ds, "Table")). VerificarDatos reloads it while CargarDatos is True: on
    ''' opening, and after a save, cancel or delete.
    ''' </summary>
    Dim ds As New DataSet
    Dim CargarDatos As Boolean = True
    ''' <summary>
    ''' The current debit with its descriptions (SentDebitos.DsRecorrerDescripcion), bound as
    ''' "Table.X" by AsignarDataBinds and AsignarDataBindsBuscar.
    ''' </summary>
    Dim DsMover As New DataSet
    ''' <summary>
    ''' NUMMONEDA of the account's currency, shown in the header of the grid's converted amount.
    ''' </summary>
    Dim numMoneda As String = ""
    ''' <summary>
    ''' The gradient colours' names as ColorChanged last saw them, written back by Closing.
    ''' </summary>
    Dim color1 As String
    Dim color2 As String
#End Region

#End Region

    ''' <summary>
    ''' Detail lines bound to DataGrid1. agregarDetalle checks NRORDEN against it for duplicates,
    ''' and TextBox17_Validated checks CODPROVEEDOR against it.
    ''' </summary>
    Dim detordenpago As DataTable
    Private myDataSet As Object
    ''' <summary>
    ''' 1-based position of the line being edited while EstadoDetalle is 2; agregarDetalle leaves
    ''' that row out of its duplicate check.
    ''' </summary>
    Dim Linea As Decimal
    ''' <summary>
    ''' 0 means a new line, so every row is checked for a duplicate order; 2 means an edit, so every
    ''' row but Linea is checked; any other value skips the check.
    ''' </summary>
    Dim EstadoDetalle As Integer
    ''' <summary>
    ''' The row MakeDataset appends to detordenpago and its 1-based position.
    ''' </summary>
    Dim i As Integer
    Dim newRow1 As DataRow
    Dim univo As Long
    ''' <summary>
    ''' Zero makes ImpCheque print with 0 decimals; any other value uses CANDECIMALESIMPORTE.
    ''' </summary>
    Dim decmal As Long
    ''' <summary>
    ''' Full path of the report last loaded by PrintReport; ImpCheque reads it while the report's
    ''' data is being built.
    ''' </summary>
    Dim Dire As String

    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TxtMoneda8 As TxtMoneda.TxtMoneda
    Friend WithEvents Volcar2 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar1 As System.Windows.Forms.PictureBox
    Friend WithEvents Volcar1 As System.Windows.Forms.PictureBox
    Friend WithEvents Borrar2 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents cmdNuevo As System.Windows.Forms.Button
    Friend WithEvents cmdGrabar As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox

    Private Sub ImprimirCheque()
        Dim frmMensaje As New frmMensaje
        frmMensaje.lblMensaje.Text = "Desea imprimir este Comprobante"
        frmMensaje.ShowDialog()
        If frmMensaje.DialogResult = Windows.Forms.DialogResult.Yes Then
            nomImpresora = ""
            Try
                ' The printer name is taken from the last row the reader returns. With no rows it
                ' stays "", and nothing is printed.
                dr = sentdetpc.Ultimo(univo, IpMaquina, EmpCodigo, SucCodigo)
                Try
                    While dr.Read
                        nomImpresora = dr.Item("impresora")
                    End While
                Catch
                Finally
                    dr.Close()
                    If nomImpresora = "" Then
                        Mensaje("No ha seleccionado una impresora")
                    Else
                        PrintReport(nomImpresora, Nombre_Reporte)
                        Mensaje("El Cheque se Impimio Correctamente")
                    End If
                    ' The reader is closed above, before printing. If PrintReport
                    ' throws, the outer Catch shows the no-printer message.
                End Try
            Catch ex As Exception
                MsgBox(ex.Message)
                Mensaje("No ha seleccionado una impresora")
                ' Exit Sub skips the Dispose at the end, since the dialog is released here
                ' already.
                frmMensaje.Dispose()
                Exit Sub
            End Try
        End If
        frmMensaje.Dispose()
    End Sub

    ''' <summary>
    ''' Looks for the report beside the program, or one folder up when the path ends in "bin". For
    ''' example, "C:\App\bin" becomes "C:\App\CheGenericoDif.rpt".
    ''' </summary>
    Private Sub PrintReport(ByVal printerName As String, ByVal Nombre_reporte As String)
        Dim sentSistemas As New Funcion.Sistema
        Dire = sentSistemas.AppPath(False)
        Try
            Dim strDbFolder As String
            strDbFolder = Dire.Substring(Dire.Length - 3, 3)
            If strDbFolder = "bin" Then
                Dire = Dire.Substring(0, Dire.Length - 4)
            End If
        Finally
        End Try
        ' Dire must hold the full path before SetDataSource below, because ImpCheque reads Dire.
        Dire = Dire + "\" + Nombre_reporte + ".rpt"
        Dim MyReportDocument As New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try
            MyReportDocument.Load(Dire)
            MyReportDocument.SetDataSource(ImpCheque(Nombre_reporte))
            MyReportDocument.PrintOptions.PrinterName = printerName
            ' Prints one copy, not collated, on the printer named in the detail row.
            MyReportDocument.PrintToPrinter(1, False, 0, 0)
        Finally
            ' Close and Dispose sit in Finally, so the loaded report is released even when loading
            ' or printing throws.
            MyReportDocument.Close()
            MyReportDocument.Dispose()
        End Try
    End Sub

    Function ImpCheque(Optional ByVal nomReporte As String = "") As DataSet
        Dim sentSistemas As New Funcion.Sistema
        Dim sentInforme As New TalnoTec.Informes
        Dim frmVerInformes As New VerInformes
        Dim PathX As String
        PathX = sentSistemas.AppPath(False)
        Try
            Dim strDbFolder As String
            strDbFolder = PathX.Substring(PathX.Length - 3, 3)
            If strDbFolder = "bin" Then
                PathX = PathX.Substring(0, PathX.Length - 4)
            End If
        Finally
        End Try
        PathX = PathX + "\DsBalance.xsd"
        Dim largo As Long
        Dim item As String
        Dim candoDecimales As Integer
        ' Needs Dire to be at least 18 characters long: largo-14 equals Len(Dire)-18, and
        ' Substring throws on a negative start.
        largo = Len(Dire) - 4
        item = Dire.Substring(largo - 14, 14)

        ' If decmal is 0, the cheque is printed with 0 decimals; if decmal is 1, it uses
        ' CANDECIMALESIMPORTE.
        If decmal = 0 Then
            candoDecimales = decmal
        Else
            candoDecimales = CANDECIMALESIMPORTE
        End If
        ' These four report names take ImpChequeDife, and every other name takes ImpCheque. Both
        ' get the same arguments: company, branch, TextBox3, TextBox14, TextBox5 and the decimals.
        Select Case nomReporte
            Case "CheGenericoDif", "CheGenericoDia", "CheGenericoDiaD", "CrystalReport1"
                Return sentInforme.ImpChequeDife(PathX, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox3.Text, TextBox14.Text, TextBox5.Text, candoDecimales)
            Case Else
                Return sentInforme.ImpCheque(PathX, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox3.Text, TextBox14.Text, TextBox5.Text, candoDecimales)
        End Select
    End Function

    ''' <summary>
    ''' The listing of the company's debits and cheques (TalnoTec.Informes.InfDebitos) in a
    ''' VerInformes window. The data's layout, DsBalance.xsd, is read beside the program, or in the
    ''' folder above it when the program runs from "bin".
    ''' </summary>
    Public Sub InformeDebitos()
        Dim path As String
        Dim frm As VerInformes
        Dim sentInf As New TalnoTec.Informes
        Dim objSistema As New Funcion.Sistema
        path = objSistema.AppPath(False)

        Dim carpeta As String
        Try
            carpeta = path.Substring(path.Length - 3, 3)
            If carpeta = "bin" Then
                path = path.Substring(0, path.Length - 4)
            End If
        Finally
        End Try
        path = path & "\DsBalance.xsd"

        frm = New VerInformes
        reporte = New Reportes.InfDebitos
        reporte.SetDataSource(sentInf.InfDebitos(path, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion))
        frm.MyCrystalReportViewer1.ReportSource = reporte
        frm.WindowState = FormWindowState.Maximized
        frm.Show()
        frm.TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Sets the shared search fields for the TIPOCHEQUE table before the lookup dialog opens. On
    ''' OK, TextBox15 gets the type's number, Label21 its description, and the Tag its code.
    ''' </summary>
    Private Sub Buscar_TipoCheque()
        Dim TipoCheque As New BuscarProducto
        CodigoBus = "CODTIPOCHEQUE" : NumCodigoBus = "NUMTIPOCHEQUE"
        DescripcionBus = "DESTIPOCHEQUE" : NombretablaBus = "TIPOCHEQUE"
        Dim nuevaFuncion As New Funcion.Funcion
        TipoCheque.Text = "Buscar Tipo Cheque"
        TipoCheque.ShowDialog()
        If TipoCheque.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim Resultado As Parametros = TipoCheque.ResultadoBusqueda
            TextBox15.Tag = Resultado.CodBuscar
            ' A code of 0 means nothing was chosen, so the shown number and description are left
            ' as they were.
            If TextBox15.Tag <> 0 Then
                TextBox15.Text = sentFuncion.Descripcion_Tabla("NUMTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", TextBox15.Tag, EmpCodigo)
                Label21.Text = sentFuncion.Descripcion_Tabla("DESTIPOCHEQUE", "TIPOCHEQUE", "CODTIPOCHEQUE", TextBox15.Tag, EmpCodigo)
            End If
        End If
        TipoCheque.Dispose()
    End Sub

    ''' <summary>
    ''' While the save button reads "&amp;Grabar", the date in TextBox4 is copied here. CDate throws
    ''' if TextBox4 does not hold a date.
    ''' </summary>
    Private Sub TextBox16_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox16.GotFocus
        If cmdGrabar.Text = "&Grabar" Then
            TextBox16.Text = CDate(TextBox4.Text)
            Dim est As Object = ""
            est = TextBox4.Text
        End If
    End Sub

    ''' <summary>
    ''' Enter on an empty provider ends line entry and moves to the save button; Enter on a filled
    ''' one moves to the order number. "*" opens the provider search.
    ''' </summary>
    Private Sub TextBox17_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox17.KeyPress
        Dim CaracterAscii As Short = Asc(e.KeyChar)
        If CaracterAscii = 13 Then
            If TextBox17.Text.Trim = "" Then
                MoverLinea(Me, False)
                cmdGrabar.Focus()
            Else
                TextBox19.Focus()
            End If
        End If
        If CaracterAscii = 42 Then
            Dim BuscarCliente As New BuscarProducto
            BuscarCliente.Text = "Proveedor"
            CodigoBus = "CODPROVEEDOR" : NumCodigoBus = "NUMPROVEEDOR"
            DescripcionBus = "RTRIM(APELLIDO)+', '+RTRIM(NOMBRE)" : NombretablaBus = "PROVEEDOR"
            BuscarCliente.ShowDialog()
            If BuscarCliente.DialogResult = Windows.Forms.DialogResult.OK Then
                Dim Resultado As Parametros = BuscarCliente.ResultadoBusqueda
                TextBox17.Tag = Resultado.CodBuscar
                If TextBox17.Tag <> 0 Then
                    TextBox17.Text = sentFuncion.Descripcion_Tabla("NUMPROVEEDOR", "PROVEEDOR", "CODPROVEEDOR", TextBox17.Tag, EmpCodigo)
                    ' The name is stored as "APELLIDO NOMBRE", without the comma the search list
                    ' shows.
                    TextBox18.Text = sentFuncion.Descripcion_Tabla("RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "PROVEEDOR", "CODPROVEEDOR", TextBox17.Tag, EmpCodigo)
                End If
            End If
            BuscarCliente.Dispose()
            ' Setting the code to 0 makes the check below mark the key handled, so the "*" is not
            ' typed into the box.
            CaracterAscii = 0
        End If
        If CaracterAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox17_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox17.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TxtMoneda4.Focus()
            Case Keys.Down
                TextBox18.Focus()
        End Select
    End Sub

    Private Sub TextBox17_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox17.GotFocus
        MoverLinea(sender, True)
    End Sub

    Private Sub TextBox18_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox18.GotFocus
        MoverLinea(sender, True)
    End Sub

    ''' <summary>
    ''' TxtFocus's text acts as a step flag. "linea" adds the line, then switches the text so the
    ''' second If in this same call clears the editor and returns to TextBox17.
    ''' </summary>
    Private Sub txtFocus_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFocus.GotFocus
        If TxtFocus.Text = "linea" Then
            Me.agregarDetalle()
            TxtFocus.Text = "agregarNuevoDetalle()"
            TxtFocus.Focus()
        End If
        If TxtFocus.Text = "agregarNuevoDetalle()" Then
            Me.agregarNuevoDetalle()
            TextBox17.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Rejects a line with a blank provider, order or amount, or with an order already listed. It
    ''' appends the line, rebinds the grid and puts the sum of importe in TxtMoneda1; for example,
    ''' 100 and 250.50 give 350.50.
    ''' </summary>
    Public Sub agregarDetalleOriginal()
        Dim punt As Integer
        Dim TotalF As Decimal
        If TextBox17.Text.Trim = "" Then
            Mensaje("Ingrese un Proveedor")
            TextBox3.Focus()
            Exit Sub
        End If
        If TextBox19.Text.Trim = "" Then
            Mensaje("Ingrese un Nro de Orden")
            TextBox19.Focus()
            Exit Sub
        End If
        If TxtMoneda4.Text.Trim = "" Then
            Mensaje("Ingrese un Importe")
            TxtMoneda4.Focus()
            Exit Sub
        End If
        For punt = 0 To detordenpago.Rows.Count - 1
            If TextBox19.Text = detordenpago.Rows(punt).Item("Nrorden") Then
                Mensaje("Ya cargo este Nro de Orden")
                TextBox19.Focus()
                Exit Sub
            End If
        Next
        Me.MakeDataset()
        Me.MakeDataStyle()
        Me.DataGrid1.DataSource = Me.myDataSet.tables("detordenpago")

        For punt = 0 To detordenpago.Rows.Count - 1
            TotalF = TotalF + detordenpago.Rows(punt).Item("importe")
        Next
        TxtMoneda1.Text = TotalF
        TxtMoneda1.TextoSQL(TxtMoneda1.Text)
    End Sub

    Public Sub agregarDetalle()

        Dim CodigoDetalle As Long
        If TextBox17.Text.Trim = "" Then
            Mensaje("Ingrese un Proveedor")
            TextBox17.Focus()
            Exit Sub
        End If
        If TextBox19.Text.Trim = "" Then
            Mensaje("Ingrese un Nro de Orden")
            TextBox19.Focus()
            Exit Sub
        End If
        If TxtMoneda4.Text.Trim = "" Then
            Mensaje("Ingrese un Importe")
            TxtMoneda4.Focus()
            Exit Sub
        End If
        Dim long1 As Long
        CodigoDetalle = detordenpago.Rows.Count
        For long1 = 1 To CodigoDetalle
            If EstadoDetalle = 2 And long1 <> Linea Then
                If detordenpago.Rows(long1 - 1).Item("NRORDEN") = TextBox19.Text Then
                    Mensaje("Ya existe este Nro de Orden en el detalle")
                    TextBox19.Focus()
                    Exit Sub
                End If
            Else
                If EstadoDetalle = 0 Then
                    If detordenpago.Rows(long1 - 1).Item("NRORDEN") = TextBox19.Text Then
                        Mensaje("Ya existe este Nro de Orden en el detalle")
                        TextBox19.Focus()
                        Exit Sub
                    End If
                End If
            End If
        Next
        Me.MakeDataset()
        Me.MakeDataStyle()

        ' With rows, the grid is rebound and its current cell moved to the last row. With none,
        ' the styles and source are cleared so no empty table shows.
        If detordenpago.Rows.Count <> 0 Then
            Me.DataGrid1.DataSource = detordenpago
            Dim var As Integer
            var = detordenpago.Rows.Count - 1
            Dim myCell As DataGridCell = New DataGridCell(var, 0)
            Me.DataGrid1.CurrentCell = myCell
        Else
            Me.DataGrid1.TableStyles.Clear()
            Me.DataGrid1.DataSource = Nothing
        End If
        totales()
        Me.agregarNuevoDetalle()

        TextBox19.Focus()
    End Sub

#Region "Procedimientos Utilizados para el detalle de la venta"
    ''' <summary>
    ''' Brings the add-mode pictures to the front, empties the editor fields, and sends focus to the
    ''' provider when saving is enabled, or to cmdNuevo when it is not.
    ''' </summary>
    Public Sub agregarNuevoDetalle()
        Volcar1.BringToFront()
        Volcar2.SendToBack()
        Borrar1.BringToFront()
        Borrar2.SendToBack()
        Me.limpiarDetalle()
        If cmdGrabar.Enabled Then
            TextBox17.Focus()
        Else
            cmdNuevo.Focus()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds detordenpago from the saved lines of debit Val(TextBox1.Text). Each line is written
    ''' into the editor fields and appended by MakeDataset, as if typed.
    ''' </summary>
    Private Sub CargarDetalle()
        Dim dr_detalle As DataTable
        dr_detalle = New DataTable
        dr_detalle.Rows.Clear()
        dr_detalle = sentDebitos.DsDetalle(Val(TextBox1.Text))

        Me.agregarNuevoDetalle()
        ' A new table keeps a reload from doubling the lines. Each row is pushed through the
        ' editor fields and appended by MakeDataset.
        Me.MakeTable()
        detordenpago.Rows.Clear()
        Try
            Dim punt As Integer
            For punt = 0 To dr_detalle.Rows.Count - 1
                TextBox17.Text = dr_detalle.Rows(punt).Item("NUMPROVEEDOR")
                TextBox18.Text = dr_detalle.Rows(punt).Item("DESPROVEEDOR")
                TextBox19.Text = dr_detalle.Rows(punt).Item("NROORDEN")
                TextBox22.Text = dr_detalle.Rows(punt).Item("NUMMONEDA")
                ' The decimals follow the order's currency: DECIMALES 1 gives CANDECIMALESIMPORTE,
                ' any other value gives 0. They are set before the amount is assigned so it is
                ' shown with them.
                Dim moneda As Long = sentFuncion.Validar_Tabla("CODMONEDA", "ORDENPAGO", "NROORDEN", Val(TextBox19.Text), EmpCodigo)
                Dim decimalest As String = sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", moneda, EmpCodigo)
                If Val(decimalest) = 1 Then
                    TxtMoneda4.TxtMonedaDecimales = CANDECIMALESIMPORTE
                Else
                    TxtMoneda4.TxtMonedaDecimales = 0
                End If
                TxtMoneda4.Text = dr_detalle.Rows(punt).Item("IMPORTEPAGO")
                TxtMoneda8.Text = dr_detalle.Rows(punt).Item("IMPORTE")

                TxtMoneda4.TextoSQL(TxtMoneda4.Text)
                TxtMoneda8.TextoSQL(TxtMoneda8.Text)
                Me.MakeDataset()
                Me.agregarNuevoDetalle()
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            dr_detalle.Dispose()
            Me.MakeDataStyle()
            If detordenpago.Rows.Count <> 0 Then
                Me.DataGrid1.DataSource = detordenpago
                Dim var As Integer
                var = detordenpago.Rows.Count - 1
                Dim myCell As DataGridCell = New DataGridCell(var, 0)
                Me.DataGrid1.CurrentCell = myCell
            Else
                Me.DataGrid1.TableStyles.Clear()
                Me.DataGrid1.DataSource = Nothing
            End If
            Me.agregarNuevoDetalle()
        End Try
    End Sub

    Private Sub TextBox19_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox19.GotFocus
        MoverLinea(sender, True)
    End Sub

    Private Sub TextBox19_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox19.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox17.Focus()
            Case Keys.Down
                TxtMoneda4.Focus()
        End Select
    End Sub

    Private Sub TextBox18_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox18.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox17.Focus()
            Case Keys.Down
                TxtMoneda4.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' The validation call writes the provider's name into the temporary label, which is then
    ''' copied into TextBox18.
    ''' </summary>
    Private Sub TextBox17_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox17.Validated
#Region " Validacion de tablas dependientes "
        Dim lbl As New Label
        lbl.Text = ""
        Mensaje(sentFuncion.validacion_codigo_tabla_dependiente(cmdGrabar, TextBox17, lbl, "CODPROVEEDOR", "PROVEEDOR", "RTRIM(APELLIDO)+' '+RTRIM(NOMBRE)", "NUMPROVEEDOR", EmpCodigo))

        TextBox18.Text = lbl.Text
#End Region
        ' Every line already listed must have the same CODPROVEEDOR as TextBox17.Tag. The first
        ' mismatch clears the provider and stops the loop, which leaves TextBox18 empty and skips
        ' the beneficiary below.
        If cmdGrabar.Enabled Then
            If Not TextBox17.Text = "" Then
                If detordenpago.Rows.Count <> 0 Then
                    Dim punt As Integer
                    For punt = 0 To detordenpago.Rows.Count - 1
                        If TextBox17.Tag <> detordenpago.Rows(punt).Item("CODPROVEEDOR") Then
                            Mensaje("Sólo puede ingresar órdenes de compra de" + vbNewLine + "un mismo Proveedor!")
                            TextBox17.Tag = 0
                            TextBox17.Text = ""
                            TextBox18.Text = ""
                            TextBox17.Focus()
                            Exit For
                        End If
                    Next
                End If
                If Not TextBox18.Text = "" Then
                    ' The beneficiary is the provider's BENEFICIARIO, or its name when that is
                    ' blank.
                    TextBox12.Text = sentFuncion.Descripcion_Tabla("BENEFICIARIO", "PROVEEDOR", "CODPROVEEDOR", TextBox17.Tag, EmpCodigo)
                    If TextBox12.Text = "" Then
                        TextBox12.Text = TextBox18.Text
                    End If
                End If
            End If
        End If
    End Sub
End Class
