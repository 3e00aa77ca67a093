Partial Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmControlFactuWeb))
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
        Me.FiltroError = New System.Windows.Forms.RadioButton()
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
        Me.btnConfigMailB = New System.Windows.Forms.ToolStripButton()
        Me.btnConfigMailC = New System.Windows.Forms.ToolStripButton()
        Me.btnConfigMailMas = New System.Windows.Forms.ToolStripButton()
        Me.btnConfigMailIndiv = New System.Windows.Forms.ToolStripButton()
        Me.btnLog = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnFacturaE = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAdjuntar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnExcel = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.Label1 = New System.Windows.Forms.Label()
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
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.rbBT = New System.Windows.Forms.RadioButton()
        Me.rbAT = New System.Windows.Forms.RadioButton()
        Me.rbTodosTension = New System.Windows.Forms.RadioButton()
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
        Me.gbXML = New System.Windows.Forms.GroupBox()
        Me.rbASCII = New System.Windows.Forms.RadioButton()
        Me.rbUTF8 = New System.Windows.Forms.RadioButton()
        Me.PanelActivacionFacturaE = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnCancelaFActuraE = New System.Windows.Forms.Button()
        Me.btnOK_ActivaFacturaE = New System.Windows.Forms.Button()
        Me.txtPassActivacionFacturaE = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.crv = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        Me.PanelCuentaCorreoB = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.chkSSLB = New System.Windows.Forms.CheckBox()
        Me.txtFirmaB = New System.Windows.Forms.RichTextBox()
        Me.txtPuertoSMTPB = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.btnCancelMAilB = New System.Windows.Forms.Button()
        Me.txtCCOB = New System.Windows.Forms.TextBox()
        Me.btnOKMailB = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtAsuntoB = New System.Windows.Forms.TextBox()
        Me.txtSMTPB = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtPasswordB = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtUsuarioB = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtNombreMostrarB = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtDireccionB = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.PanelCuentaCorreoC = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.chkSSLc = New System.Windows.Forms.CheckBox()
        Me.txtFirmaC = New System.Windows.Forms.RichTextBox()
        Me.txtPuertoSMTPc = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.btnCancelEmailC = New System.Windows.Forms.Button()
        Me.txtCCOc = New System.Windows.Forms.TextBox()
        Me.btnGuardarEmailC = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtAsuntoC = New System.Windows.Forms.TextBox()
        Me.txtSMTPc = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtPasswordC = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtUsuarioC = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtNombreMostrarC = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtDireccionC = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnInfoColores = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblFicheroAdjuntar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Examinador = New System.Windows.Forms.OpenFileDialog()
        Me.PanelCuentaCorreoMas = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.chkSSLMas = New System.Windows.Forms.CheckBox()
        Me.txtFirmaMas = New System.Windows.Forms.RichTextBox()
        Me.txtPuertoSMTPMas = New System.Windows.Forms.TextBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.btnCancelMAilMas = New System.Windows.Forms.Button()
        Me.txtCCOMas = New System.Windows.Forms.TextBox()
        Me.btnOKMailMas = New System.Windows.Forms.Button()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.txtAsuntoMas = New System.Windows.Forms.TextBox()
        Me.txtSMTPMas = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.txtPasswordMas = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.txtUsuarioMas = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtNombreMostrarMas = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.txtDireccionMas = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.PanelInfoColores = New System.Windows.Forms.Panel()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.PanelCuentaCorreoIndiv = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.cbTipo = New System.Windows.Forms.ComboBox()
        Me.chkSSLIndiv = New System.Windows.Forms.CheckBox()
        Me.txtFirmaIndiv = New System.Windows.Forms.RichTextBox()
        Me.txtPuertoSMTPIndiv = New System.Windows.Forms.TextBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.btnCancelMAilIndiv = New System.Windows.Forms.Button()
        Me.txtCCOIndiv = New System.Windows.Forms.TextBox()
        Me.btnOKMailIndiv = New System.Windows.Forms.Button()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.txtAsuntoIndiv = New System.Windows.Forms.TextBox()
        Me.txtSMTPIndiv = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.txtPasswordIndiv = New System.Windows.Forms.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.txtUsuarioIndiv = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.txtNombreMostrarIndiv = New System.Windows.Forms.TextBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.txtDireccionIndiv = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        Me.PanelInformacion.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.PanelEnvio.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.PanelCuentaCorreo.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.gbFechas.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.gbXML.SuspendLayout()
        Me.PanelActivacionFacturaE.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.PanelCuentaCorreoB.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.PanelCuentaCorreoC.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.PanelCuentaCorreoMas.SuspendLayout()
        Me.Panel8.SuspendLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelInfoColores.SuspendLayout()
        Me.PanelCuentaCorreoIndiv.SuspendLayout()
        Me.Panel9.SuspendLayout()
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
        Me.optSin.Location = New System.Drawing.Point(66, 22)
        Me.optSin.Name = "optSin"
        Me.optSin.Size = New System.Drawing.Size(54, 18)
        Me.optSin.TabIndex = 1
        Me.optSin.Text = "NO"
        Me.optSin.UseVisualStyleBackColor = True
        '
        'optCon
        '
        Me.optCon.Checked = True
        Me.optCon.Location = New System.Drawing.Point(22, 22)
        Me.optCon.Name = "optCon"
        Me.optCon.Size = New System.Drawing.Size(45, 18)
        Me.optCon.TabIndex = 0
        Me.optCon.TabStop = True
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
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.Label2.Size = New System.Drawing.Size(152, 22)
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
        Me.GroupBox2.Controls.Add(Me.FiltroError)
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
        'FiltroError
        '
        Me.FiltroError.Location = New System.Drawing.Point(114, 28)
        Me.FiltroError.Name = "FiltroError"
        Me.FiltroError.Size = New System.Drawing.Size(99, 18)
        Me.FiltroError.TabIndex = 4
        Me.FiltroError.Text = "Error Envío"
        Me.FiltroError.UseVisualStyleBackColor = True
        '
        'filtroEnviadas
        '
        Me.filtroEnviadas.Location = New System.Drawing.Point(114, 13)
        Me.filtroEnviadas.Name = "filtroEnviadas"
        Me.filtroEnviadas.Size = New System.Drawing.Size(78, 18)
        Me.filtroEnviadas.TabIndex = 3
        Me.filtroEnviadas.Text = "Enviadas"
        Me.filtroEnviadas.UseVisualStyleBackColor = True
        '
        'filtroPendientes
        '
        Me.filtroPendientes.Checked = True
        Me.filtroPendientes.Location = New System.Drawing.Point(8, 30)
        Me.filtroPendientes.Name = "filtroPendientes"
        Me.filtroPendientes.Size = New System.Drawing.Size(90, 18)
        Me.filtroPendientes.TabIndex = 2
        Me.filtroPendientes.TabStop = True
        Me.filtroPendientes.Text = "Pendientes"
        Me.filtroPendientes.UseVisualStyleBackColor = True
        '
        'filtroTodas
        '
        Me.filtroTodas.Location = New System.Drawing.Point(8, 14)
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
        Me.rbFacturaEAuto.Size = New System.Drawing.Size(141, 18)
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
        Me.rbFacturaEMan.Size = New System.Drawing.Size(118, 18)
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
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator1, Me.Convertir, Me.ToolStripSeparator2, Me.Enviar, Me.Salir, Me.ToolStripSeparator4, Me.ConfigurarModo2, Me.btnConfigMailB, Me.btnConfigMailC, Me.btnConfigMailMas, Me.btnConfigMailIndiv, Me.btnLog, Me.ToolStripSeparator3, Me.btnFacturaE, Me.ToolStripButton1, Me.ToolStripSeparator5, Me.btnAdjuntar, Me.ToolStripSeparator6, Me.btnExcel, Me.ToolStripSeparator7})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1204, 39)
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
        'btnConfigMailB
        '
        Me.btnConfigMailB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnConfigMailB.Image = CType(resources.GetObject("btnConfigMailB.Image"), System.Drawing.Image)
        Me.btnConfigMailB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnConfigMailB.Name = "btnConfigMailB"
        Me.btnConfigMailB.Size = New System.Drawing.Size(36, 36)
        Me.btnConfigMailB.Text = "Configuración del Mail B"
        '
        'btnConfigMailC
        '
        Me.btnConfigMailC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnConfigMailC.Image = CType(resources.GetObject("btnConfigMailC.Image"), System.Drawing.Image)
        Me.btnConfigMailC.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnConfigMailC.Name = "btnConfigMailC"
        Me.btnConfigMailC.Size = New System.Drawing.Size(36, 36)
        Me.btnConfigMailC.Text = "Configuración del Mail B"
        '
        'btnConfigMailMas
        '
        Me.btnConfigMailMas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnConfigMailMas.Image = CType(resources.GetObject("btnConfigMailMas.Image"), System.Drawing.Image)
        Me.btnConfigMailMas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnConfigMailMas.Name = "btnConfigMailMas"
        Me.btnConfigMailMas.Size = New System.Drawing.Size(36, 36)
        Me.btnConfigMailMas.Text = "Configuración de Otros Mail"
        '
        'btnConfigMailIndiv
        '
        Me.btnConfigMailIndiv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnConfigMailIndiv.Image = CType(resources.GetObject("btnConfigMailIndiv.Image"), System.Drawing.Image)
        Me.btnConfigMailIndiv.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnConfigMailIndiv.Name = "btnConfigMailIndiv"
        Me.btnConfigMailIndiv.Size = New System.Drawing.Size(36, 36)
        Me.btnConfigMailIndiv.Text = "Configuración Individual por Tipo"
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
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        Me.ToolStripButton1.Visible = False
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 39)
        '
        'btnAdjuntar
        '
        Me.btnAdjuntar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAdjuntar.Image = CType(resources.GetObject("btnAdjuntar.Image"), System.Drawing.Image)
        Me.btnAdjuntar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAdjuntar.Name = "btnAdjuntar"
        Me.btnAdjuntar.Size = New System.Drawing.Size(36, 36)
        Me.btnAdjuntar.Text = "Adjuntar Fichero Extra"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(6, 39)
        '
        'btnExcel
        '
        Me.btnExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnExcel.Image = My.Resources.Resources.MS_Office_2003_Excel_icon
        Me.btnExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(36, 36)
        Me.btnExcel.Text = "Exportar Listado a Excel"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 39)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(440, 22)
        Me.Label1.TabIndex = 125
        Me.Label1.Text = "Control de Facturas vía Web / Email / Factura-e"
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
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.Label3.Size = New System.Drawing.Size(171, 22)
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
        Me.Label7.Size = New System.Drawing.Size(31, 14)
        Me.Label7.TabIndex = 130
        Me.Label7.Text = "CCO"
        '
        'txtCCO
        '
        Me.txtCCO.Location = New System.Drawing.Point(410, 54)
        Me.txtCCO.MaxLength = 100
        Me.txtCCO.Name = "txtCCO"
        Me.txtCCO.Size = New System.Drawing.Size(221, 20)
        Me.txtCCO.TabIndex = 129
        '
        'txtAsunto
        '
        Me.txtAsunto.Location = New System.Drawing.Point(140, 180)
        Me.txtAsunto.MaxLength = 100
        Me.txtAsunto.Name = "txtAsunto"
        Me.txtAsunto.Size = New System.Drawing.Size(395, 20)
        Me.txtAsunto.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 183)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 14)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Asunto"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 209)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 14)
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
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.rbBT)
        Me.GroupBox7.Controls.Add(Me.rbAT)
        Me.GroupBox7.Controls.Add(Me.rbTodosTension)
        Me.GroupBox7.Location = New System.Drawing.Point(851, 154)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(226, 55)
        Me.GroupBox7.TabIndex = 137
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Filtro Tensión"
        '
        'rbBT
        '
        Me.rbBT.Location = New System.Drawing.Point(141, 22)
        Me.rbBT.Name = "rbBT"
        Me.rbBT.Size = New System.Drawing.Size(51, 18)
        Me.rbBT.TabIndex = 2
        Me.rbBT.Text = "Baja"
        Me.rbBT.UseVisualStyleBackColor = True
        '
        'rbAT
        '
        Me.rbAT.Location = New System.Drawing.Point(87, 22)
        Me.rbAT.Name = "rbAT"
        Me.rbAT.Size = New System.Drawing.Size(48, 18)
        Me.rbAT.TabIndex = 3
        Me.rbAT.Text = "Alta"
        Me.rbAT.UseVisualStyleBackColor = True
        '
        'rbTodosTension
        '
        Me.rbTodosTension.Checked = True
        Me.rbTodosTension.Location = New System.Drawing.Point(19, 22)
        Me.rbTodosTension.Name = "rbTodosTension"
        Me.rbTodosTension.Size = New System.Drawing.Size(62, 18)
        Me.rbTodosTension.TabIndex = 1
        Me.rbTodosTension.TabStop = True
        Me.rbTodosTension.Text = "Todos"
        Me.rbTodosTension.UseVisualStyleBackColor = True
        '
        'PanelCuentaCorreo
        '
        Me.PanelCuentaCorreo.BackColor = System.Drawing.Color.Navy
        Me.PanelCuentaCorreo.Controls.Add(Me.Panel5)
        Me.PanelCuentaCorreo.Location = New System.Drawing.Point(141, 196)
        Me.PanelCuentaCorreo.Name = "PanelCuentaCorreo"
        Me.PanelCuentaCorreo.Size = New System.Drawing.Size(810, 414)
        Me.PanelCuentaCorreo.TabIndex = 138
        Me.PanelCuentaCorreo.Visible = False
        '
        'Panel5
        '
        Me.Panel5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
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
        Me.chkSSL.Size = New System.Drawing.Size(47, 18)
        Me.chkSSL.TabIndex = 151
        Me.chkSSL.Text = "SSL"
        Me.chkSSL.UseVisualStyleBackColor = True
        '
        'txtPuertoSMTP
        '
        Me.txtPuertoSMTP.Location = New System.Drawing.Point(363, 156)
        Me.txtPuertoSMTP.MaxLength = 4
        Me.txtPuertoSMTP.Name = "txtPuertoSMTP"
        Me.txtPuertoSMTP.Size = New System.Drawing.Size(41, 20)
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
        Me.Label13.Size = New System.Drawing.Size(88, 14)
        Me.Label13.TabIndex = 140
        Me.Label13.Text = "Servidor SMTP"
        '
        'txtSMTP
        '
        Me.txtSMTP.Location = New System.Drawing.Point(140, 156)
        Me.txtSMTP.MaxLength = 100
        Me.txtSMTP.Name = "txtSMTP"
        Me.txtSMTP.Size = New System.Drawing.Size(221, 20)
        Me.txtSMTP.TabIndex = 139
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(26, 133)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 14)
        Me.Label11.TabIndex = 136
        Me.Label11.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(140, 130)
        Me.txtPassword.MaxLength = 100
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(221, 20)
        Me.txtPassword.TabIndex = 135
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(26, 108)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(49, 14)
        Me.Label12.TabIndex = 134
        Me.Label12.Text = "Usuario"
        '
        'txtUsuario
        '
        Me.txtUsuario.Location = New System.Drawing.Point(140, 105)
        Me.txtUsuario.MaxLength = 100
        Me.txtUsuario.Name = "txtUsuario"
        Me.txtUsuario.Size = New System.Drawing.Size(221, 20)
        Me.txtUsuario.TabIndex = 133
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(26, 82)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(107, 14)
        Me.Label10.TabIndex = 132
        Me.Label10.Text = "Nombre a Mostrar"
        '
        'txtNombreMostrar
        '
        Me.txtNombreMostrar.Location = New System.Drawing.Point(140, 79)
        Me.txtNombreMostrar.MaxLength = 100
        Me.txtNombreMostrar.Name = "txtNombreMostrar"
        Me.txtNombreMostrar.Size = New System.Drawing.Size(221, 20)
        Me.txtNombreMostrar.TabIndex = 131
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(26, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(93, 14)
        Me.Label8.TabIndex = 130
        Me.Label8.Text = "Direccion E-Mail"
        '
        'txtDireccion
        '
        Me.txtDireccion.Location = New System.Drawing.Point(140, 54)
        Me.txtDireccion.MaxLength = 100
        Me.txtDireccion.Name = "txtDireccion"
        Me.txtDireccion.Size = New System.Drawing.Size(221, 20)
        Me.txtDireccion.TabIndex = 129
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(13, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(185, 22)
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
        Me.txtFechaHasta.Size = New System.Drawing.Size(66, 20)
        Me.txtFechaHasta.TabIndex = 5
        Me.txtFechaHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dtpFechaHasta
        '
        Me.dtpFechaHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaHasta.Location = New System.Drawing.Point(67, 48)
        Me.dtpFechaHasta.Name = "dtpFechaHasta"
        Me.dtpFechaHasta.Size = New System.Drawing.Size(95, 20)
        Me.dtpFechaHasta.TabIndex = 4
        '
        'txtFechaDesde
        '
        Me.txtFechaDesde.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFechaDesde.Location = New System.Drawing.Point(67, 22)
        Me.txtFechaDesde.Name = "txtFechaDesde"
        Me.txtFechaDesde.Size = New System.Drawing.Size(66, 20)
        Me.txtFechaDesde.TabIndex = 3
        Me.txtFechaDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dtpFechaDesde
        '
        Me.dtpFechaDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaDesde.Location = New System.Drawing.Point(67, 22)
        Me.dtpFechaDesde.Name = "dtpFechaDesde"
        Me.dtpFechaDesde.Size = New System.Drawing.Size(95, 20)
        Me.dtpFechaDesde.TabIndex = 2
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(19, 51)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(37, 14)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Hasta"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 14)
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
        Me.txtNomHastaCliente.Size = New System.Drawing.Size(327, 20)
        Me.txtNomHastaCliente.TabIndex = 9
        '
        'txtNomDesdeCliente
        '
        Me.txtNomDesdeCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNomDesdeCliente.Location = New System.Drawing.Point(176, 22)
        Me.txtNomDesdeCliente.Name = "txtNomDesdeCliente"
        Me.txtNomDesdeCliente.Size = New System.Drawing.Size(327, 20)
        Me.txtNomDesdeCliente.TabIndex = 8
        '
        'txtHastaCliente
        '
        Me.txtHastaCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHastaCliente.Location = New System.Drawing.Point(67, 48)
        Me.txtHastaCliente.Name = "txtHastaCliente"
        Me.txtHastaCliente.Size = New System.Drawing.Size(66, 20)
        Me.txtHastaCliente.TabIndex = 7
        Me.txtHastaCliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(19, 51)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(37, 14)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Hasta"
        '
        'txtDesdeCliente
        '
        Me.txtDesdeCliente.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDesdeCliente.Location = New System.Drawing.Point(67, 22)
        Me.txtDesdeCliente.Name = "txtDesdeCliente"
        Me.txtDesdeCliente.Size = New System.Drawing.Size(66, 20)
        Me.txtDesdeCliente.TabIndex = 6
        Me.txtDesdeCliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(19, 25)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(42, 14)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Desde"
        '
        'gbXML
        '
        Me.gbXML.Controls.Add(Me.rbASCII)
        Me.gbXML.Controls.Add(Me.rbUTF8)
        Me.gbXML.Location = New System.Drawing.Point(948, 42)
        Me.gbXML.Name = "gbXML"
        Me.gbXML.Size = New System.Drawing.Size(178, 45)
        Me.gbXML.TabIndex = 142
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
        'PanelActivacionFacturaE
        '
        Me.PanelActivacionFacturaE.BackColor = System.Drawing.Color.Navy
        Me.PanelActivacionFacturaE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelActivacionFacturaE.Controls.Add(Me.Panel4)
        Me.PanelActivacionFacturaE.Location = New System.Drawing.Point(40, 243)
        Me.PanelActivacionFacturaE.Name = "PanelActivacionFacturaE"
        Me.PanelActivacionFacturaE.Size = New System.Drawing.Size(445, 272)
        Me.PanelActivacionFacturaE.TabIndex = 143
        Me.PanelActivacionFacturaE.Visible = False
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BackColor = System.Drawing.Color.LightBlue
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.btnCancelaFActuraE)
        Me.Panel4.Controls.Add(Me.btnOK_ActivaFacturaE)
        Me.Panel4.Controls.Add(Me.txtPassActivacionFacturaE)
        Me.Panel4.Controls.Add(Me.Label18)
        Me.Panel4.Controls.Add(Me.Label17)
        Me.Panel4.Location = New System.Drawing.Point(3, 4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(437, 264)
        Me.Panel4.TabIndex = 144
        '
        'btnCancelaFActuraE
        '
        Me.btnCancelaFActuraE.Image = CType(resources.GetObject("btnCancelaFActuraE.Image"), System.Drawing.Image)
        Me.btnCancelaFActuraE.Location = New System.Drawing.Point(231, 217)
        Me.btnCancelaFActuraE.Name = "btnCancelaFActuraE"
        Me.btnCancelaFActuraE.Size = New System.Drawing.Size(22, 22)
        Me.btnCancelaFActuraE.TabIndex = 130
        Me.btnCancelaFActuraE.UseVisualStyleBackColor = True
        '
        'btnOK_ActivaFacturaE
        '
        Me.btnOK_ActivaFacturaE.Image = CType(resources.GetObject("btnOK_ActivaFacturaE.Image"), System.Drawing.Image)
        Me.btnOK_ActivaFacturaE.Location = New System.Drawing.Point(210, 217)
        Me.btnOK_ActivaFacturaE.Name = "btnOK_ActivaFacturaE"
        Me.btnOK_ActivaFacturaE.Size = New System.Drawing.Size(22, 22)
        Me.btnOK_ActivaFacturaE.TabIndex = 129
        Me.btnOK_ActivaFacturaE.UseVisualStyleBackColor = True
        '
        'txtPassActivacionFacturaE
        '
        Me.txtPassActivacionFacturaE.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassActivacionFacturaE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassActivacionFacturaE.Location = New System.Drawing.Point(110, 179)
        Me.txtPassActivacionFacturaE.Name = "txtPassActivacionFacturaE"
        Me.txtPassActivacionFacturaE.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassActivacionFacturaE.Size = New System.Drawing.Size(229, 22)
        Me.txtPassActivacionFacturaE.TabIndex = 128
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(45, 11)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(344, 22)
        Me.Label18.TabIndex = 127
        Me.Label18.Text = "Servicio de Factura-E no contratado"
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(18, 58)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(399, 110)
        Me.Label17.TabIndex = 126
        Me.Label17.Text = "El Servicio de Factura.E está sujeto a unas condiciones de contratación especiale" & _
    "s. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Póngase en contacto con Welnerio s" & _
    "i desea activarlo:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Tel. 900 00 00 00" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'crv
        '
        Me.crv.ActiveViewIndex = -1
        Me.crv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crv.Cursor = System.Windows.Forms.Cursors.Default
        Me.crv.Location = New System.Drawing.Point(1132, 201)
        Me.crv.Name = "crv"
        Me.crv.Size = New System.Drawing.Size(375, 416)
        Me.crv.TabIndex = 144
        Me.crv.Visible = False
        '
        'PanelCuentaCorreoB
        '
        Me.PanelCuentaCorreoB.BackColor = System.Drawing.Color.Navy
        Me.PanelCuentaCorreoB.Controls.Add(Me.Panel6)
        Me.PanelCuentaCorreoB.Location = New System.Drawing.Point(141, 74)
        Me.PanelCuentaCorreoB.Name = "PanelCuentaCorreoB"
        Me.PanelCuentaCorreoB.Size = New System.Drawing.Size(810, 414)
        Me.PanelCuentaCorreoB.TabIndex = 139
        Me.PanelCuentaCorreoB.Visible = False
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.BackColor = System.Drawing.Color.LightSalmon
        Me.Panel6.Controls.Add(Me.chkSSLB)
        Me.Panel6.Controls.Add(Me.txtFirmaB)
        Me.Panel6.Controls.Add(Me.txtPuertoSMTPB)
        Me.Panel6.Controls.Add(Me.Label19)
        Me.Panel6.Controls.Add(Me.Label20)
        Me.Panel6.Controls.Add(Me.btnCancelMAilB)
        Me.Panel6.Controls.Add(Me.txtCCOB)
        Me.Panel6.Controls.Add(Me.btnOKMailB)
        Me.Panel6.Controls.Add(Me.Label21)
        Me.Panel6.Controls.Add(Me.txtAsuntoB)
        Me.Panel6.Controls.Add(Me.txtSMTPB)
        Me.Panel6.Controls.Add(Me.Label22)
        Me.Panel6.Controls.Add(Me.Label23)
        Me.Panel6.Controls.Add(Me.txtPasswordB)
        Me.Panel6.Controls.Add(Me.Label24)
        Me.Panel6.Controls.Add(Me.txtUsuarioB)
        Me.Panel6.Controls.Add(Me.Label25)
        Me.Panel6.Controls.Add(Me.txtNombreMostrarB)
        Me.Panel6.Controls.Add(Me.Label26)
        Me.Panel6.Controls.Add(Me.txtDireccionB)
        Me.Panel6.Controls.Add(Me.Label27)
        Me.Panel6.Location = New System.Drawing.Point(4, 4)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(802, 406)
        Me.Panel6.TabIndex = 2
        '
        'chkSSLB
        '
        Me.chkSSLB.AutoSize = True
        Me.chkSSLB.Location = New System.Drawing.Point(410, 158)
        Me.chkSSLB.Name = "chkSSLB"
        Me.chkSSLB.Size = New System.Drawing.Size(47, 18)
        Me.chkSSLB.TabIndex = 151
        Me.chkSSLB.Text = "SSL"
        Me.chkSSLB.UseVisualStyleBackColor = True
        '
        'txtFirmaB
        '
        Me.txtFirmaB.Location = New System.Drawing.Point(140, 206)
        Me.txtFirmaB.MaxLength = 4000
        Me.txtFirmaB.Name = "txtFirmaB"
        Me.txtFirmaB.Size = New System.Drawing.Size(651, 168)
        Me.txtFirmaB.TabIndex = 0
        Me.txtFirmaB.Text = ""
        '
        'txtPuertoSMTPB
        '
        Me.txtPuertoSMTPB.Location = New System.Drawing.Point(363, 156)
        Me.txtPuertoSMTPB.MaxLength = 4
        Me.txtPuertoSMTPB.Name = "txtPuertoSMTPB"
        Me.txtPuertoSMTPB.Size = New System.Drawing.Size(41, 20)
        Me.txtPuertoSMTPB.TabIndex = 150
        Me.txtPuertoSMTPB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(373, 57)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(31, 14)
        Me.Label19.TabIndex = 130
        Me.Label19.Text = "CCO"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(26, 209)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(38, 14)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "Firma"
        '
        'btnCancelMAilB
        '
        Me.btnCancelMAilB.Image = CType(resources.GetObject("btnCancelMAilB.Image"), System.Drawing.Image)
        Me.btnCancelMAilB.Location = New System.Drawing.Point(769, 378)
        Me.btnCancelMAilB.Name = "btnCancelMAilB"
        Me.btnCancelMAilB.Size = New System.Drawing.Size(22, 22)
        Me.btnCancelMAilB.TabIndex = 149
        Me.btnCancelMAilB.UseVisualStyleBackColor = True
        '
        'txtCCOB
        '
        Me.txtCCOB.Location = New System.Drawing.Point(410, 54)
        Me.txtCCOB.MaxLength = 100
        Me.txtCCOB.Name = "txtCCOB"
        Me.txtCCOB.Size = New System.Drawing.Size(221, 20)
        Me.txtCCOB.TabIndex = 129
        '
        'btnOKMailB
        '
        Me.btnOKMailB.Image = CType(resources.GetObject("btnOKMailB.Image"), System.Drawing.Image)
        Me.btnOKMailB.Location = New System.Drawing.Point(746, 378)
        Me.btnOKMailB.Name = "btnOKMailB"
        Me.btnOKMailB.Size = New System.Drawing.Size(22, 22)
        Me.btnOKMailB.TabIndex = 148
        Me.btnOKMailB.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(26, 159)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(88, 14)
        Me.Label21.TabIndex = 140
        Me.Label21.Text = "Servidor SMTP"
        '
        'txtAsuntoB
        '
        Me.txtAsuntoB.Location = New System.Drawing.Point(140, 180)
        Me.txtAsuntoB.MaxLength = 100
        Me.txtAsuntoB.Name = "txtAsuntoB"
        Me.txtAsuntoB.Size = New System.Drawing.Size(395, 20)
        Me.txtAsuntoB.TabIndex = 4
        '
        'txtSMTPB
        '
        Me.txtSMTPB.Location = New System.Drawing.Point(140, 156)
        Me.txtSMTPB.MaxLength = 100
        Me.txtSMTPB.Name = "txtSMTPB"
        Me.txtSMTPB.Size = New System.Drawing.Size(221, 20)
        Me.txtSMTPB.TabIndex = 139
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(26, 183)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(47, 14)
        Me.Label22.TabIndex = 3
        Me.Label22.Text = "Asunto"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(26, 133)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(63, 14)
        Me.Label23.TabIndex = 136
        Me.Label23.Text = "Password"
        '
        'txtPasswordB
        '
        Me.txtPasswordB.Location = New System.Drawing.Point(140, 130)
        Me.txtPasswordB.MaxLength = 100
        Me.txtPasswordB.Name = "txtPasswordB"
        Me.txtPasswordB.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswordB.Size = New System.Drawing.Size(221, 20)
        Me.txtPasswordB.TabIndex = 135
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(26, 108)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(49, 14)
        Me.Label24.TabIndex = 134
        Me.Label24.Text = "Usuario"
        '
        'txtUsuarioB
        '
        Me.txtUsuarioB.Location = New System.Drawing.Point(140, 105)
        Me.txtUsuarioB.MaxLength = 100
        Me.txtUsuarioB.Name = "txtUsuarioB"
        Me.txtUsuarioB.Size = New System.Drawing.Size(221, 20)
        Me.txtUsuarioB.TabIndex = 133
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(26, 82)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(107, 14)
        Me.Label25.TabIndex = 132
        Me.Label25.Text = "Nombre a Mostrar"
        '
        'txtNombreMostrarB
        '
        Me.txtNombreMostrarB.Location = New System.Drawing.Point(140, 79)
        Me.txtNombreMostrarB.MaxLength = 100
        Me.txtNombreMostrarB.Name = "txtNombreMostrarB"
        Me.txtNombreMostrarB.Size = New System.Drawing.Size(221, 20)
        Me.txtNombreMostrarB.TabIndex = 131
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(26, 57)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(93, 14)
        Me.Label26.TabIndex = 130
        Me.Label26.Text = "Direccion E-Mail"
        '
        'txtDireccionB
        '
        Me.txtDireccionB.Location = New System.Drawing.Point(140, 54)
        Me.txtDireccionB.MaxLength = 100
        Me.txtDireccionB.Name = "txtDireccionB"
        Me.txtDireccionB.Size = New System.Drawing.Size(221, 20)
        Me.txtDireccionB.TabIndex = 129
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(13, 12)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(215, 22)
        Me.Label27.TabIndex = 126
        Me.Label27.Text = "Configuración Mail - B"
        '
        'PanelCuentaCorreoC
        '
        Me.PanelCuentaCorreoC.BackColor = System.Drawing.Color.Navy
        Me.PanelCuentaCorreoC.Controls.Add(Me.Panel7)
        Me.PanelCuentaCorreoC.Location = New System.Drawing.Point(197, 196)
        Me.PanelCuentaCorreoC.Name = "PanelCuentaCorreoC"
        Me.PanelCuentaCorreoC.Size = New System.Drawing.Size(810, 414)
        Me.PanelCuentaCorreoC.TabIndex = 145
        Me.PanelCuentaCorreoC.Visible = False
        '
        'Panel7
        '
        Me.Panel7.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel7.BackColor = System.Drawing.Color.Silver
        Me.Panel7.Controls.Add(Me.chkSSLc)
        Me.Panel7.Controls.Add(Me.txtFirmaC)
        Me.Panel7.Controls.Add(Me.txtPuertoSMTPc)
        Me.Panel7.Controls.Add(Me.Label28)
        Me.Panel7.Controls.Add(Me.Label29)
        Me.Panel7.Controls.Add(Me.btnCancelEmailC)
        Me.Panel7.Controls.Add(Me.txtCCOc)
        Me.Panel7.Controls.Add(Me.btnGuardarEmailC)
        Me.Panel7.Controls.Add(Me.Label30)
        Me.Panel7.Controls.Add(Me.txtAsuntoC)
        Me.Panel7.Controls.Add(Me.txtSMTPc)
        Me.Panel7.Controls.Add(Me.Label31)
        Me.Panel7.Controls.Add(Me.Label32)
        Me.Panel7.Controls.Add(Me.txtPasswordC)
        Me.Panel7.Controls.Add(Me.Label33)
        Me.Panel7.Controls.Add(Me.txtUsuarioC)
        Me.Panel7.Controls.Add(Me.Label34)
        Me.Panel7.Controls.Add(Me.txtNombreMostrarC)
        Me.Panel7.Controls.Add(Me.Label35)
        Me.Panel7.Controls.Add(Me.txtDireccionC)
        Me.Panel7.Controls.Add(Me.Label36)
        Me.Panel7.Location = New System.Drawing.Point(4, 4)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(802, 406)
        Me.Panel7.TabIndex = 2
        '
        'chkSSLc
        '
        Me.chkSSLc.AutoSize = True
        Me.chkSSLc.Location = New System.Drawing.Point(410, 158)
        Me.chkSSLc.Name = "chkSSLc"
        Me.chkSSLc.Size = New System.Drawing.Size(47, 18)
        Me.chkSSLc.TabIndex = 151
        Me.chkSSLc.Text = "SSL"
        Me.chkSSLc.UseVisualStyleBackColor = True
        '
        'txtFirmaC
        '
        Me.txtFirmaC.Location = New System.Drawing.Point(140, 206)
        Me.txtFirmaC.MaxLength = 4000
        Me.txtFirmaC.Name = "txtFirmaC"
        Me.txtFirmaC.Size = New System.Drawing.Size(651, 168)
        Me.txtFirmaC.TabIndex = 0
        Me.txtFirmaC.Text = ""
        '
        'txtPuertoSMTPc
        '
        Me.txtPuertoSMTPc.Location = New System.Drawing.Point(363, 156)
        Me.txtPuertoSMTPc.MaxLength = 4
        Me.txtPuertoSMTPc.Name = "txtPuertoSMTPc"
        Me.txtPuertoSMTPc.Size = New System.Drawing.Size(41, 20)
        Me.txtPuertoSMTPc.TabIndex = 150
        Me.txtPuertoSMTPc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(373, 57)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(31, 14)
        Me.Label28.TabIndex = 130
        Me.Label28.Text = "CCO"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(26, 209)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(38, 14)
        Me.Label29.TabIndex = 2
        Me.Label29.Text = "Firma"
        '
        'btnCancelEmailC
        '
        Me.btnCancelEmailC.Image = CType(resources.GetObject("btnCancelEmailC.Image"), System.Drawing.Image)
        Me.btnCancelEmailC.Location = New System.Drawing.Point(769, 378)
        Me.btnCancelEmailC.Name = "btnCancelEmailC"
        Me.btnCancelEmailC.Size = New System.Drawing.Size(22, 22)
        Me.btnCancelEmailC.TabIndex = 149
        Me.btnCancelEmailC.UseVisualStyleBackColor = True
        '
        'txtCCOc
        '
        Me.txtCCOc.Location = New System.Drawing.Point(410, 54)
        Me.txtCCOc.MaxLength = 100
        Me.txtCCOc.Name = "txtCCOc"
        Me.txtCCOc.Size = New System.Drawing.Size(221, 20)
        Me.txtCCOc.TabIndex = 129
        '
        'btnGuardarEmailC
        '
        Me.btnGuardarEmailC.Image = CType(resources.GetObject("btnGuardarEmailC.Image"), System.Drawing.Image)
        Me.btnGuardarEmailC.Location = New System.Drawing.Point(746, 378)
        Me.btnGuardarEmailC.Name = "btnGuardarEmailC"
        Me.btnGuardarEmailC.Size = New System.Drawing.Size(22, 22)
        Me.btnGuardarEmailC.TabIndex = 148
        Me.btnGuardarEmailC.UseVisualStyleBackColor = True
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(26, 159)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(88, 14)
        Me.Label30.TabIndex = 140
        Me.Label30.Text = "Servidor SMTP"
        '
        'txtAsuntoC
        '
        Me.txtAsuntoC.Location = New System.Drawing.Point(140, 180)
        Me.txtAsuntoC.MaxLength = 100
        Me.txtAsuntoC.Name = "txtAsuntoC"
        Me.txtAsuntoC.Size = New System.Drawing.Size(395, 20)
        Me.txtAsuntoC.TabIndex = 4
        '
        'txtSMTPc
        '
        Me.txtSMTPc.Location = New System.Drawing.Point(140, 156)
        Me.txtSMTPc.MaxLength = 100
        Me.txtSMTPc.Name = "txtSMTPc"
        Me.txtSMTPc.Size = New System.Drawing.Size(221, 20)
        Me.txtSMTPc.TabIndex = 139
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(26, 183)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(47, 14)
        Me.Label31.TabIndex = 3
        Me.Label31.Text = "Asunto"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(26, 133)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(63, 14)
        Me.Label32.TabIndex = 136
        Me.Label32.Text = "Password"
        '
        'txtPasswordC
        '
        Me.txtPasswordC.Location = New System.Drawing.Point(140, 130)
        Me.txtPasswordC.MaxLength = 100
        Me.txtPasswordC.Name = "txtPasswordC"
        Me.txtPasswordC.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswordC.Size = New System.Drawing.Size(221, 20)
        Me.txtPasswordC.TabIndex = 135
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(26, 108)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(49, 14)
        Me.Label33.TabIndex = 134
        Me.Label33.Text = "Usuario"
        '
        'txtUsuarioC
        '
        Me.txtUsuarioC.Location = New System.Drawing.Point(140, 105)
        Me.txtUsuarioC.MaxLength = 100
        Me.txtUsuarioC.Name = "txtUsuarioC"
        Me.txtUsuarioC.Size = New System.Drawing.Size(221, 20)
        Me.txtUsuarioC.TabIndex = 133
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(26, 82)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(107, 14)
        Me.Label34.TabIndex = 132
        Me.Label34.Text = "Nombre a Mostrar"
        '
        'txtNombreMostrarC
        '
        Me.txtNombreMostrarC.Location = New System.Drawing.Point(140, 79)
        Me.txtNombreMostrarC.MaxLength = 100
        Me.txtNombreMostrarC.Name = "txtNombreMostrarC"
        Me.txtNombreMostrarC.Size = New System.Drawing.Size(221, 20)
        Me.txtNombreMostrarC.TabIndex = 131
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(26, 57)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(93, 14)
        Me.Label35.TabIndex = 130
        Me.Label35.Text = "Direccion E-Mail"
        '
        'txtDireccionC
        '
        Me.txtDireccionC.Location = New System.Drawing.Point(140, 54)
        Me.txtDireccionC.MaxLength = 100
        Me.txtDireccionC.Name = "txtDireccionC"
        Me.txtDireccionC.Size = New System.Drawing.Size(221, 20)
        Me.txtDireccionC.TabIndex = 129
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(13, 12)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(215, 22)
        Me.Label36.TabIndex = 126
        Me.Label36.Text = "Configuración Mail - C"
        '
        'btnInfoColores
        '
        Me.btnInfoColores.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInfoColores.Image = My.Resources.Resources.about
        Me.btnInfoColores.Location = New System.Drawing.Point(1163, 221)
        Me.btnInfoColores.Name = "btnInfoColores"
        Me.btnInfoColores.Size = New System.Drawing.Size(24, 24)
        Me.btnInfoColores.TabIndex = 184
        Me.ToolTip1.SetToolTip(Me.btnInfoColores, "Mostrar Info. de Colores")
        Me.btnInfoColores.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.lblFicheroAdjuntar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 784)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1204, 22)
        Me.StatusStrip1.TabIndex = 185
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(100, 17)
        Me.ToolStripStatusLabel1.Text = "Fichero Adjunto: "
        '
        'lblFicheroAdjuntar
        '
        Me.lblFicheroAdjuntar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFicheroAdjuntar.Name = "lblFicheroAdjuntar"
        Me.lblFicheroAdjuntar.Size = New System.Drawing.Size(129, 17)
        Me.lblFicheroAdjuntar.Text = "Sin Archivos Adjuntos"
        '
        'Examinador
        '
        Me.Examinador.FileName = "*.*"
        Me.Examinador.RestoreDirectory = True
        Me.Examinador.Tag = "Seleccione un fichero"
        Me.Examinador.Title = "Seleccione el fichero a adjuntar"
        '
        'PanelCuentaCorreoMas
        '
        Me.PanelCuentaCorreoMas.BackColor = System.Drawing.Color.Navy
        Me.PanelCuentaCorreoMas.Controls.Add(Me.Panel8)
        Me.PanelCuentaCorreoMas.Location = New System.Drawing.Point(337, 118)
        Me.PanelCuentaCorreoMas.Name = "PanelCuentaCorreoMas"
        Me.PanelCuentaCorreoMas.Size = New System.Drawing.Size(810, 414)
        Me.PanelCuentaCorreoMas.TabIndex = 186
        Me.PanelCuentaCorreoMas.Visible = False
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel8.BackColor = System.Drawing.Color.MistyRose
        Me.Panel8.Controls.Add(Me.chkSSLMas)
        Me.Panel8.Controls.Add(Me.txtFirmaMas)
        Me.Panel8.Controls.Add(Me.txtPuertoSMTPMas)
        Me.Panel8.Controls.Add(Me.Label45)
        Me.Panel8.Controls.Add(Me.Label46)
        Me.Panel8.Controls.Add(Me.btnCancelMAilMas)
        Me.Panel8.Controls.Add(Me.txtCCOMas)
        Me.Panel8.Controls.Add(Me.btnOKMailMas)
        Me.Panel8.Controls.Add(Me.Label47)
        Me.Panel8.Controls.Add(Me.txtAsuntoMas)
        Me.Panel8.Controls.Add(Me.txtSMTPMas)
        Me.Panel8.Controls.Add(Me.Label48)
        Me.Panel8.Controls.Add(Me.Label49)
        Me.Panel8.Controls.Add(Me.txtPasswordMas)
        Me.Panel8.Controls.Add(Me.Label50)
        Me.Panel8.Controls.Add(Me.txtUsuarioMas)
        Me.Panel8.Controls.Add(Me.Label51)
        Me.Panel8.Controls.Add(Me.txtNombreMostrarMas)
        Me.Panel8.Controls.Add(Me.Label52)
        Me.Panel8.Controls.Add(Me.txtDireccionMas)
        Me.Panel8.Controls.Add(Me.Label53)
        Me.Panel8.Location = New System.Drawing.Point(4, 4)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(802, 406)
        Me.Panel8.TabIndex = 2
        '
        'chkSSLMas
        '
        Me.chkSSLMas.AutoSize = True
        Me.chkSSLMas.Location = New System.Drawing.Point(410, 158)
        Me.chkSSLMas.Name = "chkSSLMas"
        Me.chkSSLMas.Size = New System.Drawing.Size(47, 18)
        Me.chkSSLMas.TabIndex = 151
        Me.chkSSLMas.Text = "SSL"
        Me.chkSSLMas.UseVisualStyleBackColor = True
        '
        'txtFirmaMas
        '
        Me.txtFirmaMas.Location = New System.Drawing.Point(140, 206)
        Me.txtFirmaMas.MaxLength = 4000
        Me.txtFirmaMas.Name = "txtFirmaMas"
        Me.txtFirmaMas.Size = New System.Drawing.Size(651, 168)
        Me.txtFirmaMas.TabIndex = 0
        Me.txtFirmaMas.Text = ""
        '
        'txtPuertoSMTPMas
        '
        Me.txtPuertoSMTPMas.Location = New System.Drawing.Point(363, 156)
        Me.txtPuertoSMTPMas.MaxLength = 4
        Me.txtPuertoSMTPMas.Name = "txtPuertoSMTPMas"
        Me.txtPuertoSMTPMas.Size = New System.Drawing.Size(41, 20)
        Me.txtPuertoSMTPMas.TabIndex = 150
        Me.txtPuertoSMTPMas.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(373, 57)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(31, 14)
        Me.Label45.TabIndex = 130
        Me.Label45.Text = "CCO"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(26, 209)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(38, 14)
        Me.Label46.TabIndex = 2
        Me.Label46.Text = "Firma"
        '
        'btnCancelMAilMas
        '
        Me.btnCancelMAilMas.Image = CType(resources.GetObject("btnCancelMAilMas.Image"), System.Drawing.Image)
        Me.btnCancelMAilMas.Location = New System.Drawing.Point(769, 378)
        Me.btnCancelMAilMas.Name = "btnCancelMAilMas"
        Me.btnCancelMAilMas.Size = New System.Drawing.Size(22, 22)
        Me.btnCancelMAilMas.TabIndex = 149
        Me.btnCancelMAilMas.UseVisualStyleBackColor = True
        '
        'txtCCOMas
        '
        Me.txtCCOMas.Location = New System.Drawing.Point(410, 54)
        Me.txtCCOMas.MaxLength = 100
        Me.txtCCOMas.Name = "txtCCOMas"
        Me.txtCCOMas.Size = New System.Drawing.Size(221, 20)
        Me.txtCCOMas.TabIndex = 129
        '
        'btnOKMailMas
        '
        Me.btnOKMailMas.Image = CType(resources.GetObject("btnOKMailMas.Image"), System.Drawing.Image)
        Me.btnOKMailMas.Location = New System.Drawing.Point(746, 378)
        Me.btnOKMailMas.Name = "btnOKMailMas"
        Me.btnOKMailMas.Size = New System.Drawing.Size(22, 22)
        Me.btnOKMailMas.TabIndex = 148
        Me.btnOKMailMas.UseVisualStyleBackColor = True
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(26, 159)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(88, 14)
        Me.Label47.TabIndex = 140
        Me.Label47.Text = "Servidor SMTP"
        '
        'txtAsuntoMas
        '
        Me.txtAsuntoMas.Location = New System.Drawing.Point(140, 180)
        Me.txtAsuntoMas.MaxLength = 100
        Me.txtAsuntoMas.Name = "txtAsuntoMas"
        Me.txtAsuntoMas.Size = New System.Drawing.Size(395, 20)
        Me.txtAsuntoMas.TabIndex = 4
        '
        'txtSMTPMas
        '
        Me.txtSMTPMas.Location = New System.Drawing.Point(140, 156)
        Me.txtSMTPMas.MaxLength = 100
        Me.txtSMTPMas.Name = "txtSMTPMas"
        Me.txtSMTPMas.Size = New System.Drawing.Size(221, 20)
        Me.txtSMTPMas.TabIndex = 139
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(26, 183)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(47, 14)
        Me.Label48.TabIndex = 3
        Me.Label48.Text = "Asunto"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(26, 133)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(63, 14)
        Me.Label49.TabIndex = 136
        Me.Label49.Text = "Password"
        '
        'txtPasswordMas
        '
        Me.txtPasswordMas.Location = New System.Drawing.Point(140, 130)
        Me.txtPasswordMas.MaxLength = 100
        Me.txtPasswordMas.Name = "txtPasswordMas"
        Me.txtPasswordMas.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswordMas.Size = New System.Drawing.Size(221, 20)
        Me.txtPasswordMas.TabIndex = 135
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(26, 108)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(49, 14)
        Me.Label50.TabIndex = 134
        Me.Label50.Text = "Usuario"
        '
        'txtUsuarioMas
        '
        Me.txtUsuarioMas.Location = New System.Drawing.Point(140, 105)
        Me.txtUsuarioMas.MaxLength = 100
        Me.txtUsuarioMas.Name = "txtUsuarioMas"
        Me.txtUsuarioMas.Size = New System.Drawing.Size(221, 20)
        Me.txtUsuarioMas.TabIndex = 133
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(26, 82)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(107, 14)
        Me.Label51.TabIndex = 132
        Me.Label51.Text = "Nombre a Mostrar"
        '
        'txtNombreMostrarMas
        '
        Me.txtNombreMostrarMas.Location = New System.Drawing.Point(140, 79)
        Me.txtNombreMostrarMas.MaxLength = 100
        Me.txtNombreMostrarMas.Name = "txtNombreMostrarMas"
        Me.txtNombreMostrarMas.Size = New System.Drawing.Size(221, 20)
        Me.txtNombreMostrarMas.TabIndex = 131
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(26, 57)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(93, 14)
        Me.Label52.TabIndex = 130
        Me.Label52.Text = "Direccion E-Mail"
        '
        'txtDireccionMas
        '
        Me.txtDireccionMas.Location = New System.Drawing.Point(140, 54)
        Me.txtDireccionMas.MaxLength = 100
        Me.txtDireccionMas.Name = "txtDireccionMas"
        Me.txtDireccionMas.Size = New System.Drawing.Size(221, 20)
        Me.txtDireccionMas.TabIndex = 129
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(13, 12)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(253, 22)
        Me.Label53.TabIndex = 126
        Me.Label53.Text = "Configuración Mail - Otros"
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
        Me.gridDatos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.CaptionHeight = 19
        Me.gridDatos.EmptyRows = True
        Me.gridDatos.ExtendRightColumn = True
        Me.gridDatos.FetchRowStyles = True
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
        Me.gridDatos.Size = New System.Drawing.Size(1167, 534)
        Me.gridDatos.TabIndex = 132
        Me.gridDatos.Text = "C1TrueDBGrid1"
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
        'PanelInfoColores
        '
        Me.PanelInfoColores.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelInfoColores.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelInfoColores.Controls.Add(Me.Label70)
        Me.PanelInfoColores.Controls.Add(Me.Label65)
        Me.PanelInfoColores.Controls.Add(Me.Label66)
        Me.PanelInfoColores.Controls.Add(Me.Label67)
        Me.PanelInfoColores.Controls.Add(Me.Label62)
        Me.PanelInfoColores.Controls.Add(Me.Label63)
        Me.PanelInfoColores.Controls.Add(Me.Label64)
        Me.PanelInfoColores.Controls.Add(Me.Label59)
        Me.PanelInfoColores.Controls.Add(Me.Label60)
        Me.PanelInfoColores.Controls.Add(Me.Label61)
        Me.PanelInfoColores.Controls.Add(Me.Label57)
        Me.PanelInfoColores.Controls.Add(Me.Label56)
        Me.PanelInfoColores.Controls.Add(Me.Label55)
        Me.PanelInfoColores.Controls.Add(Me.Label38)
        Me.PanelInfoColores.Controls.Add(Me.Label37)
        Me.PanelInfoColores.Controls.Add(Me.Label39)
        Me.PanelInfoColores.Controls.Add(Me.Label40)
        Me.PanelInfoColores.Controls.Add(Me.Label41)
        Me.PanelInfoColores.Controls.Add(Me.Label42)
        Me.PanelInfoColores.Controls.Add(Me.Label43)
        Me.PanelInfoColores.Controls.Add(Me.Label44)
        Me.PanelInfoColores.Controls.Add(Me.Label58)
        Me.PanelInfoColores.Location = New System.Drawing.Point(837, 182)
        Me.PanelInfoColores.Name = "PanelInfoColores"
        Me.PanelInfoColores.Size = New System.Drawing.Size(327, 63)
        Me.PanelInfoColores.TabIndex = 195
        Me.PanelInfoColores.Visible = False
        '
        'Label70
        '
        Me.Label70.BackColor = System.Drawing.Color.Indigo
        Me.Label70.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label70.Location = New System.Drawing.Point(279, 1)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(40, 19)
        Me.Label70.TabIndex = 21
        Me.Label70.Text = "V"
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label65
        '
        Me.Label65.BackColor = System.Drawing.Color.ForestGreen
        Me.Label65.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label65.Location = New System.Drawing.Point(239, 41)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(40, 19)
        Me.Label65.TabIndex = 20
        Me.Label65.Text = "U"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label66
        '
        Me.Label66.BackColor = System.Drawing.Color.Crimson
        Me.Label66.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label66.Location = New System.Drawing.Point(239, 21)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(40, 19)
        Me.Label66.TabIndex = 19
        Me.Label66.Text = "T"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label67
        '
        Me.Label67.BackColor = System.Drawing.Color.Tan
        Me.Label67.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label67.Location = New System.Drawing.Point(239, 1)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(40, 19)
        Me.Label67.TabIndex = 18
        Me.Label67.Text = "S"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label62
        '
        Me.Label62.BackColor = System.Drawing.Color.Yellow
        Me.Label62.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label62.Location = New System.Drawing.Point(199, 41)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(40, 19)
        Me.Label62.TabIndex = 17
        Me.Label62.Text = "R"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label63
        '
        Me.Label63.BackColor = System.Drawing.Color.DeepPink
        Me.Label63.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label63.Location = New System.Drawing.Point(199, 21)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(40, 19)
        Me.Label63.TabIndex = 16
        Me.Label63.Text = "Q"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label64
        '
        Me.Label64.BackColor = System.Drawing.Color.Chartreuse
        Me.Label64.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label64.Location = New System.Drawing.Point(199, 1)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(40, 19)
        Me.Label64.TabIndex = 15
        Me.Label64.Text = "P"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label59
        '
        Me.Label59.BackColor = System.Drawing.Color.Plum
        Me.Label59.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label59.Location = New System.Drawing.Point(159, 41)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(40, 19)
        Me.Label59.TabIndex = 14
        Me.Label59.Text = "O"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label60
        '
        Me.Label60.BackColor = System.Drawing.Color.DarkOrange
        Me.Label60.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label60.Location = New System.Drawing.Point(159, 21)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(40, 19)
        Me.Label60.TabIndex = 13
        Me.Label60.Text = "N"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label61
        '
        Me.Label61.BackColor = System.Drawing.Color.Red
        Me.Label61.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label61.Location = New System.Drawing.Point(159, 1)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(40, 19)
        Me.Label61.TabIndex = 12
        Me.Label61.Text = "M"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label57
        '
        Me.Label57.BackColor = System.Drawing.Color.DarkOrchid
        Me.Label57.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label57.Location = New System.Drawing.Point(119, 41)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(40, 19)
        Me.Label57.TabIndex = 11
        Me.Label57.Text = "L"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label56
        '
        Me.Label56.BackColor = System.Drawing.Color.RoyalBlue
        Me.Label56.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label56.Location = New System.Drawing.Point(119, 21)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(40, 19)
        Me.Label56.TabIndex = 10
        Me.Label56.Text = "K"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label55
        '
        Me.Label55.BackColor = System.Drawing.Color.Sienna
        Me.Label55.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label55.Location = New System.Drawing.Point(119, 1)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(40, 19)
        Me.Label55.TabIndex = 9
        Me.Label55.Text = "J"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.Color.Olive
        Me.Label38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label38.Location = New System.Drawing.Point(81, 41)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(40, 19)
        Me.Label38.TabIndex = 8
        Me.Label38.Text = "I"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.Label37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label37.Location = New System.Drawing.Point(81, 21)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(39, 19)
        Me.Label37.TabIndex = 7
        Me.Label37.Text = "H"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.Color.IndianRed
        Me.Label39.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label39.Location = New System.Drawing.Point(80, 1)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(40, 19)
        Me.Label39.TabIndex = 6
        Me.Label39.Text = "G"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.Color.DarkGray
        Me.Label40.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label40.Location = New System.Drawing.Point(41, 41)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(40, 19)
        Me.Label40.TabIndex = 5
        Me.Label40.Text = "F"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.Color.Khaki
        Me.Label41.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label41.Location = New System.Drawing.Point(41, 21)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(40, 19)
        Me.Label41.TabIndex = 4
        Me.Label41.Text = "E"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.Color.SkyBlue
        Me.Label42.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label42.Location = New System.Drawing.Point(41, 1)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(40, 19)
        Me.Label42.TabIndex = 3
        Me.Label42.Text = "D"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.Color.White
        Me.Label43.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label43.Location = New System.Drawing.Point(1, 1)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(40, 19)
        Me.Label43.TabIndex = 2
        Me.Label43.Text = "A"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.Color.PaleGreen
        Me.Label44.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label44.Location = New System.Drawing.Point(1, 21)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(40, 19)
        Me.Label44.TabIndex = 1
        Me.Label44.Text = "B"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label58
        '
        Me.Label58.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label58.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label58.Location = New System.Drawing.Point(1, 41)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(40, 19)
        Me.Label58.TabIndex = 0
        Me.Label58.Text = "C"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelCuentaCorreoIndiv
        '
        Me.PanelCuentaCorreoIndiv.BackColor = System.Drawing.Color.Navy
        Me.PanelCuentaCorreoIndiv.Controls.Add(Me.Panel9)
        Me.PanelCuentaCorreoIndiv.Location = New System.Drawing.Point(205, 358)
        Me.PanelCuentaCorreoIndiv.Name = "PanelCuentaCorreoIndiv"
        Me.PanelCuentaCorreoIndiv.Size = New System.Drawing.Size(810, 414)
        Me.PanelCuentaCorreoIndiv.TabIndex = 196
        Me.PanelCuentaCorreoIndiv.Visible = False
        '
        'Panel9
        '
        Me.Panel9.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel9.BackColor = System.Drawing.Color.MistyRose
        Me.Panel9.Controls.Add(Me.Label77)
        Me.Panel9.Controls.Add(Me.cbTipo)
        Me.Panel9.Controls.Add(Me.chkSSLIndiv)
        Me.Panel9.Controls.Add(Me.txtFirmaIndiv)
        Me.Panel9.Controls.Add(Me.txtPuertoSMTPIndiv)
        Me.Panel9.Controls.Add(Me.Label54)
        Me.Panel9.Controls.Add(Me.Label68)
        Me.Panel9.Controls.Add(Me.btnCancelMAilIndiv)
        Me.Panel9.Controls.Add(Me.txtCCOIndiv)
        Me.Panel9.Controls.Add(Me.btnOKMailIndiv)
        Me.Panel9.Controls.Add(Me.Label69)
        Me.Panel9.Controls.Add(Me.txtAsuntoIndiv)
        Me.Panel9.Controls.Add(Me.txtSMTPIndiv)
        Me.Panel9.Controls.Add(Me.Label71)
        Me.Panel9.Controls.Add(Me.Label72)
        Me.Panel9.Controls.Add(Me.txtPasswordIndiv)
        Me.Panel9.Controls.Add(Me.Label73)
        Me.Panel9.Controls.Add(Me.txtUsuarioIndiv)
        Me.Panel9.Controls.Add(Me.Label74)
        Me.Panel9.Controls.Add(Me.txtNombreMostrarIndiv)
        Me.Panel9.Controls.Add(Me.Label75)
        Me.Panel9.Controls.Add(Me.txtDireccionIndiv)
        Me.Panel9.Controls.Add(Me.Label76)
        Me.Panel9.Location = New System.Drawing.Point(4, 4)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(802, 406)
        Me.Panel9.TabIndex = 2
        '
        'Label77
        '
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(371, 21)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(71, 14)
        Me.Label77.TabIndex = 153
        Me.Label77.Text = "Tipo Report"
        '
        'cbTipo
        '
        Me.cbTipo.FormattingEnabled = True
        Me.cbTipo.Items.AddRange(New Object() {"Report Tipo A", "Report Tipo B", "Report Tipo C", "Report Tipo D", "Report Tipo E", "Report Tipo F", "Report Tipo G", "Report Tipo H", "Report Tipo I", "Report Tipo J", "Report Tipo K", "Report Tipo L", "Report Tipo M", "Report Tipo N", "Report Tipo O", "Report Tipo P", "Report Tipo Q", "Report Tipo R", "Report Tipo S", "Report Tipo T", "Report Tipo U", "Report Tipo V"})
        Me.cbTipo.Location = New System.Drawing.Point(445, 17)
        Me.cbTipo.Name = "cbTipo"
        Me.cbTipo.Size = New System.Drawing.Size(122, 22)
        Me.cbTipo.TabIndex = 152
        '
        'chkSSLIndiv
        '
        Me.chkSSLIndiv.AutoSize = True
        Me.chkSSLIndiv.Location = New System.Drawing.Point(410, 158)
        Me.chkSSLIndiv.Name = "chkSSLIndiv"
        Me.chkSSLIndiv.Size = New System.Drawing.Size(47, 18)
        Me.chkSSLIndiv.TabIndex = 151
        Me.chkSSLIndiv.Text = "SSL"
        Me.chkSSLIndiv.UseVisualStyleBackColor = True
        '
        'txtFirmaIndiv
        '
        Me.txtFirmaIndiv.Location = New System.Drawing.Point(140, 206)
        Me.txtFirmaIndiv.MaxLength = 4000
        Me.txtFirmaIndiv.Name = "txtFirmaIndiv"
        Me.txtFirmaIndiv.Size = New System.Drawing.Size(651, 168)
        Me.txtFirmaIndiv.TabIndex = 0
        Me.txtFirmaIndiv.Text = ""
        '
        'txtPuertoSMTPIndiv
        '
        Me.txtPuertoSMTPIndiv.Location = New System.Drawing.Point(363, 156)
        Me.txtPuertoSMTPIndiv.MaxLength = 4
        Me.txtPuertoSMTPIndiv.Name = "txtPuertoSMTPIndiv"
        Me.txtPuertoSMTPIndiv.Size = New System.Drawing.Size(41, 20)
        Me.txtPuertoSMTPIndiv.TabIndex = 150
        Me.txtPuertoSMTPIndiv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(373, 57)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(31, 14)
        Me.Label54.TabIndex = 130
        Me.Label54.Text = "CCO"
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(26, 209)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(38, 14)
        Me.Label68.TabIndex = 2
        Me.Label68.Text = "Firma"
        '
        'btnCancelMAilIndiv
        '
        Me.btnCancelMAilIndiv.Image = CType(resources.GetObject("btnCancelMAilIndiv.Image"), System.Drawing.Image)
        Me.btnCancelMAilIndiv.Location = New System.Drawing.Point(769, 378)
        Me.btnCancelMAilIndiv.Name = "btnCancelMAilIndiv"
        Me.btnCancelMAilIndiv.Size = New System.Drawing.Size(22, 22)
        Me.btnCancelMAilIndiv.TabIndex = 149
        Me.btnCancelMAilIndiv.UseVisualStyleBackColor = True
        '
        'txtCCOIndiv
        '
        Me.txtCCOIndiv.Location = New System.Drawing.Point(410, 54)
        Me.txtCCOIndiv.MaxLength = 100
        Me.txtCCOIndiv.Name = "txtCCOIndiv"
        Me.txtCCOIndiv.Size = New System.Drawing.Size(221, 20)
        Me.txtCCOIndiv.TabIndex = 129
        '
        'btnOKMailIndiv
        '
        Me.btnOKMailIndiv.Image = CType(resources.GetObject("btnOKMailIndiv.Image"), System.Drawing.Image)
        Me.btnOKMailIndiv.Location = New System.Drawing.Point(746, 378)
        Me.btnOKMailIndiv.Name = "btnOKMailIndiv"
        Me.btnOKMailIndiv.Size = New System.Drawing.Size(22, 22)
        Me.btnOKMailIndiv.TabIndex = 148
        Me.btnOKMailIndiv.UseVisualStyleBackColor = True
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(26, 159)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(88, 14)
        Me.Label69.TabIndex = 140
        Me.Label69.Text = "Servidor SMTP"
        '
        'txtAsuntoIndiv
        '
        Me.txtAsuntoIndiv.Location = New System.Drawing.Point(140, 180)
        Me.txtAsuntoIndiv.MaxLength = 100
        Me.txtAsuntoIndiv.Name = "txtAsuntoIndiv"
        Me.txtAsuntoIndiv.Size = New System.Drawing.Size(395, 20)
        Me.txtAsuntoIndiv.TabIndex = 4
        '
        'txtSMTPIndiv
        '
        Me.txtSMTPIndiv.Location = New System.Drawing.Point(140, 156)
        Me.txtSMTPIndiv.MaxLength = 100
        Me.txtSMTPIndiv.Name = "txtSMTPIndiv"
        Me.txtSMTPIndiv.Size = New System.Drawing.Size(221, 20)
        Me.txtSMTPIndiv.TabIndex = 139
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(26, 183)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(47, 14)
        Me.Label71.TabIndex = 3
        Me.Label71.Text = "Asunto"
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(26, 133)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(63, 14)
        Me.Label72.TabIndex = 136
        Me.Label72.Text = "Password"
        '
        'txtPasswordIndiv
        '
        Me.txtPasswordIndiv.Location = New System.Drawing.Point(140, 130)
        Me.txtPasswordIndiv.MaxLength = 100
        Me.txtPasswordIndiv.Name = "txtPasswordIndiv"
        Me.txtPasswordIndiv.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswordIndiv.Size = New System.Drawing.Size(221, 20)
        Me.txtPasswordIndiv.TabIndex = 135
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(26, 108)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(49, 14)
        Me.Label73.TabIndex = 134
        Me.Label73.Text = "Usuario"
        '
        'txtUsuarioIndiv
        '
        Me.txtUsuarioIndiv.Location = New System.Drawing.Point(140, 105)
        Me.txtUsuarioIndiv.MaxLength = 100
        Me.txtUsuarioIndiv.Name = "txtUsuarioIndiv"
        Me.txtUsuarioIndiv.Size = New System.Drawing.Size(221, 20)
        Me.txtUsuarioIndiv.TabIndex = 133
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(26, 82)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(107, 14)
        Me.Label74.TabIndex = 132
        Me.Label74.Text = "Nombre a Mostrar"
        '
        'txtNombreMostrarIndiv
        '
        Me.txtNombreMostrarIndiv.Location = New System.Drawing.Point(140, 79)
        Me.txtNombreMostrarIndiv.MaxLength = 100
        Me.txtNombreMostrarIndiv.Name = "txtNombreMostrarIndiv"
        Me.txtNombreMostrarIndiv.Size = New System.Drawing.Size(221, 20)
        Me.txtNombreMostrarIndiv.TabIndex = 131
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(26, 57)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(93, 14)
        Me.Label75.TabIndex = 130
        Me.Label75.Text = "Direccion E-Mail"
        '
        'txtDireccionIndiv
        '
        Me.txtDireccionIndiv.Location = New System.Drawing.Point(140, 54)
        Me.txtDireccionIndiv.MaxLength = 100
        Me.txtDireccionIndiv.Name = "txtDireccionIndiv"
        Me.txtDireccionIndiv.Size = New System.Drawing.Size(221, 20)
        Me.txtDireccionIndiv.TabIndex = 129
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label76.Location = New System.Drawing.Point(13, 12)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(291, 22)
        Me.Label76.TabIndex = 126
        Me.Label76.Text = "Configuración Mail - Individual"
        '
        'frmControlFactuWeb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(1204, 806)
        Me.Controls.Add(Me.PanelEnvio)
        Me.Controls.Add(Me.PanelCuentaCorreo)
        Me.Controls.Add(Me.PanelCuentaCorreoIndiv)
        Me.Controls.Add(Me.PanelInfoColores)
        Me.Controls.Add(Me.PanelActivacionFacturaE)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnInfoColores)
        Me.Controls.Add(Me.gbXML)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.gbFechas)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.PanelInformacion)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.crv)
        Me.Controls.Add(Me.gridBuscar)
        Me.Controls.Add(Me.PanelCuentaCorreoC)
        Me.Controls.Add(Me.PanelCuentaCorreoB)
        Me.Controls.Add(Me.PanelCuentaCorreoMas)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmControlFactuWeb"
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
        Me.PanelEnvio.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.PanelCuentaCorreo.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.gbFechas.ResumeLayout(False)
        Me.gbFechas.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.gbXML.ResumeLayout(False)
        Me.PanelActivacionFacturaE.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.PanelCuentaCorreoB.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.PanelCuentaCorreoC.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.PanelCuentaCorreoMas.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelInfoColores.ResumeLayout(False)
        Me.PanelCuentaCorreoIndiv.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
