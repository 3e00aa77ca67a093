<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConsultaFacturasMLSinPerfilar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConsultaFacturasMLSinPerfilar))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Visualizar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Exportar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtFechaHasta = New System.Windows.Forms.TextBox()
        Me.dtpFechaHasta = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtFechaDesde = New System.Windows.Forms.TextBox()
        Me.dtpFechaDesde = New System.Windows.Forms.DateTimePicker()
        Me.btnBuscarCliente3 = New System.Windows.Forms.Button()
        Me.btnBuscarCliente2 = New System.Windows.Forms.Button()
        Me.btnBuscarCliente1 = New System.Windows.Forms.Button()
        Me.txtNomCliente = New System.Windows.Forms.TextBox()
        Me.txtCodCliente = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ordenFechaFactura = New System.Windows.Forms.RadioButton()
        Me.ordenCurva = New System.Windows.Forms.RadioButton()
        Me.ordenFactura = New System.Windows.Forms.RadioButton()
        Me.ordenCliente = New System.Windows.Forms.RadioButton()
        Me.gridBusquedas = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.PanelExcel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.crv = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.gridBusquedas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelExcel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Visualizar, Me.ToolStripSeparator1, Me.Exportar, Me.ToolStripSeparator2, Me.Imprimir, Me.ToolStripSeparator3, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1197, 39)
        Me.ToolBar.TabIndex = 1
        Me.ToolBar.Text = "ToolStrip1"
        '
        'Visualizar
        '
        Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Visualizar.Image = CType(resources.GetObject("Visualizar.Image"), System.Drawing.Image)
        Me.Visualizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Visualizar.Name = "Visualizar"
        Me.Visualizar.Size = New System.Drawing.Size(36, 36)
        Me.Visualizar.Text = "Visualizar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'Exportar
        '
        Me.Exportar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Exportar.Image = CType(resources.GetObject("Exportar.Image"), System.Drawing.Image)
        Me.Exportar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Exportar.Name = "Exportar"
        Me.Exportar.Size = New System.Drawing.Size(36, 36)
        Me.Exportar.Text = "Exportar"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'Imprimir
        '
        Me.Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Imprimir.Image = CType(resources.GetObject("Imprimir.Image"), System.Drawing.Image)
        Me.Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Imprimir.Name = "Imprimir"
        Me.Imprimir.Size = New System.Drawing.Size(36, 36)
        Me.Imprimir.Text = "Imprimir"
        Me.Imprimir.Visible = False
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        Me.ToolStripSeparator3.Visible = False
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtFechaHasta)
        Me.GroupBox1.Controls.Add(Me.dtpFechaHasta)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtFechaDesde)
        Me.GroupBox1.Controls.Add(Me.dtpFechaDesde)
        Me.GroupBox1.Controls.Add(Me.btnBuscarCliente3)
        Me.GroupBox1.Controls.Add(Me.btnBuscarCliente2)
        Me.GroupBox1.Controls.Add(Me.btnBuscarCliente1)
        Me.GroupBox1.Controls.Add(Me.txtNomCliente)
        Me.GroupBox1.Controls.Add(Me.txtCodCliente)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(841, 55)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'txtFechaHasta
        '
        Me.txtFechaHasta.Location = New System.Drawing.Point(196, 19)
        Me.txtFechaHasta.MaxLength = 10
        Me.txtFechaHasta.Name = "txtFechaHasta"
        Me.txtFechaHasta.Size = New System.Drawing.Size(65, 20)
        Me.txtFechaHasta.TabIndex = 209
        Me.txtFechaHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dtpFechaHasta
        '
        Me.dtpFechaHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaHasta.Location = New System.Drawing.Point(196, 19)
        Me.dtpFechaHasta.Name = "dtpFechaHasta"
        Me.dtpFechaHasta.Size = New System.Drawing.Size(85, 20)
        Me.dtpFechaHasta.TabIndex = 208
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(153, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 14)
        Me.Label4.TabIndex = 210
        Me.Label4.Text = "Hasta"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 14)
        Me.Label5.TabIndex = 207
        Me.Label5.Text = "Desde"
        '
        'txtFechaDesde
        '
        Me.txtFechaDesde.Location = New System.Drawing.Point(62, 19)
        Me.txtFechaDesde.MaxLength = 10
        Me.txtFechaDesde.Name = "txtFechaDesde"
        Me.txtFechaDesde.Size = New System.Drawing.Size(65, 20)
        Me.txtFechaDesde.TabIndex = 206
        Me.txtFechaDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dtpFechaDesde
        '
        Me.dtpFechaDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaDesde.Location = New System.Drawing.Point(62, 19)
        Me.dtpFechaDesde.Name = "dtpFechaDesde"
        Me.dtpFechaDesde.Size = New System.Drawing.Size(85, 20)
        Me.dtpFechaDesde.TabIndex = 205
        '
        'btnBuscarCliente3
        '
        Me.btnBuscarCliente3.Image = CType(resources.GetObject("btnBuscarCliente3.Image"), System.Drawing.Image)
        Me.btnBuscarCliente3.Location = New System.Drawing.Point(804, 18)
        Me.btnBuscarCliente3.Name = "btnBuscarCliente3"
        Me.btnBuscarCliente3.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarCliente3.TabIndex = 45
        Me.btnBuscarCliente3.UseVisualStyleBackColor = True
        '
        'btnBuscarCliente2
        '
        Me.btnBuscarCliente2.Image = CType(resources.GetObject("btnBuscarCliente2.Image"), System.Drawing.Image)
        Me.btnBuscarCliente2.Location = New System.Drawing.Point(470, 18)
        Me.btnBuscarCliente2.Name = "btnBuscarCliente2"
        Me.btnBuscarCliente2.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarCliente2.TabIndex = 44
        Me.btnBuscarCliente2.UseVisualStyleBackColor = True
        '
        'btnBuscarCliente1
        '
        Me.btnBuscarCliente1.Image = CType(resources.GetObject("btnBuscarCliente1.Image"), System.Drawing.Image)
        Me.btnBuscarCliente1.Location = New System.Drawing.Point(448, 18)
        Me.btnBuscarCliente1.Name = "btnBuscarCliente1"
        Me.btnBuscarCliente1.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarCliente1.TabIndex = 43
        Me.btnBuscarCliente1.UseVisualStyleBackColor = True
        '
        'txtNomCliente
        '
        Me.txtNomCliente.Location = New System.Drawing.Point(492, 19)
        Me.txtNomCliente.Name = "txtNomCliente"
        Me.txtNomCliente.Size = New System.Drawing.Size(312, 20)
        Me.txtNomCliente.TabIndex = 3
        '
        'txtCodCliente
        '
        Me.txtCodCliente.Location = New System.Drawing.Point(341, 19)
        Me.txtCodCliente.Name = "txtCodCliente"
        Me.txtCodCliente.Size = New System.Drawing.Size(107, 20)
        Me.txtCodCliente.TabIndex = 2
        Me.txtCodCliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(289, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 14)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Cliente"
        '
        'grid
        '
        Me.grid.AllowColSelect = False
        Me.grid.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.grid.AlternatingRows = True
        Me.grid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid.CaptionHeight = 25
        Me.grid.ColumnFooters = True
        Me.grid.EmptyRows = True
        Me.grid.ExtendRightColumn = True
        Me.grid.FetchRowStyles = True
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(19, 145)
        Me.grid.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        Me.grid.RecordSelectors = False
        Me.grid.Size = New System.Drawing.Size(1166, 482)
        Me.grid.TabIndex = 2
        Me.grid.Text = "C1TrueDBGrid1"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.ordenFechaFactura)
        Me.GroupBox2.Controls.Add(Me.ordenCurva)
        Me.GroupBox2.Controls.Add(Me.ordenFactura)
        Me.GroupBox2.Controls.Add(Me.ordenCliente)
        Me.GroupBox2.Location = New System.Drawing.Point(19, 633)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(448, 48)
        Me.GroupBox2.TabIndex = 44
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ordenar"
        '
        'ordenFechaFactura
        '
        Me.ordenFechaFactura.Location = New System.Drawing.Point(303, 20)
        Me.ordenFechaFactura.Name = "ordenFechaFactura"
        Me.ordenFechaFactura.Size = New System.Drawing.Size(126, 18)
        Me.ordenFechaFactura.TabIndex = 4
        Me.ordenFechaFactura.Text = "Fecha de Factura"
        Me.ordenFechaFactura.UseVisualStyleBackColor = True
        '
        'ordenCurva
        '
        Me.ordenCurva.Location = New System.Drawing.Point(171, 20)
        Me.ordenCurva.Name = "ordenCurva"
        Me.ordenCurva.Size = New System.Drawing.Size(126, 18)
        Me.ordenCurva.TabIndex = 3
        Me.ordenCurva.Text = "Curva de Carga"
        Me.ordenCurva.UseVisualStyleBackColor = True
        '
        'ordenFactura
        '
        Me.ordenFactura.Location = New System.Drawing.Point(91, 20)
        Me.ordenFactura.Name = "ordenFactura"
        Me.ordenFactura.Size = New System.Drawing.Size(74, 18)
        Me.ordenFactura.TabIndex = 2
        Me.ordenFactura.Text = "Factura"
        Me.ordenFactura.UseVisualStyleBackColor = True
        '
        'ordenCliente
        '
        Me.ordenCliente.Checked = True
        Me.ordenCliente.Location = New System.Drawing.Point(16, 20)
        Me.ordenCliente.Name = "ordenCliente"
        Me.ordenCliente.Size = New System.Drawing.Size(84, 18)
        Me.ordenCliente.TabIndex = 0
        Me.ordenCliente.TabStop = True
        Me.ordenCliente.Text = "Cliente"
        Me.ordenCliente.UseVisualStyleBackColor = True
        '
        'gridBusquedas
        '
        Me.gridBusquedas.AllowColMove = False
        Me.gridBusquedas.AllowColSelect = False
        Me.gridBusquedas.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridBusquedas.AllowSort = False
        Me.gridBusquedas.AllowUpdate = False
        Me.gridBusquedas.AlternatingRows = True
        Me.gridBusquedas.EmptyRows = True
        Me.gridBusquedas.ExtendRightColumn = True
        Me.gridBusquedas.Images.Add(CType(resources.GetObject("gridBusquedas.Images"), System.Drawing.Image))
        Me.gridBusquedas.Location = New System.Drawing.Point(360, 125)
        Me.gridBusquedas.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBusquedas.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridBusquedas.Name = "gridBusquedas"
        Me.gridBusquedas.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBusquedas.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBusquedas.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBusquedas.PrintInfo.PageSettings = CType(resources.GetObject("gridBusquedas.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBusquedas.PropBag = resources.GetString("gridBusquedas.PropBag")
        Me.gridBusquedas.RecordSelectors = False
        Me.gridBusquedas.Size = New System.Drawing.Size(485, 147)
        Me.gridBusquedas.TabIndex = 168
        Me.gridBusquedas.Text = "C1TrueDBGrid1"
        Me.gridBusquedas.Visible = False
        '
        'PanelExcel
        '
        Me.PanelExcel.BackColor = System.Drawing.Color.Navy
        Me.PanelExcel.Controls.Add(Me.Panel1)
        Me.PanelExcel.Location = New System.Drawing.Point(200, 305)
        Me.PanelExcel.Name = "PanelExcel"
        Me.PanelExcel.Size = New System.Drawing.Size(592, 56)
        Me.PanelExcel.TabIndex = 172
        Me.PanelExcel.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.LemonChiffon
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.pb)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(586, 50)
        Me.Panel1.TabIndex = 169
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(579, 29)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Exportando a Excel"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pb
        '
        Me.pb.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pb.ForeColor = System.Drawing.Color.Red
        Me.pb.Location = New System.Drawing.Point(4, 36)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(579, 11)
        Me.pb.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.AliceBlue
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label3.Location = New System.Drawing.Point(19, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(382, 26)
        Me.Label3.TabIndex = 173
        Me.Label3.Text = "Consulta de Facturas de ML Sin Perfilar"
        '
        'crv
        '
        Me.crv.ActiveViewIndex = -1
        Me.crv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crv.Cursor = System.Windows.Forms.Cursors.Default
        Me.crv.Location = New System.Drawing.Point(925, 42)
        Me.crv.Name = "crv"
        Me.crv.ShowGroupTreeButton = False
        Me.crv.Size = New System.Drawing.Size(64, 61)
        Me.crv.TabIndex = 198
        Me.crv.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.crv.Visible = False
        '
        'frmConsultaFacturasMLSinPerfilar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(1197, 689)
        Me.Controls.Add(Me.crv)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PanelExcel)
        Me.Controls.Add(Me.gridBusquedas)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1000, 700)
        Me.Name = "frmConsultaFacturasMLSinPerfilar"
        Me.Text = "Consulta de Facturas de ML Sin Perfilar"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.gridBusquedas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelExcel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtNomCliente As System.Windows.Forms.TextBox
    Friend WithEvents txtCodCliente As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBuscarCliente3 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarCliente2 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarCliente1 As System.Windows.Forms.Button
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ordenFechaFactura As System.Windows.Forms.RadioButton
    Friend WithEvents ordenCurva As System.Windows.Forms.RadioButton
    Friend WithEvents ordenFactura As System.Windows.Forms.RadioButton
    Friend WithEvents ordenCliente As System.Windows.Forms.RadioButton
    Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Exportar As System.Windows.Forms.ToolStripButton
    Friend WithEvents gridBusquedas As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents PanelExcel As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pb As System.Windows.Forms.ProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents crv As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents txtFechaHasta As System.Windows.Forms.TextBox
    Friend WithEvents dtpFechaHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtFechaDesde As System.Windows.Forms.TextBox
    Friend WithEvents dtpFechaDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
End Class
