Partial Class frmGrafica
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGrafica))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Primero = New System.Windows.Forms.ToolStripButton()
        Me.Anterior = New System.Windows.Forms.ToolStripButton()
        Me.Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Exportar = New System.Windows.Forms.ToolStripButton()
        Me.GuardarGrafico = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.graficoAct = New C1.Win.C1Chart.C1Chart()
        Me.lblCups = New System.Windows.Forms.Label()
        Me.rbVal = New System.Windows.Forms.RadioButton()
        Me.rbFact = New System.Windows.Forms.RadioButton()
        Me.cbFact = New System.Windows.Forms.CheckBox()
        Me.cbVal = New System.Windows.Forms.CheckBox()
        Me.graficoComp = New C1.Win.C1Chart.C1Chart()
        Me.lblFac = New System.Windows.Forms.Label()
        Me.grafFact = New C1.Win.C1Chart.C1Chart()
        Me.lblVal = New System.Windows.Forms.Label()
        Me.grafVal = New C1.Win.C1Chart.C1Chart()
        Me.lblAct = New System.Windows.Forms.Label()
        Me.txtDesde = New System.Windows.Forms.TextBox()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.cmbTarifa = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.chkBajas = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtPoblacion = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAbonado = New System.Windows.Forms.TextBox()
        Me.txtContador = New System.Windows.Forms.TextBox()
        Me.txtCups = New System.Windows.Forms.TextBox()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnlCargandoAbonados = New System.Windows.Forms.Panel()
        Me.pnlCargaInt = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblCargando = New System.Windows.Forms.Label()
        Me.txtHasta = New System.Windows.Forms.TextBox()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.lblComparador = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.panelCarga = New System.Windows.Forms.Panel()
        Me.gbFecha = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnBorrar = New System.Windows.Forms.Button()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.btnVerCompleto = New System.Windows.Forms.Button()
        Me.btnNodosAct = New System.Windows.Forms.Button()
        Me.btnNodosComp = New System.Windows.Forms.Button()
        Me.btnAcercar = New System.Windows.Forms.Button()
        Me.btnAlejar = New System.Windows.Forms.Button()
        Me.btnVer = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblTotalRegistros = New System.Windows.Forms.Label()
        Me.btnCerrarBusqueda = New System.Windows.Forms.Button()
        Me.gridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.pnlBuscar = New System.Windows.Forms.Panel()
        Me.lblActivaMax = New System.Windows.Forms.Label()
        Me.lblActivaMin = New System.Windows.Forms.Label()
        Me.lblReacMax = New System.Windows.Forms.Label()
        Me.lblReacMin = New System.Windows.Forms.Label()
        Me.grActiva = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblActivaTot = New System.Windows.Forms.Label()
        Me.lblActivaMed = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.grReac = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.lblReacTot = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblReacMed = New System.Windows.Forms.Label()
        Me.tabControl = New C1.Win.C1Command.C1DockingTab()
        Me.tabGeneral = New C1.Win.C1Command.C1DockingTabPage()
        Me.lblDias = New System.Windows.Forms.Label()
        Me.tabComparador = New C1.Win.C1Command.C1DockingTabPage()
        Me.lblDias2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.lblActivaTotCom = New System.Windows.Forms.Label()
        Me.lblActivaMedCom = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lblActivaMinCom = New System.Windows.Forms.Label()
        Me.lblActivaMaxCom = New System.Windows.Forms.Label()
        Me.tabSeparado = New C1.Win.C1Command.C1DockingTabPage()
        Me.pnlScroll = New System.Windows.Forms.Panel()
        Me.scroll = New System.Windows.Forms.HScrollBar()
        Me.lblDias3 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cmbTipoPot = New System.Windows.Forms.ComboBox()
        Me.txtPotHasta = New System.Windows.Forms.TextBox()
        Me.lbPotHasta = New System.Windows.Forms.Label()
        Me.txtPotDesde = New System.Windows.Forms.TextBox()
        Me.lbPotDesde = New System.Windows.Forms.Label()
        Me.rbPot = New System.Windows.Forms.RadioButton()
        Me.rbTipo = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.gridBusquedas = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ToolBar.SuspendLayout()
        CType(Me.graficoAct, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.graficoComp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grafFact, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grafVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCargandoAbonados.SuspendLayout()
        Me.pnlCargaInt.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelCarga.SuspendLayout()
        Me.gbFecha.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBuscar.SuspendLayout()
        Me.grActiva.SuspendLayout()
        Me.grReac.SuspendLayout()
        CType(Me.tabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabControl.SuspendLayout()
        Me.tabGeneral.SuspendLayout()
        Me.tabComparador.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tabSeparado.SuspendLayout()
        Me.pnlScroll.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.gridBusquedas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir, Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator2, Me.Exportar, Me.GuardarGrafico, Me.ToolStripSeparator1})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1184, 39)
        Me.ToolBar.TabIndex = 175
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
        'Exportar
        '
        Me.Exportar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Exportar.Image = CType(resources.GetObject("Exportar.Image"), System.Drawing.Image)
        Me.Exportar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Exportar.Name = "Exportar"
        Me.Exportar.Size = New System.Drawing.Size(36, 36)
        Me.Exportar.Text = "Exportar a Excel"
        '
        'GuardarGrafico
        '
        Me.GuardarGrafico.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GuardarGrafico.Image = CType(resources.GetObject("GuardarGrafico.Image"), System.Drawing.Image)
        Me.GuardarGrafico.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GuardarGrafico.Name = "GuardarGrafico"
        Me.GuardarGrafico.Size = New System.Drawing.Size(36, 36)
        Me.GuardarGrafico.Text = "Guardar gráfico"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'graficoAct
        '
        Me.graficoAct.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.graficoAct.BackColor = System.Drawing.Color.WhiteSmoke
        Me.graficoAct.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.graficoAct.Location = New System.Drawing.Point(29, 34)
        Me.graficoAct.Name = "graficoAct"
        Me.graficoAct.PropBag = resources.GetString("graficoAct.PropBag")
        Me.graficoAct.Size = New System.Drawing.Size(1122, 380)
        Me.graficoAct.TabIndex = 176
        '
        'lblCups
        '
        Me.lblCups.AutoSize = True
        Me.lblCups.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCups.Location = New System.Drawing.Point(495, 9)
        Me.lblCups.Name = "lblCups"
        Me.lblCups.Size = New System.Drawing.Size(36, 14)
        Me.lblCups.TabIndex = 180
        Me.lblCups.Text = "CUPS"
        '
        'rbVal
        '
        Me.rbVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbVal.AutoSize = True
        Me.rbVal.Checked = True
        Me.rbVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbVal.Location = New System.Drawing.Point(997, 11)
        Me.rbVal.Name = "rbVal"
        Me.rbVal.Size = New System.Drawing.Size(70, 18)
        Me.rbVal.TabIndex = 188
        Me.rbVal.TabStop = True
        Me.rbVal.Text = "Validada"
        Me.rbVal.UseVisualStyleBackColor = True
        '
        'rbFact
        '
        Me.rbFact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rbFact.AutoSize = True
        Me.rbFact.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbFact.Location = New System.Drawing.Point(1073, 11)
        Me.rbFact.Name = "rbFact"
        Me.rbFact.Size = New System.Drawing.Size(82, 18)
        Me.rbFact.TabIndex = 189
        Me.rbFact.Text = "Facturable"
        Me.rbFact.UseVisualStyleBackColor = True
        '
        'cbFact
        '
        Me.cbFact.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbFact.AutoSize = True
        Me.cbFact.Checked = True
        Me.cbFact.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbFact.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbFact.Location = New System.Drawing.Point(1072, 12)
        Me.cbFact.Name = "cbFact"
        Me.cbFact.Size = New System.Drawing.Size(83, 18)
        Me.cbFact.TabIndex = 192
        Me.cbFact.Text = "Facturable"
        Me.cbFact.UseVisualStyleBackColor = True
        '
        'cbVal
        '
        Me.cbVal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbVal.AutoSize = True
        Me.cbVal.Checked = True
        Me.cbVal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbVal.Location = New System.Drawing.Point(996, 12)
        Me.cbVal.Name = "cbVal"
        Me.cbVal.Size = New System.Drawing.Size(71, 18)
        Me.cbVal.TabIndex = 191
        Me.cbVal.Text = "Validada"
        Me.cbVal.UseVisualStyleBackColor = True
        '
        'graficoComp
        '
        Me.graficoComp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.graficoComp.BackColor = System.Drawing.Color.WhiteSmoke
        Me.graficoComp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.graficoComp.Location = New System.Drawing.Point(29, 34)
        Me.graficoComp.Name = "graficoComp"
        Me.graficoComp.PropBag = resources.GetString("graficoComp.PropBag")
        Me.graficoComp.Size = New System.Drawing.Size(1122, 380)
        Me.graficoComp.TabIndex = 194
        '
        'lblFac
        '
        Me.lblFac.AutoSize = True
        Me.lblFac.BackColor = System.Drawing.Color.AliceBlue
        Me.lblFac.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFac.Font = New System.Drawing.Font("Berlin Sans FB Demi", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFac.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblFac.Location = New System.Drawing.Point(824, 9)
        Me.lblFac.Name = "lblFac"
        Me.lblFac.Size = New System.Drawing.Size(134, 20)
        Me.lblFac.TabIndex = 203
        Me.lblFac.Text = "Curva Facturable"
        '
        'grafFact
        '
        Me.grafFact.BackColor = System.Drawing.Color.WhiteSmoke
        Me.grafFact.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grafFact.Location = New System.Drawing.Point(691, 36)
        Me.grafFact.Name = "grafFact"
        Me.grafFact.PropBag = resources.GetString("grafFact.PropBag")
        Me.grafFact.Size = New System.Drawing.Size(373, 399)
        Me.grafFact.TabIndex = 2
        '
        'lblVal
        '
        Me.lblVal.AutoSize = True
        Me.lblVal.BackColor = System.Drawing.Color.AliceBlue
        Me.lblVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVal.Font = New System.Drawing.Font("Berlin Sans FB Demi", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVal.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblVal.Location = New System.Drawing.Point(243, 9)
        Me.lblVal.Name = "lblVal"
        Me.lblVal.Size = New System.Drawing.Size(120, 20)
        Me.lblVal.TabIndex = 204
        Me.lblVal.Text = "Curva Validada"
        '
        'grafVal
        '
        Me.grafVal.BackColor = System.Drawing.Color.WhiteSmoke
        Me.grafVal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grafVal.Location = New System.Drawing.Point(115, 36)
        Me.grafVal.Name = "grafVal"
        Me.grafVal.PropBag = resources.GetString("grafVal.PropBag")
        Me.grafVal.Size = New System.Drawing.Size(373, 399)
        Me.grafVal.TabIndex = 1
        '
        'lblAct
        '
        Me.lblAct.AutoSize = True
        Me.lblAct.BackColor = System.Drawing.Color.AliceBlue
        Me.lblAct.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAct.Font = New System.Drawing.Font("Berlin Sans FB Demi", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAct.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblAct.Location = New System.Drawing.Point(528, 7)
        Me.lblAct.Name = "lblAct"
        Me.lblAct.Size = New System.Drawing.Size(120, 20)
        Me.lblAct.TabIndex = 207
        Me.lblAct.Text = "Curva Validada"
        Me.lblAct.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtDesde
        '
        Me.txtDesde.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDesde.Location = New System.Drawing.Point(9, 33)
        Me.txtDesde.Name = "txtDesde"
        Me.txtDesde.Size = New System.Drawing.Size(68, 20)
        Me.txtDesde.TabIndex = 217
        '
        'dtpDesde
        '
        Me.dtpDesde.Location = New System.Drawing.Point(10, 33)
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Size = New System.Drawing.Size(83, 20)
        Me.dtpDesde.TabIndex = 218
        '
        'cmbTarifa
        '
        Me.cmbTarifa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTarifa.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTarifa.FormattingEnabled = True
        Me.cmbTarifa.Location = New System.Drawing.Point(96, 62)
        Me.cmbTarifa.Name = "cmbTarifa"
        Me.cmbTarifa.Size = New System.Drawing.Size(57, 22)
        Me.cmbTarifa.TabIndex = 230
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(11, 65)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(37, 14)
        Me.Label14.TabIndex = 229
        Me.Label14.Text = "Tarifa"
        '
        'chkBajas
        '
        Me.chkBajas.AutoSize = True
        Me.chkBajas.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkBajas.Location = New System.Drawing.Point(261, 64)
        Me.chkBajas.Name = "chkBajas"
        Me.chkBajas.Size = New System.Drawing.Size(92, 18)
        Me.chkBajas.TabIndex = 228
        Me.chkBajas.Text = "Incluir Bajas"
        Me.chkBajas.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(10, 38)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 14)
        Me.Label9.TabIndex = 227
        Me.Label9.Text = "Población"
        '
        'txtPoblacion
        '
        Me.txtPoblacion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPoblacion.Location = New System.Drawing.Point(96, 34)
        Me.txtPoblacion.Name = "txtPoblacion"
        Me.txtPoblacion.Size = New System.Drawing.Size(140, 20)
        Me.txtPoblacion.TabIndex = 226
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(171, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 14)
        Me.Label2.TabIndex = 217
        Me.Label2.Text = "Nombre"
        '
        'txtAbonado
        '
        Me.txtAbonado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAbonado.Location = New System.Drawing.Point(96, 7)
        Me.txtAbonado.Name = "txtAbonado"
        Me.txtAbonado.Size = New System.Drawing.Size(60, 20)
        Me.txtAbonado.TabIndex = 213
        Me.txtAbonado.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtContador
        '
        Me.txtContador.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtContador.Location = New System.Drawing.Point(317, 34)
        Me.txtContador.Name = "txtContador"
        Me.txtContador.Size = New System.Drawing.Size(95, 20)
        Me.txtContador.TabIndex = 216
        '
        'txtCups
        '
        Me.txtCups.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCups.Location = New System.Drawing.Point(554, 6)
        Me.txtCups.Name = "txtCups"
        Me.txtCups.Size = New System.Drawing.Size(157, 20)
        Me.txtCups.TabIndex = 215
        '
        'txtNombre
        '
        Me.txtNombre.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNombre.Location = New System.Drawing.Point(235, 6)
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(239, 20)
        Me.txtNombre.TabIndex = 214
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(258, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 14)
        Me.Label5.TabIndex = 204
        Me.Label5.Text = "Contador"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 14)
        Me.Label4.TabIndex = 203
        Me.Label4.Text = "Abonado"
        '
        'pnlCargandoAbonados
        '
        Me.pnlCargandoAbonados.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlCargandoAbonados.Controls.Add(Me.pnlCargaInt)
        Me.pnlCargandoAbonados.Location = New System.Drawing.Point(493, 301)
        Me.pnlCargandoAbonados.Name = "pnlCargandoAbonados"
        Me.pnlCargandoAbonados.Size = New System.Drawing.Size(235, 96)
        Me.pnlCargandoAbonados.TabIndex = 238
        '
        'pnlCargaInt
        '
        Me.pnlCargaInt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCargaInt.BackColor = System.Drawing.Color.White
        Me.pnlCargaInt.Controls.Add(Me.PictureBox2)
        Me.pnlCargaInt.Controls.Add(Me.lblCargando)
        Me.pnlCargaInt.Location = New System.Drawing.Point(3, 3)
        Me.pnlCargaInt.Name = "pnlCargaInt"
        Me.pnlCargaInt.Size = New System.Drawing.Size(229, 90)
        Me.pnlCargaInt.TabIndex = 237
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(30, 16)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(168, 40)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'lblCargando
        '
        Me.lblCargando.AutoSize = True
        Me.lblCargando.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCargando.Location = New System.Drawing.Point(17, 58)
        Me.lblCargando.Name = "lblCargando"
        Me.lblCargando.Size = New System.Drawing.Size(197, 14)
        Me.lblCargando.TabIndex = 233
        Me.lblCargando.Text = "...Obteniendo datos de abonados..."
        '
        'txtHasta
        '
        Me.txtHasta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHasta.Location = New System.Drawing.Point(9, 74)
        Me.txtHasta.Name = "txtHasta"
        Me.txtHasta.Size = New System.Drawing.Size(68, 20)
        Me.txtHasta.TabIndex = 210
        '
        'dtpHasta
        '
        Me.dtpHasta.Location = New System.Drawing.Point(9, 74)
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Size = New System.Drawing.Size(83, 20)
        Me.dtpHasta.TabIndex = 209
        '
        'lblComparador
        '
        Me.lblComparador.AutoSize = True
        Me.lblComparador.BackColor = System.Drawing.Color.AliceBlue
        Me.lblComparador.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblComparador.Font = New System.Drawing.Font("Berlin Sans FB Demi", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComparador.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblComparador.Location = New System.Drawing.Point(490, 7)
        Me.lblComparador.Name = "lblComparador"
        Me.lblComparador.Size = New System.Drawing.Size(173, 20)
        Me.lblComparador.TabIndex = 208
        Me.lblComparador.Text = "Comparador de curvas"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(154, 48)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(40, 20)
        Me.TextBox1.TabIndex = 213
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(132, 134)
        Me.Panel1.TabIndex = 205
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(126, 128)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'panelCarga
        '
        Me.panelCarga.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.panelCarga.Controls.Add(Me.Panel1)
        Me.panelCarga.Location = New System.Drawing.Point(545, 297)
        Me.panelCarga.Name = "panelCarga"
        Me.panelCarga.Size = New System.Drawing.Size(138, 140)
        Me.panelCarga.TabIndex = 206
        Me.panelCarga.Visible = False
        '
        'gbFecha
        '
        Me.gbFecha.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbFecha.Controls.Add(Me.txtDesde)
        Me.gbFecha.Controls.Add(Me.Label3)
        Me.gbFecha.Controls.Add(Me.dtpDesde)
        Me.gbFecha.Controls.Add(Me.txtHasta)
        Me.gbFecha.Controls.Add(Me.Label1)
        Me.gbFecha.Controls.Add(Me.dtpHasta)
        Me.gbFecha.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFecha.Location = New System.Drawing.Point(941, 88)
        Me.gbFecha.Name = "gbFecha"
        Me.gbFecha.Size = New System.Drawing.Size(105, 100)
        Me.gbFecha.TabIndex = 220
        Me.gbFecha.TabStop = False
        Me.gbFecha.Text = "Fecha"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(9, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 14)
        Me.Label3.TabIndex = 219
        Me.Label3.Text = "Hasta:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(7, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 14)
        Me.Label1.TabIndex = 200
        Me.Label1.Text = "Desde:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.AliceBlue
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label6.Location = New System.Drawing.Point(35, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(315, 26)
        Me.Label6.TabIndex = 221
        Me.Label6.Text = "Visualizador de Curvas Horarias"
        '
        'btnBorrar
        '
        Me.btnBorrar.Image = CType(resources.GetObject("btnBorrar.Image"), System.Drawing.Image)
        Me.btnBorrar.Location = New System.Drawing.Point(650, 86)
        Me.btnBorrar.Name = "btnBorrar"
        Me.btnBorrar.Size = New System.Drawing.Size(61, 22)
        Me.btnBorrar.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.btnBorrar, "Limpiar campos")
        Me.btnBorrar.UseVisualStyleBackColor = True
        '
        'btnBuscar
        '
        Me.btnBuscar.Image = CType(resources.GetObject("btnBuscar.Image"), System.Drawing.Image)
        Me.btnBuscar.Location = New System.Drawing.Point(650, 42)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(61, 40)
        Me.btnBuscar.TabIndex = 199
        Me.ToolTip1.SetToolTip(Me.btnBuscar, "Mostrar listado de clientes")
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'btnVerCompleto
        '
        Me.btnVerCompleto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVerCompleto.Enabled = False
        Me.btnVerCompleto.Image = CType(resources.GetObject("btnVerCompleto.Image"), System.Drawing.Image)
        Me.btnVerCompleto.Location = New System.Drawing.Point(1120, 162)
        Me.btnVerCompleto.Name = "btnVerCompleto"
        Me.btnVerCompleto.Size = New System.Drawing.Size(32, 32)
        Me.btnVerCompleto.TabIndex = 237
        Me.ToolTip1.SetToolTip(Me.btnVerCompleto, "Visualizar completo")
        Me.btnVerCompleto.UseVisualStyleBackColor = True
        '
        'btnNodosAct
        '
        Me.btnNodosAct.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNodosAct.Image = CType(resources.GetObject("btnNodosAct.Image"), System.Drawing.Image)
        Me.btnNodosAct.Location = New System.Drawing.Point(893, 2)
        Me.btnNodosAct.Name = "btnNodosAct"
        Me.btnNodosAct.Size = New System.Drawing.Size(32, 32)
        Me.btnNodosAct.TabIndex = 250
        Me.ToolTip1.SetToolTip(Me.btnNodosAct, "Nodos")
        Me.btnNodosAct.UseVisualStyleBackColor = True
        '
        'btnNodosComp
        '
        Me.btnNodosComp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNodosComp.Image = CType(resources.GetObject("btnNodosComp.Image"), System.Drawing.Image)
        Me.btnNodosComp.Location = New System.Drawing.Point(907, 1)
        Me.btnNodosComp.Name = "btnNodosComp"
        Me.btnNodosComp.Size = New System.Drawing.Size(32, 32)
        Me.btnNodosComp.TabIndex = 251
        Me.ToolTip1.SetToolTip(Me.btnNodosComp, "Nodos")
        Me.btnNodosComp.UseVisualStyleBackColor = True
        '
        'btnAcercar
        '
        Me.btnAcercar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAcercar.Enabled = False
        Me.btnAcercar.Image = CType(resources.GetObject("btnAcercar.Image"), System.Drawing.Image)
        Me.btnAcercar.Location = New System.Drawing.Point(1088, 162)
        Me.btnAcercar.Name = "btnAcercar"
        Me.btnAcercar.Size = New System.Drawing.Size(32, 32)
        Me.btnAcercar.TabIndex = 185
        Me.ToolTip1.SetToolTip(Me.btnAcercar, "Acercar vista")
        Me.btnAcercar.UseVisualStyleBackColor = True
        '
        'btnAlejar
        '
        Me.btnAlejar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAlejar.Enabled = False
        Me.btnAlejar.Image = CType(resources.GetObject("btnAlejar.Image"), System.Drawing.Image)
        Me.btnAlejar.Location = New System.Drawing.Point(1056, 162)
        Me.btnAlejar.Name = "btnAlejar"
        Me.btnAlejar.Size = New System.Drawing.Size(32, 32)
        Me.btnAlejar.TabIndex = 184
        Me.ToolTip1.SetToolTip(Me.btnAlejar, "Alejar vista")
        Me.btnAlejar.UseVisualStyleBackColor = True
        '
        'btnVer
        '
        Me.btnVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVer.Image = CType(resources.GetObject("btnVer.Image"), System.Drawing.Image)
        Me.btnVer.Location = New System.Drawing.Point(1056, 88)
        Me.btnVer.Name = "btnVer"
        Me.btnVer.Size = New System.Drawing.Size(96, 73)
        Me.btnVer.TabIndex = 219
        Me.btnVer.Text = "Ver Curvas"
        Me.btnVer.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnVer.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.btnVer, "Ver curva")
        Me.btnVer.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.lblTotalRegistros)
        Me.Panel2.Controls.Add(Me.btnCerrarBusqueda)
        Me.Panel2.Controls.Add(Me.gridBuscar)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(783, 168)
        Me.Panel2.TabIndex = 228
        '
        'lblTotalRegistros
        '
        Me.lblTotalRegistros.AutoSize = True
        Me.lblTotalRegistros.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalRegistros.Location = New System.Drawing.Point(295, 149)
        Me.lblTotalRegistros.Name = "lblTotalRegistros"
        Me.lblTotalRegistros.Size = New System.Drawing.Size(0, 14)
        Me.lblTotalRegistros.TabIndex = 233
        '
        'btnCerrarBusqueda
        '
        Me.btnCerrarBusqueda.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCerrarBusqueda.Location = New System.Drawing.Point(759, 2)
        Me.btnCerrarBusqueda.Name = "btnCerrarBusqueda"
        Me.btnCerrarBusqueda.Size = New System.Drawing.Size(20, 20)
        Me.btnCerrarBusqueda.TabIndex = 228
        Me.btnCerrarBusqueda.UseVisualStyleBackColor = True
        '
        'gridBuscar
        '
        Me.gridBuscar.AllowColMove = False
        Me.gridBuscar.AllowColSelect = False
        Me.gridBuscar.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridBuscar.AllowSort = False
        Me.gridBuscar.AllowUpdate = False
        Me.gridBuscar.AlternatingRows = True
        Me.gridBuscar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridBuscar.EmptyRows = True
        Me.gridBuscar.ExtendRightColumn = True
        Me.gridBuscar.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridBuscar.Images.Add(CType(resources.GetObject("gridBuscar.Images"), System.Drawing.Image))
        Me.gridBuscar.Location = New System.Drawing.Point(10, 9)
        Me.gridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBuscar.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridBuscar.Name = "gridBuscar"
        Me.gridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("gridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBuscar.PropBag = resources.GetString("gridBuscar.PropBag")
        Me.gridBuscar.RecordSelectors = False
        Me.gridBuscar.Size = New System.Drawing.Size(744, 137)
        Me.gridBuscar.TabIndex = 227
        Me.gridBuscar.Text = "C1TrueDBGrid1"
        '
        'pnlBuscar
        '
        Me.pnlBuscar.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlBuscar.Controls.Add(Me.Panel2)
        Me.pnlBuscar.Location = New System.Drawing.Point(1162, 47)
        Me.pnlBuscar.Name = "pnlBuscar"
        Me.pnlBuscar.Size = New System.Drawing.Size(789, 174)
        Me.pnlBuscar.TabIndex = 229
        Me.pnlBuscar.Visible = False
        '
        'lblActivaMax
        '
        Me.lblActivaMax.AutoSize = True
        Me.lblActivaMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivaMax.Location = New System.Drawing.Point(67, 15)
        Me.lblActivaMax.Name = "lblActivaMax"
        Me.lblActivaMax.Size = New System.Drawing.Size(0, 14)
        Me.lblActivaMax.TabIndex = 230
        '
        'lblActivaMin
        '
        Me.lblActivaMin.AutoSize = True
        Me.lblActivaMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivaMin.Location = New System.Drawing.Point(199, 15)
        Me.lblActivaMin.Name = "lblActivaMin"
        Me.lblActivaMin.Size = New System.Drawing.Size(0, 14)
        Me.lblActivaMin.TabIndex = 231
        '
        'lblReacMax
        '
        Me.lblReacMax.AutoSize = True
        Me.lblReacMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReacMax.Location = New System.Drawing.Point(66, 15)
        Me.lblReacMax.Name = "lblReacMax"
        Me.lblReacMax.Size = New System.Drawing.Size(0, 14)
        Me.lblReacMax.TabIndex = 232
        '
        'lblReacMin
        '
        Me.lblReacMin.AutoSize = True
        Me.lblReacMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReacMin.Location = New System.Drawing.Point(200, 15)
        Me.lblReacMin.Name = "lblReacMin"
        Me.lblReacMin.Size = New System.Drawing.Size(0, 14)
        Me.lblReacMin.TabIndex = 233
        '
        'grActiva
        '
        Me.grActiva.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.grActiva.BackColor = System.Drawing.Color.White
        Me.grActiva.Controls.Add(Me.Label16)
        Me.grActiva.Controls.Add(Me.Label17)
        Me.grActiva.Controls.Add(Me.lblActivaTot)
        Me.grActiva.Controls.Add(Me.lblActivaMed)
        Me.grActiva.Controls.Add(Me.Label11)
        Me.grActiva.Controls.Add(Me.Label10)
        Me.grActiva.Controls.Add(Me.lblActivaMin)
        Me.grActiva.Controls.Add(Me.lblActivaMax)
        Me.grActiva.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grActiva.Location = New System.Drawing.Point(66, 417)
        Me.grActiva.Name = "grActiva"
        Me.grActiva.Size = New System.Drawing.Size(550, 33)
        Me.grActiva.TabIndex = 234
        Me.grActiva.TabStop = False
        Me.grActiva.Text = "Activa"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(415, 15)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(36, 14)
        Me.Label16.TabIndex = 237
        Me.Label16.Text = "Total:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(280, 15)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(43, 14)
        Me.Label17.TabIndex = 236
        Me.Label17.Text = "Media:"
        '
        'lblActivaTot
        '
        Me.lblActivaTot.AutoSize = True
        Me.lblActivaTot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivaTot.Location = New System.Drawing.Point(452, 15)
        Me.lblActivaTot.Name = "lblActivaTot"
        Me.lblActivaTot.Size = New System.Drawing.Size(0, 14)
        Me.lblActivaTot.TabIndex = 235
        '
        'lblActivaMed
        '
        Me.lblActivaMed.AutoSize = True
        Me.lblActivaMed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivaMed.Location = New System.Drawing.Point(324, 15)
        Me.lblActivaMed.Name = "lblActivaMed"
        Me.lblActivaMed.Size = New System.Drawing.Size(0, 14)
        Me.lblActivaMed.TabIndex = 234
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(148, 15)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 14)
        Me.Label11.TabIndex = 233
        Me.Label11.Text = "Mínima:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(15, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(52, 14)
        Me.Label10.TabIndex = 232
        Me.Label10.Text = "Máxima:"
        '
        'grReac
        '
        Me.grReac.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.grReac.BackColor = System.Drawing.Color.White
        Me.grReac.Controls.Add(Me.Label23)
        Me.grReac.Controls.Add(Me.Label12)
        Me.grReac.Controls.Add(Me.Label24)
        Me.grReac.Controls.Add(Me.lblReacTot)
        Me.grReac.Controls.Add(Me.Label13)
        Me.grReac.Controls.Add(Me.lblReacMed)
        Me.grReac.Controls.Add(Me.lblReacMin)
        Me.grReac.Controls.Add(Me.lblReacMax)
        Me.grReac.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grReac.Location = New System.Drawing.Point(623, 417)
        Me.grReac.Name = "grReac"
        Me.grReac.Size = New System.Drawing.Size(550, 33)
        Me.grReac.TabIndex = 235
        Me.grReac.TabStop = False
        Me.grReac.Text = "Reactiva"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(407, 15)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(36, 14)
        Me.Label23.TabIndex = 241
        Me.Label23.Text = "Total:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(150, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(50, 14)
        Me.Label12.TabIndex = 235
        Me.Label12.Text = "Mínima:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(276, 15)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(43, 14)
        Me.Label24.TabIndex = 240
        Me.Label24.Text = "Media:"
        '
        'lblReacTot
        '
        Me.lblReacTot.AutoSize = True
        Me.lblReacTot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReacTot.Location = New System.Drawing.Point(444, 15)
        Me.lblReacTot.Name = "lblReacTot"
        Me.lblReacTot.Size = New System.Drawing.Size(0, 14)
        Me.lblReacTot.TabIndex = 239
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(14, 15)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(52, 14)
        Me.Label13.TabIndex = 234
        Me.Label13.Text = "Máxima:"
        '
        'lblReacMed
        '
        Me.lblReacMed.AutoSize = True
        Me.lblReacMed.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReacMed.Location = New System.Drawing.Point(320, 15)
        Me.lblReacMed.Name = "lblReacMed"
        Me.lblReacMed.Size = New System.Drawing.Size(0, 14)
        Me.lblReacMed.TabIndex = 238
        '
        'tabControl
        '
        Me.tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControl.Controls.Add(Me.tabGeneral)
        Me.tabControl.Controls.Add(Me.tabComparador)
        Me.tabControl.Controls.Add(Me.tabSeparado)
        Me.tabControl.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabControl.Location = New System.Drawing.Point(0, 208)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 2
        Me.tabControl.Size = New System.Drawing.Size(1184, 484)
        Me.tabControl.TabIndex = 236
        Me.tabControl.TabsSpacing = 5
        Me.tabControl.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me.tabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
        Me.tabControl.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2007Blue
        '
        'tabGeneral
        '
        Me.tabGeneral.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabGeneral.Controls.Add(Me.btnNodosAct)
        Me.tabGeneral.Controls.Add(Me.lblDias)
        Me.tabGeneral.Controls.Add(Me.rbFact)
        Me.tabGeneral.Controls.Add(Me.rbVal)
        Me.tabGeneral.Controls.Add(Me.grReac)
        Me.tabGeneral.Controls.Add(Me.graficoAct)
        Me.tabGeneral.Controls.Add(Me.grActiva)
        Me.tabGeneral.Controls.Add(Me.lblAct)
        Me.tabGeneral.Location = New System.Drawing.Point(1, 24)
        Me.tabGeneral.Name = "tabGeneral"
        Me.tabGeneral.Size = New System.Drawing.Size(1182, 459)
        Me.tabGeneral.TabBackColor = System.Drawing.Color.WhiteSmoke
        Me.tabGeneral.TabBackColorSelected = System.Drawing.Color.WhiteSmoke
        Me.tabGeneral.TabIndex = 0
        Me.tabGeneral.Text = "General"
        '
        'lblDias
        '
        Me.lblDias.AutoSize = True
        Me.lblDias.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDias.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDias.Location = New System.Drawing.Point(544, 44)
        Me.lblDias.Name = "lblDias"
        Me.lblDias.Size = New System.Drawing.Size(106, 16)
        Me.lblDias.TabIndex = 233
        Me.lblDias.Text = "X días mostrados"
        Me.lblDias.Visible = False
        '
        'tabComparador
        '
        Me.tabComparador.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabComparador.Controls.Add(Me.btnNodosComp)
        Me.tabComparador.Controls.Add(Me.lblDias2)
        Me.tabComparador.Controls.Add(Me.GroupBox3)
        Me.tabComparador.Controls.Add(Me.cbFact)
        Me.tabComparador.Controls.Add(Me.lblComparador)
        Me.tabComparador.Controls.Add(Me.cbVal)
        Me.tabComparador.Controls.Add(Me.graficoComp)
        Me.tabComparador.Location = New System.Drawing.Point(1, 24)
        Me.tabComparador.Name = "tabComparador"
        Me.tabComparador.Size = New System.Drawing.Size(1182, 459)
        Me.tabComparador.TabIndex = 1
        Me.tabComparador.Text = "Comparador"
        '
        'lblDias2
        '
        Me.lblDias2.AutoSize = True
        Me.lblDias2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDias2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDias2.Location = New System.Drawing.Point(528, 41)
        Me.lblDias2.Name = "lblDias2"
        Me.lblDias2.Size = New System.Drawing.Size(106, 16)
        Me.lblDias2.TabIndex = 240
        Me.lblDias2.Text = "X días mostrados"
        Me.lblDias2.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.GroupBox3.BackColor = System.Drawing.Color.White
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.lblActivaTotCom)
        Me.GroupBox3.Controls.Add(Me.lblActivaMedCom)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.Label22)
        Me.GroupBox3.Controls.Add(Me.lblActivaMinCom)
        Me.GroupBox3.Controls.Add(Me.lblActivaMaxCom)
        Me.GroupBox3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(336, 420)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(550, 33)
        Me.GroupBox3.TabIndex = 236
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Activa"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(426, 15)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(36, 14)
        Me.Label19.TabIndex = 241
        Me.Label19.Text = "Total:"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(291, 15)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(43, 14)
        Me.Label20.TabIndex = 240
        Me.Label20.Text = "Media:"
        '
        'lblActivaTotCom
        '
        Me.lblActivaTotCom.AutoSize = True
        Me.lblActivaTotCom.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivaTotCom.Location = New System.Drawing.Point(463, 15)
        Me.lblActivaTotCom.Name = "lblActivaTotCom"
        Me.lblActivaTotCom.Size = New System.Drawing.Size(0, 14)
        Me.lblActivaTotCom.TabIndex = 239
        '
        'lblActivaMedCom
        '
        Me.lblActivaMedCom.AutoSize = True
        Me.lblActivaMedCom.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivaMedCom.Location = New System.Drawing.Point(335, 15)
        Me.lblActivaMedCom.Name = "lblActivaMedCom"
        Me.lblActivaMedCom.Size = New System.Drawing.Size(0, 14)
        Me.lblActivaMedCom.TabIndex = 238
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(145, 15)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(50, 14)
        Me.Label21.TabIndex = 233
        Me.Label21.Text = "Mínima:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(15, 15)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(52, 14)
        Me.Label22.TabIndex = 232
        Me.Label22.Text = "Máxima:"
        '
        'lblActivaMinCom
        '
        Me.lblActivaMinCom.AutoSize = True
        Me.lblActivaMinCom.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivaMinCom.Location = New System.Drawing.Point(194, 15)
        Me.lblActivaMinCom.Name = "lblActivaMinCom"
        Me.lblActivaMinCom.Size = New System.Drawing.Size(0, 14)
        Me.lblActivaMinCom.TabIndex = 231
        '
        'lblActivaMaxCom
        '
        Me.lblActivaMaxCom.AutoSize = True
        Me.lblActivaMaxCom.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActivaMaxCom.Location = New System.Drawing.Point(69, 15)
        Me.lblActivaMaxCom.Name = "lblActivaMaxCom"
        Me.lblActivaMaxCom.Size = New System.Drawing.Size(0, 14)
        Me.lblActivaMaxCom.TabIndex = 230
        '
        'tabSeparado
        '
        Me.tabSeparado.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tabSeparado.Controls.Add(Me.pnlScroll)
        Me.tabSeparado.Controls.Add(Me.lblDias3)
        Me.tabSeparado.Controls.Add(Me.lblFac)
        Me.tabSeparado.Controls.Add(Me.grafFact)
        Me.tabSeparado.Controls.Add(Me.grafVal)
        Me.tabSeparado.Controls.Add(Me.lblVal)
        Me.tabSeparado.Location = New System.Drawing.Point(1, 24)
        Me.tabSeparado.Name = "tabSeparado"
        Me.tabSeparado.Size = New System.Drawing.Size(1182, 459)
        Me.tabSeparado.TabIndex = 2
        Me.tabSeparado.Text = "Curvas por separado"
        '
        'pnlScroll
        '
        Me.pnlScroll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlScroll.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlScroll.Controls.Add(Me.scroll)
        Me.pnlScroll.Location = New System.Drawing.Point(376, 437)
        Me.pnlScroll.Name = "pnlScroll"
        Me.pnlScroll.Size = New System.Drawing.Size(440, 20)
        Me.pnlScroll.TabIndex = 238
        Me.pnlScroll.Visible = False
        '
        'scroll
        '
        Me.scroll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.scroll.Location = New System.Drawing.Point(3, 3)
        Me.scroll.Name = "scroll"
        Me.scroll.Size = New System.Drawing.Size(434, 14)
        Me.scroll.TabIndex = 237
        '
        'lblDias3
        '
        Me.lblDias3.AutoSize = True
        Me.lblDias3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDias3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDias3.Location = New System.Drawing.Point(532, 36)
        Me.lblDias3.Name = "lblDias3"
        Me.lblDias3.Size = New System.Drawing.Size(106, 16)
        Me.lblDias3.TabIndex = 236
        Me.lblDias3.Text = "X días mostrados"
        Me.lblDias3.Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmbTipoPot)
        Me.GroupBox5.Controls.Add(Me.txtPotHasta)
        Me.GroupBox5.Controls.Add(Me.lbPotHasta)
        Me.GroupBox5.Controls.Add(Me.txtPotDesde)
        Me.GroupBox5.Controls.Add(Me.lbPotDesde)
        Me.GroupBox5.Controls.Add(Me.rbPot)
        Me.GroupBox5.Controls.Add(Me.rbTipo)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(422, 35)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(184, 74)
        Me.GroupBox5.TabIndex = 241
        Me.GroupBox5.TabStop = False
        '
        'cmbTipoPot
        '
        Me.cmbTipoPot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoPot.FormattingEnabled = True
        Me.cmbTipoPot.Items.AddRange(New Object() {"Tipo  V (≤ 15 kW)", "Tipo IV (> 15kW ≤50 kW)", "Tipo III (> 50 kW ≤450 kW)", "Tipo II (> 450 kW ≤ 10.000 kW)", "Tipo I (> 10.000 kW)", "Todos"})
        Me.cmbTipoPot.Location = New System.Drawing.Point(10, 33)
        Me.cmbTipoPot.Name = "cmbTipoPot"
        Me.cmbTipoPot.Size = New System.Drawing.Size(165, 22)
        Me.cmbTipoPot.TabIndex = 6
        '
        'txtPotHasta
        '
        Me.txtPotHasta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPotHasta.Location = New System.Drawing.Point(91, 41)
        Me.txtPotHasta.Name = "txtPotHasta"
        Me.txtPotHasta.Size = New System.Drawing.Size(63, 20)
        Me.txtPotHasta.TabIndex = 5
        Me.txtPotHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPotHasta.Visible = False
        '
        'lbPotHasta
        '
        Me.lbPotHasta.AutoSize = True
        Me.lbPotHasta.Location = New System.Drawing.Point(88, 24)
        Me.lbPotHasta.Name = "lbPotHasta"
        Me.lbPotHasta.Size = New System.Drawing.Size(37, 14)
        Me.lbPotHasta.TabIndex = 4
        Me.lbPotHasta.Text = "Hasta"
        Me.lbPotHasta.Visible = False
        '
        'txtPotDesde
        '
        Me.txtPotDesde.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPotDesde.Location = New System.Drawing.Point(13, 41)
        Me.txtPotDesde.Name = "txtPotDesde"
        Me.txtPotDesde.Size = New System.Drawing.Size(64, 20)
        Me.txtPotDesde.TabIndex = 3
        Me.txtPotDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPotDesde.Visible = False
        '
        'lbPotDesde
        '
        Me.lbPotDesde.AutoSize = True
        Me.lbPotDesde.Location = New System.Drawing.Point(10, 25)
        Me.lbPotDesde.Name = "lbPotDesde"
        Me.lbPotDesde.Size = New System.Drawing.Size(42, 14)
        Me.lbPotDesde.TabIndex = 2
        Me.lbPotDesde.Text = "Desde"
        Me.lbPotDesde.Visible = False
        '
        'rbPot
        '
        Me.rbPot.AutoSize = True
        Me.rbPot.Location = New System.Drawing.Point(65, 0)
        Me.rbPot.Name = "rbPot"
        Me.rbPot.Size = New System.Drawing.Size(72, 18)
        Me.rbPot.TabIndex = 1
        Me.rbPot.Text = "Potencia"
        Me.rbPot.UseVisualStyleBackColor = True
        '
        'rbTipo
        '
        Me.rbTipo.AutoSize = True
        Me.rbTipo.Checked = True
        Me.rbTipo.Location = New System.Drawing.Point(7, 0)
        Me.rbTipo.Name = "rbTipo"
        Me.rbTipo.Size = New System.Drawing.Size(49, 18)
        Me.rbTipo.TabIndex = 0
        Me.rbTipo.TabStop = True
        Me.rbTipo.Text = "Tipo"
        Me.rbTipo.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnBorrar)
        Me.Panel3.Controls.Add(Me.cmbTarifa)
        Me.Panel3.Controls.Add(Me.btnBuscar)
        Me.Panel3.Controls.Add(Me.chkBajas)
        Me.Panel3.Controls.Add(Me.Label14)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.GroupBox5)
        Me.Panel3.Controls.Add(Me.txtAbonado)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.txtContador)
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Controls.Add(Me.txtPoblacion)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.txtNombre)
        Me.Panel3.Controls.Add(Me.lblCups)
        Me.Panel3.Controls.Add(Me.txtCups)
        Me.Panel3.Location = New System.Drawing.Point(31, 85)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(736, 115)
        Me.Panel3.TabIndex = 246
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
        Me.gridBusquedas.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridBusquedas.Images.Add(CType(resources.GetObject("gridBusquedas.Images"), System.Drawing.Image))
        Me.gridBusquedas.Location = New System.Drawing.Point(1166, 54)
        Me.gridBusquedas.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBusquedas.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridBusquedas.Name = "gridBusquedas"
        Me.gridBusquedas.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBusquedas.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBusquedas.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBusquedas.PrintInfo.PageSettings = CType(resources.GetObject("gridBusquedas.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBusquedas.PropBag = resources.GetString("gridBusquedas.PropBag")
        Me.gridBusquedas.RecordSelectors = False
        Me.gridBusquedas.Size = New System.Drawing.Size(316, 116)
        Me.gridBusquedas.TabIndex = 226
        Me.gridBusquedas.Text = "C1TrueDBGrid1"
        Me.gridBusquedas.Visible = False
        '
        'frmGrafica
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1184, 692)
        Me.Controls.Add(Me.pnlCargandoAbonados)
        Me.Controls.Add(Me.pnlBuscar)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.btnVerCompleto)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.gridBusquedas)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.gbFecha)
        Me.Controls.Add(Me.panelCarga)
        Me.Controls.Add(Me.btnAcercar)
        Me.Controls.Add(Me.btnAlejar)
        Me.Controls.Add(Me.btnVer)
        Me.Controls.Add(Me.ToolBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1200, 726)
        Me.Name = "frmGrafica"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Visualizador de curvas horarias"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.graficoAct, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.graficoComp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grafFact, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grafVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCargandoAbonados.ResumeLayout(False)
        Me.pnlCargaInt.ResumeLayout(False)
        Me.pnlCargaInt.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelCarga.ResumeLayout(False)
        Me.gbFecha.ResumeLayout(False)
        Me.gbFecha.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBuscar.ResumeLayout(False)
        Me.grActiva.ResumeLayout(False)
        Me.grActiva.PerformLayout()
        Me.grReac.ResumeLayout(False)
        Me.grReac.PerformLayout()
        CType(Me.tabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabControl.ResumeLayout(False)
        Me.tabGeneral.ResumeLayout(False)
        Me.tabGeneral.PerformLayout()
        Me.tabComparador.ResumeLayout(False)
        Me.tabComparador.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tabSeparado.ResumeLayout(False)
        Me.tabSeparado.PerformLayout()
        Me.pnlScroll.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.gridBusquedas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
