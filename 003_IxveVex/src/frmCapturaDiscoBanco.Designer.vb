Partial Class frmCapturaDiscoBanco
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCapturaDiscoBanco))
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Generar = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodBanco = New System.Windows.Forms.TextBox()
        Me.txtCodSucursal = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtSImporte = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtImporteFijo = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chkPasarARecibos = New System.Windows.Forms.CheckBox()
        Me.txtNRemesa = New System.Windows.Forms.TextBox()
        Me.pbr = New System.Windows.Forms.ProgressBar()
        Me.btnCapturar = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dtpFecha = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dtpFechaImpagado = New System.Windows.Forms.DateTimePicker()
        Me.btnBuscarFichero = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFichero = New System.Windows.Forms.TextBox()
        Me.chkIncluirImporte = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtGastos = New System.Windows.Forms.TextBox()
        Me.txtSucursal = New System.Windows.Forms.TextBox()
        Me.txtBanco = New System.Windows.Forms.TextBox()
        Me.btnBuscarCodBanco = New System.Windows.Forms.Button()
        Me.btnBuscarCodSucursal = New System.Windows.Forms.Button()
        Me.btnBuscarBanco = New System.Windows.Forms.Button()
        Me.btnBuscarSucursal = New System.Windows.Forms.Button()
        Me.bimestre = New System.Windows.Forms.TextBox()
        Me.año = New System.Windows.Forms.TextBox()
        Me.cmbPeriodo = New System.Windows.Forms.ComboBox()
        Me.gridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.crv = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.crvv = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.ChkNoComprobar = New System.Windows.Forms.CheckBox()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.AliceBlue
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label25.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label25.Location = New System.Drawing.Point(14, 42)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(547, 26)
        Me.Label25.TabIndex = 149
        Me.Label25.Text = "Captura de Disco Banco Devoluciones Norma SEPA 19-14"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir, Me.Generar})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(711, 39)
        Me.ToolBar.TabIndex = 148
        Me.ToolBar.Text = "ToolStrip1"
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
        'Generar
        '
        Me.Generar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Generar.Image = CType(resources.GetObject("Generar.Image"), System.Drawing.Image)
        Me.Generar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Generar.Name = "Generar"
        Me.Generar.Size = New System.Drawing.Size(36, 36)
        Me.Generar.Text = "ToolStripButton1"
        Me.Generar.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 112)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 14)
        Me.Label1.TabIndex = 150
        Me.Label1.Text = "Banco"
        '
        'txtCodBanco
        '
        Me.txtCodBanco.Location = New System.Drawing.Point(87, 110)
        Me.txtCodBanco.Name = "txtCodBanco"
        Me.txtCodBanco.Size = New System.Drawing.Size(51, 20)
        Me.txtCodBanco.TabIndex = 151
        '
        'txtCodSucursal
        '
        Me.txtCodSucursal.Location = New System.Drawing.Point(87, 136)
        Me.txtCodSucursal.Name = "txtCodSucursal"
        Me.txtCodSucursal.Size = New System.Drawing.Size(51, 20)
        Me.txtCodSucursal.TabIndex = 153
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 139)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 14)
        Me.Label2.TabIndex = 152
        Me.Label2.Text = "Sucursal"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 26)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 14)
        Me.Label5.TabIndex = 158
        Me.Label5.Text = "Fecha"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 52)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 14)
        Me.Label7.TabIndex = 162
        Me.Label7.Text = "Nº Remesa"
        '
        'txtSImporte
        '
        Me.txtSImporte.Location = New System.Drawing.Point(93, 39)
        Me.txtSImporte.Name = "txtSImporte"
        Me.txtSImporte.Size = New System.Drawing.Size(65, 20)
        Me.txtSImporte.TabIndex = 173
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 42)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(73, 14)
        Me.Label10.TabIndex = 172
        Me.Label10.Text = "% S/Importe"
        '
        'txtImporteFijo
        '
        Me.txtImporteFijo.Location = New System.Drawing.Point(93, 13)
        Me.txtImporteFijo.Name = "txtImporteFijo"
        Me.txtImporteFijo.Size = New System.Drawing.Size(65, 20)
        Me.txtImporteFijo.TabIndex = 171
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(71, 14)
        Me.Label11.TabIndex = 170
        Me.Label11.Text = "Importe fijo"
        '
        'chkPasarARecibos
        '
        Me.chkPasarARecibos.AutoSize = True
        Me.chkPasarARecibos.Checked = True
        Me.chkPasarARecibos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPasarARecibos.Location = New System.Drawing.Point(251, 287)
        Me.chkPasarARecibos.Name = "chkPasarARecibos"
        Me.chkPasarARecibos.Size = New System.Drawing.Size(309, 18)
        Me.chkPasarARecibos.TabIndex = 174
        Me.chkPasarARecibos.Text = "Pasar automaticamente a Recibos de Cobro en Caja"
        Me.chkPasarARecibos.UseVisualStyleBackColor = True
        '
        'txtNRemesa
        '
        Me.txtNRemesa.Location = New System.Drawing.Point(95, 49)
        Me.txtNRemesa.Name = "txtNRemesa"
        Me.txtNRemesa.Size = New System.Drawing.Size(84, 20)
        Me.txtNRemesa.TabIndex = 177
        '
        'pbr
        '
        Me.pbr.Location = New System.Drawing.Point(4, 422)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(700, 10)
        Me.pbr.TabIndex = 179
        Me.pbr.Visible = False
        '
        'btnCapturar
        '
        Me.btnCapturar.Location = New System.Drawing.Point(376, 175)
        Me.btnCapturar.Name = "btnCapturar"
        Me.btnCapturar.Size = New System.Drawing.Size(162, 58)
        Me.btnCapturar.TabIndex = 180
        Me.btnCapturar.Text = "Capturar Fichero XML"
        Me.btnCapturar.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dtpFecha)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtNRemesa)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 319)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(207, 90)
        Me.GroupBox1.TabIndex = 181
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Control Remesas Devoluciones"
        '
        'dtpFecha
        '
        Me.dtpFecha.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFecha.Location = New System.Drawing.Point(95, 23)
        Me.dtpFecha.Name = "dtpFecha"
        Me.dtpFecha.Size = New System.Drawing.Size(95, 20)
        Me.dtpFecha.TabIndex = 191
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dtpFechaImpagado)
        Me.GroupBox2.Controls.Add(Me.btnBuscarFichero)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtFichero)
        Me.GroupBox2.Location = New System.Drawing.Point(376, 91)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(323, 78)
        Me.GroupBox2.TabIndex = 182
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Completar Datos"
        '
        'dtpFechaImpagado
        '
        Me.dtpFechaImpagado.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaImpagado.Location = New System.Drawing.Point(117, 22)
        Me.dtpFechaImpagado.Name = "dtpFechaImpagado"
        Me.dtpFechaImpagado.Size = New System.Drawing.Size(95, 20)
        Me.dtpFechaImpagado.TabIndex = 192
        '
        'btnBuscarFichero
        '
        Me.btnBuscarFichero.Image = CType(resources.GetObject("btnBuscarFichero.Image"), System.Drawing.Image)
        Me.btnBuscarFichero.Location = New System.Drawing.Point(288, 45)
        Me.btnBuscarFichero.Name = "btnBuscarFichero"
        Me.btnBuscarFichero.Size = New System.Drawing.Size(24, 23)
        Me.btnBuscarFichero.TabIndex = 191
        Me.btnBuscarFichero.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 14)
        Me.Label3.TabIndex = 158
        Me.Label3.Text = "Fecha Impagado"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 14)
        Me.Label4.TabIndex = 162
        Me.Label4.Text = "Fichero"
        '
        'txtFichero
        '
        Me.txtFichero.Location = New System.Drawing.Point(117, 47)
        Me.txtFichero.Name = "txtFichero"
        Me.txtFichero.Size = New System.Drawing.Size(171, 20)
        Me.txtFichero.TabIndex = 177
        '
        'chkIncluirImporte
        '
        Me.chkIncluirImporte.AutoSize = True
        Me.chkIncluirImporte.Checked = True
        Me.chkIncluirImporte.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncluirImporte.Location = New System.Drawing.Point(251, 311)
        Me.chkIncluirImporte.Name = "chkIncluirImporte"
        Me.chkIncluirImporte.Size = New System.Drawing.Size(262, 18)
        Me.chkIncluirImporte.TabIndex = 183
        Me.chkIncluirImporte.Text = "Incluir Importe Gastos en cobros Norma 57"
        Me.chkIncluirImporte.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.txtImporteFijo)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.txtSImporte)
        Me.GroupBox3.Location = New System.Drawing.Point(251, 335)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(177, 74)
        Me.GroupBox3.TabIndex = 184
        Me.GroupBox3.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.txtGastos)
        Me.GroupBox4.Location = New System.Drawing.Point(449, 335)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(161, 41)
        Me.GroupBox4.TabIndex = 185
        Me.GroupBox4.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(66, 14)
        Me.Label14.TabIndex = 170
        Me.Label14.Text = "Gastos Fra"
        '
        'txtGastos
        '
        Me.txtGastos.Location = New System.Drawing.Point(78, 13)
        Me.txtGastos.Name = "txtGastos"
        Me.txtGastos.Size = New System.Drawing.Size(65, 20)
        Me.txtGastos.TabIndex = 171
        '
        'txtSucursal
        '
        Me.txtSucursal.Location = New System.Drawing.Point(159, 136)
        Me.txtSucursal.Name = "txtSucursal"
        Me.txtSucursal.Size = New System.Drawing.Size(178, 20)
        Me.txtSucursal.TabIndex = 187
        '
        'txtBanco
        '
        Me.txtBanco.Location = New System.Drawing.Point(159, 110)
        Me.txtBanco.Name = "txtBanco"
        Me.txtBanco.Size = New System.Drawing.Size(178, 20)
        Me.txtBanco.TabIndex = 186
        '
        'btnBuscarCodBanco
        '
        Me.btnBuscarCodBanco.Image = CType(resources.GetObject("btnBuscarCodBanco.Image"), System.Drawing.Image)
        Me.btnBuscarCodBanco.Location = New System.Drawing.Point(135, 109)
        Me.btnBuscarCodBanco.Name = "btnBuscarCodBanco"
        Me.btnBuscarCodBanco.Size = New System.Drawing.Size(24, 23)
        Me.btnBuscarCodBanco.TabIndex = 179
        Me.btnBuscarCodBanco.UseVisualStyleBackColor = True
        '
        'btnBuscarCodSucursal
        '
        Me.btnBuscarCodSucursal.Image = CType(resources.GetObject("btnBuscarCodSucursal.Image"), System.Drawing.Image)
        Me.btnBuscarCodSucursal.Location = New System.Drawing.Point(135, 135)
        Me.btnBuscarCodSucursal.Name = "btnBuscarCodSucursal"
        Me.btnBuscarCodSucursal.Size = New System.Drawing.Size(24, 23)
        Me.btnBuscarCodSucursal.TabIndex = 188
        Me.btnBuscarCodSucursal.UseVisualStyleBackColor = True
        '
        'btnBuscarBanco
        '
        Me.btnBuscarBanco.Image = CType(resources.GetObject("btnBuscarBanco.Image"), System.Drawing.Image)
        Me.btnBuscarBanco.Location = New System.Drawing.Point(335, 108)
        Me.btnBuscarBanco.Name = "btnBuscarBanco"
        Me.btnBuscarBanco.Size = New System.Drawing.Size(24, 23)
        Me.btnBuscarBanco.TabIndex = 189
        Me.btnBuscarBanco.UseVisualStyleBackColor = True
        '
        'btnBuscarSucursal
        '
        Me.btnBuscarSucursal.Image = CType(resources.GetObject("btnBuscarSucursal.Image"), System.Drawing.Image)
        Me.btnBuscarSucursal.Location = New System.Drawing.Point(335, 135)
        Me.btnBuscarSucursal.Name = "btnBuscarSucursal"
        Me.btnBuscarSucursal.Size = New System.Drawing.Size(24, 23)
        Me.btnBuscarSucursal.TabIndex = 190
        Me.btnBuscarSucursal.UseVisualStyleBackColor = True
        '
        'bimestre
        '
        Me.bimestre.Location = New System.Drawing.Point(648, 396)
        Me.bimestre.Name = "bimestre"
        Me.bimestre.Size = New System.Drawing.Size(65, 20)
        Me.bimestre.TabIndex = 174
        Me.bimestre.Visible = False
        '
        'año
        '
        Me.año.Location = New System.Drawing.Point(648, 368)
        Me.año.Name = "año"
        Me.año.Size = New System.Drawing.Size(65, 20)
        Me.año.TabIndex = 191
        Me.año.Visible = False
        '
        'cmbPeriodo
        '
        Me.cmbPeriodo.FormattingEnabled = True
        Me.cmbPeriodo.Location = New System.Drawing.Point(648, 337)
        Me.cmbPeriodo.Name = "cmbPeriodo"
        Me.cmbPeriodo.Size = New System.Drawing.Size(121, 22)
        Me.cmbPeriodo.TabIndex = 192
        Me.cmbPeriodo.Visible = False
        '
        'gridBuscar
        '
        Me.gridBuscar.AllowColMove = False
        Me.gridBuscar.AllowColSelect = False
        Me.gridBuscar.AllowFilter = False
        Me.gridBuscar.AllowSort = False
        Me.gridBuscar.AllowUpdate = False
        Me.gridBuscar.AllowUpdateOnBlur = False
        Me.gridBuscar.EmptyRows = True
        Me.gridBuscar.ExtendRightColumn = True
        Me.gridBuscar.Images.Add(CType(resources.GetObject("gridBuscar.Images"), System.Drawing.Image))
        Me.gridBuscar.Location = New System.Drawing.Point(87, 160)
        Me.gridBuscar.Name = "gridBuscar"
        Me.gridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("gridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBuscar.PropBag = resources.GetString("gridBuscar.PropBag")
        Me.gridBuscar.RecordSelectors = False
        Me.gridBuscar.Size = New System.Drawing.Size(272, 64)
        Me.gridBuscar.TabIndex = 193
        Me.gridBuscar.Text = "C1TrueDBGrid1"
        Me.gridBuscar.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'crv
        '
        Me.crv.ActiveViewIndex = -1
        Me.crv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crv.Location = New System.Drawing.Point(0, 0)
        Me.crv.Name = "crv"
        Me.crv.Size = New System.Drawing.Size(150, 150)
        Me.crv.TabIndex = 0
        '
        'crvv
        '
        Me.crvv.ActiveViewIndex = -1
        Me.crvv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crvv.Cursor = System.Windows.Forms.Cursors.Default
        Me.crvv.Location = New System.Drawing.Point(648, 42)
        Me.crvv.Name = "crvv"
        Me.crvv.Size = New System.Drawing.Size(82, 58)
        Me.crvv.TabIndex = 194
        Me.crvv.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.crvv.Visible = False
        '
        'ChkNoComprobar
        '
        Me.ChkNoComprobar.AutoSize = True
        Me.ChkNoComprobar.Location = New System.Drawing.Point(22, 206)
        Me.ChkNoComprobar.Name = "ChkNoComprobar"
        Me.ChkNoComprobar.Size = New System.Drawing.Size(210, 18)
        Me.ChkNoComprobar.TabIndex = 195
        Me.ChkNoComprobar.Text = "No Comprobar Facturas Anuladas"
        Me.ChkNoComprobar.UseVisualStyleBackColor = True
        '
        'frmCapturaDiscoBanco
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(711, 437)
        Me.Controls.Add(Me.gridBuscar)
        Me.Controls.Add(Me.ChkNoComprobar)
        Me.Controls.Add(Me.crvv)
        Me.Controls.Add(Me.cmbPeriodo)
        Me.Controls.Add(Me.año)
        Me.Controls.Add(Me.bimestre)
        Me.Controls.Add(Me.btnBuscarSucursal)
        Me.Controls.Add(Me.btnBuscarBanco)
        Me.Controls.Add(Me.btnBuscarCodSucursal)
        Me.Controls.Add(Me.btnBuscarCodBanco)
        Me.Controls.Add(Me.txtSucursal)
        Me.Controls.Add(Me.txtBanco)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.chkIncluirImporte)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCapturar)
        Me.Controls.Add(Me.pbr)
        Me.Controls.Add(Me.chkPasarARecibos)
        Me.Controls.Add(Me.txtCodSucursal)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCodBanco)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(727, 475)
        Me.Name = "frmCapturaDiscoBanco"
        Me.Text = "Captura de DISCO de BANCO Norma SEPA 19-14"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodBanco As System.Windows.Forms.TextBox
    Friend WithEvents txtCodSucursal As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtSImporte As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtImporteFijo As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkPasarARecibos As System.Windows.Forms.CheckBox
    Friend WithEvents txtNRemesa As System.Windows.Forms.TextBox
End Class
