<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTPApliTarifaPlanaSemanal
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTPApliTarifaPlanaSemanal))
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
        Me.Guardar = New System.Windows.Forms.ToolStripButton()
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtNombre = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.rbFecha = New System.Windows.Forms.RadioButton()
        Me.rbFactura = New System.Windows.Forms.RadioButton()
        Me.rbCliente = New System.Windows.Forms.RadioButton()
        Me.crv = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.btnCom = New System.Windows.Forms.Button()
        Me.txtCod = New System.Windows.Forms.TextBox()
        Me.txtSumaBase = New System.Windows.Forms.TextBox()
        Me.txtSumaRecibo = New System.Windows.Forms.TextBox()
        Me.txtTotal = New System.Windows.Forms.TextBox()
        Me.txtSumaIVA = New System.Windows.Forms.TextBox()
        Me.txtSumaFac = New System.Windows.Forms.TextBox()
        Me.txtSumaDed = New System.Windows.Forms.TextBox()
        Me.txtSumaRActual = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.GroupBox1.Location = New System.Drawing.Point(997, 42)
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
        Me.GridDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridDatos.EmptyRows = True
        Me.GridDatos.Images.Add(CType(resources.GetObject("GridDatos.Images"), System.Drawing.Image))
        Me.GridDatos.Location = New System.Drawing.Point(19, 153)
        Me.GridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridDatos.Name = "GridDatos"
        Me.GridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.GridDatos.PrintInfo.PageSettings = CType(resources.GetObject("GridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridDatos.PropBag = resources.GetString("GridDatos.PropBag")
        Me.GridDatos.RecordSelectors = False
        Me.GridDatos.Size = New System.Drawing.Size(1242, 440)
        Me.GridDatos.TabIndex = 120
        Me.GridDatos.Text = "C1TrueDBGrid1"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator2, Me.Visualizar, Me.ToolStripSeparator1, Me.Guardar, Me.Imprimir, Me.Salir, Me.ToolStripSeparator3, Me.ToolStripSeparator4})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1276, 39)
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
        'Guardar
        '
        Me.Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Guardar.Image = CType(resources.GetObject("Guardar.Image"), System.Drawing.Image)
        Me.Guardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(36, 36)
        Me.Guardar.Text = "Guardar"
        Me.Guardar.ToolTipText = "Modificar Facturas"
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
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        Me.ToolStripSeparator3.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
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
        Me.Label5.Size = New System.Drawing.Size(434, 26)
        Me.Label5.TabIndex = 121
        Me.Label5.Text = "Aplicar Tarifa Plana en Facturas (SEMANAL)"
        '
        'TxtNombre
        '
        Me.TxtNombre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtNombre.Location = New System.Drawing.Point(131, 116)
        Me.TxtNombre.MaxLength = 0
        Me.TxtNombre.Name = "TxtNombre"
        Me.TxtNombre.Size = New System.Drawing.Size(307, 20)
        Me.TxtNombre.TabIndex = 116
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 119)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 14)
        Me.Label1.TabIndex = 119
        Me.Label1.Text = "Cliente"
        '
        'GridBuscar
        '
        Me.GridBuscar.AllowColMove = False
        Me.GridBuscar.AllowColSelect = False
        Me.GridBuscar.AllowUpdate = False
        Me.GridBuscar.AllowUpdateOnBlur = False
        Me.GridBuscar.EmptyRows = True
        Me.GridBuscar.ExtendRightColumn = True
        Me.GridBuscar.Images.Add(CType(resources.GetObject("GridBuscar.Images"), System.Drawing.Image))
        Me.GridBuscar.Location = New System.Drawing.Point(68, 134)
        Me.GridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridBuscar.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridBuscar.Name = "GridBuscar"
        Me.GridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscar.PropBag = resources.GetString("GridBuscar.PropBag")
        Me.GridBuscar.RecordSelectors = False
        Me.GridBuscar.Size = New System.Drawing.Size(370, 230)
        Me.GridBuscar.TabIndex = 122
        Me.GridBuscar.Text = "C1TrueDBGrid1"
        Me.GridBuscar.Visible = False
        '
        'rbFecha
        '
        Me.rbFecha.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbFecha.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbFecha.AutoSize = True
        Me.rbFecha.Location = New System.Drawing.Point(177, 634)
        Me.rbFecha.Name = "rbFecha"
        Me.rbFecha.Size = New System.Drawing.Size(49, 24)
        Me.rbFecha.TabIndex = 125
        Me.rbFecha.Text = "Fecha"
        Me.rbFecha.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbFecha.UseVisualStyleBackColor = True
        '
        'rbFactura
        '
        Me.rbFactura.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbFactura.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbFactura.AutoSize = True
        Me.rbFactura.Location = New System.Drawing.Point(92, 634)
        Me.rbFactura.Name = "rbFactura"
        Me.rbFactura.Size = New System.Drawing.Size(57, 24)
        Me.rbFactura.TabIndex = 126
        Me.rbFactura.Text = "Factura"
        Me.rbFactura.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbFactura.UseVisualStyleBackColor = True
        '
        'rbCliente
        '
        Me.rbCliente.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbCliente.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbCliente.AutoSize = True
        Me.rbCliente.Checked = True
        Me.rbCliente.Location = New System.Drawing.Point(14, 634)
        Me.rbCliente.Name = "rbCliente"
        Me.rbCliente.Size = New System.Drawing.Size(56, 24)
        Me.rbCliente.TabIndex = 127
        Me.rbCliente.TabStop = True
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
        Me.crv.Size = New System.Drawing.Size(1276, 670)
        Me.crv.TabIndex = 128
        Me.crv.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.crv.Visible = False
        '
        'btnCom
        '
        Me.btnCom.Image = CType(resources.GetObject("btnCom.Image"), System.Drawing.Image)
        Me.btnCom.Location = New System.Drawing.Point(444, 114)
        Me.btnCom.Name = "btnCom"
        Me.btnCom.Size = New System.Drawing.Size(26, 24)
        Me.btnCom.TabIndex = 183
        Me.btnCom.UseVisualStyleBackColor = True
        '
        'txtCod
        '
        Me.txtCod.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCod.Location = New System.Drawing.Point(68, 116)
        Me.txtCod.MaxLength = 0
        Me.txtCod.Name = "txtCod"
        Me.txtCod.Size = New System.Drawing.Size(57, 20)
        Me.txtCod.TabIndex = 184
        Me.txtCod.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSumaBase
        '
        Me.txtSumaBase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSumaBase.Location = New System.Drawing.Point(820, 612)
        Me.txtSumaBase.Name = "txtSumaBase"
        Me.txtSumaBase.Size = New System.Drawing.Size(116, 20)
        Me.txtSumaBase.TabIndex = 185
        Me.txtSumaBase.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSumaRecibo
        '
        Me.txtSumaRecibo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSumaRecibo.Location = New System.Drawing.Point(1241, 636)
        Me.txtSumaRecibo.Name = "txtSumaRecibo"
        Me.txtSumaRecibo.Size = New System.Drawing.Size(96, 20)
        Me.txtSumaRecibo.TabIndex = 186
        Me.txtSumaRecibo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtSumaRecibo.Visible = False
        '
        'txtTotal
        '
        Me.txtTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTotal.Location = New System.Drawing.Point(1160, 610)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.Size = New System.Drawing.Size(99, 20)
        Me.txtTotal.TabIndex = 187
        Me.txtTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSumaIVA
        '
        Me.txtSumaIVA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSumaIVA.Location = New System.Drawing.Point(1086, 636)
        Me.txtSumaIVA.Name = "txtSumaIVA"
        Me.txtSumaIVA.Size = New System.Drawing.Size(101, 20)
        Me.txtSumaIVA.TabIndex = 188
        Me.txtSumaIVA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSumaFac
        '
        Me.txtSumaFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSumaFac.Location = New System.Drawing.Point(1008, 610)
        Me.txtSumaFac.Name = "txtSumaFac"
        Me.txtSumaFac.Size = New System.Drawing.Size(110, 20)
        Me.txtSumaFac.TabIndex = 189
        Me.txtSumaFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSumaDed
        '
        Me.txtSumaDed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSumaDed.Location = New System.Drawing.Point(924, 638)
        Me.txtSumaDed.Name = "txtSumaDed"
        Me.txtSumaDed.Size = New System.Drawing.Size(90, 20)
        Me.txtSumaDed.TabIndex = 190
        Me.txtSumaDed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSumaRActual
        '
        Me.txtSumaRActual.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSumaRActual.Location = New System.Drawing.Point(1315, 612)
        Me.txtSumaRActual.Name = "txtSumaRActual"
        Me.txtSumaRActual.Size = New System.Drawing.Size(96, 20)
        Me.txtSumaRActual.TabIndex = 191
        Me.txtSumaRActual.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmTPApliTarifaPlanaSemanal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1276, 670)
        Me.Controls.Add(Me.txtSumaRActual)
        Me.Controls.Add(Me.txtSumaDed)
        Me.Controls.Add(Me.txtSumaFac)
        Me.Controls.Add(Me.txtSumaIVA)
        Me.Controls.Add(Me.txtTotal)
        Me.Controls.Add(Me.txtSumaRecibo)
        Me.Controls.Add(Me.txtSumaBase)
        Me.Controls.Add(Me.GridBuscar)
        Me.Controls.Add(Me.txtCod)
        Me.Controls.Add(Me.btnCom)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.rbCliente)
        Me.Controls.Add(Me.rbFactura)
        Me.Controls.Add(Me.rbFecha)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtNombre)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GridDatos)
        Me.Controls.Add(Me.crv)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1278, 708)
        Me.Name = "frmTPApliTarifaPlanaSemanal"
        Me.Text = "Aplicar Tarifa Plana en Facturas (SEMANAL)"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.GridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtHasta As System.Windows.Forms.TextBox
    Friend WithEvents TxtDesde As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DTPDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents GridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtNombre As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents rbFecha As System.Windows.Forms.RadioButton
    Friend WithEvents rbFactura As System.Windows.Forms.RadioButton
    Friend WithEvents rbCliente As System.Windows.Forms.RadioButton
    Friend WithEvents crv As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents Guardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCom As System.Windows.Forms.Button
    Friend WithEvents txtCod As System.Windows.Forms.TextBox
    Friend WithEvents txtSumaBase As System.Windows.Forms.TextBox
    Friend WithEvents txtSumaRecibo As System.Windows.Forms.TextBox
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents txtSumaIVA As System.Windows.Forms.TextBox
    Friend WithEvents txtSumaFac As System.Windows.Forms.TextBox
    Friend WithEvents txtSumaDed As System.Windows.Forms.TextBox
    Friend WithEvents txtSumaRActual As System.Windows.Forms.TextBox
End Class
