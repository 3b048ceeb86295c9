<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Chequera
    Inherits Mantenimiento

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dgChequera As System.Windows.Forms.DataGridView
    Friend WithEvents NUMTIPOCHEQUE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESTIPOCHEQUE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RANGO1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RANGO2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ULTIMONUMERO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NOMREPORT As System.Windows.Forms.DataGridViewTextBoxColumn
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.dgChequera = New System.Windows.Forms.DataGridView
        Me.NUMTIPOCHEQUE = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DESTIPOCHEQUE = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.RANGO1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.RANGO2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ULTIMONUMERO = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.NOMREPORT = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgChequera, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox1.Location = New System.Drawing.Point(152, 16)
        Me.TextBox1.MaxLength = 20
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(64, 20)
        Me.TextBox1.TabIndex = 11
        '
        'TextBox2
        '
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox2.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox2.Location = New System.Drawing.Point(152, 40)
        Me.TextBox2.MaxLength = 30
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(120, 20)
        Me.TextBox2.TabIndex = 12
        '
        'TextBox3
        '
        Me.TextBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox3.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextBox3.Location = New System.Drawing.Point(152, 64)
        Me.TextBox3.MaxLength = 20
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(64, 20)
        Me.TextBox3.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 20)
        Me.Label1.TabIndex = 30
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label2.Location = New System.Drawing.Point(24, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 20)
        Me.Label2.TabIndex = 31
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label3.Location = New System.Drawing.Point(24, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 20)
        Me.Label3.TabIndex = 32
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(224, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(270, 20)
        Me.Label4.TabIndex = 33
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(280, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(214, 20)
        Me.Label5.TabIndex = 34
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(224, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(270, 20)
        Me.Label6.TabIndex = 35
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgChequera
        '
        Me.dgChequera.AllowUserToAddRows = False
        Me.dgChequera.AllowUserToDeleteRows = False
        Me.dgChequera.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgChequera.BackgroundColor = System.Drawing.Color.White
        Me.dgChequera.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.NUMTIPOCHEQUE, Me.DESTIPOCHEQUE, Me.RANGO1, Me.RANGO2, Me.ULTIMONUMERO, Me.NOMREPORT})
        Me.dgChequera.Location = New System.Drawing.Point(24, 96)
        Me.dgChequera.Name = "dgChequera"
        Me.dgChequera.ReadOnly = True
        Me.dgChequera.RowHeadersWidth = 24
        Me.dgChequera.Size = New System.Drawing.Size(500, 280)
        Me.dgChequera.TabIndex = 14
        '
        'NUMTIPOCHEQUE
        '
        Me.NUMTIPOCHEQUE.DataPropertyName = "NUMTIPOCHEQUE"
        Me.NUMTIPOCHEQUE.HeaderText = "Tipo Cheque"
        Me.NUMTIPOCHEQUE.Name = "NUMTIPOCHEQUE"
        Me.NUMTIPOCHEQUE.Width = 80
        '
        'DESTIPOCHEQUE
        '
        Me.DESTIPOCHEQUE.DataPropertyName = "DESTIPOCHEQUE"
        Me.DESTIPOCHEQUE.HeaderText = "Descripción"
        Me.DESTIPOCHEQUE.Name = "DESTIPOCHEQUE"
        Me.DESTIPOCHEQUE.ReadOnly = True
        Me.DESTIPOCHEQUE.Width = 110
        '
        'RANGO1
        '
        Me.RANGO1.DataPropertyName = "RANGO1"
        Me.RANGO1.HeaderText = "Desde"
        Me.RANGO1.Name = "RANGO1"
        Me.RANGO1.Width = 65
        '
        'RANGO2
        '
        Me.RANGO2.DataPropertyName = "RANGO2"
        Me.RANGO2.HeaderText = "Hasta"
        Me.RANGO2.Name = "RANGO2"
        Me.RANGO2.Width = 65
        '
        'ULTIMONUMERO
        '
        Me.ULTIMONUMERO.DataPropertyName = "ULTIMONUMERO"
        Me.ULTIMONUMERO.HeaderText = "Último Nº"
        Me.ULTIMONUMERO.Name = "ULTIMONUMERO"
        Me.ULTIMONUMERO.Width = 65
        '
        'NOMREPORT
        '
        Me.NOMREPORT.DataPropertyName = "NOMREPORT"
        Me.NOMREPORT.HeaderText = "Formato"
        Me.NOMREPORT.Name = "NOMREPORT"
        Me.NOMREPORT.Visible = False
        Me.NOMREPORT.Width = 90
        '
        'cmdReporte
        '
        Me.cmdReporte.Location = New System.Drawing.Point(535, 136)
        Me.cmdReporte.Visible = True
        '
        'Chequera
        '
        Me.ClientSize = New System.Drawing.Size(744, 400)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.dgChequera)
        Me.Name = "Chequera"
        Me.Text = "Chequera"
        CType(Me.dgChequera, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
