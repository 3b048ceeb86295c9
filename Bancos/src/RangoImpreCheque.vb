Imports System.IO
Imports System.Xml
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

''' <summary>
''' "Impresión de Cheques por Rango" (Informes › Cheques › Impresión): prints the cheques of an
''' account whose numbers fall in a range, of one cheque type, on the chequebook's layout
''' (CHEQUERA.NOMREPORT) and on this workstation's printer for the chequebook's voucher (DETPC), as
''' debitos prints one cheque.
''' </summary>
Public Class RangoImpreCheque
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared helper for the table lookups (Descripcion_Tabla, Validar_Tabla) used by the key
    ''' handlers, the validations and the print.
    ''' </summary>
    Dim sentFuncion As New Funcion.Funcion
    ''' <summary>
    ''' Finds the printer this workstation has for a voucher; cmdActualiza_Click reads it through
    ''' Ultimo.
    ''' </summary>
    Dim sentdetpc As New SentDetallePc.DetPc
    ''' <summary>
    ''' Color1 and Color2 hold the names of the gradient colours as ColorChanged last set them; the
    ''' Closing handler writes them back to ElriVo.xml.
    ''' </summary>
    Private Color1 As String
    Private Color2 As String
    ''' <summary>
    ''' Nombre_Reporte, univo and decmal are recomputed by every cmdActualiza_Click before
    ''' PrintReport and ImpCheques read them: the chequebook's layout name, its voucher code and the
    ''' currency's decimals.
    ''' </summary>
    Private Nombre_Reporte As String
    Private univo As Long
    Private decmal As Long

    ''' <summary>
    ''' Refresh repaints the gradient with the new colour. The names are kept as strings because
    ''' Configuraciones reads them back with Color.FromName.
    ''' </summary>
    Private Sub ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TopLeftColor.ColorChanged, BottomRightColor.ColorChanged
        Me.Refresh()
        Color1 = TopLeftColor.Color.Name.ToString
        Color2 = BottomRightColor.Color.Name.ToString
    End Sub
    ''' <summary>
    ''' Fills the whole client area with a diagonal gradient from TopLeftColor to BottomRightColor
    ''' in place of the plain background; each paint creates a new brush, which Finally disposes.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim Brush As Brush
        Try
            Brush = New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, TopLeftColor.Color, BottomRightColor.Color, Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(Brush, Me.ClientRectangle)
        Catch
        Finally
            If Brush IsNot Nothing Then Brush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' The gradient is computed from ClientRectangle, so after a resize the whole form is repainted
    ''' to stretch it over the new size.
    ''' </summary>
    Private Sub RangoImpreCheque_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Window state and colours from ElriVo.xml beside the program (keys RangoImpreCheque,
    ''' RangoImpreChequeColor1, RangoImpreChequeColor2); "1" opens the window maximized.
    ''' </summary>
    Public Sub Configuraciones()
        ' ElriVo.xml is looked for beside the executing assembly. Only "add" nodes under
        ' configuration/Usuario are read, and a key that is absent leaves the designer's value.
        Dim archivo As New FileInfo(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
        Dim Doc As New XmlDocument
        Doc.Load(archivo.FullName)
        Dim MiNodo As XmlNode
        For Each MiNodo In Doc.Item("configuration").Item("Usuario")
            If (MiNodo.Name = "add") Then
                ' Example: value "1" opens maximized; "0" or any other value opens normal.
                If MiNodo.Attributes.GetNamedItem("key").Value = "RangoImpreCheque" Then
                    If MiNodo.Attributes.GetNamedItem("value").Value = "1" Then
                        Me.WindowState = FormWindowState.Maximized
                    Else
                        Me.WindowState = FormWindowState.Normal
                    End If
                End If
                If MiNodo.Attributes.GetNamedItem("key").Value = "RangoImpreChequeColor1" Then
                    ' The stored value is a colour name, in the form Color1 and Color2 save it.
                    TopLeftColor.Color = Color.FromName(MiNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
                If MiNodo.Attributes.GetNamedItem("key").Value = "RangoImpreChequeColor2" Then
                    BottomRightColor.Color = Color.FromName(MiNodo.Attributes.GetNamedItem("value").Value.ToString)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rewrites the same three keys in place: the window state as "1" when maximized and "0"
    ''' otherwise, and the colours from Color1 and Color2. Only nodes already in the file are
    ''' changed, none is added, and Save overwrites the file.
    ''' </summary>
    Private Sub RangoImpreCheque_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim archivo As New FileInfo(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\ElriVo.xml")
        Dim Doc As New XmlDocument
        Doc.Load(archivo.FullName)
        Dim MiNodo As XmlNode
        For Each MiNodo In Doc.Item("configuration").Item("Usuario")
            If (MiNodo.Name = "add") Then
                If MiNodo.Attributes.GetNamedItem("key").Value = "RangoImpreCheque" Then
                    If Me.WindowState = FormWindowState.Maximized Then
                        MiNodo.Attributes.GetNamedItem("value").Value = "1"
                    Else
                        MiNodo.Attributes.GetNamedItem("value").Value = "0"
                    End If
                End If
                If MiNodo.Attributes.GetNamedItem("key").Value = "RangoImpreChequeColor1" Then
                    MiNodo.Attributes.GetNamedItem("value").Value = Color1
                End If
                If MiNodo.Attributes.GetNamedItem("key").Value = "RangoImpreChequeColor2" Then
                    MiNodo.Attributes.GetNamedItem("value").Value = Color2
                End If
            End If
        Next
        Doc.Save(archivo.FullName)
    End Sub
    ''' <summary>
    ''' Esc (27) closes the form; AsignarEventos attaches this handler to the controls.
    ''' </summary>
    Private Sub Salir(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Asc(e.KeyChar) = 27 Then Me.Close()
    End Sub
    ''' <summary>
    ''' Sets fonts and colours from Principal's settings. Only the direct children of elControl are
    ''' visited, with no recursion into their own children, and the match is on the exact runtime
    ''' class name. A class derived from TextBox under another name keeps its font.
    ''' </summary>
    Private Sub AsignarEventos(ByVal elControl As System.Windows.Forms.Control)

        Dim funcion As New Funcion.Funcion
        ' Each font size is the configured size plus a quarter point.
        Dim t1 As Single = CDbl(Principal.TAMANO1) + 0.25
        ' Example: a configured size of 8 gives 8.25 points.
        Dim t2 As Single = CDbl(Principal.TAMANO2) + 0.25
        Dim t3 As Single = CDbl(Principal.TAMANO3) + 0.25
        Dim t4 As Single = CDbl(Principal.TAMANO4) + 0.25
        Dim Ctl As System.Windows.Forms.Control
        For Each Ctl In elControl.Controls
            ' Every direct child gets the Esc handler, so Esc closes the form from any field.
            AddHandler Ctl.KeyPress, AddressOf Salir
            ' Input controls take size TAMANO1 with CONCOLOR1, labels and group boxes TAMANO2 with
            ' CONCOLOR2, check boxes TAMANO1 with CONCOLOR4, and buttons TAMANO3 with CONCOLOR3.
            If Ctl.GetType.Name = "TextBox" Or _
            Ctl.GetType.Name = "RadioButton" Or Ctl.GetType.Name = "TxtConta" Or Ctl.GetType.Name = "ComboBox" Then
                Ctl.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, 0)
                ' ColorRed, ColorGreen and ColorBlue split the configured colour into components;
                ' CByte throws if one falls outside 0 to 255.
                Ctl.ForeColor = Color.FromArgb(CByte(funcion.ColorRed(Principal.CONCOLOR1)), CByte(funcion.ColorGreen(Principal.CONCOLOR1)), CByte(funcion.ColorBlue(Principal.CONCOLOR1)))
            End If
            If Ctl.GetType.Name = "Label" Or Ctl.GetType.Name = "GroupBox" Then
                Ctl.Font = New Font("Microsoft Sans Serif", t2, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctl.ForeColor = Color.FromArgb(CByte(funcion.ColorRed(Principal.CONCOLOR2)), CByte(funcion.ColorGreen(Principal.CONCOLOR2)), CByte(funcion.ColorBlue(Principal.CONCOLOR2)))
            End If
            If Ctl.GetType.Name = "CheckBox" Then
                Ctl.Font = New Font("Microsoft Sans Serif", t1, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctl.ForeColor = Color.FromArgb(CByte(funcion.ColorRed(Principal.CONCOLOR4)), CByte(funcion.ColorGreen(Principal.CONCOLOR4)), CByte(funcion.ColorBlue(Principal.CONCOLOR4)))
            End If
            If Ctl.GetType.Name = "Button" Then
                Ctl.Font = New Font("Microsoft Sans Serif", t3, FontStyle.Regular, GraphicsUnit.Point, 0)
                Ctl.ForeColor = Color.FromArgb(CByte(funcion.ColorRed(Principal.CONCOLOR3)), CByte(funcion.ColorGreen(Principal.CONCOLOR3)), CByte(funcion.ColorBlue(Principal.CONCOLOR3)))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Every message of this form goes through Principal.Mensaje, shown in this form's WinPopup1.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String)
        Principal.Mensaje(mensaje_desplegar, WinPopup1)
    End Sub
    ''' <summary>
    ''' The Tags of the bank and cheque-type boxes go back to 0 because Validaciones and
    ''' cmdActualiza_Click read those Tags as the keys. Campo_clave_tablas is cleared so the next
    ''' lookup starts from 0.
    ''' </summary>
    Public Sub Limpiar()
        TextBox1.Text = "" : TextBox1.Tag = 0
        TextBox2.Text = ""
        TextBox3.Text = "" : TextBox3.Tag = 0
        TextBox4.Text = ""
        TextBox5.Text = ""
        Label18.Text = ""
        Label30.Text = ""
        Label4.Text = ""
        Campo_clave_tablas = 0
        TextBox1.Focus()
    End Sub
    Public Sub texto()
        Label1.Text = "Banco*"
        Label13.Text = "Nro. de Cuenta*"
        Label3.Text = "Tipo de Cheque*"
        Label5.Text = "Desde Cheque*"
        Label2.Text = "Hasta Cheque*"
        cmdActualiza.Text = "&Imprimir"
        cmdLimpiar.Text = "&Limpiar"
        Tool.SetToolTip(cmdActualiza, "Imprime los cheques del rango")
    End Sub
    ''' <summary>
    ''' Configuraciones runs last, so the saved window state and colours are applied after the
    ''' fields are cleared and labelled.
    ''' </summary>
    Private Sub RangoImpreCheque_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AsignarEventos(Me)
        Limpiar()
        texto()
        Configuraciones()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        ' Enter moves on to the account.
        If tecla = 13 Then
            TextBox2.Focus()
        End If
        ' '*' opens the lookup. The key is then cleared so the asterisk is not typed into the
        ' field.
        If tecla = 42 Then
            ' The lookup leaves its result in Campo_clave_tablas, Campo_numero_tablas and
            ' Campo_descripcion_tablas; a key of 0 means nothing was chosen, and then the bank
            ' fields are cleared.
            Buscar_Tabla("BANCO", "DESBANCO", "CODBANCO", "NUMBANCO", "Buscar Banco", "", "", "", "", "", "", "", "", "", "", "", "")
            If Campo_clave_tablas = 0 Then
                TextBox1.Tag = 0
                TextBox1.Text = ""
                Label18.Text = ""
            Else
                ' Tag holds CODBANCO, the key used for queries, while Text shows NUMBANCO.
                TextBox1.Tag = Campo_clave_tablas
                ' The shown number and description are read back from the chosen key, not taken
                ' from the lookup's other results.
                TextBox1.Text = sentFuncion.Descripcion_Tabla("NUMBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
                Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", Campo_clave_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        ' Single exit: any key set to 0 above, the lookup asterisk included, is swallowed.
        If tecla = 0 Then e.Handled = True
    End Sub
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        Dim str As Object
        ' Any key not in this set is swallowed. '*' is included so that it can reach the lookup
        ' below.
        str = "abcdefghijklmnñopqrstuvwxyzABCDEFGHIJKLMNÑOPQRSTUVWXYZáéíóúÁÉÍÓÚ/&#@0123456789*" & Chr(8) & Chr(13) & " "
        If InStr(str, Chr(tecla)) = 0 Then
            tecla = 0
        Else
            If tecla = 13 Then
                TextBox3.Focus()
            End If
        End If
        If tecla = 42 Then
            ' The search is limited to the bank in TextBox1.Tag. With no bank chosen, Val gives 0,
            ' so the filter becomes C.CODBANCO = 0.
            Buscar_Tabla("CUENTABANCARIA C", "C.DESCRIPCION", "C.NUMCUENTA", "C.NUMCUENTA", "Buscar Cuenta", "C.CODBANCO = " & Val(TextBox1.Tag) & " AND C.CODEMPRESA = ", "", "", "", "", "", "", "", "", "", "", "")
            ' Account lookups return a string key in Campo_numero_tablas, with "0" meaning nothing
            ' was chosen.
            If Campo_numero_tablas = "0" Then
                TextBox2.Tag = 0
                TextBox2.Text = ""
                Label30.Text = ""
            Else
                ' Unlike the bank box, Tag here holds the account number as text, since accounts
                ' are keyed by NUMCUENTA.
                TextBox2.Tag = Campo_numero_tablas
                TextBox2.Text = sentFuncion.Descripcion_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
                Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", Campo_numero_tablas, EmpCodigo)
            End If
            tecla = 0
        End If
        If tecla = 0 Then e.Handled = True
    End Sub
    ''' <summary>
    ''' The cheque type: "*" opens the search of types; the number boxes take digits; Enter goes on.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        ' Typed keys other than Enter and "*" pass into the box. Only the lookup sets Tag here;
        ' TextBox3_Validated checks what was typed.
        Dim tecla As Short = Asc(e.KeyChar)
        If tecla = 13 Then TextBox4.Focus()
        If tecla = 42 Then
            Buscar_Tabla("TIPOCHEQUE", "DESTIPOCHEQUE", "CODTIPOCHEQUE", "NUMTIPOCHEQUE", "Buscar Tipo de Cheque", "", "", "", "", "", "", "", "", "", "", "", "")
            ' When the search is left with nothing chosen, the previous type stays.
            If Not Campo_clave_tablas = 0 Then
                TextBox3.Tag = Campo_clave_tablas
                TextBox3.Text = Campo_numero_tablas
                Label4.Text = Campo_descripcion_tablas
            End If
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Cheque numbers: keys not in StringCadena are swallowed, and so is "*" even if StringCadena
    ''' holds it. Enter moves from the first number to the last, then to Imprimir, but only if
    ''' StringCadena contains Chr(13), since the first test would swallow it otherwise.
    ''' </summary>
    Private Sub Numero_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress, TextBox5.KeyPress
        Dim tecla As Short = Asc(e.KeyChar)
        If InStr(StringCadena, Chr(tecla)) = 0 Or tecla = 42 Then
            e.Handled = True
        ElseIf tecla = 13 Then
            If sender Is TextBox4 Then TextBox5.Focus() Else cmdActualiza.Focus()
        End If
    End Sub
    Private Sub cmdLimpiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLimpiar.Click
        Limpiar()
    End Sub

    ''' <summary>
    ''' A typed bank number is turned into its CODBANCO in Tag, which is 0 when no bank has that
    ''' number; both that case and an empty box give a message and put focus back on the box.
    ''' </summary>
    Private Sub TextBox1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Validated
        If Not RTrim(TextBox1.Text.Trim) = "" Then
            TextBox1.Tag = sentFuncion.Validar_Tabla("CODBANCO", "BANCO", "NUMBANCO", TextBox1.Text, EmpCodigo)
            Label18.Text = sentFuncion.Descripcion_Tabla("DESBANCO", "BANCO", "CODBANCO", TextBox1.Tag, EmpCodigo)
            If TextBox1.Tag = 0 Then
                Mensaje("Codigo No Existe!!!")
                TextBox1.Focus()
            End If
        Else
            Label18.Text = ""
            Mensaje("Ingrese un Banco")
            TextBox1.Focus()
        End If
    End Sub
    Private Sub TextBoX2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox2.Validated
        ' Tag is recomputed even when the text is empty.
        TextBox2.Tag = sentFuncion.Validar_Tabla("NUMCUENTA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
        If Not RTrim(TextBox2.Text) = "" Then
            Label30.Text = sentFuncion.Descripcion_Tabla("DESCRIPCION", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
            ' An empty description means the account does not exist.
            If Label30.Text = "" Then
                Mensaje("Codigo No Existe!!!")
                TextBox2.Focus()
            End If
            If Not RTrim(TextBox1.Text) = "" Then
                Dim codigo As String
                ' The account's own bank code, as text, compared below with the chosen bank's key.
                codigo = sentFuncion.Descripcion_Tabla("CODBANCO", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo)
                ' Val makes a blank or non-numeric code count as 0 on either side, so the
                ' comparison never throws.
                If Not Val(codigo) = Val(TextBox1.Tag) Then
                    Mensaje("La Cuenta no corresponde al Banco ingresado")
                    TextBox2.Focus()
                Else

                End If
            End If
        Else
            Label30.Text = ""
        End If
    End Sub
    Private Sub TextBox3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Validated
        Mensaje(funcion.validacion_codigo_tabla_dependiente(cmdActualiza, TextBox3, Label4, "CODTIPOCHEQUE", "TIPOCHEQUE", "DESTIPOCHEQUE", "NUMTIPOCHEQUE", EmpCodigo))
    End Sub
    ''' <summary>
    ''' Once the range is complete, its two ends are checked against each other by
    ''' validacion_rango_informe.
    ''' </summary>
    Private Sub TextBox5_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.Validated
        Mensaje(funcion.validacion_rango_informe(TextBox4, TextBox5))
    End Sub

    ''' <summary>
    ''' Checks the account, then the cheque type, then the range, and stops at the first failure
    ''' with focus on that field. The type is checked by Tag, because text typed without a valid
    ''' type leaves Tag at 0. Both ends of the range are required.
    ''' </summary>
    Function Validaciones() As Boolean
        If TextBox2.Text.Trim = "" Then
            Mensaje("Ingrese una Cuenta")
            TextBox2.Focus()
            Return False
        End If
        If Val(TextBox3.Tag) = 0 Then
            Mensaje("Ingrese un Tipo de Cheque")
            TextBox3.Focus()
            Return False
        End If
        If TextBox4.Text.Trim = "" Or TextBox5.Text.Trim = "" Then
            Mensaje("Ingrese el rango de Cheques")
            TextBox4.Focus()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' As debitos does for one cheque: the chequebook of the account, bank and cheque type gives the
    ''' layout (NOMREPORT) and the voucher (CODCOMPROBANTE) whose printer on this workstation
    ''' (DETPC) prints; the account's currency tells whether the amounts carry decimals.
    ''' </summary>
    Private Sub cmdActualiza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdActualiza.Click
        If Not Validaciones() Then Exit Sub
        ' Descripcion_Tabla's last argument otherwise carries just the company code; here the bank
        ' and type conditions are appended to it so the chequebook is found by account, bank and
        ' cheque type together. Example: company 1, bank key 3 and type key 2 give "1  and
        ' CODBANCO = 3  and CODTIPOCHEQUE = 2".
        Dim chequera As String = EmpCodigo & "  and CODBANCO = " & CLng(Val(TextBox1.Tag)) & "  and CODTIPOCHEQUE = " & CLng(Val(TextBox3.Tag))
        Nombre_Reporte = sentFuncion.Descripcion_Tabla("NOMREPORT", "CHEQUERA", "NUMCUENTA", TextBox2.Text, chequera)
        ' Val turns an empty voucher code into 0.
        univo = Val(sentFuncion.Descripcion_Tabla("CODCOMPROBANTE", "CHEQUERA", "NUMCUENTA", TextBox2.Text, chequera))
        ' Two lookups in one: the account gives its CODMONEDA, and that currency gives DECIMALES.
        decmal = Val(sentFuncion.Descripcion_Tabla("DECIMALES", "MONEDA", "CODMONEDA", sentFuncion.Descripcion_Tabla("CODMONEDA", "CUENTABANCARIA", "NUMCUENTA", TextBox2.Text, EmpCodigo), EmpCodigo))
        ' An empty layout name means no chequebook matched the account, bank and type.
        If Nombre_Reporte = "" Then
            Mensaje("La cuenta no tiene una chequera de este tipo de cheque")
            Exit Sub
        End If
        ' Cleared first so a printer from an earlier print is never reused; if the reader returns
        ' several rows, the last one wins.
        nomImpresora = ""
        ' The printer is looked up by voucher, this machine's IpMaquina, company and branch.
        Dim dr As SqlClient.SqlDataReader = sentdetpc.Ultimo(univo, IpMaquina, EmpCodigo, SucCodigo)
        Try
            While dr.Read
                nomImpresora = dr.Item("impresora")
            End While
        Finally
            ' The reader is closed in Finally, even if reading a row throws.
            dr.Close()
        End Try
        If nomImpresora = "" Then
            Mensaje("No ha seleccionado una impresora")
            Exit Sub
        End If
        ' Any exception while loading, filling or printing becomes a message; the success message
        ' shows only once PrintToPrinter has returned.
        Try
            PrintReport(nomImpresora, Nombre_Reporte)
            Mensaje("Los Cheques se Imprimieron Correctamente")
        Catch ex As Exception
            Mensaje(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the layout beside the program, with equal margins, fills it with the cheques of the
    ''' range and sends it to the printer, without a preview.
    ''' </summary>
    Private Sub PrintReport(ByVal printerName As String, ByVal Nombre_reporte As String)
        Dim cr As New ReportDocument
        cr.Load(Carpeta() & "\" & Nombre_reporte & ".rpt")
        Dim margin As PageMargins = cr.PrintOptions.PageMargins
        ' All four margins are 350 twips, about a quarter inch.
        margin.bottomMargin = 350
        margin.leftMargin = 350
        margin.rightMargin = 350
        margin.topMargin = 350
        cr.PrintOptions.ApplyPageMargins(margin)
        ' The data is set once the margins are applied, and the printer is named before printing,
        ' so the output goes to the workstation's printer and not the default.
        cr.SetDataSource(ImpCheques(Nombre_reporte))
        cr.PrintOptions.PrinterName = printerName
        ' One copy, not collated; start and end page 0 print every page.
        cr.PrintToPrinter(1, False, 0, 0)
    End Sub
    ''' <summary>
    ''' The cheques of the range, as TalnoTec.Informes gives them for the layout: the layouts that
    ''' debitos prints with ImpChequeDife take ImpPorRangoChequeDife, the others
    ''' ImpChequePorRangoCheque.
    ''' </summary>
    Private Function ImpCheques(ByVal nomReporte As String) As DataSet
        Dim sentInforme As New TalnoTec.Informes
        Dim xsd As String = Carpeta() & "\DsBalance.xsd"
        Dim candoDecimales As Integer
        ' Amounts carry decimals only if the account's currency has them. Example: decmal 0 gives
        ' 0; decmal 2 gives CANDECIMALESIMPORTE.
        If decmal = 0 Then candoDecimales = 0 Else candoDecimales = CANDECIMALESIMPORTE
        Select Case nomReporte
            ' The layout name must equal one of these exactly, as stored in CHEQUERA.NOMREPORT.
            Case "CheGenericoDif", "CheGenericoDia", "CheGenericoDiaD", "CrystalReport1"
                ' Both builders take the same arguments: the range, bank, account, decimals, and
                ' the cheque type as the text of its key (Tag 3 gives "3").
                Return sentInforme.ImpPorRangoChequeDife(xsd, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox4.Text, TextBox5.Text, TextBox1.Text, TextBox2.Text, candoDecimales, CStr(Val(TextBox3.Tag)))
            Case Else
                Return sentInforme.ImpChequePorRangoCheque(xsd, EmpCodigo, EmpDescripcion, SucCodigo, SucDescripcion, TextBox4.Text, TextBox5.Text, TextBox1.Text, TextBox2.Text, candoDecimales, CStr(Val(TextBox3.Tag)))
        End Select
    End Function
    ''' <summary>
    ''' The program's folder; one ending in "bin" keeps the layouts one level up.
    ''' </summary>
    Private Function Carpeta() As String
        Dim obj As New Funcion.Sistema
        Dim informe As String = obj.AppPath()
        ' Example: a folder ending in "\bin" loses those four characters, so the layouts and
        ' DsBalance.xsd are looked for in its parent.
        If informe.Length >= 3 AndAlso informe.Substring(informe.Length - 3, 3) = "bin" Then
            informe = informe.Substring(0, informe.Length - 4)
        End If
        Return informe
    End Function

End Class
