Partial Class frmControlFactuTelsaNor
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmControlFactuTelsaNor))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.optSin = New System.Windows.Forms.RadioButton()
        Me.optCon = New System.Windows.Forms.RadioButton()
        Me.PanelInformacion = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblProgreso = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pbr = New System.Windows.Forms.ProgressBar()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ordenFechaFactura = New System.Windows.Forms.RadioButton()
        Me.ordenFactura = New System.Windows.Forms.RadioButton()
        Me.ordenCliente = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.filtroEnviadas = New System.Windows.Forms.RadioButton()
        Me.filtroPendientes = New System.Windows.Forms.RadioButton()
        Me.filtroTodas = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbFacturaEAuto = New System.Windows.Forms.RadioButton()
        Me.rbFacturaEMan = New System.Windows.Forms.RadioButton()
        Me.filtroWeb = New System.Windows.Forms.RadioButton()
        Me.filtroEmail = New System.Windows.Forms.RadioButton()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Primero = New System.Windows.Forms.ToolStripButton()
        Me.Anterior = New System.Windows.Forms.ToolStripButton()
        Me.Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Convertir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Enviar = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConfigurarModo2 = New System.Windows.Forms.ToolStripButton()
        Me.btnLog = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnFacturaE = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnExcel = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.PanelEnvio = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pbrEnvio = New System.Windows.Forms.ProgressBar()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.btnMarcar = New System.Windows.Forms.Button()
        Me.rbNOenviado = New System.Windows.Forms.RadioButton()
        Me.rbEnviado = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtCCO = New System.Windows.Forms.TextBox()
        Me.txtAsunto = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFirma = New System.Windows.Forms.RichTextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbEspecial = New System.Windows.Forms.RadioButton()
        Me.rbNormal = New System.Windows.Forms.RadioButton()
        Me.PanelCuentaCorreo = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.chkSSL = New System.Windows.Forms.CheckBox()
        Me.txtPuertoSMTP = New System.Windows.Forms.TextBox()
        Me.btnCancelMAIL = New System.Windows.Forms.Button()
        Me.btnOKMail = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtSMTP = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtUsuario = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNombreMostrar = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtDireccion = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.gbFechas = New System.Windows.Forms.GroupBox()
        Me.txtFechaHasta = New System.Windows.Forms.TextBox()
        Me.dtpFechaHasta = New System.Windows.Forms.DateTimePicker()
        Me.txtFechaDesde = New System.Windows.Forms.TextBox()
        Me.dtpFechaDesde = New System.Windows.Forms.DateTimePicker()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.btnBuscarClienteHasta3 = New System.Windows.Forms.Button()
        Me.btnBuscarClienteHasta2 = New System.Windows.Forms.Button()
        Me.btnBuscarClienteHasta1 = New System.Windows.Forms.Button()
        Me.btnBuscarClienteDesde3 = New System.Windows.Forms.Button()
        Me.btnBuscarClienteDesde2 = New System.Windows.Forms.Button()
        Me.btnBuscarClienteDesde1 = New System.Windows.Forms.Button()
        Me.txtNomHastaCliente = New System.Windows.Forms.TextBox()
        Me.txtNomDesdeCliente = New System.Windows.Forms.TextBox()
        Me.txtHastaCliente = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtDesdeCliente = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.gridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gbXML = New System.Windows.Forms.GroupBox()
        Me.rbASCII = New System.Windows.Forms.RadioButton()
        Me.rbUTF8 = New System.Windows.Forms.RadioButton()
        Me.GroupBox4.SuspendLayout()
        Me.PanelInformacion.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelEnvio.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.PanelCuentaCorreo.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.gbFechas.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbXML.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optSin)
        Me.GroupBox4.Controls.Add(Me.optCon)
        Me.GroupBox4.Location = New System.Drawing.Point(742, 93)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(126, 55)
        Me.GroupBox4.TabIndex = 131
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Código de Barras"
        '
        'optSin
        '
        Me.optSin.Checked = True
        Me.optSin.Location = New System.Drawing.Point(66, 22)
        Me.optSin.Name = "optSin"
        Me.optSin.Size = New System.Drawing.Size(54, 18)
        Me.optSin.TabIndex = 1
        Me.optSin.TabStop = True
        Me.optSin.Text = "NO"
        Me.optSin.UseVisualStyleBackColor = True
        '
        'optCon
        '
        Me.optCon.Location = New System.Drawing.Point(22, 22)
        Me.optCon.Name = "optCon"
        Me.optCon.Size = New System.Drawing.Size(45, 18)
        Me.optCon.TabIndex = 0
        Me.optCon.Text = "SÍ"
        Me.optCon.UseVisualStyleBackColor = True
        '
        'PanelInformacion
        '
        Me.PanelInformacion.BackColor = System.Drawing.Color.Navy
        Me.PanelInformacion.Controls.Add(Me.Panel2)
        Me.PanelInformacion.Location = New System.Drawing.Point(356, 262)
        Me.PanelInformacion.Name = "PanelInformacion"
        Me.PanelInformacion.Size = New System.Drawing.Size(377, 105)
        Me.PanelInformacion.TabIndex = 130
        Me.PanelInformacion.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.LemonChiffon
        Me.Panel2.Controls.Add(Me.lblProgreso)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.pbr)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(371, 99)
        Me.Panel2.TabIndex = 0
        '
        'lblProgreso
        '
        Me.lblProgreso.Location = New System.Drawing.Point(4, 65)
        Me.lblProgreso.Name = "lblProgreso"
        Me.lblProgreso.Size = New System.Drawing.Size(362, 15)
        Me.lblProgreso.TabIndex = 119
        Me.lblProgreso.Text = "Cargando Plantilla de Factura"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(96, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(187, 29)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "Creando PDF'S"
        '
        'pbr
        '
        Me.pbr.Location = New System.Drawing.Point(3, 84)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(363, 11)
        Me.pbr.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ordenFechaFactura)
        Me.GroupBox3.Controls.Add(Me.ordenFactura)
        Me.GroupBox3.Controls.Add(Me.ordenCliente)
        Me.GroupBox3.Location = New System.Drawing.Point(874, 93)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(264, 55)
        Me.GroupBox3.TabIndex = 129
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Ordenar"
        '
        'ordenFechaFactura
        '
        Me.ordenFechaFactura.Checked = True
        Me.ordenFechaFactura.Location = New System.Drawing.Point(156, 22)
        Me.ordenFechaFactura.Name = "ordenFechaFactura"
        Me.ordenFechaFactura.Size = New System.Drawing.Size(104, 18)
        Me.ordenFechaFactura.TabIndex = 2
        Me.ordenFechaFactura.TabStop = True
        Me.ordenFechaFactura.Text = "Fecha Factura"
        Me.ordenFechaFactura.UseVisualStyleBackColor = True
        '
        'ordenFactura
        '
        Me.ordenFactura.Location = New System.Drawing.Point(87, 22)
        Me.ordenFactura.Name = "ordenFactura"
        Me.ordenFactura.Size = New System.Drawing.Size(80, 18)
        Me.ordenFactura.TabIndex = 3
        Me.ordenFactura.Text = "Factura"
        Me.ordenFactura.UseVisualStyleBackColor = True
        '
        'ordenCliente
        '
        Me.ordenCliente.Location = New System.Drawing.Point(19, 22)
        Me.ordenCliente.Name = "ordenCliente"
        Me.ordenCliente.Size = New System.Drawing.Size(76, 18)
        Me.ordenCliente.TabIndex = 1
        Me.ordenCliente.Text = "Cliente"
        Me.ordenCliente.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.filtroEnviadas)
        Me.GroupBox2.Controls.Add(Me.filtroPendientes)
        Me.GroupBox2.Controls.Add(Me.filtroTodas)
        Me.GroupBox2.Location = New System.Drawing.Point(478, 93)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(258, 55)
        Me.GroupBox2.TabIndex = 128
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Filtro"
        '
        'filtroEnviadas
        '
        Me.filtroEnviadas.Location = New System.Drawing.Point(81, 22)
        Me.filtroEnviadas.Name = "filtroEnviadas"
        Me.filtroEnviadas.Size = New System.Drawing.Size(78, 18)
        Me.filtroEnviadas.TabIndex = 3
        Me.filtroEnviadas.Text = "Enviadas"
        Me.filtroEnviadas.UseVisualStyleBackColor = True
        '
        'filtroPendientes
        '
        Me.filtroPendientes.Checked = True
        Me.filtroPendientes.Location = New System.Drawing.Point(162, 22)
        Me.filtroPendientes.Name = "filtroPendientes"
        Me.filtroPendientes.Size = New System.Drawing.Size(90, 18)
        Me.filtroPendientes.TabIndex = 2
        Me.filtroPendientes.TabStop = True
        Me.filtroPendientes.Text = "Pendientes"
        Me.filtroPendientes.UseVisualStyleBackColor = True
        '
        'filtroTodas
        '
        Me.filtroTodas.Location = New System.Drawing.Point(19, 22)
        Me.filtroTodas.Name = "filtroTodas"
        Me.filtroTodas.Size = New System.Drawing.Size(73, 18)
        Me.filtroTodas.TabIndex = 1
        Me.filtroTodas.Text = "Todas"
        Me.filtroTodas.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbFacturaEAuto)
        Me.GroupBox1.Controls.Add(Me.rbFacturaEMan)
        Me.GroupBox1.Controls.Add(Me.filtroWeb)
        Me.GroupBox1.Controls.Add(Me.filtroEmail)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(452, 55)
        Me.GroupBox1.TabIndex = 127
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "E-Mail / Web /Factura-e"
        '
        'rbFacturaEAuto
        '
        Me.rbFacturaEAuto.AutoSize = True
        Me.rbFacturaEAuto.Location = New System.Drawing.Point(276, 22)
        Me.rbFacturaEAuto.Name = "rbFacturaEAuto"
        Me.rbFacturaEAuto.Size = New System.Drawing.Size(176, 20)
        Me.rbFacturaEAuto.TabIndex = 3
        Me.rbFacturaEAuto.TabStop = True
        Me.rbFacturaEAuto.Text = "Factura-e Automática"
        Me.rbFacturaEAuto.UseVisualStyleBackColor = True
        '
        'rbFacturaEMan
        '
        Me.rbFacturaEMan.AutoSize = True
        Me.rbFacturaEMan.Location = New System.Drawing.Point(148, 22)
        Me.rbFacturaEMan.Name = "rbFacturaEMan"
        Me.rbFacturaEMan.Size = New System.Drawing.Size(151, 20)
        Me.rbFacturaEMan.TabIndex = 2
        Me.rbFacturaEMan.TabStop = True
        Me.rbFacturaEMan.Text = "Factura-e Manual"
        Me.rbFacturaEMan.UseVisualStyleBackColor = True
        '
        'filtroWeb
        '
        Me.filtroWeb.Location = New System.Drawing.Point(91, 22)
        Me.filtroWeb.Name = "filtroWeb"
        Me.filtroWeb.Size = New System.Drawing.Size(63, 18)
        Me.filtroWeb.TabIndex = 1
        Me.filtroWeb.Text = "Web"
        Me.filtroWeb.UseVisualStyleBackColor = True
        '
        'filtroEmail
        '
        Me.filtroEmail.Checked = True
        Me.filtroEmail.Location = New System.Drawing.Point(20, 22)
        Me.filtroEmail.Name = "filtroEmail"
        Me.filtroEmail.Size = New System.Drawing.Size(70, 18)
        Me.filtroEmail.TabIndex = 0
        Me.filtroEmail.TabStop = True
        Me.filtroEmail.Text = "E-Mail"
        Me.filtroEmail.UseVisualStyleBackColor = True
        '
        'ToolBar
        '
        Me.ToolBar.BackColor = System.Drawing.Color.Gainsboro
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator1, Me.Convertir, Me.ToolStripSeparator2, Me.Enviar, Me.Salir, Me.ToolStripSeparator4, Me.ConfigurarModo2, Me.btnLog, Me.ToolStripSeparator3, Me.btnFacturaE, Me.ToolStripSeparator5, Me.btnExcel})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1237, 39)
        Me.ToolBar.TabIndex = 126
        '
        'Primero
        '
        Me.Primero.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Primero.Image = CType(resources.GetObject("Primero.Image"), System.Drawing.Image)
        Me.Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Primero.Name = "Primero"
        Me.Primero.Size = New System.Drawing.Size(36, 36)
        Me.Primero.Text = "ToolStripButton1"
        Me.Primero.ToolTipText = "Ir al primer registro"
        '
        'Anterior
        '
        Me.Anterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Anterior.Image = CType(resources.GetObject("Anterior.Image"), System.Drawing.Image)
        Me.Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Anterior.Name = "Anterior"
        Me.Anterior.Size = New System.Drawing.Size(36, 36)
        Me.Anterior.Text = "ToolStripButton2"
        Me.Anterior.ToolTipText = "Ir al registro anterior"
        '
        'Siguiente
        '
        Me.Siguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Siguiente.Image = CType(resources.GetObject("Siguiente.Image"), System.Drawing.Image)
        Me.Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Siguiente.Name = "Siguiente"
        Me.Siguiente.Size = New System.Drawing.Size(36, 36)
        Me.Siguiente.Text = "ToolStripButton3"
        Me.Siguiente.ToolTipText = "Ir al siguiente registro"
        '
        'Ultimo
        '
        Me.Ultimo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Ultimo.Image = CType(resources.GetObject("Ultimo.Image"), System.Drawing.Image)
        Me.Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Ultimo.Name = "Ultimo"
        Me.Ultimo.Size = New System.Drawing.Size(36, 36)
        Me.Ultimo.Text = "ToolStripButton4"
        Me.Ultimo.ToolTipText = "Ir al último registro"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'Convertir
        '
        Me.Convertir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Convertir.Image = CType(resources.GetObject("Convertir.Image"), System.Drawing.Image)
        Me.Convertir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Convertir.Name = "Convertir"
        Me.Convertir.Size = New System.Drawing.Size(36, 36)
        Me.Convertir.Text = "ToolStripButton5"
        Me.Convertir.ToolTipText = "Generar PDFs"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'Enviar
        '
        Me.Enviar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Enviar.Image = CType(resources.GetObject("Enviar.Image"), System.Drawing.Image)
        Me.Enviar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Enviar.Name = "Enviar"
        Me.Enviar.Size = New System.Drawing.Size(36, 36)
        Me.Enviar.Text = "ToolStripButton6"
        Me.Enviar.ToolTipText = "Enviar Facturas"
        '
        'Salir
        '
        Me.Salir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Salir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Salir.Image = CType(resources.GetObject("Salir.Image"), System.Drawing.Image)
        Me.Salir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Salir.Name = "Salir"
        Me.Salir.Size = New System.Drawing.Size(36, 36)
        Me.Salir.Text = "ToolStripButton11"
        Me.Salir.ToolTipText = "Salir"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        '
        'ConfigurarModo2
        '
        Me.ConfigurarModo2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ConfigurarModo2.Image = CType(resources.GetObject("ConfigurarModo2.Image"), System.Drawing.Image)
        Me.ConfigurarModo2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ConfigurarModo2.Name = "ConfigurarModo2"
        Me.ConfigurarModo2.Size = New System.Drawing.Size(36, 36)
        Me.ConfigurarModo2.Text = "Configuración Cuenta Origen"
        '
        'btnLog
        '
        Me.btnLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLog.Image = CType(resources.GetObject("btnLog.Image"), System.Drawing.Image)
        Me.btnLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLog.Name = "btnLog"
        Me.btnLog.Size = New System.Drawing.Size(36, 36)
        Me.btnLog.Text = "Visualizar Log de Envíos"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
        '
        'btnFacturaE
        '
        Me.btnFacturaE.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFacturaE.Image = CType(resources.GetObject("btnFacturaE.Image"), System.Drawing.Image)
        Me.btnFacturaE.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFacturaE.Name = "btnFacturaE"
        Me.btnFacturaE.Size = New System.Drawing.Size(36, 36)
        Me.btnFacturaE.Text = "Factura-e"
        Me.btnFacturaE.ToolTipText = "Exportar Factura-e"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 39)
        '
        'btnExcel
        '
        Me.btnExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnExcel.Image = CType(resources.GetObject("btnExcel.Image"), System.Drawing.Image)
        Me.btnExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(36, 36)
        Me.btnExcel.Text = "Exportar Listado a Excel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(551, 29)
        Me.Label1.TabIndex = 125
        Me.Label1.Text = "Control de Facturas vía Web / Email / Factura-e"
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
        Me.gridDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gridDatos.CaptionHeight = 19
        Me.gridDatos.EmptyRows = True
        Me.gridDatos.ExtendRightColumn = True
        Me.gridDatos.Images.Add(CType(resources.GetObject("gridDatos.Images"), System.Drawing.Image))
        Me.gridDatos.Images.Add(CType(resources.GetObject("gridDatos.Images1"), System.Drawing.Image))
        Me.gridDatos.Location = New System.Drawing.Point(19, 247)
        Me.gridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatos.PrintInfo.PageSettings = CType(resources.GetObject("gridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatos.PropBag = resources.GetString("gridDatos.PropBag")
        Me.gridDatos.RowHeight = 17
        Me.gridDatos.Size = New System.Drawing.Size(1200, 547)
        Me.gridDatos.TabIndex = 132
        Me.gridDatos.Text = "C1TrueDBGrid1"
        '
        'PanelEnvio
        '
        Me.PanelEnvio.BackColor = System.Drawing.Color.Navy
        Me.PanelEnvio.Controls.Add(Me.Panel3)
        Me.PanelEnvio.Location = New System.Drawing.Point(356, 262)
        Me.PanelEnvio.Name = "PanelEnvio"
        Me.PanelEnvio.Size = New System.Drawing.Size(377, 88)
        Me.PanelEnvio.TabIndex = 133
        Me.PanelEnvio.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.Color.LemonChiffon
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.pbrEnvio)
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(371, 82)
        Me.Panel3.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(100, 17)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(214, 29)
        Me.Label3.TabIndex = 118
        Me.Label3.Text = "Enviando E-Mails"
        '
        'pbrEnvio
        '
        Me.pbrEnvio.Location = New System.Drawing.Point(3, 65)
        Me.pbrEnvio.Name = "pbrEnvio"
        Me.pbrEnvio.Size = New System.Drawing.Size(363, 11)
        Me.pbrEnvio.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.btnMarcar)
        Me.GroupBox5.Controls.Add(Me.rbNOenviado)
        Me.GroupBox5.Controls.Add(Me.rbEnviado)
        Me.GroupBox5.Location = New System.Drawing.Point(712, 42)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(230, 45)
        Me.GroupBox5.TabIndex = 134
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Marcar Como"
        '
        'btnMarcar
        '
        Me.btnMarcar.Image = CType(resources.GetObject("btnMarcar.Image"), System.Drawing.Image)
        Me.btnMarcar.Location = New System.Drawing.Point(193, 15)
        Me.btnMarcar.Name = "btnMarcar"
        Me.btnMarcar.Size = New System.Drawing.Size(22, 22)
        Me.btnMarcar.TabIndex = 30
        Me.btnMarcar.UseVisualStyleBackColor = True
        '
        'rbNOenviado
        '
        Me.rbNOenviado.Location = New System.Drawing.Point(99, 18)
        Me.rbNOenviado.Name = "rbNOenviado"
        Me.rbNOenviado.Size = New System.Drawing.Size(87, 18)
        Me.rbNOenviado.TabIndex = 2
        Me.rbNOenviado.Text = "No Enviado"
        Me.rbNOenviado.UseVisualStyleBackColor = True
        '
        'rbEnviado
        '
        Me.rbEnviado.Checked = True
        Me.rbEnviado.Location = New System.Drawing.Point(23, 18)
        Me.rbEnviado.Name = "rbEnviado"
        Me.rbEnviado.Size = New System.Drawing.Size(70, 18)
        Me.rbEnviado.TabIndex = 1
        Me.rbEnviado.TabStop = True
        Me.rbEnviado.Text = "Enviado"
        Me.rbEnviado.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(373, 57)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 16)
        Me.Label7.TabIndex = 130
        Me.Label7.Text = "CCO"
        '
        'txtCCO
        '
        Me.txtCCO.Location = New System.Drawing.Point(410, 54)
        Me.txtCCO.MaxLength = 100
        Me.txtCCO.Name = "txtCCO"
        Me.txtCCO.Size = New System.Drawing.Size(221, 23)
        Me.txtCCO.TabIndex = 129
        '
        'txtAsunto
        '
        Me.txtAsunto.Location = New System.Drawing.Point(140, 180)
        Me.txtAsunto.MaxLength = 100
        Me.txtAsunto.Name = "txtAsunto"
        Me.txtAsunto.Size = New System.Drawing.Size(395, 23)
        Me.txtAsunto.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 183)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 16)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Asunto"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 209)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Firma"
        '
        'txtFirma
        '
        Me.txtFirma.Location = New System.Drawing.Point(140, 206)
        Me.txtFirma.MaxLength = 4000
        Me.txtFirma.Name = "txtFirma"
        Me.txtFirma.Size = New System.Drawing.Size(651, 168)
        Me.txtFirma.TabIndex = 0
        Me.txtFirma.Text = ""
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbEspecial)
        Me.GroupBox6.Controls.Add(Me.rbNormal)
        Me.GroupBox6.Location = New System.Drawing.Point(480, 42)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(226, 45)
        Me.GroupBox6.TabIndex = 136
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Modelo Factura"
        '
        'rbEspecial
        '
        Me.rbEspecial.Location = New System.Drawing.Point(89, 18)
        Me.rbEspecial.Name = "rbEspecial"
        Me.rbEspecial.Size = New System.Drawing.Size(135, 18)
        Me.rbEspecial.TabIndex = 1
        Me.rbEspecial.Text = "Especial Web / Email"
        Me.rbEspecial.UseVisualStyleBackColor = True
        '
        'rbNormal
        '
        Me.rbNormal.Checked = True
        Me.rbNormal.Location = New System.Drawing.Point(20, 18)
        Me.rbNormal.Name = "rbNormal"
        Me.rbNormal.Size = New System.Drawing.Size(70, 18)
        Me.rbNormal.TabIndex = 0
        Me.rbNormal.TabStop = True
        Me.rbNormal.Text = "Normal"
        Me.rbNormal.UseVisualStyleBackColor = True
        '
        'PanelCuentaCorreo
        '
        Me.PanelCuentaCorreo.BackColor = System.Drawing.Color.Navy
        Me.PanelCuentaCorreo.Controls.Add(Me.Panel5)
        Me.PanelCuentaCorreo.Location = New System.Drawing.Point(141, 587)
        Me.PanelCuentaCorreo.Name = "PanelCuentaCorreo"
        Me.PanelCuentaCorreo.Size = New System.Drawing.Size(810, 414)
        Me.PanelCuentaCorreo.TabIndex = 138
        Me.PanelCuentaCorreo.Visible = False
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel5.BackColor = System.Drawing.Color.Lavender
        Me.Panel5.Controls.Add(Me.chkSSL)
        Me.Panel5.Controls.Add(Me.txtFirma)
        Me.Panel5.Controls.Add(Me.txtPuertoSMTP)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.btnCancelMAIL)
        Me.Panel5.Controls.Add(Me.txtCCO)
        Me.Panel5.Controls.Add(Me.btnOKMail)
        Me.Panel5.Controls.Add(Me.Label13)
        Me.Panel5.Controls.Add(Me.txtAsunto)
        Me.Panel5.Controls.Add(Me.txtSMTP)
        Me.Panel5.Controls.Add(Me.Label5)
        Me.Panel5.Controls.Add(Me.Label11)
        Me.Panel5.Controls.Add(Me.txtPassword)
        Me.Panel5.Controls.Add(Me.Label12)
        Me.Panel5.Controls.Add(Me.txtUsuario)
        Me.Panel5.Controls.Add(Me.Label10)
        Me.Panel5.Controls.Add(Me.txtNombreMostrar)
        Me.Panel5.Controls.Add(Me.Label8)
        Me.Panel5.Controls.Add(Me.txtDireccion)
        Me.Panel5.Controls.Add(Me.Label9)
        Me.Panel5.Location = New System.Drawing.Point(4, 4)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(802, 406)
        Me.Panel5.TabIndex = 2
        '
        'chkSSL
        '
        Me.chkSSL.AutoSize = True
        Me.chkSSL.Location = New System.Drawing.Point(410, 158)
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.Size = New System.Drawing.Size(56, 20)
        Me.chkSSL.TabIndex = 151
        Me.chkSSL.Text = "SSL"
        Me.chkSSL.UseVisualStyleBackColor = True
        '
        'txtPuertoSMTP
        '
        Me.txtPuertoSMTP.Location = New System.Drawing.Point(363, 156)
        Me.txtPuertoSMTP.MaxLength = 4
        Me.txtPuertoSMTP.Name = "txtPuertoSMTP"
        Me.txtPuertoSMTP.Size = New System.Drawing.Size(41, 23)
        Me.txtPuertoSMTP.TabIndex = 150
        Me.txtPuertoSMTP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnCancelMAIL
        '
        Me.btnCancelMAIL.Image = CType(resources.GetObject("btnCancelMAIL.Image"), System.Drawing.Image)
        Me.btnCancelMAIL.Location = New System.Drawing.Point(769, 378)
        Me.btnCancelMAIL.Name = "btnCancelMAIL"
        Me.btnCancelMAIL.Size = New System.Drawing.Size(22, 22)
        Me.btnCancelMAIL.TabIndex = 149
        Me.btnCancelMAIL.UseVisualStyleBackColor = True
        '
        'btnOKMail
        '
        Me.btnOKMail.Image = CType(resources.GetObject("btnOKMail.Image"), System.Drawing.Image)
        Me.btnOKMail.Location = New System.Drawing.Point(746, 378)
        Me.btnOKMail.Name = "btnOKMail"
        Me.btnOKMail.Size = New System.Drawing.Size(22, 22)
        Me.btnOKMail.TabIndex = 148
        Me.btnOKMail.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(26, 159)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 16)
        Me.Label13.TabIndex = 140
        Me.Label13.Text = "Servidor SMTP"
        '
        'txtSMTP
        '
        Me.txtSMTP.Location = New System.Drawing.Point(140, 156)
        Me.txtSMTP.MaxLength = 100
        Me.txtSMTP.Name = "txtSMTP"
        Me.txtSMTP.Size = New System.Drawing.Size(221, 23)
        Me.txtSMTP.TabIndex = 139
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(26, 133)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 16)
        Me.Label11.TabIndex = 136
        Me.Label11.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(140, 130)
        Me.txtPassword.MaxLength = 100
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(221, 23)
        Me.txtPassword.TabIndex = 135
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(26, 108)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(62, 16)
        Me.Label12.TabIndex = 134
        Me.Label12.Text = "Usuario"
        '
        'txtUsuario
        '
        Me.txtUsuario.Location = New System.Drawing.Point(140, 105)
        Me.txtUsuario.MaxLength = 100
        Me.txtUsuario.Name = "txtUsuario"
        Me.txtUsuario.Size = New System.Drawing.Size(221, 23)
        Me.txtUsuario.TabIndex = 133
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(26, 82)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(134, 16)
        Me.Label10.TabIndex = 132
        Me.Label10.Text = "Nombre a Mostrar"
        '
        'txtNombreMostrar
        '
        Me.txtNombreMostrar.Location = New System.Drawing.Point(140, 79)
        Me.txtNombreMostrar.MaxLength = 100
        Me.txtNombreMostrar.Name = "txtNombreMostrar"
        Me.txtNombreMostrar.Size = New System.Drawing.Size(221, 23)
        Me.txtNombreMostrar.TabIndex = 131
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(26, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(122, 16)
        Me.Label8.TabIndex = 130
        Me.Label8.Text = "Direccion E-Mail"
        '
        'txtDireccion
        '
        Me.txtDireccion.Location = New System.Drawing.Point(140, 54)
        Me.txtDireccion.MaxLength = 100
        Me.txtDireccion.Name = "txtDireccion"
        Me.txtDireccion.Size = New System.Drawing.Size(221, 23)
        Me.txtDireccion.TabIndex = 129
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(13, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(232, 29)
        Me.Label9.TabIndex = 126
        Me.Label9.Text = "Configuración Mail"
        '
        'gbFechas
        '
        Me.gbFechas.Controls.Add(Me.txtFechaHasta)
        Me.gbFechas.Controls.Add(Me.dtpFechaHasta)
        Me.gbFechas.Controls.Add(Me.txtFechaDesde)
        Me.gbFechas.Controls.Add(Me.dtpFechaDesde)
        Me.gbFechas.Controls.Add(Me.Label14)
        Me.gbFechas.Controls.Add(Me.Label6)
        Me.gbFechas.Location = New System.Drawing.Point(18, 154)
        Me.gbFechas.Name = "gbFechas"
        Me.gbFechas.Size = New System.Drawing.Size(179, 77)
        Me.gbFechas.TabIndex = 139
        Me.gbFechas.TabStop = False
        Me.gbFechas.Text = "Filtrar Facturas por Fechas"
        '
        'txtFechaHasta
        '
        Me.txtFechaHasta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFechaHasta.Location = New System.Drawing.Point(67, 48)
        Me.txtFechaHasta.Name = "txtFechaHasta"
        Me.txtFechaHasta.Size = New System.Drawing.Size(66, 23)
        Me.txtFechaHasta.TabIndex = 5
        Me.txtFechaHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dtpFechaHasta
        '
        Me.dtpFechaHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaHasta.Location = New System.Drawing.Point(67, 48)
        Me.dtpFechaHasta.Name = "dtpFechaHasta"
        Me.dtpFechaHasta.Size = New System.Drawing.Size(95, 23)
        Me.dtpFechaHasta.TabIndex = 4
        '
        'txtFechaDesde
        '
        Me.txtFechaDesde.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFechaDesde.Location = New System.Drawing.Point(67, 22)
        Me.txtFechaDesde.Name = "txtFechaDesde"
        Me.txtFechaDesde.Size = New System.Drawing.Size(66, 23)
        Me.txtFechaDesde.TabIndex = 3
        Me.txtFechaDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dtpFechaDesde
        '
        Me.dtpFechaDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaDesde.Location = New System.Drawing.Point(67, 22)
        Me.dtpFechaDesde.Name = "dtpFechaDesde"
        Me.dtpFechaDesde.Size = New System.Drawing.Size(95, 23)
        Me.dtpFechaDesde.TabIndex = 2
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(19, 51)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(47, 16)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Hasta"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Desde"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.btnBuscarClienteHasta3)
        Me.GroupBox8.Controls.Add(Me.btnBuscarClienteHasta2)
        Me.GroupBox8.Controls.Add(Me.btnBuscarClienteHasta1)
        Me.GroupBox8.Controls.Add(Me.btnBuscarClienteDesde3)
        Me.GroupBox8.Controls.Add(Me.btnBuscarClienteDesde2)
        Me.GroupBox8.Controls.Add(Me.btnBuscarClienteDesde1)
        Me.GroupBox8.Controls.Add(Me.txtNomHastaCliente)
        Me.GroupBox8.Controls.Add(Me.txtNomDesdeCliente)
        Me.GroupBox8.Controls.Add(Me.txtHastaCliente)
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Controls.Add(Me.txtDesdeCliente)
        Me.GroupBox8.Controls.Add(Me.Label16)
        Me.GroupBox8.Location = New System.Drawing.Point(203, 154)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(543, 77)
        Me.GroupBox8.TabIndex = 140
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Filtrar Facturas por Clientes"
        '
        'btnBuscarClienteHasta3
        '
        Me.btnBuscarClienteHasta3.Image = CType(resources.GetObject("btnBuscarClienteHasta3.Image"), System.Drawing.Image)
        Me.btnBuscarClienteHasta3.Location = New System.Drawing.Point(503, 47)
        Me.btnBuscarClienteHasta3.Name = "btnBuscarClienteHasta3"
        Me.btnBuscarClienteHasta3.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarClienteHasta3.TabIndex = 36
        Me.btnBuscarClienteHasta3.UseVisualStyleBackColor = True
        '
        'btnBuscarClienteHasta2
        '
        Me.btnBuscarClienteHasta2.Image = CType(resources.GetObject("btnBuscarClienteHasta2.Image"), System.Drawing.Image)
        Me.btnBuscarClienteHasta2.Location = New System.Drawing.Point(154, 47)
        Me.btnBuscarClienteHasta2.Name = "btnBuscarClienteHasta2"
        Me.btnBuscarClienteHasta2.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarClienteHasta2.TabIndex = 35
        Me.btnBuscarClienteHasta2.UseVisualStyleBackColor = True
        '
        'btnBuscarClienteHasta1
        '
        Me.btnBuscarClienteHasta1.Image = CType(resources.GetObject("btnBuscarClienteHasta1.Image"), System.Drawing.Image)
        Me.btnBuscarClienteHasta1.Location = New System.Drawing.Point(133, 47)
        Me.btnBuscarClienteHasta1.Name = "btnBuscarClienteHasta1"
        Me.btnBuscarClienteHasta1.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarClienteHasta1.TabIndex = 34
        Me.btnBuscarClienteHasta1.UseVisualStyleBackColor = True
        '
        'btnBuscarClienteDesde3
        '
        Me.btnBuscarClienteDesde3.Image = CType(resources.GetObject("btnBuscarClienteDesde3.Image"), System.Drawing.Image)
        Me.btnBuscarClienteDesde3.Location = New System.Drawing.Point(503, 21)
        Me.btnBuscarClienteDesde3.Name = "btnBuscarClienteDesde3"
        Me.btnBuscarClienteDesde3.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarClienteDesde3.TabIndex = 33
        Me.btnBuscarClienteDesde3.UseVisualStyleBackColor = True
        '
        'btnBuscarClienteDesde2
        '
        Me.btnBuscarClienteDesde2.Image = CType(resources.GetObject("btnBuscarClienteDesde2.Image"), System.Drawing.Image)
        Me.btnBuscarClienteDesde2.Location = New System.Drawing.Point(154, 21)
        Me.btnBuscarClienteDesde2.Name = "btnBuscarClienteDesde2"
        Me.btnBuscarClienteDesde2.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarClienteDesde2.TabIndex = 32
        Me.btnBuscarClienteDesde2.UseVisualStyleBackColor = True
        '
        'btnBuscarClienteDesde1
        '
        Me.btnBuscarClienteDesde1.Image = CType(resources.GetObject("btnBuscarClienteDesde1.Image"), System.Drawing.Image)
        Me.btnBuscarClienteDesde1.Location = New System.Drawing.Point(133, 21)
        Me.btnBuscarClienteDesde1.Name = "btnBuscarClienteDesde1"
        Me.btnBuscarClienteDesde1.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarClienteDesde1.TabIndex = 31
        Me.btnBuscarClienteDesde1.UseVisualStyleBackColor = True
        '
        'txtNomHastaCliente
        '
        Me.txtNomHastaCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomHastaCliente.Location = New System.Drawing.Point(176, 48)
        Me.txtNomHastaCliente.Name = "txtNomHastaCliente"
        Me.txtNomHastaCliente.Size = New System.Drawing.Size(327, 23)
        Me.txtNomHastaCliente.TabIndex = 9
        '
        'txtNomDesdeCliente
        '
        Me.txtNomDesdeCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomDesdeCliente.Location = New System.Drawing.Point(176, 22)
        Me.txtNomDesdeCliente.Name = "txtNomDesdeCliente"
        Me.txtNomDesdeCliente.Size = New System.Drawing.Size(327, 23)
        Me.txtNomDesdeCliente.TabIndex = 8
        '
        'txtHastaCliente
        '
        Me.txtHastaCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHastaCliente.Location = New System.Drawing.Point(67, 48)
        Me.txtHastaCliente.Name = "txtHastaCliente"
        Me.txtHastaCliente.Size = New System.Drawing.Size(66, 23)
        Me.txtHastaCliente.TabIndex = 7
        Me.txtHastaCliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(19, 51)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(47, 16)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Hasta"
        '
        'txtDesdeCliente
        '
        Me.txtDesdeCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDesdeCliente.Location = New System.Drawing.Point(67, 22)
        Me.txtDesdeCliente.Name = "txtDesdeCliente"
        Me.txtDesdeCliente.Size = New System.Drawing.Size(66, 23)
        Me.txtDesdeCliente.TabIndex = 6
        Me.txtDesdeCliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(19, 25)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(53, 16)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Desde"
        '
        'gridBuscar
        '
        Me.gridBuscar.AllowSort = False
        Me.gridBuscar.AllowUpdate = False
        Me.gridBuscar.AlternatingRows = True
        Me.gridBuscar.CaptionHeight = 19
        Me.gridBuscar.EmptyRows = True
        Me.gridBuscar.ExtendRightColumn = True
        Me.gridBuscar.Images.Add(CType(resources.GetObject("gridBuscar.Images"), System.Drawing.Image))
        Me.gridBuscar.Location = New System.Drawing.Point(1132, 47)
        Me.gridBuscar.Name = "gridBuscar"
        Me.gridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("gridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBuscar.PropBag = resources.GetString("gridBuscar.PropBag")
        Me.gridBuscar.RecordSelectors = False
        Me.gridBuscar.RowHeight = 17
        Me.gridBuscar.Size = New System.Drawing.Size(458, 150)
        Me.gridBuscar.TabIndex = 141
        Me.gridBuscar.Text = "C1TrueDBGrid1"
        Me.gridBuscar.Visible = False
        '
        'gbXML
        '
        Me.gbXML.Controls.Add(Me.rbASCII)
        Me.gbXML.Controls.Add(Me.rbUTF8)
        Me.gbXML.Location = New System.Drawing.Point(948, 42)
        Me.gbXML.Name = "gbXML"
        Me.gbXML.Size = New System.Drawing.Size(178, 45)
        Me.gbXML.TabIndex = 143
        Me.gbXML.TabStop = False
        Me.gbXML.Text = "Codificación XML Factura-E"
        Me.gbXML.Visible = False
        '
        'rbASCII
        '
        Me.rbASCII.Checked = True
        Me.rbASCII.Location = New System.Drawing.Point(99, 18)
        Me.rbASCII.Name = "rbASCII"
        Me.rbASCII.Size = New System.Drawing.Size(64, 18)
        Me.rbASCII.TabIndex = 2
        Me.rbASCII.TabStop = True
        Me.rbASCII.Text = "ASCII"
        Me.rbASCII.UseVisualStyleBackColor = True
        '
        'rbUTF8
        '
        Me.rbUTF8.Location = New System.Drawing.Point(23, 18)
        Me.rbUTF8.Name = "rbUTF8"
        Me.rbUTF8.Size = New System.Drawing.Size(70, 18)
        Me.rbUTF8.TabIndex = 1
        Me.rbUTF8.Text = "UTF-8"
        Me.rbUTF8.UseVisualStyleBackColor = True
        '
        'frmControlFactuTelsaNor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(1237, 806)
        Me.Controls.Add(Me.gbXML)
        Me.Controls.Add(Me.gridBuscar)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.gbFechas)
        Me.Controls.Add(Me.PanelCuentaCorreo)
        Me.Controls.Add(Me.PanelInformacion)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.PanelEnvio)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gridDatos)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmControlFactuTelsaNor"
        Me.Text = "Control de Facturas por Web / Email /Factura-e"
        Me.GroupBox4.ResumeLayout(False)
        Me.PanelInformacion.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelEnvio.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.PanelCuentaCorreo.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.gbFechas.ResumeLayout(False)
        Me.gbFechas.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbXML.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
