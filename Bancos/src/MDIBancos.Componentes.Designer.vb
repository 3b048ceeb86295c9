Partial Class MDIBancos
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIBancos))
        Me.TimerOptimizar = New System.Windows.Forms.Timer(Me.components)
        Me.Hora = New System.Windows.Forms.Timer(Me.components)
        Me.VsNetMenuProvider3 = New vbWindowsUI.VSNetMenuProvider(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.WinPopup2 = New WinPopup.WinPopup
        Me.tlpMenu = New System.Windows.Forms.TableLayoutPanel
        Me.lblVersion = New MetroFormCustomControls.CustomControl1
        Me.lblUsuario = New MetroFormCustomControls.CustomControl1
        Me.lblDatosSucursal = New MetroFormCustomControls.CustomControl1
        Me.lblEmpresa = New MetroFormCustomControls.CustomControl1
        Me.msMenuPrincipal = New System.Windows.Forms.MenuStrip
        Me.BancosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConfiguraciónDelSistemaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MódulosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MadreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EmpresaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CambiarDeEmpresaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SalirToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ArchivosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BancoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CuentaBancariaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TablasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TipoDeCuentaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TipoDeChequeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.TipoDeDébitoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TipoDeCréditoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.TipoComprobanteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BilletesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MovimientosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ChequesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DepósitosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ChequeraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FormatoDeChequeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ProcesosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MonedasYCotizaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConfiguraciónPCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MemoriaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator
        Me.AnularChequeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DesgloseDeBilletesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem
        Me.UtilidadesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ActualizaciónChequesDiferídosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.ConciliaciónDeChequesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConciliaciónDeDepósitosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.DesconciliacionDeChequesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DesconciliacionDeCreditosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AyudaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AcercaDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2.SuspendLayout()
        Me.tlpMenu.SuspendLayout()
        Me.msMenuPrincipal.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimerOptimizar
        '
        Me.TimerOptimizar.Interval = 2500
        '
        'Hora
        '
        Me.Hora.Enabled = True
        Me.Hora.Interval = 1
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(1087, 113)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(320, 48)
        Me.Panel2.TabIndex = 299
        Me.Panel2.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(313, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Label2"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(313, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'WinPopup2
        '
        Me.WinPopup2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WinPopup2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.WinPopup2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.WinPopup2.Location = New System.Drawing.Point(1166, 657)
        Me.WinPopup2.Name = "WinPopup2"
        Me.WinPopup2.Size = New System.Drawing.Size(230, 100)
        Me.WinPopup2.TabIndex = 300
        Me.WinPopup2.WinPopupAutoHide = False
        Me.WinPopup2.WinPopupAutoShow = False
        Me.WinPopup2.WinPopupGosth = False
        Me.WinPopup2.WinPopupGosthSpeed = 25
        '
        'tlpMenu
        '
        Me.tlpMenu.ColumnCount = 5
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 42.0!))
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 16.5!))
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 12.5!))
        Me.tlpMenu.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.0!))
        Me.tlpMenu.Controls.Add(Me.lblVersion, 4, 0)
        Me.tlpMenu.Controls.Add(Me.lblUsuario, 3, 0)
        Me.tlpMenu.Controls.Add(Me.lblDatosSucursal, 2, 0)
        Me.tlpMenu.Controls.Add(Me.lblEmpresa, 0, 0)
        Me.tlpMenu.Controls.Add(Me.msMenuPrincipal, 1, 0)
        Me.tlpMenu.Location = New System.Drawing.Point(0, 0)
        Me.tlpMenu.Name = "tlpMenu"
        Me.tlpMenu.RowCount = 1
        Me.tlpMenu.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMenu.Size = New System.Drawing.Size(1380, 49)
        Me.tlpMenu.TabIndex = 306
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.White
        Me.lblVersion.BorderColor = System.Drawing.Color.Empty
        Me.lblVersion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblVersion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblVersion.Font = New System.Drawing.Font("Yu Gothic", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.ForeColor = System.Drawing.Color.Black
        Me.lblVersion.Location = New System.Drawing.Point(1188, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(189, 49)
        Me.lblVersion.TabIndex = 308
        Me.lblVersion.Text = "Version"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUsuario
        '
        Me.lblUsuario.BackColor = System.Drawing.Color.White
        Me.lblUsuario.BorderColor = System.Drawing.Color.Empty
        Me.lblUsuario.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblUsuario.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblUsuario.Font = New System.Drawing.Font("Yu Gothic", 10.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsuario.ForeColor = System.Drawing.Color.Black
        Me.lblUsuario.Location = New System.Drawing.Point(1016, 0)
        Me.lblUsuario.Name = "lblUsuario"
        Me.lblUsuario.Size = New System.Drawing.Size(166, 49)
        Me.lblUsuario.TabIndex = 308
        Me.lblUsuario.Text = "Usuario"
        Me.lblUsuario.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDatosSucursal
        '
        Me.lblDatosSucursal.BackColor = System.Drawing.Color.White
        Me.lblDatosSucursal.BorderColor = System.Drawing.Color.Empty
        Me.lblDatosSucursal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDatosSucursal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblDatosSucursal.Font = New System.Drawing.Font("Yu Gothic", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatosSucursal.ForeColor = System.Drawing.Color.Black
        Me.lblDatosSucursal.Location = New System.Drawing.Point(789, 0)
        Me.lblDatosSucursal.Name = "lblDatosSucursal"
        Me.lblDatosSucursal.Size = New System.Drawing.Size(221, 49)
        Me.lblDatosSucursal.TabIndex = 307
        Me.lblDatosSucursal.Text = "Datos Sucursal"
        Me.lblDatosSucursal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblEmpresa
        '
        Me.lblEmpresa.BackColor = System.Drawing.Color.White
        Me.lblEmpresa.BorderColor = System.Drawing.Color.Empty
        Me.lblEmpresa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblEmpresa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblEmpresa.Font = New System.Drawing.Font("Yu Gothic", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmpresa.ForeColor = System.Drawing.Color.Black
        Me.lblEmpresa.Location = New System.Drawing.Point(3, 0)
        Me.lblEmpresa.Name = "lblEmpresa"
        Me.lblEmpresa.Size = New System.Drawing.Size(201, 49)
        Me.lblEmpresa.TabIndex = 306
        Me.lblEmpresa.Text = "Datos Empresa"
        Me.lblEmpresa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'msMenuPrincipal
        '
        Me.msMenuPrincipal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.msMenuPrincipal.BackColor = System.Drawing.Color.White
        Me.msMenuPrincipal.Dock = System.Windows.Forms.DockStyle.None
        Me.msMenuPrincipal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BancosToolStripMenuItem, Me.ArchivosToolStripMenuItem, Me.MovimientosToolStripMenuItem, Me.ProcesosToolStripMenuItem, Me.ToolStripMenuItem1, Me.UtilidadesToolStripMenuItem, Me.AyudaToolStripMenuItem})
        Me.msMenuPrincipal.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.msMenuPrincipal.Location = New System.Drawing.Point(207, 0)
        Me.msMenuPrincipal.Name = "msMenuPrincipal"
        Me.msMenuPrincipal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.msMenuPrincipal.Size = New System.Drawing.Size(579, 49)
        Me.msMenuPrincipal.TabIndex = 299
        Me.msMenuPrincipal.Text = "MenuStrip1"
        '
        'BancosToolStripMenuItem
        '
        Me.BancosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfiguraciónDelSistemaToolStripMenuItem, Me.MódulosToolStripMenuItem, Me.MadreToolStripMenuItem, Me.EmpresaToolStripMenuItem, Me.CambiarDeEmpresaToolStripMenuItem, Me.SalirToolStripMenuItem1})
        Me.BancosToolStripMenuItem.Name = "BancosToolStripMenuItem"
        Me.BancosToolStripMenuItem.Size = New System.Drawing.Size(57, 45)
        Me.BancosToolStripMenuItem.Text = "&Bancos"
        '
        'ConfiguraciónDelSistemaToolStripMenuItem
        '
        Me.ConfiguraciónDelSistemaToolStripMenuItem.Image = CType(resources.GetObject("ConfiguraciónDelSistemaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ConfiguraciónDelSistemaToolStripMenuItem.Name = "ConfiguraciónDelSistemaToolStripMenuItem"
        Me.ConfiguraciónDelSistemaToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.ConfiguraciónDelSistemaToolStripMenuItem.Text = "Configuración del Sistema"
        '
        'MódulosToolStripMenuItem
        '
        Me.MódulosToolStripMenuItem.Name = "MódulosToolStripMenuItem"
        Me.MódulosToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.MódulosToolStripMenuItem.Text = "Módulos"
        '
        'MadreToolStripMenuItem
        '
        Me.MadreToolStripMenuItem.Name = "MadreToolStripMenuItem"
        Me.MadreToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.MadreToolStripMenuItem.Text = "Madre"
        '
        'EmpresaToolStripMenuItem
        '
        Me.EmpresaToolStripMenuItem.Name = "EmpresaToolStripMenuItem"
        Me.EmpresaToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.EmpresaToolStripMenuItem.Text = "Empresa"
        '
        'CambiarDeEmpresaToolStripMenuItem
        '
        Me.CambiarDeEmpresaToolStripMenuItem.Name = "CambiarDeEmpresaToolStripMenuItem"
        Me.CambiarDeEmpresaToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.CambiarDeEmpresaToolStripMenuItem.Text = "Cambiar de Empresa"
        '
        'SalirToolStripMenuItem1
        '
        Me.SalirToolStripMenuItem1.AutoSize = False
        Me.SalirToolStripMenuItem1.Image = CType(resources.GetObject("SalirToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.SalirToolStripMenuItem1.ImageTransparentColor = System.Drawing.Color.White
        Me.SalirToolStripMenuItem1.Name = "SalirToolStripMenuItem1"
        Me.SalirToolStripMenuItem1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SalirToolStripMenuItem1.Size = New System.Drawing.Size(183, 30)
        Me.SalirToolStripMenuItem1.Text = "Salir"
        '
        'ArchivosToolStripMenuItem
        '
        Me.ArchivosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BancoToolStripMenuItem, Me.CuentaBancariaToolStripMenuItem, Me.TablasToolStripMenuItem})
        Me.ArchivosToolStripMenuItem.Name = "ArchivosToolStripMenuItem"
        Me.ArchivosToolStripMenuItem.Size = New System.Drawing.Size(65, 45)
        Me.ArchivosToolStripMenuItem.Text = "&Archivos"
        '
        'BancoToolStripMenuItem
        '
        Me.BancoToolStripMenuItem.Name = "BancoToolStripMenuItem"
        Me.BancoToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.BancoToolStripMenuItem.Text = "Banco"
        '
        'CuentaBancariaToolStripMenuItem
        '
        Me.CuentaBancariaToolStripMenuItem.Name = "CuentaBancariaToolStripMenuItem"
        Me.CuentaBancariaToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.CuentaBancariaToolStripMenuItem.Text = "Cuenta Bancaria"
        '
        'TablasToolStripMenuItem
        '
        Me.TablasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TipoDeCuentaToolStripMenuItem, Me.TipoDeChequeToolStripMenuItem, Me.ToolStripSeparator1, Me.TipoDeDébitoToolStripMenuItem, Me.TipoDeCréditoToolStripMenuItem, Me.ToolStripSeparator2, Me.TipoComprobanteToolStripMenuItem, Me.BilletesToolStripMenuItem})
        Me.TablasToolStripMenuItem.Name = "TablasToolStripMenuItem"
        Me.TablasToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.TablasToolStripMenuItem.Text = "Tablas"
        '
        'TipoDeCuentaToolStripMenuItem
        '
        Me.TipoDeCuentaToolStripMenuItem.Name = "TipoDeCuentaToolStripMenuItem"
        Me.TipoDeCuentaToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.TipoDeCuentaToolStripMenuItem.Text = "Tipo de Cuenta"
        '
        'TipoDeChequeToolStripMenuItem
        '
        Me.TipoDeChequeToolStripMenuItem.Name = "TipoDeChequeToolStripMenuItem"
        Me.TipoDeChequeToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.TipoDeChequeToolStripMenuItem.Text = "Tipo de Cheque"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(171, 6)
        '
        'TipoDeDébitoToolStripMenuItem
        '
        Me.TipoDeDébitoToolStripMenuItem.Name = "TipoDeDébitoToolStripMenuItem"
        Me.TipoDeDébitoToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.TipoDeDébitoToolStripMenuItem.Text = "Tipo de Débito"
        '
        'TipoDeCréditoToolStripMenuItem
        '
        Me.TipoDeCréditoToolStripMenuItem.Name = "TipoDeCréditoToolStripMenuItem"
        Me.TipoDeCréditoToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.TipoDeCréditoToolStripMenuItem.Text = "Tipo de Crédito"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(171, 6)
        '
        'TipoComprobanteToolStripMenuItem
        '
        Me.TipoComprobanteToolStripMenuItem.Name = "TipoComprobanteToolStripMenuItem"
        Me.TipoComprobanteToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.TipoComprobanteToolStripMenuItem.Text = "Tipo Comprobante"
        '
        'BilletesToolStripMenuItem
        '
        Me.BilletesToolStripMenuItem.Name = "BilletesToolStripMenuItem"
        Me.BilletesToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.BilletesToolStripMenuItem.Text = "Billetes"
        '
        'MovimientosToolStripMenuItem
        '
        Me.MovimientosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChequesToolStripMenuItem, Me.DepósitosToolStripMenuItem, Me.ToolStripSeparator3, Me.ChequeraToolStripMenuItem, Me.FormatoDeChequeToolStripMenuItem})
        Me.MovimientosToolStripMenuItem.Name = "MovimientosToolStripMenuItem"
        Me.MovimientosToolStripMenuItem.Size = New System.Drawing.Size(89, 45)
        Me.MovimientosToolStripMenuItem.Text = "&Movimientos"
        '
        'ChequesToolStripMenuItem
        '
        Me.ChequesToolStripMenuItem.Name = "ChequesToolStripMenuItem"
        Me.ChequesToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ChequesToolStripMenuItem.Text = "Cheques"
        '
        'DepósitosToolStripMenuItem
        '
        Me.DepósitosToolStripMenuItem.Name = "DepósitosToolStripMenuItem"
        Me.DepósitosToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.DepósitosToolStripMenuItem.Text = "Depósitos"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(177, 6)
        '
        'ChequeraToolStripMenuItem
        '
        Me.ChequeraToolStripMenuItem.Name = "ChequeraToolStripMenuItem"
        Me.ChequeraToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ChequeraToolStripMenuItem.Text = "Chequera"
        '
        'FormatoDeChequeToolStripMenuItem
        '
        Me.FormatoDeChequeToolStripMenuItem.Name = "FormatoDeChequeToolStripMenuItem"
        Me.FormatoDeChequeToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.FormatoDeChequeToolStripMenuItem.Text = "Formato de Cheque"
        '
        'ProcesosToolStripMenuItem
        '
        Me.ProcesosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MonedasYCotizaciónToolStripMenuItem, Me.ConfiguraciónPCToolStripMenuItem, Me.MemoriaToolStripMenuItem, Me.ToolStripMenuItem12, Me.AnularChequeToolStripMenuItem, Me.DesgloseDeBilletesToolStripMenuItem})
        Me.ProcesosToolStripMenuItem.Name = "ProcesosToolStripMenuItem"
        Me.ProcesosToolStripMenuItem.Size = New System.Drawing.Size(66, 45)
        Me.ProcesosToolStripMenuItem.Text = "&Procesos"
        '
        'MonedasYCotizaciónToolStripMenuItem
        '
        Me.MonedasYCotizaciónToolStripMenuItem.Name = "MonedasYCotizaciónToolStripMenuItem"
        Me.MonedasYCotizaciónToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.MonedasYCotizaciónToolStripMenuItem.Text = "Monedas y Cotización"
        '
        'ConfiguraciónPCToolStripMenuItem
        '
        Me.ConfiguraciónPCToolStripMenuItem.Name = "ConfiguraciónPCToolStripMenuItem"
        Me.ConfiguraciónPCToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.ConfiguraciónPCToolStripMenuItem.Text = "Configuración PC"
        '
        'MemoriaToolStripMenuItem
        '
        Me.MemoriaToolStripMenuItem.Name = "MemoriaToolStripMenuItem"
        Me.MemoriaToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.MemoriaToolStripMenuItem.Text = "Memoria"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(188, 6)
        '
        'AnularChequeToolStripMenuItem
        '
        Me.AnularChequeToolStripMenuItem.Name = "AnularChequeToolStripMenuItem"
        Me.AnularChequeToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.AnularChequeToolStripMenuItem.Text = "Anular Cheque"
        '
        'DesgloseDeBilletesToolStripMenuItem
        '
        Me.DesgloseDeBilletesToolStripMenuItem.Name = "DesgloseDeBilletesToolStripMenuItem"
        Me.DesgloseDeBilletesToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.DesgloseDeBilletesToolStripMenuItem.Text = "Desglose de Billetes"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripSeparator5, Me.ToolStripMenuItem3, Me.ToolStripMenuItem10, Me.ToolStripSeparator6, Me.ToolStripMenuItem15, Me.ToolStripMenuItem19, Me.ToolStripMenuItem20, Me.ToolStripMenuItem21})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(66, 45)
        Me.ToolStripMenuItem1.Text = "&Informes"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItem2.Text = "Libro Banco"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(201, 6)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItem3.Text = "Cheques"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(198, 22)
        Me.ToolStripMenuItem4.Text = "Emitidos"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(198, 22)
        Me.ToolStripMenuItem5.Text = "Emitidos por Estado"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(198, 22)
        Me.ToolStripMenuItem6.Text = "Emitidos por Concepto"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(198, 22)
        Me.ToolStripMenuItem7.Text = "Emitidos por Proveedor"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(198, 22)
        Me.ToolStripMenuItem8.Text = "Impresión"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(198, 22)
        Me.ToolStripMenuItem9.Text = "Anulados"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem11, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14})
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItem10.Text = "Depósitos"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem11.Text = "Detalle"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem13.Text = "Resumen"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(174, 22)
        Me.ToolStripMenuItem14.Text = "Por Fecha de Venta"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(201, 6)
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem16, Me.ToolStripMenuItem17, Me.ToolStripMenuItem18})
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItem15.Text = "Conciliación Bancaria"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(214, 22)
        Me.ToolStripMenuItem16.Text = "Resumen"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(214, 22)
        Me.ToolStripMenuItem17.Text = "Control"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(214, 22)
        Me.ToolStripMenuItem18.Text = "Control de No Conciliados"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItem19.Text = "Extracto de Cuentas"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItem20.Text = "Disponibilidades"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(204, 22)
        Me.ToolStripMenuItem21.Text = "Obligaciones Pendientes"
        '
        'UtilidadesToolStripMenuItem
        '
        Me.UtilidadesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ActualizaciónChequesDiferídosToolStripMenuItem, Me.ToolStripSeparator4, Me.ConciliaciónDeChequesToolStripMenuItem, Me.ConciliaciónDeDepósitosToolStripMenuItem, Me.ToolStripSeparator7, Me.DesconciliacionDeChequesToolStripMenuItem, Me.DesconciliacionDeCreditosToolStripMenuItem})
        Me.UtilidadesToolStripMenuItem.Name = "UtilidadesToolStripMenuItem"
        Me.UtilidadesToolStripMenuItem.Size = New System.Drawing.Size(71, 45)
        Me.UtilidadesToolStripMenuItem.Text = "Utilidades"
        '
        'ActualizaciónChequesDiferídosToolStripMenuItem
        '
        Me.ActualizaciónChequesDiferídosToolStripMenuItem.Name = "ActualizaciónChequesDiferídosToolStripMenuItem"
        Me.ActualizaciónChequesDiferídosToolStripMenuItem.Size = New System.Drawing.Size(244, 22)
        Me.ActualizaciónChequesDiferídosToolStripMenuItem.Text = "Actualización Cheques Diferídos"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(241, 6)
        '
        'ConciliaciónDeChequesToolStripMenuItem
        '
        Me.ConciliaciónDeChequesToolStripMenuItem.Name = "ConciliaciónDeChequesToolStripMenuItem"
        Me.ConciliaciónDeChequesToolStripMenuItem.Size = New System.Drawing.Size(244, 22)
        Me.ConciliaciónDeChequesToolStripMenuItem.Text = "Conciliación de Cheques"
        '
        'ConciliaciónDeDepósitosToolStripMenuItem
        '
        Me.ConciliaciónDeDepósitosToolStripMenuItem.Name = "ConciliaciónDeDepósitosToolStripMenuItem"
        Me.ConciliaciónDeDepósitosToolStripMenuItem.Size = New System.Drawing.Size(244, 22)
        Me.ConciliaciónDeDepósitosToolStripMenuItem.Text = "Conciliación de Depósitos"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(241, 6)
        '
        'DesconciliacionDeChequesToolStripMenuItem
        '
        Me.DesconciliacionDeChequesToolStripMenuItem.Name = "DesconciliacionDeChequesToolStripMenuItem"
        Me.DesconciliacionDeChequesToolStripMenuItem.Size = New System.Drawing.Size(244, 22)
        Me.DesconciliacionDeChequesToolStripMenuItem.Text = "Desconciliacion de Cheques"
        '
        'DesconciliacionDeCreditosToolStripMenuItem
        '
        Me.DesconciliacionDeCreditosToolStripMenuItem.Name = "DesconciliacionDeCreditosToolStripMenuItem"
        Me.DesconciliacionDeCreditosToolStripMenuItem.Size = New System.Drawing.Size(244, 22)
        Me.DesconciliacionDeCreditosToolStripMenuItem.Text = "Desconciliacion de Creditos"
        '
        'AyudaToolStripMenuItem
        '
        Me.AyudaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AcercaDeToolStripMenuItem})
        Me.AyudaToolStripMenuItem.Name = "AyudaToolStripMenuItem"
        Me.AyudaToolStripMenuItem.Size = New System.Drawing.Size(53, 45)
        Me.AyudaToolStripMenuItem.Text = "Ayuda"
        '
        'AcercaDeToolStripMenuItem
        '
        Me.AcercaDeToolStripMenuItem.Name = "AcercaDeToolStripMenuItem"
        Me.AcercaDeToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.AcercaDeToolStripMenuItem.Text = "Acerca de..."
        '
        'MDIBancos
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1370, 746)
        Me.Controls.Add(Me.tlpMenu)
        Me.Controls.Add(Me.WinPopup2)
        Me.Controls.Add(Me.Panel2)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MinimumSize = New System.Drawing.Size(800, 0)
        Me.Name = "MDIBancos"
        Me.Padding = New System.Windows.Forms.Padding(0, 40, 0, 0)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel2.ResumeLayout(False)
        Me.tlpMenu.ResumeLayout(False)
        Me.tlpMenu.PerformLayout()
        Me.msMenuPrincipal.ResumeLayout(False)
        Me.msMenuPrincipal.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
