Partial Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenerarD1))
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TxtHasta = New System.Windows.Forms.TextBox()
        Me.TxtDesde = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DTPDesde = New System.Windows.Forms.DateTimePicker()
        Me.DTPHasta = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chbsin = New System.Windows.Forms.CheckBox()
        Me.chb01 = New System.Windows.Forms.CheckBox()
        Me.chb03 = New System.Windows.Forms.CheckBox()
        Me.chb02 = New System.Windows.Forms.CheckBox()
        Me.chb00 = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnCT = New System.Windows.Forms.Button()
        Me.txtNomCT = New System.Windows.Forms.TextBox()
        Me.txtCodCT = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnRLec = New System.Windows.Forms.Button()
        Me.txtNomRL = New System.Windows.Forms.TextBox()
        Me.txtCodRL = New System.Windows.Forms.TextBox()
        Me.lblRuta = New System.Windows.Forms.Label()
        Me.txtNomCli2 = New System.Windows.Forms.TextBox()
        Me.txtCodCli2 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtNomCli1 = New System.Windows.Forms.TextBox()
        Me.txtCodCli1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.btnCUPSHasta = New System.Windows.Forms.Button()
        Me.btnCUPSDesde = New System.Windows.Forms.Button()
        Me.btnCodCliHasta = New System.Windows.Forms.Button()
        Me.btnCodCliDesde = New System.Windows.Forms.Button()
        Me.txtCUPSHasta = New System.Windows.Forms.TextBox()
        Me.txtCUPSDesde = New System.Windows.Forms.TextBox()
        Me.btnCliHasta = New System.Windows.Forms.Button()
        Me.btnCliDesde = New System.Windows.Forms.Button()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Primero = New System.Windows.Forms.ToolStripButton()
        Me.Anterior = New System.Windows.Forms.ToolStripButton()
        Me.Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Visualizar = New System.Windows.Forms.ToolStripButton()
        Me.lbLoading = New System.Windows.Forms.ToolStripLabel()
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Comprobar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.selectAll = New System.Windows.Forms.ToolStripButton()
        Me.GenerarD1 = New System.Windows.Forms.ToolStripButton()
        Me.unselectAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportarEx = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.word = New System.Windows.Forms.ToolStripButton()
        Me.btnFicherosCNMC = New System.Windows.Forms.ToolStripButton()
        Me.TPlano = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExcelExportacion = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportarLecturasEndesa = New System.Windows.Forms.ToolStripButton()
        Me.pnlXML = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.dtPFechaCambio = New System.Windows.Forms.DateTimePicker()
        Me.chkSobreescribir = New System.Windows.Forms.CheckBox()
        Me.chkMantenerEstadoContador = New System.Windows.Forms.CheckBox()
        Me.chkGenerarXML_D1 = New System.Windows.Forms.CheckBox()
        Me.chkPrimeraFacturaMantener = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ChkOmitir = New System.Windows.Forms.CheckBox()
        Me.dtpFechaGen = New System.Windows.Forms.DateTimePicker()
        Me.gbPerMensual = New System.Windows.Forms.GroupBox()
        Me.chkMantenerPer = New System.Windows.Forms.CheckBox()
        Me.txtMes = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtAño = New System.Windows.Forms.TextBox()
        Me.cbTipoPer = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnGenerar = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbEstado = New System.Windows.Forms.ComboBox()
        Me.Explorer = New System.Windows.Forms.OpenFileDialog()
        Me.pnlWord = New System.Windows.Forms.Panel()
        Me.btnCartas = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbCartas = New System.Windows.Forms.ComboBox()
        Me.pnlImportarExcel = New System.Windows.Forms.Panel()
        Me.btnRutaExcel = New System.Windows.Forms.Button()
        Me.txtRutaExcel = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnImportarManual = New System.Windows.Forms.Button()
        Me.btnImportarauto = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbHoja = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lbTipo = New System.Windows.Forms.Label()
        Me.cbTipoPot = New System.Windows.Forms.ComboBox()
        Me.txtPotHasta = New System.Windows.Forms.TextBox()
        Me.lbPotHasta = New System.Windows.Forms.Label()
        Me.txtPotDesde = New System.Windows.Forms.TextBox()
        Me.lbPotDesde = New System.Windows.Forms.Label()
        Me.rbPot = New System.Windows.Forms.RadioButton()
        Me.rbTipo = New System.Windows.Forms.RadioButton()
        Me.GridClientes = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gridBusquedas = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.pnlProceso = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.pbr = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.panelCargando = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PanelComprobacion = New System.Windows.Forms.Panel()
        Me.pbrComprobar = New System.Windows.Forms.ProgressBar()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.btnOkComprobar = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtMesComprobar = New System.Windows.Forms.TextBox()
        Me.txtAñoComprobar = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PanelComprobacionExt = New System.Windows.Forms.Panel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblPeriodoComprobado = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblAñoComprobado = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblNumReg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlFicherosCNMC = New System.Windows.Forms.Panel()
        Me.chkControlar = New System.Windows.Forms.CheckBox()
        Me.lblFechaAlta = New System.Windows.Forms.Label()
        Me.cmbFechaAlta = New System.Windows.Forms.ComboBox()
        Me.cbTrimestre = New System.Windows.Forms.ComboBox()
        Me.txtAnio = New System.Windows.Forms.TextBox()
        Me.lbTrimestre = New System.Windows.Forms.Label()
        Me.lbAnio = New System.Windows.Forms.Label()
        Me.btnGenerarFicheroCNMC = New System.Windows.Forms.Button()
        Me.rbInformeCurvas = New System.Windows.Forms.RadioButton()
        Me.rbInventarioCNMC = New System.Windows.Forms.RadioButton()
        Me.lbFicherosCNMC = New System.Windows.Forms.Label()
        Me.pnlGeneraFicheros = New System.Windows.Forms.Panel()
        Me.lbRegistro = New System.Windows.Forms.Label()
        Me.lbGeneraFichero = New System.Windows.Forms.Label()
        Me.ChkBaja3 = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cmbTipoPeriodo = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.pnlXML.SuspendLayout()
        Me.gbPerMensual.SuspendLayout()
        Me.pnlWord.SuspendLayout()
        Me.pnlImportarExcel.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.GridClientes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridBusquedas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProceso.SuspendLayout()
        Me.panelCargando.SuspendLayout()
        Me.PanelComprobacion.SuspendLayout()
        Me.PanelComprobacionExt.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.pnlFicherosCNMC.SuspendLayout()
        Me.pnlGeneraFicheros.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.AliceBlue
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label7.Location = New System.Drawing.Point(19, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(433, 26)
        Me.Label7.TabIndex = 116
        Me.Label7.Text = "Generación y Tratamiento de los Ficheros D1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TxtHasta)
        Me.GroupBox1.Controls.Add(Me.TxtDesde)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.DTPDesde)
        Me.GroupBox1.Controls.Add(Me.DTPHasta)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.GroupBox1.Location = New System.Drawing.Point(714, 42)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(282, 68)
        Me.GroupBox1.TabIndex = 126
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Generación XML"
        '
        'TxtHasta
        '
        Me.TxtHasta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtHasta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtHasta.Location = New System.Drawing.Point(154, 40)
        Me.TxtHasta.MaxLength = 10
        Me.TxtHasta.Name = "TxtHasta"
        Me.TxtHasta.Size = New System.Drawing.Size(75, 20)
        Me.TxtHasta.TabIndex = 1
        Me.TxtHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtDesde
        '
        Me.TxtDesde.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtDesde.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDesde.Location = New System.Drawing.Point(154, 19)
        Me.TxtDesde.MaxLength = 10
        Me.TxtDesde.Name = "TxtDesde"
        Me.TxtDesde.Size = New System.Drawing.Size(75, 20)
        Me.TxtDesde.TabIndex = 0
        Me.TxtDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(13, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 14)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Hasta Fecha"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(13, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 14)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Desde Fecha"
        '
        'DTPDesde
        '
        Me.DTPDesde.Location = New System.Drawing.Point(154, 19)
        Me.DTPDesde.Name = "DTPDesde"
        Me.DTPDesde.Size = New System.Drawing.Size(93, 20)
        Me.DTPDesde.TabIndex = 45
        '
        'DTPHasta
        '
        Me.DTPHasta.Location = New System.Drawing.Point(154, 40)
        Me.DTPHasta.Name = "DTPHasta"
        Me.DTPHasta.Size = New System.Drawing.Size(93, 20)
        Me.DTPHasta.TabIndex = 46
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chbsin)
        Me.GroupBox2.Controls.Add(Me.chb01)
        Me.GroupBox2.Controls.Add(Me.chb03)
        Me.GroupBox2.Controls.Add(Me.chb02)
        Me.GroupBox2.Controls.Add(Me.chb00)
        Me.GroupBox2.Location = New System.Drawing.Point(714, 163)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(282, 121)
        Me.GroupBox2.TabIndex = 127
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Estado"
        '
        'chbsin
        '
        Me.chbsin.AutoSize = True
        Me.chbsin.Checked = True
        Me.chbsin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbsin.Location = New System.Drawing.Point(16, 21)
        Me.chbsin.Name = "chbsin"
        Me.chbsin.Size = New System.Drawing.Size(102, 18)
        Me.chbsin.TabIndex = 4
        Me.chbsin.Text = "      Sin estado"
        Me.chbsin.UseVisualStyleBackColor = True
        '
        'chb01
        '
        Me.chb01.AutoSize = True
        Me.chb01.Checked = True
        Me.chb01.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chb01.Location = New System.Drawing.Point(16, 100)
        Me.chb01.Name = "chb01"
        Me.chb01.Size = New System.Drawing.Size(238, 18)
        Me.chb01.TabIndex = 3
        Me.chb01.Text = "01 - Telegestionado Operativo con CCH"
        Me.chb01.UseVisualStyleBackColor = True
        '
        'chb03
        '
        Me.chb03.AutoSize = True
        Me.chb03.Checked = True
        Me.chb03.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chb03.Location = New System.Drawing.Point(16, 80)
        Me.chb03.Name = "chb03"
        Me.chb03.Size = New System.Drawing.Size(235, 18)
        Me.chb03.TabIndex = 2
        Me.chb03.Text = "03 - Telegestionado Operativo sin CCH"
        Me.chb03.UseVisualStyleBackColor = True
        '
        'chb02
        '
        Me.chb02.AutoSize = True
        Me.chb02.Checked = True
        Me.chb02.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chb02.Location = New System.Drawing.Point(16, 60)
        Me.chb02.Name = "chb02"
        Me.chb02.Size = New System.Drawing.Size(206, 18)
        Me.chb02.TabIndex = 1
        Me.chb02.Text = "02 - Telegestionado No Operativo"
        Me.chb02.UseVisualStyleBackColor = True
        '
        'chb00
        '
        Me.chb00.AutoSize = True
        Me.chb00.Checked = True
        Me.chb00.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chb00.Location = New System.Drawing.Point(16, 40)
        Me.chb00.Name = "chb00"
        Me.chb00.Size = New System.Drawing.Size(150, 18)
        Me.chb00.TabIndex = 0
        Me.chb00.Text = "00 - No Telegestionado"
        Me.chb00.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnCT)
        Me.GroupBox3.Controls.Add(Me.txtNomCT)
        Me.GroupBox3.Controls.Add(Me.txtCodCT)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.btnRLec)
        Me.GroupBox3.Controls.Add(Me.txtNomRL)
        Me.GroupBox3.Controls.Add(Me.txtCodRL)
        Me.GroupBox3.Controls.Add(Me.lblRuta)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 93)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(502, 94)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'btnCT
        '
        Me.btnCT.Image = CType(resources.GetObject("btnCT.Image"), System.Drawing.Image)
        Me.btnCT.Location = New System.Drawing.Point(209, 56)
        Me.btnCT.Name = "btnCT"
        Me.btnCT.Size = New System.Drawing.Size(22, 22)
        Me.btnCT.TabIndex = 135
        Me.btnCT.UseVisualStyleBackColor = True
        '
        'txtNomCT
        '
        Me.txtNomCT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomCT.Location = New System.Drawing.Point(231, 57)
        Me.txtNomCT.Name = "txtNomCT"
        Me.txtNomCT.Size = New System.Drawing.Size(245, 20)
        Me.txtNomCT.TabIndex = 134
        '
        'txtCodCT
        '
        Me.txtCodCT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodCT.Location = New System.Drawing.Point(144, 57)
        Me.txtCodCT.Name = "txtCodCT"
        Me.txtCodCT.Size = New System.Drawing.Size(65, 20)
        Me.txtCodCT.TabIndex = 1
        Me.txtCodCT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(135, 14)
        Me.Label1.TabIndex = 132
        Me.Label1.Text = "Centro Transformación"
        '
        'btnRLec
        '
        Me.btnRLec.Image = CType(resources.GetObject("btnRLec.Image"), System.Drawing.Image)
        Me.btnRLec.Location = New System.Drawing.Point(209, 27)
        Me.btnRLec.Name = "btnRLec"
        Me.btnRLec.Size = New System.Drawing.Size(22, 22)
        Me.btnRLec.TabIndex = 131
        Me.btnRLec.UseVisualStyleBackColor = True
        '
        'txtNomRL
        '
        Me.txtNomRL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomRL.Location = New System.Drawing.Point(231, 28)
        Me.txtNomRL.Name = "txtNomRL"
        Me.txtNomRL.Size = New System.Drawing.Size(245, 20)
        Me.txtNomRL.TabIndex = 130
        '
        'txtCodRL
        '
        Me.txtCodRL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodRL.Location = New System.Drawing.Point(144, 28)
        Me.txtCodRL.Name = "txtCodRL"
        Me.txtCodRL.Size = New System.Drawing.Size(65, 20)
        Me.txtCodRL.TabIndex = 0
        Me.txtCodRL.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblRuta
        '
        Me.lblRuta.AutoSize = True
        Me.lblRuta.Location = New System.Drawing.Point(6, 30)
        Me.lblRuta.Name = "lblRuta"
        Me.lblRuta.Size = New System.Drawing.Size(93, 14)
        Me.lblRuta.TabIndex = 128
        Me.lblRuta.Text = "Ruta de Lectura"
        '
        'txtNomCli2
        '
        Me.txtNomCli2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomCli2.Location = New System.Drawing.Point(231, 57)
        Me.txtNomCli2.Name = "txtNomCli2"
        Me.txtNomCli2.Size = New System.Drawing.Size(252, 20)
        Me.txtNomCli2.TabIndex = 142
        '
        'txtCodCli2
        '
        Me.txtCodCli2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodCli2.Location = New System.Drawing.Point(144, 57)
        Me.txtCodCli2.Name = "txtCodCli2"
        Me.txtCodCli2.Size = New System.Drawing.Size(65, 20)
        Me.txtCodCli2.TabIndex = 1
        Me.txtCodCli2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 14)
        Me.Label3.TabIndex = 140
        Me.Label3.Text = "Hasta Cliente"
        '
        'txtNomCli1
        '
        Me.txtNomCli1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomCli1.Location = New System.Drawing.Point(231, 28)
        Me.txtNomCli1.Name = "txtNomCli1"
        Me.txtNomCli1.Size = New System.Drawing.Size(252, 20)
        Me.txtNomCli1.TabIndex = 138
        '
        'txtCodCli1
        '
        Me.txtCodCli1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodCli1.Location = New System.Drawing.Point(144, 28)
        Me.txtCodCli1.Name = "txtCodCli1"
        Me.txtCodCli1.Size = New System.Drawing.Size(65, 20)
        Me.txtCodCli1.TabIndex = 0
        Me.txtCodCli1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 14)
        Me.Label4.TabIndex = 136
        Me.Label4.Text = "Desde Cliente"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.btnCUPSHasta)
        Me.GroupBox4.Controls.Add(Me.btnCUPSDesde)
        Me.GroupBox4.Controls.Add(Me.btnCodCliHasta)
        Me.GroupBox4.Controls.Add(Me.btnCodCliDesde)
        Me.GroupBox4.Controls.Add(Me.txtCUPSHasta)
        Me.GroupBox4.Controls.Add(Me.txtCUPSDesde)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.btnCliHasta)
        Me.GroupBox4.Controls.Add(Me.txtCodCli1)
        Me.GroupBox4.Controls.Add(Me.txtNomCli1)
        Me.GroupBox4.Controls.Add(Me.txtNomCli2)
        Me.GroupBox4.Controls.Add(Me.btnCliDesde)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.txtCodCli2)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 193)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(696, 94)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        '
        'btnCUPSHasta
        '
        Me.btnCUPSHasta.Image = CType(resources.GetObject("btnCUPSHasta.Image"), System.Drawing.Image)
        Me.btnCUPSHasta.Location = New System.Drawing.Point(668, 56)
        Me.btnCUPSHasta.Name = "btnCUPSHasta"
        Me.btnCUPSHasta.Size = New System.Drawing.Size(22, 22)
        Me.btnCUPSHasta.TabIndex = 149
        Me.btnCUPSHasta.UseVisualStyleBackColor = True
        '
        'btnCUPSDesde
        '
        Me.btnCUPSDesde.Image = CType(resources.GetObject("btnCUPSDesde.Image"), System.Drawing.Image)
        Me.btnCUPSDesde.Location = New System.Drawing.Point(668, 27)
        Me.btnCUPSDesde.Name = "btnCUPSDesde"
        Me.btnCUPSDesde.Size = New System.Drawing.Size(22, 22)
        Me.btnCUPSDesde.TabIndex = 148
        Me.btnCUPSDesde.UseVisualStyleBackColor = True
        '
        'btnCodCliHasta
        '
        Me.btnCodCliHasta.Image = CType(resources.GetObject("btnCodCliHasta.Image"), System.Drawing.Image)
        Me.btnCodCliHasta.Location = New System.Drawing.Point(209, 56)
        Me.btnCodCliHasta.Name = "btnCodCliHasta"
        Me.btnCodCliHasta.Size = New System.Drawing.Size(22, 22)
        Me.btnCodCliHasta.TabIndex = 147
        Me.btnCodCliHasta.UseVisualStyleBackColor = True
        '
        'btnCodCliDesde
        '
        Me.btnCodCliDesde.Image = CType(resources.GetObject("btnCodCliDesde.Image"), System.Drawing.Image)
        Me.btnCodCliDesde.Location = New System.Drawing.Point(209, 27)
        Me.btnCodCliDesde.Name = "btnCodCliDesde"
        Me.btnCodCliDesde.Size = New System.Drawing.Size(22, 22)
        Me.btnCodCliDesde.TabIndex = 146
        Me.btnCodCliDesde.UseVisualStyleBackColor = True
        '
        'txtCUPSHasta
        '
        Me.txtCUPSHasta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCUPSHasta.Location = New System.Drawing.Point(505, 57)
        Me.txtCUPSHasta.Name = "txtCUPSHasta"
        Me.txtCUPSHasta.Size = New System.Drawing.Size(163, 20)
        Me.txtCUPSHasta.TabIndex = 3
        '
        'txtCUPSDesde
        '
        Me.txtCUPSDesde.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCUPSDesde.Location = New System.Drawing.Point(505, 28)
        Me.txtCUPSDesde.Name = "txtCUPSDesde"
        Me.txtCUPSDesde.Size = New System.Drawing.Size(163, 20)
        Me.txtCUPSDesde.TabIndex = 2
        '
        'btnCliHasta
        '
        Me.btnCliHasta.Image = CType(resources.GetObject("btnCliHasta.Image"), System.Drawing.Image)
        Me.btnCliHasta.Location = New System.Drawing.Point(483, 56)
        Me.btnCliHasta.Name = "btnCliHasta"
        Me.btnCliHasta.Size = New System.Drawing.Size(22, 22)
        Me.btnCliHasta.TabIndex = 143
        Me.btnCliHasta.UseVisualStyleBackColor = True
        '
        'btnCliDesde
        '
        Me.btnCliDesde.Image = CType(resources.GetObject("btnCliDesde.Image"), System.Drawing.Image)
        Me.btnCliDesde.Location = New System.Drawing.Point(483, 27)
        Me.btnCliDesde.Name = "btnCliDesde"
        Me.btnCliDesde.Size = New System.Drawing.Size(22, 22)
        Me.btnCliDesde.TabIndex = 139
        Me.btnCliDesde.UseVisualStyleBackColor = True
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator1, Me.Salir, Me.Visualizar, Me.lbLoading, Me.Imprimir, Me.ToolStripSeparator4, Me.Comprobar, Me.ToolStripSeparator7, Me.selectAll, Me.GenerarD1, Me.unselectAll, Me.ToolStripSeparator3, Me.ImportarEx, Me.ToolStripSeparator2, Me.ToolStripSeparator5, Me.word, Me.btnFicherosCNMC, Me.TPlano, Me.ToolStripSeparator6, Me.ToolStripSeparator8, Me.ExcelExportacion, Me.ToolStripSeparator9, Me.ImportarLecturasEndesa})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1008, 39)
        Me.ToolBar.TabIndex = 172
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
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
        'Visualizar
        '
        Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Visualizar.Image = CType(resources.GetObject("Visualizar.Image"), System.Drawing.Image)
        Me.Visualizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Visualizar.Name = "Visualizar"
        Me.Visualizar.Size = New System.Drawing.Size(36, 36)
        Me.Visualizar.Text = "Visualizar Datos"
        '
        'lbLoading
        '
        Me.lbLoading.Image = My.Resources.Resources.loading4
        Me.lbLoading.Name = "lbLoading"
        Me.lbLoading.Size = New System.Drawing.Size(32, 36)
        Me.lbLoading.ToolTipText = "Cargando datos"
        Me.lbLoading.Visible = False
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
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'Comprobar
        '
        Me.Comprobar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Comprobar.Image = CType(resources.GetObject("Comprobar.Image"), System.Drawing.Image)
        Me.Comprobar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Comprobar.Name = "Comprobar"
        Me.Comprobar.Size = New System.Drawing.Size(36, 36)
        Me.Comprobar.Text = "Comprobar Periodos Facturados"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 39)
        '
        'selectAll
        '
        Me.selectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.selectAll.Image = CType(resources.GetObject("selectAll.Image"), System.Drawing.Image)
        Me.selectAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.selectAll.Name = "selectAll"
        Me.selectAll.Size = New System.Drawing.Size(36, 36)
        Me.selectAll.Text = "ToolStripButton2"
        Me.selectAll.ToolTipText = "Seleccionar todos los registros"
        '
        'GenerarD1
        '
        Me.GenerarD1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GenerarD1.Image = CType(resources.GetObject("GenerarD1.Image"), System.Drawing.Image)
        Me.GenerarD1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GenerarD1.Name = "GenerarD1"
        Me.GenerarD1.Size = New System.Drawing.Size(36, 36)
        Me.GenerarD1.ToolTipText = "Generar D1"
        '
        'unselectAll
        '
        Me.unselectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.unselectAll.Image = CType(resources.GetObject("unselectAll.Image"), System.Drawing.Image)
        Me.unselectAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.unselectAll.Name = "unselectAll"
        Me.unselectAll.Size = New System.Drawing.Size(36, 36)
        Me.unselectAll.Text = "ToolStripButton3"
        Me.unselectAll.ToolTipText = "Deseleccionar todos los registros"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'ImportarEx
        '
        Me.ImportarEx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImportarEx.Image = CType(resources.GetObject("ImportarEx.Image"), System.Drawing.Image)
        Me.ImportarEx.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImportarEx.Name = "ImportarEx"
        Me.ImportarEx.Size = New System.Drawing.Size(36, 36)
        Me.ImportarEx.Text = "Importar desde hoja Excel"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 39)
        '
        'word
        '
        Me.word.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.word.Enabled = False
        Me.word.Image = CType(resources.GetObject("word.Image"), System.Drawing.Image)
        Me.word.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.word.Name = "word"
        Me.word.Size = New System.Drawing.Size(36, 36)
        Me.word.Text = "ToolStripButton1"
        Me.word.ToolTipText = "Preparar cartas"
        '
        'btnFicherosCNMC
        '
        Me.btnFicherosCNMC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFicherosCNMC.Image = CType(resources.GetObject("btnFicherosCNMC.Image"), System.Drawing.Image)
        Me.btnFicherosCNMC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFicherosCNMC.Name = "btnFicherosCNMC"
        Me.btnFicherosCNMC.Size = New System.Drawing.Size(36, 36)
        Me.btnFicherosCNMC.Text = "Generar Ficheros CNMC"
        '
        'TPlano
        '
        Me.TPlano.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TPlano.Image = CType(resources.GetObject("TPlano.Image"), System.Drawing.Image)
        Me.TPlano.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TPlano.Name = "TPlano"
        Me.TPlano.Size = New System.Drawing.Size(36, 36)
        Me.TPlano.Text = "Generar Fichero Plano Inventario"
        Me.TPlano.ToolTipText = "Generar Fichero Plano Inventario"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 39)
        '
        'ExcelExportacion
        '
        Me.ExcelExportacion.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExcelExportacion.Image = CType(resources.GetObject("ExcelExportacion.Image"), System.Drawing.Image)
        Me.ExcelExportacion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExcelExportacion.Name = "ExcelExportacion"
        Me.ExcelExportacion.Size = New System.Drawing.Size(36, 36)
        Me.ExcelExportacion.Text = "Exportar a Excel"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 39)
        '
        'ImportarLecturasEndesa
        '
        Me.ImportarLecturasEndesa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImportarLecturasEndesa.Image = CType(resources.GetObject("ImportarLecturasEndesa.Image"), System.Drawing.Image)
        Me.ImportarLecturasEndesa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImportarLecturasEndesa.Name = "ImportarLecturasEndesa"
        Me.ImportarLecturasEndesa.Size = New System.Drawing.Size(36, 36)
        Me.ImportarLecturasEndesa.Text = "Importar Cierres SSMWeb"
        '
        'pnlXML
        '
        Me.pnlXML.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlXML.Controls.Add(Me.Label22)
        Me.pnlXML.Controls.Add(Me.dtPFechaCambio)
        Me.pnlXML.Controls.Add(Me.chkSobreescribir)
        Me.pnlXML.Controls.Add(Me.chkMantenerEstadoContador)
        Me.pnlXML.Controls.Add(Me.chkGenerarXML_D1)
        Me.pnlXML.Controls.Add(Me.chkPrimeraFacturaMantener)
        Me.pnlXML.Controls.Add(Me.Label17)
        Me.pnlXML.Controls.Add(Me.ChkOmitir)
        Me.pnlXML.Controls.Add(Me.dtpFechaGen)
        Me.pnlXML.Controls.Add(Me.gbPerMensual)
        Me.pnlXML.Controls.Add(Me.btnGenerar)
        Me.pnlXML.Controls.Add(Me.Label5)
        Me.pnlXML.Controls.Add(Me.cbEstado)
        Me.pnlXML.Location = New System.Drawing.Point(309, 312)
        Me.pnlXML.Name = "pnlXML"
        Me.pnlXML.Size = New System.Drawing.Size(525, 345)
        Me.pnlXML.TabIndex = 173
        Me.pnlXML.Visible = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(11, 276)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(84, 14)
        Me.Label22.TabIndex = 193
        Me.Label22.Text = "Fecha Cambio"
        '
        'dtPFechaCambio
        '
        Me.dtPFechaCambio.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtPFechaCambio.Location = New System.Drawing.Point(101, 274)
        Me.dtPFechaCambio.Name = "dtPFechaCambio"
        Me.dtPFechaCambio.Size = New System.Drawing.Size(94, 20)
        Me.dtPFechaCambio.TabIndex = 192
        '
        'chkSobreescribir
        '
        Me.chkSobreescribir.AutoSize = True
        Me.chkSobreescribir.Checked = True
        Me.chkSobreescribir.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSobreescribir.Location = New System.Drawing.Point(213, 276)
        Me.chkSobreescribir.Name = "chkSobreescribir"
        Me.chkSobreescribir.Size = New System.Drawing.Size(180, 18)
        Me.chkSobreescribir.TabIndex = 191
        Me.chkSobreescribir.Text = "Sobreescribir ya generados"
        Me.chkSobreescribir.UseVisualStyleBackColor = True
        '
        'chkMantenerEstadoContador
        '
        Me.chkMantenerEstadoContador.AutoSize = True
        Me.chkMantenerEstadoContador.Checked = True
        Me.chkMantenerEstadoContador.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMantenerEstadoContador.Location = New System.Drawing.Point(212, 250)
        Me.chkMantenerEstadoContador.Name = "chkMantenerEstadoContador"
        Me.chkMantenerEstadoContador.Size = New System.Drawing.Size(173, 18)
        Me.chkMantenerEstadoContador.TabIndex = 190
        Me.chkMantenerEstadoContador.Text = "Mantener Estado Contador"
        Me.chkMantenerEstadoContador.UseVisualStyleBackColor = True
        '
        'chkGenerarXML_D1
        '
        Me.chkGenerarXML_D1.AutoSize = True
        Me.chkGenerarXML_D1.Checked = True
        Me.chkGenerarXML_D1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerarXML_D1.Location = New System.Drawing.Point(13, 250)
        Me.chkGenerarXML_D1.Name = "chkGenerarXML_D1"
        Me.chkGenerarXML_D1.Size = New System.Drawing.Size(149, 18)
        Me.chkGenerarXML_D1.TabIndex = 189
        Me.chkGenerarXML_D1.Text = "Generar Ficheros XML"
        Me.chkGenerarXML_D1.UseVisualStyleBackColor = True
        '
        'chkPrimeraFacturaMantener
        '
        Me.chkPrimeraFacturaMantener.AutoSize = True
        Me.chkPrimeraFacturaMantener.Location = New System.Drawing.Point(212, 226)
        Me.chkPrimeraFacturaMantener.Name = "chkPrimeraFacturaMantener"
        Me.chkPrimeraFacturaMantener.Size = New System.Drawing.Size(158, 18)
        Me.chkPrimeraFacturaMantener.TabIndex = 188
        Me.chkPrimeraFacturaMantener.Text = "Mantener 1ª Facturación"
        Me.chkPrimeraFacturaMantener.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(10, 198)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(105, 14)
        Me.Label17.TabIndex = 127
        Me.Label17.Text = "Fecha Generación"
        '
        'ChkOmitir
        '
        Me.ChkOmitir.AutoSize = True
        Me.ChkOmitir.Location = New System.Drawing.Point(13, 226)
        Me.ChkOmitir.Name = "ChkOmitir"
        Me.ChkOmitir.Size = New System.Drawing.Size(201, 18)
        Me.ChkOmitir.TabIndex = 187
        Me.ChkOmitir.Text = "Omitir Comprobación Facturado"
        Me.ChkOmitir.UseVisualStyleBackColor = True
        '
        'dtpFechaGen
        '
        Me.dtpFechaGen.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaGen.Location = New System.Drawing.Point(119, 196)
        Me.dtpFechaGen.Name = "dtpFechaGen"
        Me.dtpFechaGen.Size = New System.Drawing.Size(94, 20)
        Me.dtpFechaGen.TabIndex = 126
        '
        'gbPerMensual
        '
        Me.gbPerMensual.Controls.Add(Me.chkMantenerPer)
        Me.gbPerMensual.Controls.Add(Me.txtMes)
        Me.gbPerMensual.Controls.Add(Me.Label12)
        Me.gbPerMensual.Controls.Add(Me.txtAño)
        Me.gbPerMensual.Controls.Add(Me.cbTipoPer)
        Me.gbPerMensual.Controls.Add(Me.Label14)
        Me.gbPerMensual.Controls.Add(Me.Label13)
        Me.gbPerMensual.Location = New System.Drawing.Point(17, 82)
        Me.gbPerMensual.Name = "gbPerMensual"
        Me.gbPerMensual.Size = New System.Drawing.Size(349, 100)
        Me.gbPerMensual.TabIndex = 125
        Me.gbPerMensual.TabStop = False
        Me.gbPerMensual.Visible = False
        '
        'chkMantenerPer
        '
        Me.chkMantenerPer.AutoSize = True
        Me.chkMantenerPer.Location = New System.Drawing.Point(8, -1)
        Me.chkMantenerPer.Name = "chkMantenerPer"
        Me.chkMantenerPer.Size = New System.Drawing.Size(152, 18)
        Me.chkMantenerPer.TabIndex = 127
        Me.chkMantenerPer.Text = "Mantener Tipo Periodo"
        Me.chkMantenerPer.UseVisualStyleBackColor = True
        '
        'txtMes
        '
        Me.txtMes.Location = New System.Drawing.Point(246, 74)
        Me.txtMes.Name = "txtMes"
        Me.txtMes.Size = New System.Drawing.Size(21, 20)
        Me.txtMes.TabIndex = 126
        Me.txtMes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(32, 23)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(288, 14)
        Me.Label12.TabIndex = 122
        Me.Label12.Text = "Tipo de periodicidad MENSUAL para estados 01 y 03"
        '
        'txtAño
        '
        Me.txtAño.Location = New System.Drawing.Point(137, 74)
        Me.txtAño.Name = "txtAño"
        Me.txtAño.Size = New System.Drawing.Size(46, 20)
        Me.txtAño.TabIndex = 125
        Me.txtAño.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbTipoPer
        '
        Me.cbTipoPer.FormattingEnabled = True
        Me.cbTipoPer.Location = New System.Drawing.Point(83, 46)
        Me.cbTipoPer.Name = "cbTipoPer"
        Me.cbTipoPer.Size = New System.Drawing.Size(187, 22)
        Me.cbTipoPer.TabIndex = 121
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(201, 77)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(31, 14)
        Me.Label14.TabIndex = 124
        Me.Label14.Text = "Mes"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(87, 77)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 14)
        Me.Label13.TabIndex = 123
        Me.Label13.Text = "Año"
        '
        'btnGenerar
        '
        Me.btnGenerar.Location = New System.Drawing.Point(217, 195)
        Me.btnGenerar.Name = "btnGenerar"
        Me.btnGenerar.Size = New System.Drawing.Size(75, 23)
        Me.btnGenerar.TabIndex = 120
        Me.btnGenerar.Text = "Generar"
        Me.btnGenerar.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(27, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(329, 14)
        Me.Label5.TabIndex = 119
        Me.Label5.Text = "Elija qué estado desea generar en los CUPS seleccionados"
        '
        'cbEstado
        '
        Me.cbEstado.FormattingEnabled = True
        Me.cbEstado.Items.AddRange(New Object() {"00 -  No Telegestionado", "02 -  Telegestionado No Operativo", "03 -  Telegestionado Operativo sin CCH", "01 -  Telegestionado Operativo con CCH"})
        Me.cbEstado.Location = New System.Drawing.Point(77, 47)
        Me.cbEstado.Name = "cbEstado"
        Me.cbEstado.Size = New System.Drawing.Size(229, 22)
        Me.cbEstado.TabIndex = 118
        '
        'Explorer
        '
        Me.Explorer.FileName = "OpenFileDialog1"
        '
        'pnlWord
        '
        Me.pnlWord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlWord.Controls.Add(Me.btnCartas)
        Me.pnlWord.Controls.Add(Me.Label8)
        Me.pnlWord.Controls.Add(Me.cbCartas)
        Me.pnlWord.Location = New System.Drawing.Point(519, 431)
        Me.pnlWord.Name = "pnlWord"
        Me.pnlWord.Size = New System.Drawing.Size(390, 145)
        Me.pnlWord.TabIndex = 175
        Me.pnlWord.Visible = False
        '
        'btnCartas
        '
        Me.btnCartas.Location = New System.Drawing.Point(147, 100)
        Me.btnCartas.Name = "btnCartas"
        Me.btnCartas.Size = New System.Drawing.Size(97, 23)
        Me.btnCartas.TabIndex = 120
        Me.btnCartas.Text = "Generar cartas"
        Me.btnCartas.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(33, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(155, 14)
        Me.Label8.TabIndex = 119
        Me.Label8.Text = "Seleccione la carta a enviar"
        '
        'cbCartas
        '
        Me.cbCartas.FormattingEnabled = True
        Me.cbCartas.Location = New System.Drawing.Point(83, 59)
        Me.cbCartas.Name = "cbCartas"
        Me.cbCartas.Size = New System.Drawing.Size(229, 22)
        Me.cbCartas.TabIndex = 118
        '
        'pnlImportarExcel
        '
        Me.pnlImportarExcel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlImportarExcel.Controls.Add(Me.btnRutaExcel)
        Me.pnlImportarExcel.Controls.Add(Me.txtRutaExcel)
        Me.pnlImportarExcel.Controls.Add(Me.Label11)
        Me.pnlImportarExcel.Controls.Add(Me.Label10)
        Me.pnlImportarExcel.Controls.Add(Me.btnImportarManual)
        Me.pnlImportarExcel.Controls.Add(Me.btnImportarauto)
        Me.pnlImportarExcel.Controls.Add(Me.Label9)
        Me.pnlImportarExcel.Controls.Add(Me.cbHoja)
        Me.pnlImportarExcel.Location = New System.Drawing.Point(12, 413)
        Me.pnlImportarExcel.Name = "pnlImportarExcel"
        Me.pnlImportarExcel.Size = New System.Drawing.Size(501, 195)
        Me.pnlImportarExcel.TabIndex = 176
        Me.pnlImportarExcel.Visible = False
        '
        'btnRutaExcel
        '
        Me.btnRutaExcel.Image = CType(resources.GetObject("btnRutaExcel.Image"), System.Drawing.Image)
        Me.btnRutaExcel.Location = New System.Drawing.Point(471, 58)
        Me.btnRutaExcel.Name = "btnRutaExcel"
        Me.btnRutaExcel.Size = New System.Drawing.Size(22, 22)
        Me.btnRutaExcel.TabIndex = 125
        Me.btnRutaExcel.UseVisualStyleBackColor = True
        '
        'txtRutaExcel
        '
        Me.txtRutaExcel.Location = New System.Drawing.Point(154, 59)
        Me.txtRutaExcel.Name = "txtRutaExcel"
        Me.txtRutaExcel.Size = New System.Drawing.Size(312, 20)
        Me.txtRutaExcel.TabIndex = 124
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(26, 60)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(105, 14)
        Me.Label11.TabIndex = 123
        Me.Label11.Text = "Ruta archivo Excel"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(22, 103)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(30, 14)
        Me.Label10.TabIndex = 122
        Me.Label10.Text = "Hoja"
        '
        'btnImportarManual
        '
        Me.btnImportarManual.Location = New System.Drawing.Point(285, 141)
        Me.btnImportarManual.Name = "btnImportarManual"
        Me.btnImportarManual.Size = New System.Drawing.Size(201, 35)
        Me.btnImportarManual.TabIndex = 121
        Me.btnImportarManual.Text = "Abrir tabla para importar manual"
        Me.btnImportarManual.UseVisualStyleBackColor = True
        '
        'btnImportarauto
        '
        Me.btnImportarauto.Enabled = False
        Me.btnImportarauto.Location = New System.Drawing.Point(16, 141)
        Me.btnImportarauto.Name = "btnImportarauto"
        Me.btnImportarauto.Size = New System.Drawing.Size(201, 35)
        Me.btnImportarauto.TabIndex = 120
        Me.btnImportarauto.Text = "Importar CUPS automáticamente"
        Me.btnImportarauto.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 13)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(155, 14)
        Me.Label9.TabIndex = 119
        Me.Label9.Text = "Seleccione la carta a enviar"
        '
        'cbHoja
        '
        Me.cbHoja.FormattingEnabled = True
        Me.cbHoja.Location = New System.Drawing.Point(154, 100)
        Me.cbHoja.Name = "cbHoja"
        Me.cbHoja.Size = New System.Drawing.Size(201, 22)
        Me.cbHoja.TabIndex = 118
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lbTipo)
        Me.GroupBox5.Controls.Add(Me.cbTipoPot)
        Me.GroupBox5.Controls.Add(Me.txtPotHasta)
        Me.GroupBox5.Controls.Add(Me.lbPotHasta)
        Me.GroupBox5.Controls.Add(Me.txtPotDesde)
        Me.GroupBox5.Controls.Add(Me.lbPotDesde)
        Me.GroupBox5.Controls.Add(Me.rbPot)
        Me.GroupBox5.Controls.Add(Me.rbTipo)
        Me.GroupBox5.Location = New System.Drawing.Point(529, 42)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(179, 145)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Tipo Potencia"
        '
        'lbTipo
        '
        Me.lbTipo.AutoSize = True
        Me.lbTipo.Location = New System.Drawing.Point(14, 68)
        Me.lbTipo.Name = "lbTipo"
        Me.lbTipo.Size = New System.Drawing.Size(67, 14)
        Me.lbTipo.TabIndex = 7
        Me.lbTipo.Text = "Seleccione"
        '
        'cbTipoPot
        '
        Me.cbTipoPot.FormattingEnabled = True
        Me.cbTipoPot.Items.AddRange(New Object() {"Tipo  V ( ≤ 15 kW )", "Tipo IV (> 15kW, ≤50 kW )", "Tipo III (> 50 kW, ≤450 kW )", "Tipo II (> 450 kW, ≤ 10.000 kW)", "Tipo I (> 10.000 kW )", "Todos"})
        Me.cbTipoPot.Location = New System.Drawing.Point(10, 90)
        Me.cbTipoPot.Name = "cbTipoPot"
        Me.cbTipoPot.Size = New System.Drawing.Size(152, 22)
        Me.cbTipoPot.TabIndex = 0
        '
        'txtPotHasta
        '
        Me.txtPotHasta.Location = New System.Drawing.Point(62, 108)
        Me.txtPotHasta.Name = "txtPotHasta"
        Me.txtPotHasta.Size = New System.Drawing.Size(100, 20)
        Me.txtPotHasta.TabIndex = 2
        Me.txtPotHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPotHasta.Visible = False
        '
        'lbPotHasta
        '
        Me.lbPotHasta.AutoSize = True
        Me.lbPotHasta.Location = New System.Drawing.Point(7, 111)
        Me.lbPotHasta.Name = "lbPotHasta"
        Me.lbPotHasta.Size = New System.Drawing.Size(37, 14)
        Me.lbPotHasta.TabIndex = 4
        Me.lbPotHasta.Text = "Hasta"
        Me.lbPotHasta.Visible = False
        '
        'txtPotDesde
        '
        Me.txtPotDesde.Location = New System.Drawing.Point(62, 71)
        Me.txtPotDesde.Name = "txtPotDesde"
        Me.txtPotDesde.Size = New System.Drawing.Size(100, 20)
        Me.txtPotDesde.TabIndex = 1
        Me.txtPotDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtPotDesde.Visible = False
        '
        'lbPotDesde
        '
        Me.lbPotDesde.AutoSize = True
        Me.lbPotDesde.Location = New System.Drawing.Point(7, 74)
        Me.lbPotDesde.Name = "lbPotDesde"
        Me.lbPotDesde.Size = New System.Drawing.Size(42, 14)
        Me.lbPotDesde.TabIndex = 2
        Me.lbPotDesde.Text = "Desde"
        Me.lbPotDesde.Visible = False
        '
        'rbPot
        '
        Me.rbPot.AutoSize = True
        Me.rbPot.Location = New System.Drawing.Point(80, 32)
        Me.rbPot.Name = "rbPot"
        Me.rbPot.Size = New System.Drawing.Size(75, 18)
        Me.rbPot.TabIndex = 1
        Me.rbPot.Text = "Potencia."
        Me.rbPot.UseVisualStyleBackColor = True
        '
        'rbTipo
        '
        Me.rbTipo.AutoSize = True
        Me.rbTipo.Checked = True
        Me.rbTipo.Location = New System.Drawing.Point(22, 32)
        Me.rbTipo.Name = "rbTipo"
        Me.rbTipo.Size = New System.Drawing.Size(52, 18)
        Me.rbTipo.TabIndex = 0
        Me.rbTipo.TabStop = True
        Me.rbTipo.Text = "Tipo."
        Me.rbTipo.UseVisualStyleBackColor = True
        '
        'GridClientes
        '
        Me.GridClientes.AllowColMove = False
        Me.GridClientes.AllowColSelect = False
        Me.GridClientes.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridClientes.AllowSort = False
        Me.GridClientes.AllowUpdate = False
        Me.GridClientes.AlternatingRows = True
        Me.GridClientes.CaptionHeight = 19
        Me.GridClientes.ColumnHeaders = False
        Me.GridClientes.EmptyRows = True
        Me.GridClientes.ExtendRightColumn = True
        Me.GridClientes.Images.Add(CType(resources.GetObject("GridClientes.Images"), System.Drawing.Image))
        Me.GridClientes.Location = New System.Drawing.Point(450, 620)
        Me.GridClientes.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridClientes.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridClientes.Name = "GridClientes"
        Me.GridClientes.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridClientes.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridClientes.PreviewInfo.ZoomFactor = 75.0R
        Me.GridClientes.PrintInfo.PageSettings = CType(resources.GetObject("GridClientes.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridClientes.PropBag = resources.GetString("GridClientes.PropBag")
        Me.GridClientes.RecordSelectors = False
        Me.GridClientes.RowHeight = 17
        Me.GridClientes.Size = New System.Drawing.Size(546, 98)
        Me.GridClientes.TabIndex = 174
        Me.GridClientes.Text = "C1TrueDBGrid1"
        Me.GridClientes.Visible = False
        '
        'gridBusquedas
        '
        Me.gridBusquedas.AllowColMove = False
        Me.gridBusquedas.AllowColSelect = False
        Me.gridBusquedas.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridBusquedas.AllowSort = False
        Me.gridBusquedas.AllowUpdate = False
        Me.gridBusquedas.AlternatingRows = True
        Me.gridBusquedas.CaptionHeight = 19
        Me.gridBusquedas.ColumnHeaders = False
        Me.gridBusquedas.EmptyRows = True
        Me.gridBusquedas.ExtendRightColumn = True
        Me.gridBusquedas.Images.Add(CType(resources.GetObject("gridBusquedas.Images"), System.Drawing.Image))
        Me.gridBusquedas.Location = New System.Drawing.Point(12, 620)
        Me.gridBusquedas.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBusquedas.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridBusquedas.Name = "gridBusquedas"
        Me.gridBusquedas.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBusquedas.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBusquedas.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBusquedas.PrintInfo.PageSettings = CType(resources.GetObject("gridBusquedas.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBusquedas.PropBag = resources.GetString("gridBusquedas.PropBag")
        Me.gridBusquedas.RecordSelectors = False
        Me.gridBusquedas.RowHeight = 17
        Me.gridBusquedas.Size = New System.Drawing.Size(333, 98)
        Me.gridBusquedas.TabIndex = 170
        Me.gridBusquedas.Text = "C1TrueDBGrid1"
        Me.gridBusquedas.Visible = False
        '
        'gridDatos
        '
        Me.gridDatos.AllowColMove = False
        Me.gridDatos.AllowColSelect = False
        Me.gridDatos.AllowFilter = False
        Me.gridDatos.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridDatos.AllowSort = False
        Me.gridDatos.AllowUpdate = False
        Me.gridDatos.AllowUpdateOnBlur = False
        Me.gridDatos.AlternatingRows = True
        Me.gridDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.CaptionHeight = 19
        Me.gridDatos.EmptyRows = True
        Me.gridDatos.FetchRowStyles = True
        Me.gridDatos.Images.Add(CType(resources.GetObject("gridDatos.Images"), System.Drawing.Image))
        Me.gridDatos.LinesPerRow = 1
        Me.gridDatos.Location = New System.Drawing.Point(12, 311)
        Me.gridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedRowBorder
        Me.gridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatos.PrintInfo.PageSettings = CType(resources.GetObject("gridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatos.PropBag = resources.GetString("gridDatos.PropBag")
        Me.gridDatos.RowHeight = 17
        Me.gridDatos.Size = New System.Drawing.Size(984, 395)
        Me.gridDatos.TabIndex = 129
        Me.gridDatos.Text = "C1TrueDBGrid1"
        '
        'pnlProceso
        '
        Me.pnlProceso.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProceso.Controls.Add(Me.Label16)
        Me.pnlProceso.Controls.Add(Me.Label15)
        Me.pnlProceso.Location = New System.Drawing.Point(323, 313)
        Me.pnlProceso.Name = "pnlProceso"
        Me.pnlProceso.Size = New System.Drawing.Size(363, 139)
        Me.pnlProceso.TabIndex = 178
        Me.pnlProceso.Visible = False
        '
        'Label16
        '
        Me.Label16.Image = CType(resources.GetObject("Label16.Image"), System.Drawing.Image)
        Me.Label16.Location = New System.Drawing.Point(160, 60)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(45, 49)
        Me.Label16.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(38, 24)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(278, 14)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Realizando proceso. Puede tardar varios minutos"
        '
        'pbr
        '
        Me.pbr.Location = New System.Drawing.Point(12, 290)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(984, 17)
        Me.pbr.TabIndex = 179
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'panelCargando
        '
        Me.panelCargando.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelCargando.Controls.Add(Me.Label18)
        Me.panelCargando.Location = New System.Drawing.Point(311, 340)
        Me.panelCargando.Name = "panelCargando"
        Me.panelCargando.Size = New System.Drawing.Size(363, 70)
        Me.panelCargando.TabIndex = 180
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(113, 25)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(134, 19)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Cargando Datos"
        '
        'PanelComprobacion
        '
        Me.PanelComprobacion.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelComprobacion.BackColor = System.Drawing.Color.LightGray
        Me.PanelComprobacion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelComprobacion.Controls.Add(Me.pbrComprobar)
        Me.PanelComprobacion.Controls.Add(Me.Label20)
        Me.PanelComprobacion.Controls.Add(Me.btnOkComprobar)
        Me.PanelComprobacion.Controls.Add(Me.btnCancel)
        Me.PanelComprobacion.Controls.Add(Me.txtMesComprobar)
        Me.PanelComprobacion.Controls.Add(Me.txtAñoComprobar)
        Me.PanelComprobacion.Controls.Add(Me.Label19)
        Me.PanelComprobacion.Location = New System.Drawing.Point(3, 3)
        Me.PanelComprobacion.Name = "PanelComprobacion"
        Me.PanelComprobacion.Size = New System.Drawing.Size(302, 113)
        Me.PanelComprobacion.TabIndex = 181
        '
        'pbrComprobar
        '
        Me.pbrComprobar.Location = New System.Drawing.Point(1, 97)
        Me.pbrComprobar.Name = "pbrComprobar"
        Me.pbrComprobar.Size = New System.Drawing.Size(298, 13)
        Me.pbrComprobar.TabIndex = 135
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(7, 7)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(287, 32)
        Me.Label20.TabIndex = 134
        Me.Label20.Text = "Comprobación de Periodos Facturados de Clientes Telegestionados"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOkComprobar
        '
        Me.btnOkComprobar.Image = CType(resources.GetObject("btnOkComprobar.Image"), System.Drawing.Image)
        Me.btnOkComprobar.Location = New System.Drawing.Point(253, 72)
        Me.btnOkComprobar.Name = "btnOkComprobar"
        Me.btnOkComprobar.Size = New System.Drawing.Size(22, 22)
        Me.btnOkComprobar.TabIndex = 133
        Me.btnOkComprobar.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(275, 72)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(22, 22)
        Me.btnCancel.TabIndex = 132
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtMesComprobar
        '
        Me.txtMesComprobar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMesComprobar.Location = New System.Drawing.Point(262, 45)
        Me.txtMesComprobar.Name = "txtMesComprobar"
        Me.txtMesComprobar.Size = New System.Drawing.Size(26, 20)
        Me.txtMesComprobar.TabIndex = 2
        Me.txtMesComprobar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtAñoComprobar
        '
        Me.txtAñoComprobar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAñoComprobar.Location = New System.Drawing.Point(226, 45)
        Me.txtAñoComprobar.Name = "txtAñoComprobar"
        Me.txtAñoComprobar.Size = New System.Drawing.Size(35, 20)
        Me.txtAñoComprobar.TabIndex = 1
        Me.txtAñoComprobar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(21, 49)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(199, 14)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Seleccione el periodo a comprobar"
        '
        'PanelComprobacionExt
        '
        Me.PanelComprobacionExt.BackColor = System.Drawing.Color.DimGray
        Me.PanelComprobacionExt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelComprobacionExt.Controls.Add(Me.PanelComprobacion)
        Me.PanelComprobacionExt.Location = New System.Drawing.Point(349, 312)
        Me.PanelComprobacionExt.Name = "PanelComprobacionExt"
        Me.PanelComprobacionExt.Size = New System.Drawing.Size(310, 121)
        Me.PanelComprobacionExt.TabIndex = 182
        Me.PanelComprobacionExt.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblPeriodoComprobado, Me.lblAñoComprobado, Me.lblNumReg})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 711)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1008, 22)
        Me.StatusStrip1.TabIndex = 183
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblPeriodoComprobado
        '
        Me.lblPeriodoComprobado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeriodoComprobado.Name = "lblPeriodoComprobado"
        Me.lblPeriodoComprobado.Size = New System.Drawing.Size(0, 17)
        '
        'lblAñoComprobado
        '
        Me.lblAñoComprobado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAñoComprobado.Name = "lblAñoComprobado"
        Me.lblAñoComprobado.Size = New System.Drawing.Size(0, 17)
        '
        'lblNumReg
        '
        Me.lblNumReg.Name = "lblNumReg"
        Me.lblNumReg.Size = New System.Drawing.Size(64, 17)
        Me.lblNumReg.Text = "0 Registros"
        '
        'pnlFicherosCNMC
        '
        Me.pnlFicherosCNMC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFicherosCNMC.Controls.Add(Me.chkControlar)
        Me.pnlFicherosCNMC.Controls.Add(Me.lblFechaAlta)
        Me.pnlFicherosCNMC.Controls.Add(Me.cmbFechaAlta)
        Me.pnlFicherosCNMC.Controls.Add(Me.cbTrimestre)
        Me.pnlFicherosCNMC.Controls.Add(Me.txtAnio)
        Me.pnlFicherosCNMC.Controls.Add(Me.lbTrimestre)
        Me.pnlFicherosCNMC.Controls.Add(Me.lbAnio)
        Me.pnlFicherosCNMC.Controls.Add(Me.btnGenerarFicheroCNMC)
        Me.pnlFicherosCNMC.Controls.Add(Me.rbInformeCurvas)
        Me.pnlFicherosCNMC.Controls.Add(Me.rbInventarioCNMC)
        Me.pnlFicherosCNMC.Controls.Add(Me.lbFicherosCNMC)
        Me.pnlFicherosCNMC.Location = New System.Drawing.Point(309, 275)
        Me.pnlFicherosCNMC.Name = "pnlFicherosCNMC"
        Me.pnlFicherosCNMC.Size = New System.Drawing.Size(475, 213)
        Me.pnlFicherosCNMC.TabIndex = 184
        Me.pnlFicherosCNMC.Visible = False
        '
        'chkControlar
        '
        Me.chkControlar.AutoSize = True
        Me.chkControlar.Checked = True
        Me.chkControlar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkControlar.Location = New System.Drawing.Point(246, 106)
        Me.chkControlar.Name = "chkControlar"
        Me.chkControlar.Size = New System.Drawing.Size(214, 18)
        Me.chkControlar.TabIndex = 129
        Me.chkControlar.Text = "NUM_CCH_FACT <= NUM_CONT_INT"
        Me.ToolTip1.SetToolTip(Me.chkControlar, resources.GetString("chkControlar.ToolTip"))
        Me.chkControlar.UseVisualStyleBackColor = True
        '
        'lblFechaAlta
        '
        Me.lblFechaAlta.AutoSize = True
        Me.lblFechaAlta.Location = New System.Drawing.Point(29, 135)
        Me.lblFechaAlta.Name = "lblFechaAlta"
        Me.lblFechaAlta.Size = New System.Drawing.Size(87, 14)
        Me.lblFechaAlta.TabIndex = 128
        Me.lblFechaAlta.Text = "Fechas de Alta"
        Me.lblFechaAlta.Visible = False
        '
        'cmbFechaAlta
        '
        Me.cmbFechaAlta.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFechaAlta.FormattingEnabled = True
        Me.cmbFechaAlta.Items.AddRange(New Object() {"Comercializadora", "Instalación"})
        Me.cmbFechaAlta.Location = New System.Drawing.Point(122, 132)
        Me.cmbFechaAlta.Name = "cmbFechaAlta"
        Me.cmbFechaAlta.Size = New System.Drawing.Size(119, 22)
        Me.cmbFechaAlta.TabIndex = 127
        Me.cmbFechaAlta.Visible = False
        '
        'cbTrimestre
        '
        Me.cbTrimestre.FormattingEnabled = True
        Me.cbTrimestre.Items.AddRange(New Object() {"", "1", "2", "3", "4"})
        Me.cbTrimestre.Location = New System.Drawing.Point(205, 104)
        Me.cbTrimestre.Name = "cbTrimestre"
        Me.cbTrimestre.Size = New System.Drawing.Size(34, 22)
        Me.cbTrimestre.TabIndex = 126
        Me.cbTrimestre.Visible = False
        '
        'txtAnio
        '
        Me.txtAnio.Location = New System.Drawing.Point(85, 105)
        Me.txtAnio.Name = "txtAnio"
        Me.txtAnio.Size = New System.Drawing.Size(43, 20)
        Me.txtAnio.TabIndex = 125
        Me.txtAnio.Visible = False
        '
        'lbTrimestre
        '
        Me.lbTrimestre.AutoSize = True
        Me.lbTrimestre.Location = New System.Drawing.Point(142, 107)
        Me.lbTrimestre.Name = "lbTrimestre"
        Me.lbTrimestre.Size = New System.Drawing.Size(57, 14)
        Me.lbTrimestre.TabIndex = 124
        Me.lbTrimestre.Text = "Trimeste"
        Me.lbTrimestre.Visible = False
        '
        'lbAnio
        '
        Me.lbAnio.AutoSize = True
        Me.lbAnio.Location = New System.Drawing.Point(49, 107)
        Me.lbAnio.Name = "lbAnio"
        Me.lbAnio.Size = New System.Drawing.Size(29, 14)
        Me.lbAnio.TabIndex = 123
        Me.lbAnio.Text = "Año"
        Me.lbAnio.Visible = False
        '
        'btnGenerarFicheroCNMC
        '
        Me.btnGenerarFicheroCNMC.Location = New System.Drawing.Point(6, 165)
        Me.btnGenerarFicheroCNMC.Name = "btnGenerarFicheroCNMC"
        Me.btnGenerarFicheroCNMC.Size = New System.Drawing.Size(457, 37)
        Me.btnGenerarFicheroCNMC.TabIndex = 126
        Me.btnGenerarFicheroCNMC.Text = "Generar"
        Me.btnGenerarFicheroCNMC.UseVisualStyleBackColor = True
        '
        'rbInformeCurvas
        '
        Me.rbInformeCurvas.AutoSize = True
        Me.rbInformeCurvas.Location = New System.Drawing.Point(30, 84)
        Me.rbInformeCurvas.Name = "rbInformeCurvas"
        Me.rbInformeCurvas.Size = New System.Drawing.Size(184, 18)
        Me.rbInformeCurvas.TabIndex = 121
        Me.rbInformeCurvas.TabStop = True
        Me.rbInformeCurvas.Text = "Informe trimestral de curvas"
        Me.rbInformeCurvas.UseVisualStyleBackColor = True
        '
        'rbInventarioCNMC
        '
        Me.rbInventarioCNMC.AutoSize = True
        Me.rbInventarioCNMC.Location = New System.Drawing.Point(30, 55)
        Me.rbInventarioCNMC.Name = "rbInventarioCNMC"
        Me.rbInventarioCNMC.Size = New System.Drawing.Size(116, 18)
        Me.rbInventarioCNMC.TabIndex = 120
        Me.rbInventarioCNMC.TabStop = True
        Me.rbInventarioCNMC.Text = "Inventario CNMC"
        Me.rbInventarioCNMC.UseVisualStyleBackColor = True
        '
        'lbFicherosCNMC
        '
        Me.lbFicherosCNMC.AutoSize = True
        Me.lbFicherosCNMC.Location = New System.Drawing.Point(27, 22)
        Me.lbFicherosCNMC.Name = "lbFicherosCNMC"
        Me.lbFicherosCNMC.Size = New System.Drawing.Size(186, 14)
        Me.lbFicherosCNMC.TabIndex = 119
        Me.lbFicherosCNMC.Text = "Elija el tipo de fichero a generar: "
        '
        'pnlGeneraFicheros
        '
        Me.pnlGeneraFicheros.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlGeneraFicheros.Controls.Add(Me.lbRegistro)
        Me.pnlGeneraFicheros.Controls.Add(Me.lbGeneraFichero)
        Me.pnlGeneraFicheros.Location = New System.Drawing.Point(309, 302)
        Me.pnlGeneraFicheros.Name = "pnlGeneraFicheros"
        Me.pnlGeneraFicheros.Size = New System.Drawing.Size(390, 128)
        Me.pnlGeneraFicheros.TabIndex = 185
        Me.pnlGeneraFicheros.Visible = False
        '
        'lbRegistro
        '
        Me.lbRegistro.Location = New System.Drawing.Point(3, 54)
        Me.lbRegistro.Name = "lbRegistro"
        Me.lbRegistro.Size = New System.Drawing.Size(382, 54)
        Me.lbRegistro.TabIndex = 2
        Me.lbRegistro.Text = "Cargando datos..."
        Me.lbRegistro.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbGeneraFichero
        '
        Me.lbGeneraFichero.AutoSize = True
        Me.lbGeneraFichero.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbGeneraFichero.Location = New System.Drawing.Point(120, 24)
        Me.lbGeneraFichero.Name = "lbGeneraFichero"
        Me.lbGeneraFichero.Size = New System.Drawing.Size(151, 19)
        Me.lbGeneraFichero.TabIndex = 0
        Me.lbGeneraFichero.Text = "Generando fichero"
        '
        'ChkBaja3
        '
        Me.ChkBaja3.AutoSize = True
        Me.ChkBaja3.Location = New System.Drawing.Point(19, 82)
        Me.ChkBaja3.Name = "ChkBaja3"
        Me.ChkBaja3.Size = New System.Drawing.Size(190, 18)
        Me.ChkBaja3.TabIndex = 186
        Me.ChkBaja3.Text = "Mostrar clientes baja < 3 años"
        Me.ChkBaja3.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label21)
        Me.GroupBox6.Controls.Add(Me.cmbTipoPeriodo)
        Me.GroupBox6.Location = New System.Drawing.Point(714, 116)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(282, 44)
        Me.GroupBox6.TabIndex = 187
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Tipo de Periodicidad"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(18, 21)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(88, 14)
        Me.Label21.TabIndex = 32
        Me.Label21.Text = "Incluir clientes"
        '
        'cmbTipoPeriodo
        '
        Me.cmbTipoPeriodo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoPeriodo.FormattingEnabled = True
        Me.cmbTipoPeriodo.Items.AddRange(New Object() {"Todos", "BIM", "MES"})
        Me.cmbTipoPeriodo.Location = New System.Drawing.Point(150, 15)
        Me.cmbTipoPeriodo.Name = "cmbTipoPeriodo"
        Me.cmbTipoPeriodo.Size = New System.Drawing.Size(93, 22)
        Me.cmbTipoPeriodo.TabIndex = 1
        '
        'frmGenerarD1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 733)
        Me.Controls.Add(Me.pnlXML)
        Me.Controls.Add(Me.pnlFicherosCNMC)
        Me.Controls.Add(Me.pnlGeneraFicheros)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.pnlProceso)
        Me.Controls.Add(Me.ChkBaja3)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PanelComprobacionExt)
        Me.Controls.Add(Me.pnlWord)
        Me.Controls.Add(Me.pnlImportarExcel)
        Me.Controls.Add(Me.gridBusquedas)
        Me.Controls.Add(Me.GridClientes)
        Me.Controls.Add(Me.pbr)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.panelCargando)
        Me.Controls.Add(Me.GroupBox5)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1024, 726)
        Me.Name = "frmGenerarD1"
        Me.Text = "Generación y Tratamiento de los Ficheros D1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.pnlXML.ResumeLayout(False)
        Me.pnlXML.PerformLayout()
        Me.gbPerMensual.ResumeLayout(False)
        Me.gbPerMensual.PerformLayout()
        Me.pnlWord.ResumeLayout(False)
        Me.pnlWord.PerformLayout()
        Me.pnlImportarExcel.ResumeLayout(False)
        Me.pnlImportarExcel.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.GridClientes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridBusquedas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProceso.ResumeLayout(False)
        Me.pnlProceso.PerformLayout()
        Me.panelCargando.ResumeLayout(False)
        Me.panelCargando.PerformLayout()
        Me.PanelComprobacion.ResumeLayout(False)
        Me.PanelComprobacion.PerformLayout()
        Me.PanelComprobacionExt.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnlFicherosCNMC.ResumeLayout(False)
        Me.pnlFicherosCNMC.PerformLayout()
        Me.pnlGeneraFicheros.ResumeLayout(False)
        Me.pnlGeneraFicheros.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
