Partial Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConsulFacturasIE))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TxtHasta = New System.Windows.Forms.TextBox()
        Me.TxtDesde = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DTPDesde = New System.Windows.Forms.DateTimePicker()
        Me.DTPHasta = New System.Windows.Forms.DateTimePicker()
        Me.GridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Primero = New System.Windows.Forms.ToolStripButton()
        Me.Anterior = New System.Windows.Forms.ToolStripButton()
        Me.Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Visualizar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Guardar = New System.Windows.Forms.ToolStripButton()
        Me.T560 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtCom = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.txtSumaImporte = New System.Windows.Forms.TextBox()
        Me.txtSumaBase = New System.Windows.Forms.TextBox()
        Me.rbFecha = New System.Windows.Forms.RadioButton()
        Me.rbFactura = New System.Windows.Forms.RadioButton()
        Me.rbCliente = New System.Windows.Forms.RadioButton()
        Me.crv = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.pnlImpr = New System.Windows.Forms.Panel()
        Me.pnlImpr2 = New System.Windows.Forms.Panel()
        Me.chkReducido05 = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.rb560 = New System.Windows.Forms.RadioButton()
        Me.rbCom = New System.Windows.Forms.RadioButton()
        Me.rbPantalla = New System.Windows.Forms.RadioButton()
        Me.pnlGuardar1 = New System.Windows.Forms.Panel()
        Me.pnlGuardar2 = New System.Windows.Forms.Panel()
        Me.cbCom = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtNRC = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtPer = New System.Windows.Forms.TextBox()
        Me.txtEjer = New System.Windows.Forms.TextBox()
        Me.btnGrabar = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnCom = New System.Windows.Forms.Button()
        Me.txtSumaBaseL = New System.Windows.Forms.TextBox()
        Me.chExencion = New System.Windows.Forms.CheckBox()
        Me.TxtSumakWh = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtSumaImporteRD2021 = New System.Windows.Forms.TextBox()
        Me.PanelCsv = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ChkExcluir = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ChkReducido05Csv = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TbTodos = New System.Windows.Forms.RadioButton()
        Me.RbEx = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtSumaImporteRD2021Min = New System.Windows.Forms.TextBox()
        Me.ChkMinimo = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TxtSumakWhMin5 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TxtSumakWhMin1 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtSumaImporteRD2021Min1 = New System.Windows.Forms.TextBox()
        Me.GridDatosResumen = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImpr.SuspendLayout()
        Me.pnlImpr2.SuspendLayout()
        Me.pnlGuardar1.SuspendLayout()
        Me.pnlGuardar2.SuspendLayout()
        Me.PanelCsv.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.GridDatosResumen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TxtHasta)
        Me.GroupBox1.Controls.Add(Me.TxtDesde)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.DTPDesde)
        Me.GroupBox1.Controls.Add(Me.DTPHasta)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(1035, 55)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(267, 78)
        Me.GroupBox1.TabIndex = 117
        Me.GroupBox1.TabStop = False
        '
        'TxtHasta
        '
        Me.TxtHasta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHasta.Location = New System.Drawing.Point(155, 44)
        Me.TxtHasta.MaxLength = 10
        Me.TxtHasta.Name = "TxtHasta"
        Me.TxtHasta.Size = New System.Drawing.Size(75, 20)
        Me.TxtHasta.TabIndex = 1
        Me.TxtHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtDesde
        '
        Me.TxtDesde.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDesde.Location = New System.Drawing.Point(155, 18)
        Me.TxtDesde.MaxLength = 10
        Me.TxtDesde.Name = "TxtDesde"
        Me.TxtDesde.Size = New System.Drawing.Size(75, 20)
        Me.TxtDesde.TabIndex = 0
        Me.TxtDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(13, 45)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 14)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Hasta Fecha"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(13, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 14)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Desde Fecha"
        '
        'DTPDesde
        '
        Me.DTPDesde.Location = New System.Drawing.Point(154, 18)
        Me.DTPDesde.Name = "DTPDesde"
        Me.DTPDesde.Size = New System.Drawing.Size(93, 20)
        Me.DTPDesde.TabIndex = 45
        '
        'DTPHasta
        '
        Me.DTPHasta.Location = New System.Drawing.Point(154, 44)
        Me.DTPHasta.Name = "DTPHasta"
        Me.DTPHasta.Size = New System.Drawing.Size(93, 20)
        Me.DTPHasta.TabIndex = 46
        '
        'GridDatos
        '
        Me.GridDatos.AllowColMove = False
        Me.GridDatos.AllowColSelect = False
        Me.GridDatos.AllowUpdate = False
        Me.GridDatos.AllowUpdateOnBlur = False
        Me.GridDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridDatos.CaptionHeight = 19
        Me.GridDatos.EmptyRows = True
        Me.GridDatos.ExtendRightColumn = True
        Me.GridDatos.Images.Add(CType(resources.GetObject("GridDatos.Images"), System.Drawing.Image))
        Me.GridDatos.Location = New System.Drawing.Point(12, 147)
        Me.GridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.GridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridDatos.Name = "GridDatos"
        Me.GridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.GridDatos.PrintInfo.PageSettings = CType(resources.GetObject("GridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridDatos.PropBag = resources.GetString("GridDatos.PropBag")
        Me.GridDatos.RecordSelectors = False
        Me.GridDatos.RowHeight = 17
        Me.GridDatos.Size = New System.Drawing.Size(1288, 388)
        Me.GridDatos.TabIndex = 120
        Me.GridDatos.Text = "C1TrueDBGrid1"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator2, Me.Visualizar, Me.ToolStripSeparator1, Me.Imprimir, Me.ToolStripSeparator4, Me.Salir, Me.Guardar, Me.T560, Me.ToolStripSeparator3, Me.ToolStripButton1})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1316, 39)
        Me.ToolBar.TabIndex = 118
        Me.ToolBar.Text = "ToolStrip1"
        '
        'Primero
        '
        Me.Primero.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Primero.Image = CType(resources.GetObject("Primero.Image"), System.Drawing.Image)
        Me.Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Primero.Name = "Primero"
        Me.Primero.Size = New System.Drawing.Size(36, 36)
        Me.Primero.Text = "Primero"
        Me.Primero.ToolTipText = "Primer Registro"
        '
        'Anterior
        '
        Me.Anterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Anterior.Image = CType(resources.GetObject("Anterior.Image"), System.Drawing.Image)
        Me.Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Anterior.Name = "Anterior"
        Me.Anterior.Size = New System.Drawing.Size(36, 36)
        Me.Anterior.Text = "Anterior"
        Me.Anterior.ToolTipText = "Anterior Registro"
        '
        'Siguiente
        '
        Me.Siguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Siguiente.Image = CType(resources.GetObject("Siguiente.Image"), System.Drawing.Image)
        Me.Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Siguiente.Name = "Siguiente"
        Me.Siguiente.Size = New System.Drawing.Size(36, 36)
        Me.Siguiente.Text = "Siguiente"
        Me.Siguiente.ToolTipText = "Siguiente Registro"
        '
        'Ultimo
        '
        Me.Ultimo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Ultimo.Image = CType(resources.GetObject("Ultimo.Image"), System.Drawing.Image)
        Me.Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Ultimo.Name = "Ultimo"
        Me.Ultimo.Size = New System.Drawing.Size(36, 36)
        Me.Ultimo.Text = "ToolStripButton4"
        Me.Ultimo.ToolTipText = "Ultimo Registro"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'Visualizar
        '
        Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Visualizar.Image = CType(resources.GetObject("Visualizar.Image"), System.Drawing.Image)
        Me.Visualizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Visualizar.Name = "Visualizar"
        Me.Visualizar.Size = New System.Drawing.Size(36, 36)
        Me.Visualizar.Text = "Mostrar Datos"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'Imprimir
        '
        Me.Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Imprimir.Image = CType(resources.GetObject("Imprimir.Image"), System.Drawing.Image)
        Me.Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Imprimir.Name = "Imprimir"
        Me.Imprimir.Size = New System.Drawing.Size(36, 36)
        Me.Imprimir.Text = "Imprimir"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'Salir
        '
        Me.Salir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Salir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Salir.Image = CType(resources.GetObject("Salir.Image"), System.Drawing.Image)
        Me.Salir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Salir.Name = "Salir"
        Me.Salir.Size = New System.Drawing.Size(36, 36)
        Me.Salir.Text = "Salir"
        '
        'Guardar
        '
        Me.Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Guardar.Image = CType(resources.GetObject("Guardar.Image"), System.Drawing.Image)
        Me.Guardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(36, 36)
        Me.Guardar.Text = "Guardar"
        Me.Guardar.ToolTipText = "Grabar Liquidación"
        '
        'T560
        '
        Me.T560.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.T560.Image = CType(resources.GetObject("T560.Image"), System.Drawing.Image)
        Me.T560.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.T560.Name = "T560"
        Me.T560.Size = New System.Drawing.Size(36, 36)
        Me.T560.ToolTipText = "Generar Fichero Texto Modelo 560"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton1.Text = "Exportar a Excel"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.AliceBlue
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label5.Location = New System.Drawing.Point(24, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(216, 26)
        Me.Label5.TabIndex = 121
        Me.Label5.Text = "Consulta Facturas I.E."
        '
        'TxtCom
        '
        Me.TxtCom.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtCom.Location = New System.Drawing.Point(104, 116)
        Me.TxtCom.MaxLength = 0
        Me.TxtCom.Name = "TxtCom"
        Me.TxtCom.Size = New System.Drawing.Size(307, 20)
        Me.TxtCom.TabIndex = 116
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 14)
        Me.Label1.TabIndex = 119
        Me.Label1.Text = "Comunidad"
        '
        'GridBuscar
        '
        Me.GridBuscar.AllowColMove = False
        Me.GridBuscar.AllowColSelect = False
        Me.GridBuscar.AllowUpdate = False
        Me.GridBuscar.AllowUpdateOnBlur = False
        Me.GridBuscar.CaptionHeight = 19
        Me.GridBuscar.EmptyRows = True
        Me.GridBuscar.ExtendRightColumn = True
        Me.GridBuscar.Images.Add(CType(resources.GetObject("GridBuscar.Images"), System.Drawing.Image))
        Me.GridBuscar.Location = New System.Drawing.Point(104, 134)
        Me.GridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.GridBuscar.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridBuscar.Name = "GridBuscar"
        Me.GridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscar.PropBag = resources.GetString("GridBuscar.PropBag")
        Me.GridBuscar.RecordSelectors = False
        Me.GridBuscar.RowHeight = 17
        Me.GridBuscar.Size = New System.Drawing.Size(308, 230)
        Me.GridBuscar.TabIndex = 122
        Me.GridBuscar.Text = "C1TrueDBGrid1"
        Me.GridBuscar.Visible = False
        '
        'txtSumaImporte
        '
        Me.txtSumaImporte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaImporte.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSumaImporte.Location = New System.Drawing.Point(1208, 574)
        Me.txtSumaImporte.Name = "txtSumaImporte"
        Me.txtSumaImporte.Size = New System.Drawing.Size(92, 20)
        Me.txtSumaImporte.TabIndex = 123
        Me.txtSumaImporte.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtSumaImporte.Visible = False
        '
        'txtSumaBase
        '
        Me.txtSumaBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaBase.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSumaBase.Location = New System.Drawing.Point(465, 590)
        Me.txtSumaBase.Name = "txtSumaBase"
        Me.txtSumaBase.Size = New System.Drawing.Size(116, 20)
        Me.txtSumaBase.TabIndex = 124
        Me.txtSumaBase.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rbFecha
        '
        Me.rbFecha.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbFecha.Checked = True
        Me.rbFecha.Location = New System.Drawing.Point(13, 562)
        Me.rbFecha.Name = "rbFecha"
        Me.rbFecha.Size = New System.Drawing.Size(57, 24)
        Me.rbFecha.TabIndex = 125
        Me.rbFecha.TabStop = True
        Me.rbFecha.Text = "Fecha"
        Me.rbFecha.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbFecha.UseVisualStyleBackColor = True
        '
        'rbFactura
        '
        Me.rbFactura.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbFactura.AutoSize = True
        Me.rbFactura.Location = New System.Drawing.Point(13, 590)
        Me.rbFactura.Name = "rbFactura"
        Me.rbFactura.Size = New System.Drawing.Size(57, 24)
        Me.rbFactura.TabIndex = 126
        Me.rbFactura.Text = "Factura"
        Me.rbFactura.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbFactura.UseVisualStyleBackColor = True
        '
        'rbCliente
        '
        Me.rbCliente.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbCliente.AutoSize = True
        Me.rbCliente.Location = New System.Drawing.Point(13, 618)
        Me.rbCliente.Name = "rbCliente"
        Me.rbCliente.Size = New System.Drawing.Size(56, 24)
        Me.rbCliente.TabIndex = 127
        Me.rbCliente.Text = "Cliente"
        Me.rbCliente.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbCliente.UseVisualStyleBackColor = True
        '
        'crv
        '
        Me.crv.ActiveViewIndex = -1
        Me.crv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crv.Cursor = System.Windows.Forms.Cursors.Default
        Me.crv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.crv.Location = New System.Drawing.Point(0, 0)
        Me.crv.Name = "crv"
        Me.crv.Size = New System.Drawing.Size(1316, 670)
        Me.crv.TabIndex = 0
        Me.crv.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.crv.Visible = False
        '
        'pnlImpr
        '
        Me.pnlImpr.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlImpr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlImpr.Controls.Add(Me.pnlImpr2)
        Me.pnlImpr.Location = New System.Drawing.Point(230, 142)
        Me.pnlImpr.Name = "pnlImpr"
        Me.pnlImpr.Size = New System.Drawing.Size(430, 162)
        Me.pnlImpr.TabIndex = 129
        Me.pnlImpr.Visible = False
        '
        'pnlImpr2
        '
        Me.pnlImpr2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlImpr2.BackColor = System.Drawing.SystemColors.Control
        Me.pnlImpr2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlImpr2.Controls.Add(Me.chkReducido05)
        Me.pnlImpr2.Controls.Add(Me.Label2)
        Me.pnlImpr2.Controls.Add(Me.rb560)
        Me.pnlImpr2.Controls.Add(Me.rbCom)
        Me.pnlImpr2.Controls.Add(Me.rbPantalla)
        Me.pnlImpr2.Location = New System.Drawing.Point(3, 3)
        Me.pnlImpr2.Name = "pnlImpr2"
        Me.pnlImpr2.Size = New System.Drawing.Size(419, 152)
        Me.pnlImpr2.TabIndex = 0
        '
        'chkReducido05
        '
        Me.chkReducido05.AutoSize = True
        Me.chkReducido05.Location = New System.Drawing.Point(227, 111)
        Me.chkReducido05.Name = "chkReducido05"
        Me.chkReducido05.Size = New System.Drawing.Size(156, 18)
        Me.chkReducido05.TabIndex = 123
        Me.chkReducido05.Text = "Reducido RD 2021 (0.5%)"
        Me.chkReducido05.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.AliceBlue
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label2.Location = New System.Drawing.Point(51, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(229, 26)
        Me.Label2.TabIndex = 122
        Me.Label2.Text = "Opciones de Impresión"
        '
        'rb560
        '
        Me.rb560.AutoSize = True
        Me.rb560.Location = New System.Drawing.Point(32, 110)
        Me.rb560.Name = "rb560"
        Me.rb560.Size = New System.Drawing.Size(189, 18)
        Me.rb560.TabIndex = 2
        Me.rb560.TabStop = True
        Me.rb560.Text = "Documento Oficial Modelo 560"
        Me.rb560.UseVisualStyleBackColor = True
        '
        'rbCom
        '
        Me.rbCom.AutoSize = True
        Me.rbCom.Location = New System.Drawing.Point(32, 85)
        Me.rbCom.Name = "rbCom"
        Me.rbCom.Size = New System.Drawing.Size(214, 18)
        Me.rbCom.TabIndex = 1
        Me.rbCom.TabStop = True
        Me.rbCom.Text = "Listado General por Comunidades"
        Me.rbCom.UseVisualStyleBackColor = True
        '
        'rbPantalla
        '
        Me.rbPantalla.AutoSize = True
        Me.rbPantalla.Location = New System.Drawing.Point(32, 60)
        Me.rbPantalla.Name = "rbPantalla"
        Me.rbPantalla.Size = New System.Drawing.Size(195, 18)
        Me.rbPantalla.TabIndex = 0
        Me.rbPantalla.TabStop = True
        Me.rbPantalla.Text = "Listado General según Pantalla"
        Me.rbPantalla.UseVisualStyleBackColor = True
        '
        'pnlGuardar1
        '
        Me.pnlGuardar1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlGuardar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlGuardar1.Controls.Add(Me.pnlGuardar2)
        Me.pnlGuardar1.Location = New System.Drawing.Point(496, 218)
        Me.pnlGuardar1.Name = "pnlGuardar1"
        Me.pnlGuardar1.Size = New System.Drawing.Size(493, 259)
        Me.pnlGuardar1.TabIndex = 130
        Me.pnlGuardar1.Visible = False
        '
        'pnlGuardar2
        '
        Me.pnlGuardar2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlGuardar2.BackColor = System.Drawing.SystemColors.Control
        Me.pnlGuardar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlGuardar2.Controls.Add(Me.cbCom)
        Me.pnlGuardar2.Controls.Add(Me.Label10)
        Me.pnlGuardar2.Controls.Add(Me.Button1)
        Me.pnlGuardar2.Controls.Add(Me.txtNRC)
        Me.pnlGuardar2.Controls.Add(Me.Label9)
        Me.pnlGuardar2.Controls.Add(Me.txtPer)
        Me.pnlGuardar2.Controls.Add(Me.txtEjer)
        Me.pnlGuardar2.Controls.Add(Me.btnGrabar)
        Me.pnlGuardar2.Controls.Add(Me.Label8)
        Me.pnlGuardar2.Controls.Add(Me.Label4)
        Me.pnlGuardar2.Controls.Add(Me.Label3)
        Me.pnlGuardar2.Location = New System.Drawing.Point(3, 3)
        Me.pnlGuardar2.Name = "pnlGuardar2"
        Me.pnlGuardar2.Size = New System.Drawing.Size(482, 250)
        Me.pnlGuardar2.TabIndex = 0
        '
        'cbCom
        '
        Me.cbCom.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbCom.FormattingEnabled = True
        Me.cbCom.Location = New System.Drawing.Point(243, 130)
        Me.cbCom.Name = "cbCom"
        Me.cbCom.Size = New System.Drawing.Size(217, 22)
        Me.cbCom.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(156, 134)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 14)
        Me.Label10.TabIndex = 133
        Me.Label10.Text = "Comunidad"
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button1.Location = New System.Drawing.Point(246, 209)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 25)
        Me.Button1.TabIndex = 132
        Me.Button1.Text = "Cancelar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtNRC
        '
        Me.txtNRC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNRC.Location = New System.Drawing.Point(246, 168)
        Me.txtNRC.Name = "txtNRC"
        Me.txtNRC.Size = New System.Drawing.Size(137, 20)
        Me.txtNRC.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(174, 171)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 14)
        Me.Label9.TabIndex = 130
        Me.Label9.Text = "NRC"
        '
        'txtPer
        '
        Me.txtPer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPer.Location = New System.Drawing.Point(246, 93)
        Me.txtPer.Name = "txtPer"
        Me.txtPer.Size = New System.Drawing.Size(24, 20)
        Me.txtPer.TabIndex = 1
        '
        'txtEjer
        '
        Me.txtEjer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEjer.Location = New System.Drawing.Point(246, 55)
        Me.txtEjer.Name = "txtEjer"
        Me.txtEjer.Size = New System.Drawing.Size(52, 20)
        Me.txtEjer.TabIndex = 0
        '
        'btnGrabar
        '
        Me.btnGrabar.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnGrabar.Location = New System.Drawing.Point(135, 209)
        Me.btnGrabar.Name = "btnGrabar"
        Me.btnGrabar.Size = New System.Drawing.Size(87, 25)
        Me.btnGrabar.TabIndex = 4
        Me.btnGrabar.Text = "Grabar"
        Me.btnGrabar.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(167, 96)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 14)
        Me.Label8.TabIndex = 124
        Me.Label8.Text = "Periodo"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(164, 58)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 14)
        Me.Label4.TabIndex = 123
        Me.Label4.Text = "Ejercicio"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.AliceBlue
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label3.Location = New System.Drawing.Point(23, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(375, 26)
        Me.Label3.TabIndex = 122
        Me.Label3.Text = "Grabar Liquidación Impuesto Eléctrico"
        '
        'btnCom
        '
        Me.btnCom.Image = CType(resources.GetObject("btnCom.Image"), System.Drawing.Image)
        Me.btnCom.Location = New System.Drawing.Point(422, 115)
        Me.btnCom.Name = "btnCom"
        Me.btnCom.Size = New System.Drawing.Size(26, 24)
        Me.btnCom.TabIndex = 183
        Me.btnCom.UseVisualStyleBackColor = True
        '
        'txtSumaBaseL
        '
        Me.txtSumaBaseL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaBaseL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSumaBaseL.Location = New System.Drawing.Point(465, 630)
        Me.txtSumaBaseL.Name = "txtSumaBaseL"
        Me.txtSumaBaseL.Size = New System.Drawing.Size(116, 20)
        Me.txtSumaBaseL.TabIndex = 184
        Me.txtSumaBaseL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chExencion
        '
        Me.chExencion.AutoSize = True
        Me.chExencion.Location = New System.Drawing.Point(507, 116)
        Me.chExencion.Name = "chExencion"
        Me.chExencion.Size = New System.Drawing.Size(271, 18)
        Me.chExencion.TabIndex = 185
        Me.chExencion.Text = "Solo con Exención/Reducción Régimen Fiscal"
        Me.chExencion.UseVisualStyleBackColor = True
        '
        'TxtSumakWh
        '
        Me.TxtSumakWh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSumakWh.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSumakWh.Location = New System.Drawing.Point(335, 581)
        Me.TxtSumakWh.Name = "TxtSumakWh"
        Me.TxtSumakWh.Size = New System.Drawing.Size(116, 20)
        Me.TxtSumakWh.TabIndex = 186
        Me.TxtSumakWh.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(1066, 577)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 14)
        Me.Label11.TabIndex = 187
        Me.Label11.Text = "IE Normal"
        Me.Label11.Visible = False
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(1066, 598)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(84, 14)
        Me.Label12.TabIndex = 189
        Me.Label12.Text = "IE RD2021 0.5%"
        Me.Label12.Visible = False
        '
        'txtSumaImporteRD2021
        '
        Me.txtSumaImporteRD2021.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaImporteRD2021.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSumaImporteRD2021.Location = New System.Drawing.Point(1208, 595)
        Me.txtSumaImporteRD2021.Name = "txtSumaImporteRD2021"
        Me.txtSumaImporteRD2021.Size = New System.Drawing.Size(92, 20)
        Me.txtSumaImporteRD2021.TabIndex = 188
        Me.txtSumaImporteRD2021.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtSumaImporteRD2021.Visible = False
        '
        'PanelCsv
        '
        Me.PanelCsv.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.PanelCsv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCsv.Controls.Add(Me.Panel2)
        Me.PanelCsv.Location = New System.Drawing.Point(227, 292)
        Me.PanelCsv.Name = "PanelCsv"
        Me.PanelCsv.Size = New System.Drawing.Size(430, 162)
        Me.PanelCsv.TabIndex = 190
        Me.PanelCsv.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.ChkExcluir)
        Me.Panel2.Controls.Add(Me.Button2)
        Me.Panel2.Controls.Add(Me.Button3)
        Me.Panel2.Controls.Add(Me.ChkReducido05Csv)
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.TbTodos)
        Me.Panel2.Controls.Add(Me.RbEx)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(419, 152)
        Me.Panel2.TabIndex = 0
        '
        'ChkExcluir
        '
        Me.ChkExcluir.AutoSize = True
        Me.ChkExcluir.Checked = True
        Me.ChkExcluir.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkExcluir.Location = New System.Drawing.Point(32, 127)
        Me.ChkExcluir.Name = "ChkExcluir"
        Me.ChkExcluir.Size = New System.Drawing.Size(213, 18)
        Me.ChkExcluir.TabIndex = 135
        Me.ChkExcluir.Text = "Excluir Excenciones con Mínimo IE"
        Me.ChkExcluir.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button2.Location = New System.Drawing.Point(276, 117)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(87, 25)
        Me.Button2.TabIndex = 134
        Me.Button2.Text = "Cancelar"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button3.Location = New System.Drawing.Point(276, 82)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(87, 25)
        Me.Button3.TabIndex = 133
        Me.Button3.Text = "Grabar"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ChkReducido05Csv
        '
        Me.ChkReducido05Csv.AutoSize = True
        Me.ChkReducido05Csv.Checked = True
        Me.ChkReducido05Csv.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkReducido05Csv.Location = New System.Drawing.Point(32, 109)
        Me.ChkReducido05Csv.Name = "ChkReducido05Csv"
        Me.ChkReducido05Csv.Size = New System.Drawing.Size(156, 18)
        Me.ChkReducido05Csv.TabIndex = 123
        Me.ChkReducido05Csv.Text = "Reducido RD 2021 (0.5%)"
        Me.ChkReducido05Csv.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.AliceBlue
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label13.Location = New System.Drawing.Point(51, 15)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(221, 26)
        Me.Label13.TabIndex = 122
        Me.Label13.Text = "Opciones de Selección"
        '
        'TbTodos
        '
        Me.TbTodos.AutoSize = True
        Me.TbTodos.Location = New System.Drawing.Point(32, 85)
        Me.TbTodos.Name = "TbTodos"
        Me.TbTodos.Size = New System.Drawing.Size(136, 18)
        Me.TbTodos.TabIndex = 1
        Me.TbTodos.TabStop = True
        Me.TbTodos.Text = "Todos los Registros"
        Me.TbTodos.UseVisualStyleBackColor = True
        '
        'RbEx
        '
        Me.RbEx.AutoSize = True
        Me.RbEx.Checked = True
        Me.RbEx.Location = New System.Drawing.Point(32, 60)
        Me.RbEx.Name = "RbEx"
        Me.RbEx.Size = New System.Drawing.Size(296, 18)
        Me.RbEx.TabIndex = 0
        Me.RbEx.TabStop = True
        Me.RbEx.Text = "Con Exenciones/Reducciones con Régimen Fiscal"
        Me.RbEx.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(1066, 618)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(137, 14)
        Me.Label14.TabIndex = 192
        Me.Label14.Text = "IE RD2021 % Mínimo 0,5€"
        '
        'txtSumaImporteRD2021Min
        '
        Me.txtSumaImporteRD2021Min.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaImporteRD2021Min.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSumaImporteRD2021Min.Location = New System.Drawing.Point(1208, 616)
        Me.txtSumaImporteRD2021Min.Name = "txtSumaImporteRD2021Min"
        Me.txtSumaImporteRD2021Min.Size = New System.Drawing.Size(92, 20)
        Me.txtSumaImporteRD2021Min.TabIndex = 191
        Me.txtSumaImporteRD2021Min.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ChkMinimo
        '
        Me.ChkMinimo.AutoSize = True
        Me.ChkMinimo.Location = New System.Drawing.Point(796, 116)
        Me.ChkMinimo.Name = "ChkMinimo"
        Me.ChkMinimo.Size = New System.Drawing.Size(129, 18)
        Me.ChkMinimo.TabIndex = 193
        Me.ChkMinimo.Text = "Aplicado Mínimo IE"
        Me.ChkMinimo.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(171, 608)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(159, 14)
        Me.Label15.TabIndex = 195
        Me.Label15.Text = "Consumo Mínimo 0.5€/MWh"
        '
        'TxtSumakWhMin5
        '
        Me.TxtSumakWhMin5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSumakWhMin5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSumakWhMin5.Location = New System.Drawing.Point(335, 606)
        Me.TxtSumakWhMin5.Name = "TxtSumakWhMin5"
        Me.TxtSumakWhMin5.Size = New System.Drawing.Size(116, 20)
        Me.TxtSumakWhMin5.TabIndex = 194
        Me.TxtSumakWhMin5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(171, 632)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(150, 14)
        Me.Label16.TabIndex = 197
        Me.Label16.Text = "Consumo Mínimo 1€/MWh"
        '
        'TxtSumakWhMin1
        '
        Me.TxtSumakWhMin1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSumakWhMin1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSumakWhMin1.Location = New System.Drawing.Point(335, 630)
        Me.TxtSumakWhMin1.Name = "TxtSumakWhMin1"
        Me.TxtSumakWhMin1.Size = New System.Drawing.Size(116, 20)
        Me.TxtSumakWhMin1.TabIndex = 196
        Me.TxtSumakWhMin1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(170, 585)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(140, 14)
        Me.Label17.TabIndex = 198
        Me.Label17.Text = "Consumo Total Facturas"
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(462, 572)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(92, 14)
        Me.Label18.TabIndex = 199
        Me.Label18.Text = "Base Imponible"
        '
        'Label19
        '
        Me.Label19.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(463, 612)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(94, 14)
        Me.Label19.TabIndex = 200
        Me.Label19.Text = "Base Liquidable"
        '
        'Label20
        '
        Me.Label20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(1066, 636)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(128, 14)
        Me.Label20.TabIndex = 201
        Me.Label20.Text = "IE RD2021 % Mínimo 1€"
        '
        'txtSumaImporteRD2021Min1
        '
        Me.txtSumaImporteRD2021Min1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaImporteRD2021Min1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSumaImporteRD2021Min1.Location = New System.Drawing.Point(1208, 637)
        Me.txtSumaImporteRD2021Min1.Name = "txtSumaImporteRD2021Min1"
        Me.txtSumaImporteRD2021Min1.Size = New System.Drawing.Size(92, 20)
        Me.txtSumaImporteRD2021Min1.TabIndex = 202
        Me.txtSumaImporteRD2021Min1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GridDatosResumen
        '
        Me.GridDatosResumen.AllowColMove = False
        Me.GridDatosResumen.AllowColSelect = False
        Me.GridDatosResumen.AllowUpdate = False
        Me.GridDatosResumen.AllowUpdateOnBlur = False
        Me.GridDatosResumen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GridDatosResumen.CaptionHeight = 19
        Me.GridDatosResumen.EmptyRows = True
        Me.GridDatosResumen.ExtendRightColumn = True
        Me.GridDatosResumen.Images.Add(CType(resources.GetObject("GridDatosResumen.Images"), System.Drawing.Image))
        Me.GridDatosResumen.Location = New System.Drawing.Point(654, 541)
        Me.GridDatosResumen.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        Me.GridDatosResumen.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridDatosResumen.Name = "GridDatosResumen"
        Me.GridDatosResumen.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridDatosResumen.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridDatosResumen.PreviewInfo.ZoomFactor = 75.0R
        Me.GridDatosResumen.PrintInfo.PageSettings = CType(resources.GetObject("GridDatosResumen.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridDatosResumen.PropBag = resources.GetString("GridDatosResumen.PropBag")
        Me.GridDatosResumen.RecordSelectors = False
        Me.GridDatosResumen.RowHeight = 17
        Me.GridDatosResumen.Size = New System.Drawing.Size(312, 115)
        Me.GridDatosResumen.TabIndex = 203
        Me.GridDatosResumen.Text = "C1TrueDBGrid1"
        '
        'frmConsulFacturasIE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1316, 670)
        Me.Controls.Add(Me.GridDatosResumen)
        Me.Controls.Add(Me.pnlImpr)
        Me.Controls.Add(Me.PanelCsv)
        Me.Controls.Add(Me.pnlGuardar1)
        Me.Controls.Add(Me.txtSumaImporteRD2021Min1)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.TxtSumakWhMin1)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TxtSumakWhMin5)
        Me.Controls.Add(Me.ChkMinimo)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtSumaImporteRD2021Min)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtSumaImporteRD2021)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.TxtSumakWh)
        Me.Controls.Add(Me.chExencion)
        Me.Controls.Add(Me.txtSumaBaseL)
        Me.Controls.Add(Me.btnCom)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.rbCliente)
        Me.Controls.Add(Me.rbFactura)
        Me.Controls.Add(Me.rbFecha)
        Me.Controls.Add(Me.txtSumaBase)
        Me.Controls.Add(Me.txtSumaImporte)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GridDatos)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtCom)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.crv)
        Me.Controls.Add(Me.GridBuscar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1332, 708)
        Me.Name = "frmConsulFacturasIE"
        Me.Text = "Consulta Facturas I.E."
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.GridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImpr.ResumeLayout(False)
        Me.pnlImpr2.ResumeLayout(False)
        Me.pnlImpr2.PerformLayout()
        Me.pnlGuardar1.ResumeLayout(False)
        Me.pnlGuardar2.ResumeLayout(False)
        Me.pnlGuardar2.PerformLayout()
        Me.PanelCsv.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.GridDatosResumen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
