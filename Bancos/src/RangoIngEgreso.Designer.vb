<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RangoIngEgreso
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents Tool As System.Windows.Forms.ToolTip
    Friend WithEvents cmdLimpiar As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtBanco1 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtNroCuenta1 = New System.Windows.Forms.TextBox
        Me.Tool = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdLimpiar = New System.Windows.Forms.Button
        Me.lblNroCuenta1 = New System.Windows.Forms.Label
        Me.lblBanco1 = New System.Windows.Forms.Label
        Me.TopLeftColor = New LaMarvin.Windows.Forms.ColorPicker
        Me.BottomRightColor = New LaMarvin.Windows.Forms.ColorPicker
        Me.cmdActualiza = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.WinPopup1 = New WinPopup.WinPopup
        Me.TxtMoneda1 = New TxtMoneda.TxtMoneda(Me.components)
        Me.TextBox19 = New System.Windows.Forms.TextBox
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Fecha1 = New Fecha.Fecha
        Me.Fecha2 = New Fecha.Fecha
        Me.txtNroCuenta2 = New System.Windows.Forms.TextBox
        Me.txtBanco2 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblNroCuenta2 = New System.Windows.Forms.Label
        Me.lblBanco2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtBanco1
        '
        Me.txtBanco1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBanco1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtBanco1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBanco1.Location = New System.Drawing.Point(168, 16)
        Me.txtBanco1.MaxLength = 5
        Me.txtBanco1.Name = "txtBanco1"
        Me.txtBanco1.TabIndex = 91
        Me.txtBanco1.Text = "TXTBANCO1"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label13.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label13.Location = New System.Drawing.Point(2, 40)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(157, 20)
        Me.Label13.TabIndex = 116
        Me.Label13.Text = "Nro. de Cuenta 1*"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Location = New System.Drawing.Point(0, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(157, 20)
        Me.Label5.TabIndex = 121
        Me.Label5.Text = "Desde Fecha  Vcto"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNroCuenta1
        '
        Me.txtNroCuenta1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNroCuenta1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNroCuenta1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNroCuenta1.Location = New System.Drawing.Point(168, 40)
        Me.txtNroCuenta1.MaxLength = 30
        Me.txtNroCuenta1.Name = "txtNroCuenta1"
        Me.txtNroCuenta1.TabIndex = 92
        Me.txtNroCuenta1.Text = "TXTNROCUENTA1"
        '
        'cmdLimpiar
        '
        Me.cmdLimpiar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLimpiar.BackColor = System.Drawing.Color.Transparent
        Me.cmdLimpiar.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdLimpiar.ForeColor = System.Drawing.Color.SteelBlue
        Me.cmdLimpiar.Location = New System.Drawing.Point(632, 40)
        Me.cmdLimpiar.Name = "cmdLimpiar"
        Me.cmdLimpiar.Size = New System.Drawing.Size(96, 23)
        Me.cmdLimpiar.TabIndex = 112
        Me.cmdLimpiar.Text = "&Limpiar"
        '
        'lblNroCuenta1
        '
        Me.lblNroCuenta1.BackColor = System.Drawing.Color.Transparent
        Me.lblNroCuenta1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblNroCuenta1.Location = New System.Drawing.Point(276, 40)
        Me.lblNroCuenta1.Name = "lblNroCuenta1"
        Me.lblNroCuenta1.Size = New System.Drawing.Size(504, 20)
        Me.lblNroCuenta1.TabIndex = 133
        Me.lblNroCuenta1.Text = "lblNroCuenta1"
        Me.lblNroCuenta1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBanco1
        '
        Me.lblBanco1.BackColor = System.Drawing.Color.Transparent
        Me.lblBanco1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblBanco1.Location = New System.Drawing.Point(276, 16)
        Me.lblBanco1.Name = "lblBanco1"
        Me.lblBanco1.Size = New System.Drawing.Size(496, 20)
        Me.lblBanco1.TabIndex = 125
        Me.lblBanco1.Text = "lblBanco1"
        Me.lblBanco1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TopLeftColor
        '
        Me.TopLeftColor.Color = System.Drawing.SystemColors.Control
        Me.TopLeftColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.TopLeftColor.ForeColor = System.Drawing.Color.Cyan
        Me.TopLeftColor.Location = New System.Drawing.Point(0, 0)
        Me.TopLeftColor.Name = "TopLeftColor"
        Me.TopLeftColor.Size = New System.Drawing.Size(12, 13)
        Me.TopLeftColor.TabIndex = 114
        Me.TopLeftColor.Text = "ColorPicker1"
        Me.TopLeftColor.TextDisplayed = False
        '
        'BottomRightColor
        '
        Me.BottomRightColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BottomRightColor.Color = System.Drawing.SystemColors.Control
        Me.BottomRightColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.BottomRightColor.Location = New System.Drawing.Point(733, 266)
        Me.BottomRightColor.Name = "BottomRightColor"
        Me.BottomRightColor.Size = New System.Drawing.Size(12, 13)
        Me.BottomRightColor.TabIndex = 113
        Me.BottomRightColor.Text = "ColorPicker1"
        Me.BottomRightColor.TextDisplayed = False
        '
        'cmdActualiza
        '
        Me.cmdActualiza.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdActualiza.BackColor = System.Drawing.Color.Transparent
        Me.cmdActualiza.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdActualiza.ForeColor = System.Drawing.Color.SteelBlue
        Me.cmdActualiza.Location = New System.Drawing.Point(632, 16)
        Me.cmdActualiza.Name = "cmdActualiza"
        Me.cmdActualiza.Size = New System.Drawing.Size(96, 23)
        Me.cmdActualiza.TabIndex = 143
        Me.cmdActualiza.Text = "Mostrar"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(0, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(157, 20)
        Me.Label2.TabIndex = 144
        Me.Label2.Text = "Hasta Fecha  Vcto"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(2, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(157, 20)
        Me.Label1.TabIndex = 145
        Me.Label1.Text = "Banco 1*"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'WinPopup1
        '
        Me.WinPopup1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WinPopup1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.WinPopup1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.WinPopup1.Location = New System.Drawing.Point(504, 165)
        Me.WinPopup1.Name = "WinPopup1"
        Me.WinPopup1.Size = New System.Drawing.Size(230, 100)
        Me.WinPopup1.TabIndex = 146
        Me.WinPopup1.Visible = False
        Me.WinPopup1.WinPopupAutoHide = False
        Me.WinPopup1.WinPopupAutoShow = False
        Me.WinPopup1.WinPopupGosth = False
        Me.WinPopup1.WinPopupGosthSpeed = 25
        '
        'TxtMoneda1
        '
        Me.TxtMoneda1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtMoneda1.Location = New System.Drawing.Point(168, 184)
        Me.TxtMoneda1.MaxLength = 10
        Me.TxtMoneda1.Name = "TxtMoneda1"
        Me.TxtMoneda1.TabIndex = 351
        Me.TxtMoneda1.Text = "TxtMoneda1"
        Me.TxtMoneda1.TxtMonedaBase = "0"
        Me.TxtMoneda1.TxtMonedaDecimales = Nothing
        '
        'TextBox19
        '
        Me.TextBox19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox19.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox19.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox19.Location = New System.Drawing.Point(168, 160)
        Me.TextBox19.MaxLength = 5
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(70, 20)
        Me.TextBox19.TabIndex = 350
        Me.TextBox19.Text = "TEXTBOX19"
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label38.Location = New System.Drawing.Point(0, 160)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(160, 20)
        Me.Label38.TabIndex = 352
        Me.Label38.Text = "Label38"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label39.Location = New System.Drawing.Point(0, 184)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(160, 20)
        Me.Label39.TabIndex = 353
        Me.Label39.Text = "Label39"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label12.Location = New System.Drawing.Point(276, 160)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(552, 20)
        Me.Label12.TabIndex = 354
        Me.Label12.Text = "Label12"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Fecha1
        '
        Me.Fecha1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fecha1.FechaDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.Fecha1.Location = New System.Drawing.Point(168, 112)
        Me.Fecha1.MaxLength = 10
        Me.Fecha1.Name = "Fecha1"
        Me.Fecha1.TabIndex = 355
        Me.Fecha1.Text = "Fecha1"
        '
        'Fecha2
        '
        Me.Fecha2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Fecha2.FechaDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.Fecha2.Location = New System.Drawing.Point(168, 136)
        Me.Fecha2.MaxLength = 10
        Me.Fecha2.Name = "Fecha2"
        Me.Fecha2.TabIndex = 356
        Me.Fecha2.Text = "Fecha2"
        '
        'txtNroCuenta2
        '
        Me.txtNroCuenta2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNroCuenta2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtNroCuenta2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNroCuenta2.Location = New System.Drawing.Point(168, 88)
        Me.txtNroCuenta2.MaxLength = 30
        Me.txtNroCuenta2.Name = "txtNroCuenta2"
        Me.txtNroCuenta2.TabIndex = 358
        Me.txtNroCuenta2.Text = "TXTNROCUENTA2"
        '
        'txtBanco2
        '
        Me.txtBanco2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBanco2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtBanco2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBanco2.Location = New System.Drawing.Point(168, 64)
        Me.txtBanco2.MaxLength = 5
        Me.txtBanco2.Name = "txtBanco2"
        Me.txtBanco2.TabIndex = 357
        Me.txtBanco2.Text = "TXTBANCO2"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(0, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(157, 20)
        Me.Label3.TabIndex = 362
        Me.Label3.Text = "Banco 2*"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label4.Location = New System.Drawing.Point(0, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(157, 20)
        Me.Label4.TabIndex = 359
        Me.Label4.Text = "Nro. de Cuenta 2*"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblNroCuenta2
        '
        Me.lblNroCuenta2.BackColor = System.Drawing.Color.Transparent
        Me.lblNroCuenta2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblNroCuenta2.Location = New System.Drawing.Point(276, 88)
        Me.lblNroCuenta2.Name = "lblNroCuenta2"
        Me.lblNroCuenta2.Size = New System.Drawing.Size(504, 20)
        Me.lblNroCuenta2.TabIndex = 361
        Me.lblNroCuenta2.Text = "lblNroCuenta2"
        Me.lblNroCuenta2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBanco2
        '
        Me.lblBanco2.BackColor = System.Drawing.Color.Transparent
        Me.lblBanco2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.lblBanco2.Location = New System.Drawing.Point(276, 64)
        Me.lblBanco2.Name = "lblBanco2"
        Me.lblBanco2.Size = New System.Drawing.Size(496, 20)
        Me.lblBanco2.TabIndex = 360
        Me.lblBanco2.Text = "lblBanco2"
        Me.lblBanco2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RangoIngEgreso
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(744, 278)
        Me.Controls.Add(Me.WinPopup1)
        Me.Controls.Add(Me.txtNroCuenta2)
        Me.Controls.Add(Me.txtBanco2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblNroCuenta2)
        Me.Controls.Add(Me.lblBanco2)
        Me.Controls.Add(Me.Fecha2)
        Me.Controls.Add(Me.Fecha1)
        Me.Controls.Add(Me.TxtMoneda1)
        Me.Controls.Add(Me.TextBox19)
        Me.Controls.Add(Me.txtNroCuenta1)
        Me.Controls.Add(Me.txtBanco1)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdActualiza)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmdLimpiar)
        Me.Controls.Add(Me.lblNroCuenta1)
        Me.Controls.Add(Me.lblBanco1)
        Me.Controls.Add(Me.TopLeftColor)
        Me.Controls.Add(Me.BottomRightColor)
        Me.KeyPreview = True
        Me.Name = "RangoIngEgreso"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ingresos Egresos Ordenado"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TopLeftColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents lblBanco1 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblBanco2 As System.Windows.Forms.Label
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdActualiza As System.Windows.Forms.Button
    Friend WithEvents Fecha2 As Fecha.Fecha
    Friend WithEvents txtBanco2 As System.Windows.Forms.TextBox
    Friend WithEvents Fecha1 As Fecha.Fecha
    Friend WithEvents txtNroCuenta2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtMoneda1 As TxtMoneda.TxtMoneda
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtNroCuenta1 As System.Windows.Forms.TextBox
    Friend WithEvents WinPopup1 As WinPopup.WinPopup
    Friend WithEvents BottomRightColor As LaMarvin.Windows.Forms.ColorPicker
    Friend WithEvents lblNroCuenta1 As System.Windows.Forms.Label
    Friend WithEvents lblNroCuenta2 As System.Windows.Forms.Label
    Friend WithEvents txtBanco1 As System.Windows.Forms.TextBox
End Class
