Partial Class FrmConsulFactuCompraEnergia
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmConsulFactuCompraEnergia))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Primero = New System.Windows.Forms.ToolStripButton()
        Me.Anterior = New System.Windows.Forms.ToolStripButton()
        Me.Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.btnTraspaso = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExcelExportacion = New System.Windows.Forms.ToolStripButton()
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnNomProv2 = New System.Windows.Forms.Button()
        Me.BtnNomProv1 = New System.Windows.Forms.Button()
        Me.BtnCodProv = New System.Windows.Forms.Button()
        Me.TxtNomProv = New System.Windows.Forms.TextBox()
        Me.TxtCodProv = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TxtHasta = New System.Windows.Forms.TextBox()
        Me.TxtDesde = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DTPDesde = New System.Windows.Forms.DateTimePicker()
        Me.DTPHasta = New System.Windows.Forms.DateTimePicker()
        Me.Tab1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtTotalIMP = New System.Windows.Forms.TextBox()
        Me.txtIvaIMP = New System.Windows.Forms.TextBox()
        Me.txtBaseIMP = New System.Windows.Forms.TextBox()
        Me.txtTotalFactura = New System.Windows.Forms.TextBox()
        Me.txtTotalIVA = New System.Windows.Forms.TextBox()
        Me.txtBaseExenta = New System.Windows.Forms.TextBox()
        Me.txtBaseISP = New System.Windows.Forms.TextBox()
        Me.txtBaseIVA = New System.Windows.Forms.TextBox()
        Me.gridGen = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.RBFecha = New System.Windows.Forms.RadioButton()
        Me.RBFactura = New System.Windows.Forms.RadioButton()
        Me.RBProveedor = New System.Windows.Forms.RadioButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GridGen1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.txtSumaTotales = New System.Windows.Forms.TextBox()
        Me.TxtSuma2 = New System.Windows.Forms.TextBox()
        Me.TxtSuma1 = New System.Windows.Forms.TextBox()
        Me.GridLineas = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ComboTipo = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelTraspaso = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ChkVentasPagos = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCodPago = New System.Windows.Forms.TextBox()
        Me.txtNomPago = New System.Windows.Forms.TextBox()
        Me.btnBuscarTipoPago1 = New System.Windows.Forms.Button()
        Me.btnBuscarTipoPago2 = New System.Windows.Forms.Button()
        Me.btnBuscarTipoPago3 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCodDoc = New System.Windows.Forms.TextBox()
        Me.txtNomDoc = New System.Windows.Forms.TextBox()
        Me.btnBuscarTipoDoc1 = New System.Windows.Forms.Button()
        Me.btnBuscarTipoDoc2 = New System.Windows.Forms.Button()
        Me.btnBuscarTipoDoc3 = New System.Windows.Forms.Button()
        Me.btnCancelarTraspaso = New System.Windows.Forms.Button()
        Me.btnOkTraspaso = New System.Windows.Forms.Button()
        Me.PanelInformacion = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LabelProgreso = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Pb1 = New System.Windows.Forms.ProgressBar()
        Me.gridBuscarExpor = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Tab1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.gridGen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.GridGen1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLineas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.PanelTraspaso.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelInformacion.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.gridBuscarExpor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'ToolBar
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator1, Me.Salir, Me.btnTraspaso, Me.ToolStripSeparator4, Me.ExcelExportacion, Me.Imprimir, Me.ToolStripSeparator2, Me.ToolStripSeparator3})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1198, 39)
        Me.ToolBar.TabIndex = 61
        Me.ToolBar.Text = "ToolStrip1"
        'Primero
        Me.Primero.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Primero.Image = CType(resources.GetObject("Primero.Image"), System.Drawing.Image)
        Me.Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Primero.Name = "Primero"
        Me.Primero.Size = New System.Drawing.Size(36, 36)
        Me.Primero.Text = "Primero"
        Me.Primero.ToolTipText = "Primer Registro"
        'Anterior
        Me.Anterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Anterior.Image = CType(resources.GetObject("Anterior.Image"), System.Drawing.Image)
        Me.Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Anterior.Name = "Anterior"
        Me.Anterior.Size = New System.Drawing.Size(36, 36)
        Me.Anterior.Text = "Anterior"
        Me.Anterior.ToolTipText = "Anterior Registro"
        'Siguiente
        Me.Siguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Siguiente.Image = CType(resources.GetObject("Siguiente.Image"), System.Drawing.Image)
        Me.Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Siguiente.Name = "Siguiente"
        Me.Siguiente.Size = New System.Drawing.Size(36, 36)
        Me.Siguiente.Text = "Siguiente"
        Me.Siguiente.ToolTipText = "Siguiente Registro"
        'Ultimo
        Me.Ultimo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Ultimo.Image = CType(resources.GetObject("Ultimo.Image"), System.Drawing.Image)
        Me.Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Ultimo.Name = "Ultimo"
        Me.Ultimo.Size = New System.Drawing.Size(36, 36)
        Me.Ultimo.Text = "ToolStripButton4"
        Me.Ultimo.ToolTipText = "Ultimo Registro"
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        'Salir
        Me.Salir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Salir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Salir.Image = CType(resources.GetObject("Salir.Image"), System.Drawing.Image)
        Me.Salir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Salir.Name = "Salir"
        Me.Salir.Size = New System.Drawing.Size(36, 36)
        Me.Salir.Text = "Salir"
        'btnTraspaso
        Me.btnTraspaso.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTraspaso.Image = CType(resources.GetObject("btnTraspaso.Image"), System.Drawing.Image)
        Me.btnTraspaso.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTraspaso.Name = "btnTraspaso"
        Me.btnTraspaso.Size = New System.Drawing.Size(36, 36)
        Me.btnTraspaso.Text = "Traspaso a Facturas Proveedores"
        'ToolStripSeparator4
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        'ExcelExportacion
        Me.ExcelExportacion.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExcelExportacion.Image = CType(resources.GetObject("ExcelExportacion.Image"), System.Drawing.Image)
        Me.ExcelExportacion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExcelExportacion.Name = "ExcelExportacion"
        Me.ExcelExportacion.Size = New System.Drawing.Size(36, 36)
        Me.ExcelExportacion.Text = "Exportar a Excel"
        'Imprimir
        Me.Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Imprimir.Image = CType(resources.GetObject("Imprimir.Image"), System.Drawing.Image)
        Me.Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Imprimir.Name = "Imprimir"
        Me.Imprimir.Size = New System.Drawing.Size(36, 36)
        Me.Imprimir.Text = "Imprimir"
        Me.Imprimir.Visible = False
        'ToolStripSeparator2
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        Me.ToolStripSeparator2.Visible = False
        'ToolStripSeparator3
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        'BtnNomProv2
        Me.BtnNomProv2.Image = CType(resources.GetObject("BtnNomProv2.Image"), System.Drawing.Image)
        Me.BtnNomProv2.Location = New System.Drawing.Point(553, 14)
        Me.BtnNomProv2.Name = "BtnNomProv2"
        Me.BtnNomProv2.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomProv2.TabIndex = 68
        Me.BtnNomProv2.UseVisualStyleBackColor = True
        'BtnNomProv1
        Me.BtnNomProv1.Image = CType(resources.GetObject("BtnNomProv1.Image"), System.Drawing.Image)
        Me.BtnNomProv1.Location = New System.Drawing.Point(185, 14)
        Me.BtnNomProv1.Name = "BtnNomProv1"
        Me.BtnNomProv1.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomProv1.TabIndex = 67
        Me.BtnNomProv1.UseVisualStyleBackColor = True
        'BtnCodProv
        Me.BtnCodProv.Image = CType(resources.GetObject("BtnCodProv.Image"), System.Drawing.Image)
        Me.BtnCodProv.Location = New System.Drawing.Point(163, 14)
        Me.BtnCodProv.Name = "BtnCodProv"
        Me.BtnCodProv.Size = New System.Drawing.Size(22, 22)
        Me.BtnCodProv.TabIndex = 66
        Me.BtnCodProv.UseVisualStyleBackColor = True
        'TxtNomProv
        Me.TxtNomProv.Location = New System.Drawing.Point(207, 15)
        Me.TxtNomProv.MaxLength = 0
        Me.TxtNomProv.Name = "TxtNomProv"
        Me.TxtNomProv.Size = New System.Drawing.Size(345, 20)
        Me.TxtNomProv.TabIndex = 1
        'TxtCodProv
        Me.TxtCodProv.Location = New System.Drawing.Point(95, 15)
        Me.TxtCodProv.MaxLength = 0
        Me.TxtCodProv.Name = "TxtCodProv"
        Me.TxtCodProv.Size = New System.Drawing.Size(67, 20)
        Me.TxtCodProv.TabIndex = 0
        Me.TxtCodProv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 14)
        Me.Label1.TabIndex = 65
        Me.Label1.Text = "Proveedor"
        'GroupBox1
        Me.GroupBox1.Controls.Add(Me.TxtHasta)
        Me.GroupBox1.Controls.Add(Me.TxtDesde)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.DTPDesde)
        Me.GroupBox1.Controls.Add(Me.DTPHasta)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(748, 90)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(229, 72)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        'TxtHasta
        Me.TxtHasta.Location = New System.Drawing.Point(131, 41)
        Me.TxtHasta.MaxLength = 10
        Me.TxtHasta.Name = "TxtHasta"
        Me.TxtHasta.Size = New System.Drawing.Size(65, 20)
        Me.TxtHasta.TabIndex = 1
        Me.TxtHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'TxtDesde
        Me.TxtDesde.Location = New System.Drawing.Point(131, 17)
        Me.TxtDesde.MaxLength = 10
        Me.TxtDesde.Name = "TxtDesde"
        Me.TxtDesde.Size = New System.Drawing.Size(65, 20)
        Me.TxtDesde.TabIndex = 0
        Me.TxtDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label7
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(11, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 14)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Hasta Fecha"
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(11, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 14)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Desde Fecha"
        'DTPDesde
        Me.DTPDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTPDesde.Location = New System.Drawing.Point(132, 17)
        Me.DTPDesde.Name = "DTPDesde"
        Me.DTPDesde.Size = New System.Drawing.Size(82, 20)
        Me.DTPDesde.TabIndex = 45
        'DTPHasta
        Me.DTPHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DTPHasta.Location = New System.Drawing.Point(132, 41)
        Me.DTPHasta.Name = "DTPHasta"
        Me.DTPHasta.Size = New System.Drawing.Size(82, 20)
        Me.DTPHasta.TabIndex = 46
        'Tab1
        Me.Tab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tab1.Controls.Add(Me.TabPage1)
        Me.Tab1.Controls.Add(Me.TabPage2)
        Me.Tab1.Location = New System.Drawing.Point(0, 168)
        Me.Tab1.Name = "Tab1"
        Me.Tab1.SelectedIndex = 0
        Me.Tab1.Size = New System.Drawing.Size(1190, 516)
        Me.Tab1.TabIndex = 70
        'TabPage1
        Me.TabPage1.BackColor = System.Drawing.Color.Gainsboro
        Me.TabPage1.Controls.Add(Me.txtTotalIMP)
        Me.TabPage1.Controls.Add(Me.txtIvaIMP)
        Me.TabPage1.Controls.Add(Me.txtBaseIMP)
        Me.TabPage1.Controls.Add(Me.txtTotalFactura)
        Me.TabPage1.Controls.Add(Me.txtTotalIVA)
        Me.TabPage1.Controls.Add(Me.txtBaseExenta)
        Me.TabPage1.Controls.Add(Me.txtBaseISP)
        Me.TabPage1.Controls.Add(Me.txtBaseIVA)
        Me.TabPage1.Controls.Add(Me.gridGen)
        Me.TabPage1.Controls.Add(Me.RBFecha)
        Me.TabPage1.Controls.Add(Me.RBFactura)
        Me.TabPage1.Controls.Add(Me.RBProveedor)
        Me.TabPage1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1182, 489)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Datos Generales"
        'txtTotalIMP
        Me.txtTotalIMP.BackColor = System.Drawing.Color.AliceBlue
        Me.txtTotalIMP.Location = New System.Drawing.Point(882, 435)
        Me.txtTotalIMP.MaxLength = 0
        Me.txtTotalIMP.Name = "txtTotalIMP"
        Me.txtTotalIMP.ReadOnly = True
        Me.txtTotalIMP.Size = New System.Drawing.Size(81, 20)
        Me.txtTotalIMP.TabIndex = 85
        Me.txtTotalIMP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtIvaIMP
        Me.txtIvaIMP.BackColor = System.Drawing.Color.AliceBlue
        Me.txtIvaIMP.Location = New System.Drawing.Point(819, 435)
        Me.txtIvaIMP.MaxLength = 0
        Me.txtIvaIMP.Name = "txtIvaIMP"
        Me.txtIvaIMP.ReadOnly = True
        Me.txtIvaIMP.Size = New System.Drawing.Size(62, 20)
        Me.txtIvaIMP.TabIndex = 84
        Me.txtIvaIMP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtBaseIMP
        Me.txtBaseIMP.BackColor = System.Drawing.Color.AliceBlue
        Me.txtBaseIMP.Location = New System.Drawing.Point(744, 435)
        Me.txtBaseIMP.MaxLength = 0
        Me.txtBaseIMP.Name = "txtBaseIMP"
        Me.txtBaseIMP.ReadOnly = True
        Me.txtBaseIMP.Size = New System.Drawing.Size(74, 20)
        Me.txtBaseIMP.TabIndex = 83
        Me.txtBaseIMP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtTotalFactura
        Me.txtTotalFactura.BackColor = System.Drawing.Color.AliceBlue
        Me.txtTotalFactura.Location = New System.Drawing.Point(931, 439)
        Me.txtTotalFactura.MaxLength = 0
        Me.txtTotalFactura.Name = "txtTotalFactura"
        Me.txtTotalFactura.ReadOnly = True
        Me.txtTotalFactura.Size = New System.Drawing.Size(83, 20)
        Me.txtTotalFactura.TabIndex = 82
        Me.txtTotalFactura.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtTotalIVA
        Me.txtTotalIVA.BackColor = System.Drawing.Color.AliceBlue
        Me.txtTotalIVA.Location = New System.Drawing.Point(867, 439)
        Me.txtTotalIVA.MaxLength = 0
        Me.txtTotalIVA.Name = "txtTotalIVA"
        Me.txtTotalIVA.ReadOnly = True
        Me.txtTotalIVA.Size = New System.Drawing.Size(62, 20)
        Me.txtTotalIVA.TabIndex = 81
        Me.txtTotalIVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtBaseExenta
        Me.txtBaseExenta.BackColor = System.Drawing.Color.AliceBlue
        Me.txtBaseExenta.Location = New System.Drawing.Point(794, 439)
        Me.txtBaseExenta.MaxLength = 0
        Me.txtBaseExenta.Name = "txtBaseExenta"
        Me.txtBaseExenta.ReadOnly = True
        Me.txtBaseExenta.Size = New System.Drawing.Size(72, 20)
        Me.txtBaseExenta.TabIndex = 80
        Me.txtBaseExenta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtBaseISP
        Me.txtBaseISP.BackColor = System.Drawing.Color.AliceBlue
        Me.txtBaseISP.Location = New System.Drawing.Point(733, 439)
        Me.txtBaseISP.MaxLength = 0
        Me.txtBaseISP.Name = "txtBaseISP"
        Me.txtBaseISP.ReadOnly = True
        Me.txtBaseISP.Size = New System.Drawing.Size(60, 20)
        Me.txtBaseISP.TabIndex = 79
        Me.txtBaseISP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtBaseIVA
        Me.txtBaseIVA.BackColor = System.Drawing.Color.AliceBlue
        Me.txtBaseIVA.Location = New System.Drawing.Point(626, 439)
        Me.txtBaseIVA.MaxLength = 0
        Me.txtBaseIVA.Name = "txtBaseIVA"
        Me.txtBaseIVA.ReadOnly = True
        Me.txtBaseIVA.Size = New System.Drawing.Size(106, 20)
        Me.txtBaseIVA.TabIndex = 78
        Me.txtBaseIVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'gridGen
        Me.gridGen.AllowSort = False
        Me.gridGen.AllowUpdate = False
        Me.gridGen.AllowUpdateOnBlur = False
        Me.gridGen.EmptyRows = True
        Me.gridGen.ExtendRightColumn = True
        Me.gridGen.Images.Add(CType(resources.GetObject("gridGen.Images"), System.Drawing.Image))
        Me.gridGen.Location = New System.Drawing.Point(6, 6)
        Me.gridGen.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridGen.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridGen.Name = "gridGen"
        Me.gridGen.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridGen.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridGen.PreviewInfo.ZoomFactor = 75.0R
        Me.gridGen.PrintInfo.PageSettings = CType(resources.GetObject("gridGen.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridGen.PropBag = resources.GetString("gridGen.PropBag")
        Me.gridGen.RecordSelectors = False
        Me.gridGen.Size = New System.Drawing.Size(1170, 427)
        Me.gridGen.TabIndex = 67
        Me.gridGen.Text = "C1TrueDBGrid1"
        'RBFecha
        Me.RBFecha.AutoSize = True
        Me.RBFecha.Location = New System.Drawing.Point(235, 453)
        Me.RBFecha.Name = "RBFecha"
        Me.RBFecha.Size = New System.Drawing.Size(57, 18)
        Me.RBFecha.TabIndex = 3
        Me.RBFecha.Text = "Fecha"
        Me.RBFecha.UseVisualStyleBackColor = True
        'RBFactura
        Me.RBFactura.AutoSize = True
        Me.RBFactura.Location = New System.Drawing.Point(129, 452)
        Me.RBFactura.Name = "RBFactura"
        Me.RBFactura.Size = New System.Drawing.Size(79, 18)
        Me.RBFactura.TabIndex = 2
        Me.RBFactura.Text = "Nº Factura"
        Me.RBFactura.UseVisualStyleBackColor = True
        'RBProveedor
        Me.RBProveedor.AutoSize = True
        Me.RBProveedor.Checked = True
        Me.RBProveedor.Location = New System.Drawing.Point(19, 453)
        Me.RBProveedor.Name = "RBProveedor"
        Me.RBProveedor.Size = New System.Drawing.Size(83, 18)
        Me.RBProveedor.TabIndex = 1
        Me.RBProveedor.TabStop = True
        Me.RBProveedor.Text = "Proveedor"
        Me.RBProveedor.UseVisualStyleBackColor = True
        'TabPage2
        Me.TabPage2.BackColor = System.Drawing.Color.Gainsboro
        Me.TabPage2.Controls.Add(Me.GridGen1)
        Me.TabPage2.Controls.Add(Me.txtSumaTotales)
        Me.TabPage2.Controls.Add(Me.TxtSuma2)
        Me.TabPage2.Controls.Add(Me.TxtSuma1)
        Me.TabPage2.Controls.Add(Me.GridLineas)
        Me.TabPage2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(976, 489)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Conceptos"
        'GridGen1
        Me.GridGen1.AllowSort = False
        Me.GridGen1.AllowUpdate = False
        Me.GridGen1.AllowUpdateOnBlur = False
        Me.GridGen1.EmptyRows = True
        Me.GridGen1.ExtendRightColumn = True
        Me.GridGen1.Images.Add(CType(resources.GetObject("GridGen1.Images"), System.Drawing.Image))
        Me.GridGen1.Location = New System.Drawing.Point(6, 6)
        Me.GridGen1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        Me.GridGen1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridGen1.Name = "GridGen1"
        Me.GridGen1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridGen1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridGen1.PreviewInfo.ZoomFactor = 75.0R
        Me.GridGen1.PrintInfo.PageSettings = CType(resources.GetObject("GridGen1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridGen1.PropBag = resources.GetString("GridGen1.PropBag")
        Me.GridGen1.RecordSelectors = False
        Me.GridGen1.Size = New System.Drawing.Size(964, 43)
        Me.GridGen1.TabIndex = 69
        Me.GridGen1.Text = "C1TrueDBGrid1"
        'txtSumaTotales
        Me.txtSumaTotales.BackColor = System.Drawing.Color.AliceBlue
        Me.txtSumaTotales.Location = New System.Drawing.Point(820, 408)
        Me.txtSumaTotales.MaxLength = 0
        Me.txtSumaTotales.Name = "txtSumaTotales"
        Me.txtSumaTotales.ReadOnly = True
        Me.txtSumaTotales.Size = New System.Drawing.Size(81, 20)
        Me.txtSumaTotales.TabIndex = 67
        Me.txtSumaTotales.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtSumaTotales.Visible = False
        'TxtSuma2
        Me.TxtSuma2.BackColor = System.Drawing.Color.AliceBlue
        Me.TxtSuma2.Location = New System.Drawing.Point(786, 408)
        Me.TxtSuma2.MaxLength = 0
        Me.TxtSuma2.Name = "TxtSuma2"
        Me.TxtSuma2.ReadOnly = True
        Me.TxtSuma2.Size = New System.Drawing.Size(74, 20)
        Me.TxtSuma2.TabIndex = 65
        Me.TxtSuma2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'TxtSuma1
        Me.TxtSuma1.BackColor = System.Drawing.Color.AliceBlue
        Me.TxtSuma1.Location = New System.Drawing.Point(636, 408)
        Me.TxtSuma1.MaxLength = 0
        Me.TxtSuma1.Name = "TxtSuma1"
        Me.TxtSuma1.ReadOnly = True
        Me.TxtSuma1.Size = New System.Drawing.Size(77, 20)
        Me.TxtSuma1.TabIndex = 64
        Me.TxtSuma1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'GridLineas
        Me.GridLineas.AllowColMove = False
        Me.GridLineas.AllowColSelect = False
        Me.GridLineas.AllowUpdate = False
        Me.GridLineas.AllowUpdateOnBlur = False
        Me.GridLineas.AlternatingRows = True
        Me.GridLineas.EmptyRows = True
        Me.GridLineas.ExtendRightColumn = True
        Me.GridLineas.Images.Add(CType(resources.GetObject("GridLineas.Images"), System.Drawing.Image))
        Me.GridLineas.Location = New System.Drawing.Point(117, 54)
        Me.GridLineas.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridLineas.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridLineas.Name = "GridLineas"
        Me.GridLineas.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridLineas.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridLineas.PreviewInfo.ZoomFactor = 75.0R
        Me.GridLineas.PrintInfo.PageSettings = CType(resources.GetObject("GridLineas.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridLineas.PropBag = resources.GetString("GridLineas.PropBag")
        Me.GridLineas.RecordSelectors = False
        Me.GridLineas.Size = New System.Drawing.Size(743, 347)
        Me.GridLineas.TabIndex = 5
        Me.GridLineas.Text = "C1TrueDBGrid1"
        'ComboTipo
        Me.ComboTipo.DisplayMember = "Compra"
        Me.ComboTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTipo.FormattingEnabled = True
        Me.ComboTipo.Items.AddRange(New Object() {"Compra/Venta (OMIE)", "Liquidación (MEFF)", "Fotovoltaicas"})
        Me.ComboTipo.Location = New System.Drawing.Point(147, 39)
        Me.ComboTipo.Name = "ComboTipo"
        Me.ComboTipo.Size = New System.Drawing.Size(148, 22)
        Me.ComboTipo.TabIndex = 2
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(24, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 14)
        Me.Label2.TabIndex = 72
        Me.Label2.Text = "Compra/Liquidación"
        'GridBuscar
        Me.GridBuscar.AllowColMove = False
        Me.GridBuscar.AllowColSelect = False
        Me.GridBuscar.AllowUpdate = False
        Me.GridBuscar.AllowUpdateOnBlur = False
        Me.GridBuscar.AlternatingRows = True
        Me.GridBuscar.EmptyRows = True
        Me.GridBuscar.ExtendRightColumn = True
        Me.GridBuscar.Images.Add(CType(resources.GetObject("GridBuscar.Images"), System.Drawing.Image))
        Me.GridBuscar.Location = New System.Drawing.Point(99, 126)
        Me.GridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridBuscar.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridBuscar.Name = "GridBuscar"
        Me.GridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscar.PropBag = resources.GetString("GridBuscar.PropBag")
        Me.GridBuscar.RecordSelectors = False
        Me.GridBuscar.Size = New System.Drawing.Size(485, 171)
        Me.GridBuscar.TabIndex = 73
        Me.GridBuscar.Text = "C1TrueDBGrid1"
        Me.GridBuscar.Visible = False
        'lblTitulo
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.Color.AliceBlue
        Me.lblTitulo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitulo.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblTitulo.Location = New System.Drawing.Point(12, 48)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(289, 26)
        Me.lblTitulo.TabIndex = 74
        Me.lblTitulo.Text = "Facturas de Compras en Pool"
        'Panel1
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.TxtCodProv)
        Me.Panel1.Controls.Add(Me.TxtNomProv)
        Me.Panel1.Controls.Add(Me.ComboTipo)
        Me.Panel1.Controls.Add(Me.BtnCodProv)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.BtnNomProv1)
        Me.Panel1.Controls.Add(Me.BtnNomProv2)
        Me.Panel1.Location = New System.Drawing.Point(4, 88)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(591, 74)
        Me.Panel1.TabIndex = 75
        'PanelTraspaso
        Me.PanelTraspaso.BackColor = System.Drawing.Color.DimGray
        Me.PanelTraspaso.Controls.Add(Me.Panel3)
        Me.PanelTraspaso.Location = New System.Drawing.Point(222, 274)
        Me.PanelTraspaso.Name = "PanelTraspaso"
        Me.PanelTraspaso.Size = New System.Drawing.Size(548, 137)
        Me.PanelTraspaso.TabIndex = 76
        Me.PanelTraspaso.Visible = False
        'Panel3
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.Silver
        Me.Panel3.Controls.Add(Me.ChkVentasPagos)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.txtCodPago)
        Me.Panel3.Controls.Add(Me.txtNomPago)
        Me.Panel3.Controls.Add(Me.btnBuscarTipoPago1)
        Me.Panel3.Controls.Add(Me.btnBuscarTipoPago2)
        Me.Panel3.Controls.Add(Me.btnBuscarTipoPago3)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.txtCodDoc)
        Me.Panel3.Controls.Add(Me.txtNomDoc)
        Me.Panel3.Controls.Add(Me.btnBuscarTipoDoc1)
        Me.Panel3.Controls.Add(Me.btnBuscarTipoDoc2)
        Me.Panel3.Controls.Add(Me.btnBuscarTipoDoc3)
        Me.Panel3.Controls.Add(Me.btnCancelarTraspaso)
        Me.Panel3.Controls.Add(Me.btnOkTraspaso)
        Me.Panel3.Location = New System.Drawing.Point(4, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(540, 129)
        Me.Panel3.TabIndex = 0
        'ChkVentasPagos
        Me.ChkVentasPagos.AutoSize = True
        Me.ChkVentasPagos.Location = New System.Drawing.Point(22, 102)
        Me.ChkVentasPagos.Name = "ChkVentasPagos"
        Me.ChkVentasPagos.Size = New System.Drawing.Size(185, 18)
        Me.ChkVentasPagos.TabIndex = 82
        Me.ChkVentasPagos.Text = "Ventas a Pagos Proveedores"
        Me.ChkVentasPagos.UseVisualStyleBackColor = True
        'Label5
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(527, 31)
        Me.Label5.TabIndex = 81
        Me.Label5.Text = "Se van a traspasar a Facturas de Proveedores todas las Facturas de Peajes que no " &
    "hayan sido traspasadas.     Se creará también el recibo correspondiente en la Cart" &
    "era de Pagos."
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 14)
        Me.Label4.TabIndex = 77
        Me.Label4.Text = "Tipo Pago"
        'txtCodPago
        Me.txtCodPago.Location = New System.Drawing.Point(122, 73)
        Me.txtCodPago.MaxLength = 0
        Me.txtCodPago.Name = "txtCodPago"
        Me.txtCodPago.Size = New System.Drawing.Size(42, 20)
        Me.txtCodPago.TabIndex = 75
        Me.txtCodPago.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtNomPago
        Me.txtNomPago.Location = New System.Drawing.Point(209, 73)
        Me.txtNomPago.MaxLength = 0
        Me.txtNomPago.Name = "txtNomPago"
        Me.txtNomPago.Size = New System.Drawing.Size(285, 20)
        Me.txtNomPago.TabIndex = 76
        'btnBuscarTipoPago1
        Me.btnBuscarTipoPago1.Image = CType(resources.GetObject("btnBuscarTipoPago1.Image"), System.Drawing.Image)
        Me.btnBuscarTipoPago1.Location = New System.Drawing.Point(165, 72)
        Me.btnBuscarTipoPago1.Name = "btnBuscarTipoPago1"
        Me.btnBuscarTipoPago1.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTipoPago1.TabIndex = 78
        Me.btnBuscarTipoPago1.UseVisualStyleBackColor = True
        'btnBuscarTipoPago2
        Me.btnBuscarTipoPago2.Image = CType(resources.GetObject("btnBuscarTipoPago2.Image"), System.Drawing.Image)
        Me.btnBuscarTipoPago2.Location = New System.Drawing.Point(187, 72)
        Me.btnBuscarTipoPago2.Name = "btnBuscarTipoPago2"
        Me.btnBuscarTipoPago2.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTipoPago2.TabIndex = 79
        Me.btnBuscarTipoPago2.UseVisualStyleBackColor = True
        'btnBuscarTipoPago3
        Me.btnBuscarTipoPago3.Image = CType(resources.GetObject("btnBuscarTipoPago3.Image"), System.Drawing.Image)
        Me.btnBuscarTipoPago3.Location = New System.Drawing.Point(496, 72)
        Me.btnBuscarTipoPago3.Name = "btnBuscarTipoPago3"
        Me.btnBuscarTipoPago3.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTipoPago3.TabIndex = 80
        Me.btnBuscarTipoPago3.UseVisualStyleBackColor = True
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 14)
        Me.Label3.TabIndex = 71
        Me.Label3.Text = "Tipo Documento"
        'txtCodDoc
        Me.txtCodDoc.Location = New System.Drawing.Point(122, 49)
        Me.txtCodDoc.MaxLength = 0
        Me.txtCodDoc.Name = "txtCodDoc"
        Me.txtCodDoc.Size = New System.Drawing.Size(42, 20)
        Me.txtCodDoc.TabIndex = 69
        Me.txtCodDoc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'txtNomDoc
        Me.txtNomDoc.Location = New System.Drawing.Point(209, 49)
        Me.txtNomDoc.MaxLength = 0
        Me.txtNomDoc.Name = "txtNomDoc"
        Me.txtNomDoc.Size = New System.Drawing.Size(285, 20)
        Me.txtNomDoc.TabIndex = 70
        'btnBuscarTipoDoc1
        Me.btnBuscarTipoDoc1.Image = CType(resources.GetObject("btnBuscarTipoDoc1.Image"), System.Drawing.Image)
        Me.btnBuscarTipoDoc1.Location = New System.Drawing.Point(165, 48)
        Me.btnBuscarTipoDoc1.Name = "btnBuscarTipoDoc1"
        Me.btnBuscarTipoDoc1.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTipoDoc1.TabIndex = 72
        Me.btnBuscarTipoDoc1.UseVisualStyleBackColor = True
        'btnBuscarTipoDoc2
        Me.btnBuscarTipoDoc2.Image = CType(resources.GetObject("btnBuscarTipoDoc2.Image"), System.Drawing.Image)
        Me.btnBuscarTipoDoc2.Location = New System.Drawing.Point(187, 48)
        Me.btnBuscarTipoDoc2.Name = "btnBuscarTipoDoc2"
        Me.btnBuscarTipoDoc2.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTipoDoc2.TabIndex = 73
        Me.btnBuscarTipoDoc2.UseVisualStyleBackColor = True
        'btnBuscarTipoDoc3
        Me.btnBuscarTipoDoc3.Image = CType(resources.GetObject("btnBuscarTipoDoc3.Image"), System.Drawing.Image)
        Me.btnBuscarTipoDoc3.Location = New System.Drawing.Point(496, 48)
        Me.btnBuscarTipoDoc3.Name = "btnBuscarTipoDoc3"
        Me.btnBuscarTipoDoc3.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTipoDoc3.TabIndex = 74
        Me.btnBuscarTipoDoc3.UseVisualStyleBackColor = True
        'btnCancelarTraspaso
        Me.btnCancelarTraspaso.Location = New System.Drawing.Point(339, 99)
        Me.btnCancelarTraspaso.Name = "btnCancelarTraspaso"
        Me.btnCancelarTraspaso.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelarTraspaso.TabIndex = 1
        Me.btnCancelarTraspaso.Text = "Cancelar"
        Me.btnCancelarTraspaso.UseVisualStyleBackColor = True
        'btnOkTraspaso
        Me.btnOkTraspaso.Location = New System.Drawing.Point(260, 99)
        Me.btnOkTraspaso.Name = "btnOkTraspaso"
        Me.btnOkTraspaso.Size = New System.Drawing.Size(75, 23)
        Me.btnOkTraspaso.TabIndex = 0
        Me.btnOkTraspaso.Text = "Ok"
        Me.btnOkTraspaso.UseVisualStyleBackColor = True
        'PanelInformacion
        Me.PanelInformacion.BackColor = System.Drawing.Color.Red
        Me.PanelInformacion.Controls.Add(Me.Panel2)
        Me.PanelInformacion.Location = New System.Drawing.Point(970, 41)
        Me.PanelInformacion.Name = "PanelInformacion"
        Me.PanelInformacion.Size = New System.Drawing.Size(292, 81)
        Me.PanelInformacion.TabIndex = 77
        Me.PanelInformacion.Visible = False
        'Panel2
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.IndianRed
        Me.Panel2.Controls.Add(Me.LabelProgreso)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.Pb1)
        Me.Panel2.Location = New System.Drawing.Point(4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(284, 72)
        Me.Panel2.TabIndex = 0
        'LabelProgreso
        Me.LabelProgreso.AutoSize = True
        Me.LabelProgreso.Location = New System.Drawing.Point(3, 41)
        Me.LabelProgreso.Name = "LabelProgreso"
        Me.LabelProgreso.Size = New System.Drawing.Size(43, 14)
        Me.LabelProgreso.TabIndex = 2
        Me.LabelProgreso.Text = "Label9"
        'Label8
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(42, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(188, 24)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Guardando Datos"
        'Pb1
        Me.Pb1.Location = New System.Drawing.Point(4, 58)
        Me.Pb1.Name = "Pb1"
        Me.Pb1.Size = New System.Drawing.Size(277, 9)
        Me.Pb1.TabIndex = 0
        'gridBuscarExpor
        Me.gridBuscarExpor.AllowColMove = False
        Me.gridBuscarExpor.AllowColSelect = False
        Me.gridBuscarExpor.AllowUpdate = False
        Me.gridBuscarExpor.AllowUpdateOnBlur = False
        Me.gridBuscarExpor.AlternatingRows = True
        Me.gridBuscarExpor.EmptyRows = True
        Me.gridBuscarExpor.ExtendRightColumn = True
        Me.gridBuscarExpor.Images.Add(CType(resources.GetObject("gridBuscarExpor.Images"), System.Drawing.Image))
        Me.gridBuscarExpor.Location = New System.Drawing.Point(985, 148)
        Me.gridBuscarExpor.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBuscarExpor.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridBuscarExpor.Name = "gridBuscarExpor"
        Me.gridBuscarExpor.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBuscarExpor.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBuscarExpor.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBuscarExpor.PrintInfo.PageSettings = CType(resources.GetObject("gridBuscarExpor.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBuscarExpor.PropBag = resources.GetString("gridBuscarExpor.PropBag")
        Me.gridBuscarExpor.RecordSelectors = False
        Me.gridBuscarExpor.Size = New System.Drawing.Size(396, 107)
        Me.gridBuscarExpor.TabIndex = 78
        Me.gridBuscarExpor.Visible = False
        'FrmConsulFactuCompraEnergia
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(1198, 684)
        Me.Controls.Add(Me.gridBuscarExpor)
        Me.Controls.Add(Me.PanelInformacion)
        Me.Controls.Add(Me.PanelTraspaso)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.Tab1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.GridBuscar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1214, 723)
        Me.Name = "FrmConsulFactuCompraEnergia"
        Me.Text = "Facturas de Compras en Pool"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Tab1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.gridGen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.GridGen1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLineas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelTraspaso.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.PanelInformacion.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.gridBuscarExpor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
