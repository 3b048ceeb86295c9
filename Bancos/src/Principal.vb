Imports System.IO
Imports System.Xml

''' <summary>
''' The program's globals: who is working (user, company, branch, workstation), the display
''' settings every screen applies, the values the search dialogs read, the shared Funcion and the
''' report on show. The forms read them bare or as Principal.X; the start sets the session values.
''' </summary>
Public Module Principal

    ' Session: set by the start once the user and company are chosen.
    Public UsuCodigo As Long
    Public UsuDescripcion As String = ""
    Public UsuNivel As Integer
    Public EmpCodigo As Long
    Public EmpDescripcion As String = ""
    Public SucCodigo As Long
    Public SucDescripcion As String = ""
    ' SISTEMAS.NUMSISTEMAS of this program and the MODULOS.DESMODULO of the menu item being opened.
    Public NumSistemas As String = "BANCOS"
    Public ModuloCodigo As String = ""
    ' The workstation key of DETPC, which gives the printer of each kind of voucher.
    Public IpMaquina As String = ""

    ' Display: text colours as "red,green,blue" (read by Funcion.ColorRed/Green/Blue) and font
    ' sizes, to which the forms add 0.25 (8 gives the designer's 8.25). 1 is for text boxes,
    ' radio buttons and combos, 2 for labels and group boxes, 3 for buttons, 4 for check boxes.
    Public CONCOLOR1 As String = "0,0,0"
    Public CONCOLOR2 As String = "0,0,0"
    Public CONCOLOR3 As String = "0,0,0"
    Public CONCOLOR4 As String = "0,0,0"
    Public TAMANO1 As Single = 8
    Public TAMANO2 As Single = 8
    Public TAMANO3 As Single = 8
    Public TAMANO4 As Single = 8
    ' The keys the text boxes let through (any other is swallowed): letters, accented letters and
    ' ñ, digits, space and the punctuation of names, codes and amounts, Backspace, Enter (moves
    ' on) and "*" (opens the search). Not the single quote: the screens build their SQL from
    ' what these boxes hold.
    Public StringCadena As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZÁÉÍÓÚÜÑabcdefghijklmnopqrstuvwxyzáéíóúüñ0123456789 .,-/&()" & vbBack & vbCr & "*"
    Public CANDECIMALESIMPORTE As Integer = 2
    Public CANDECIMALESCANTIDAD As Integer = 2
    ' Dates as the Fecha boxes take them: the third character is the separator.
    Public FORMATOFECHA As String = "dd/MM/yyyy"
    ' Ledger accounts as the TxtConta boxes show them: "#" a digit, "&" a level separator.
    Public FORMATOCUENTA As String = "#&##&##&##&###"
    ' TIPODEBITO number of the cheque (ElriVo.xml key TipoCh), read by Configuraciones.
    Public Tcheque As String = ""
    ' Main and second currency, as MONEDA.NUMMONEDA.
    Public MONEDA1 As String = "1"
    Public MONEDA2 As String = "2"
    ' Printer of the voucher being printed.
    Public nomImpresora As String = ""

    ' Search: table and fields that BuscarProducto lists, set by its caller before ShowDialog.
    Public CodigoBus As String = ""
    Public NumCodigoBus As String = ""
    Public DescripcionBus As String = ""
    Public NombretablaBus As String = ""

    Public funcion As New Funcion.Funcion
    ' The report on show in a VerInformes window.
    Public reporte As CrystalDecisions.CrystalReports.Engine.ReportDocument
    ' The main window.
    Public MDI As Form

    ''' <summary>
    ''' The program's entry point: reads the program-wide settings, asks the sign-in (Inicio: the
    ''' company, user and password, checked through Funcion.usuario, which sets the session values)
    ''' and, once it passes, runs MDIBancos with its menu until it is closed. Cancelling the sign-in
    ''' ends the program.
    ''' </summary>
    Public Sub Main()
        Configuraciones()
        Dim ingreso As New Inicio
        If ingreso.ShowDialog() <> DialogResult.OK Then Exit Sub
        ingreso.Dispose()
        MDI = New MDIBancos
        Application.Run(MDI)
    End Sub

    ''' <summary>
    ''' Shows a message: in the form's pop-up when one is given, as the forms' own Mensaje do, or
    ''' else in a message box. "0" shows nothing.
    ''' </summary>
    Public Sub Mensaje(ByVal mensaje_desplegar As String, Optional ByVal popup As WinPopup.WinPopup = Nothing)
        If mensaje_desplegar = "0" Then Return
        If popup Is Nothing Then
            MsgBox(mensaje_desplegar, MsgBoxStyle.Information, "ElriVo")
        Else
            popup.WinPopupTitulo = "ElriVo"
            popup.WinPopupMensaje = mensaje_desplegar
            popup.WinPopupAutoHide = True
            popup.WinPopupGosthSpeed = 25
            popup.WinPopupAutoShow = True
            popup.WinPopupGosth = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the program-wide settings of ElriVo.xml, beside the program: TipoCh, the cheque's
    ''' debit type, into Tcheque.
    ''' </summary>
    Public Sub Configuraciones()
        Dim DirectoriodelPrograma As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(New FileInfo(DirectoriodelPrograma + "\ElriVo.xml").FullName)
        For Each node As XmlNode In xmlDoc("configuration")("Usuario")
            If node.Name = "add" AndAlso node.Attributes.GetNamedItem("key").Value = "TipoCh" Then
                Tcheque = node.Attributes.GetNamedItem("value").Value
            End If
        Next
    End Sub

End Module
