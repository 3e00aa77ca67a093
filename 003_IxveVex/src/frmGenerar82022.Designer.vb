Partial Class frmGenerar82022
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenerar82022))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Explorer = New System.Windows.Forms.OpenFileDialog()
        Me.btnGenerar = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pnlZonaCalidad = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnContinuarZonaCalidad = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbRD = New System.Windows.Forms.RadioButton()
        Me.rbRC = New System.Windows.Forms.RadioButton()
        Me.rbSU = New System.Windows.Forms.RadioButton()
        Me.rbU = New System.Windows.Forms.RadioButton()
        Me.cargando2 = New System.Windows.Forms.PictureBox()
        Me.ChkA2 = New System.Windows.Forms.CheckBox()
        Me.cargandob21 = New System.Windows.Forms.PictureBox()
        Me.chkB21 = New System.Windows.Forms.CheckBox()
        Me.cargandoC2 = New System.Windows.Forms.PictureBox()
        Me.rbResumen = New System.Windows.Forms.RadioButton()
        Me.cargandoB2 = New System.Windows.Forms.PictureBox()
        Me.rbDiferenciado = New System.Windows.Forms.RadioButton()
        Me.cargando1 = New System.Windows.Forms.PictureBox()
        Me.chkFC2 = New System.Windows.Forms.CheckBox()
        Me.chkB2 = New System.Windows.Forms.CheckBox()
        Me.chkA1 = New System.Windows.Forms.CheckBox()
        Me.chkA4 = New System.Windows.Forms.CheckBox()
        Me.cargando4 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnImportarMunicipios = New System.Windows.Forms.Button()
        Me.pnlFechaAlta = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RBFechaAlta = New System.Windows.Forms.RadioButton()
        Me.RBFechaAltaComer = New System.Windows.Forms.RadioButton()
        Me.btnContinuarFechaAlta = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtCCAA = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnlZonaCalidad.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.cargando2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargandob21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargandoC2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargandoB2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlFechaAlta.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(923, 39)
        Me.ToolBar.TabIndex = 25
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
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.AliceBlue
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label9.Location = New System.Drawing.Point(12, 39)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(309, 26)
        Me.Label9.TabIndex = 174
        Me.Label9.Text = "Generar ficheros circular 8/2021"
        '
        'btnGenerar
        '
        Me.btnGenerar.Location = New System.Drawing.Point(332, 384)
        Me.btnGenerar.Name = "btnGenerar"
        Me.btnGenerar.Size = New System.Drawing.Size(205, 44)
        Me.btnGenerar.TabIndex = 178
        Me.btnGenerar.Text = "Generar ficheros"
        Me.btnGenerar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGenerar.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TxtCCAA)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.pnlZonaCalidad)
        Me.GroupBox2.Controls.Add(Me.cargando2)
        Me.GroupBox2.Controls.Add(Me.ChkA2)
        Me.GroupBox2.Controls.Add(Me.cargandob21)
        Me.GroupBox2.Controls.Add(Me.chkB21)
        Me.GroupBox2.Controls.Add(Me.cargandoC2)
        Me.GroupBox2.Controls.Add(Me.rbResumen)
        Me.GroupBox2.Controls.Add(Me.cargandoB2)
        Me.GroupBox2.Controls.Add(Me.rbDiferenciado)
        Me.GroupBox2.Controls.Add(Me.cargando1)
        Me.GroupBox2.Controls.Add(Me.chkFC2)
        Me.GroupBox2.Controls.Add(Me.chkB2)
        Me.GroupBox2.Controls.Add(Me.chkA1)
        Me.GroupBox2.Controls.Add(Me.chkA4)
        Me.GroupBox2.Controls.Add(Me.cargando4)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 90)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(895, 266)
        Me.GroupBox2.TabIndex = 185
        Me.GroupBox2.TabStop = False
        '
        'pnlZonaCalidad
        '
        Me.pnlZonaCalidad.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.pnlZonaCalidad.Controls.Add(Me.Panel2)
        Me.pnlZonaCalidad.Location = New System.Drawing.Point(198, 11)
        Me.pnlZonaCalidad.MaximumSize = New System.Drawing.Size(495, 165)
        Me.pnlZonaCalidad.MinimumSize = New System.Drawing.Size(495, 165)
        Me.pnlZonaCalidad.Name = "pnlZonaCalidad"
        Me.pnlZonaCalidad.Size = New System.Drawing.Size(495, 165)
        Me.pnlZonaCalidad.TabIndex = 186
        Me.pnlZonaCalidad.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Controls.Add(Me.btnContinuarZonaCalidad)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(489, 159)
        Me.Panel2.TabIndex = 0
        '
        'btnContinuarZonaCalidad
        '
        Me.btnContinuarZonaCalidad.Location = New System.Drawing.Point(398, 129)
        Me.btnContinuarZonaCalidad.Name = "btnContinuarZonaCalidad"
        Me.btnContinuarZonaCalidad.Size = New System.Drawing.Size(84, 25)
        Me.btnContinuarZonaCalidad.TabIndex = 187
        Me.btnContinuarZonaCalidad.Text = "Continuar"
        Me.btnContinuarZonaCalidad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnContinuarZonaCalidad.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbRD)
        Me.GroupBox1.Controls.Add(Me.rbRC)
        Me.GroupBox1.Controls.Add(Me.rbSU)
        Me.GroupBox1.Controls.Add(Me.rbU)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(474, 114)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Seleccione la Zona de Calidad"
        '
        'rbRD
        '
        Me.rbRD.AutoSize = True
        Me.rbRD.Location = New System.Drawing.Point(21, 90)
        Me.rbRD.Name = "rbRD"
        Me.rbRD.Size = New System.Drawing.Size(312, 18)
        Me.rbRD.TabIndex = 3
        Me.rbRD.Text = "RD - Zona Rural Dispersa. Menos de 200 suministros"
        Me.rbRD.UseVisualStyleBackColor = True
        '
        'rbRC
        '
        Me.rbRC.AutoSize = True
        Me.rbRC.Location = New System.Drawing.Point(21, 67)
        Me.rbRC.Name = "rbRC"
        Me.rbRC.Size = New System.Drawing.Size(347, 18)
        Me.rbRC.TabIndex = 2
        Me.rbRC.Text = "RC - Zona Rural Concentrada. Entre 200 y 2.000 suministros"
        Me.rbRC.UseVisualStyleBackColor = True
        '
        'rbSU
        '
        Me.rbSU.AutoSize = True
        Me.rbSU.Location = New System.Drawing.Point(21, 43)
        Me.rbSU.Name = "rbSU"
        Me.rbSU.Size = New System.Drawing.Size(446, 18)
        Me.rbSU.TabIndex = 1
        Me.rbSU.Text = "SU - Zona Semi Urbana. Entre 2.000 y 20.000 excluyendo capitales de provincia"
        Me.rbSU.UseVisualStyleBackColor = True
        '
        'rbU
        '
        Me.rbU.AutoSize = True
        Me.rbU.Checked = True
        Me.rbU.Location = New System.Drawing.Point(21, 19)
        Me.rbU.Name = "rbU"
        Me.rbU.Size = New System.Drawing.Size(395, 18)
        Me.rbU.TabIndex = 0
        Me.rbU.TabStop = True
        Me.rbU.Text = "U - Zona Urbana. Más de 20.000 suministros o capitales de provincia"
        Me.rbU.UseVisualStyleBackColor = True
        '
        'cargando2
        '
        Me.cargando2.Image = My.Resources.Resources.loading4
        Me.cargando2.Location = New System.Drawing.Point(8, 39)
        Me.cargando2.Name = "cargando2"
        Me.cargando2.Size = New System.Drawing.Size(16, 16)
        Me.cargando2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando2.TabIndex = 210
        Me.cargando2.TabStop = False
        Me.cargando2.Visible = False
        '
        'ChkA2
        '
        Me.ChkA2.AutoSize = True
        Me.ChkA2.Location = New System.Drawing.Point(30, 39)
        Me.ChkA2.Name = "ChkA2"
        Me.ChkA2.Size = New System.Drawing.Size(522, 18)
        Me.ChkA2.TabIndex = 211
        Me.ChkA2.Text = "Formulario A2 - Información relativa a la generación conectada a sus redes de dis" &
    "tribución"
        Me.ChkA2.UseVisualStyleBackColor = True
        '
        'cargandob21
        '
        Me.cargandob21.Image = My.Resources.Resources.loading4
        Me.cargandob21.Location = New System.Drawing.Point(8, 129)
        Me.cargandob21.Name = "cargandob21"
        Me.cargandob21.Size = New System.Drawing.Size(16, 16)
        Me.cargandob21.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargandob21.TabIndex = 207
        Me.cargandob21.TabStop = False
        Me.cargandob21.Visible = False
        '
        'chkB21
        '
        Me.chkB21.AutoSize = True
        Me.chkB21.Location = New System.Drawing.Point(30, 127)
        Me.chkB21.Name = "chkB21"
        Me.chkB21.Size = New System.Drawing.Size(343, 18)
        Me.chkB21.TabIndex = 206
        Me.chkB21.Text = "Formulario B2.1 -Máquinas en Centros de Transformación"
        Me.chkB21.UseVisualStyleBackColor = True
        '
        'cargandoC2
        '
        Me.cargandoC2.Image = My.Resources.Resources.loading4
        Me.cargandoC2.Location = New System.Drawing.Point(8, 207)
        Me.cargandoC2.Name = "cargandoC2"
        Me.cargandoC2.Size = New System.Drawing.Size(16, 16)
        Me.cargandoC2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargandoC2.TabIndex = 199
        Me.cargandoC2.TabStop = False
        Me.cargandoC2.Visible = False
        '
        'rbResumen
        '
        Me.rbResumen.AutoSize = True
        Me.rbResumen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbResumen.Location = New System.Drawing.Point(349, 226)
        Me.rbResumen.Name = "rbResumen"
        Me.rbResumen.Size = New System.Drawing.Size(95, 18)
        Me.rbResumen.TabIndex = 201
        Me.rbResumen.TabStop = True
        Me.rbResumen.Text = "C2 - Resumido"
        Me.rbResumen.UseVisualStyleBackColor = True
        Me.rbResumen.Visible = False
        '
        'cargandoB2
        '
        Me.cargandoB2.Image = My.Resources.Resources.loading4
        Me.cargandoB2.Location = New System.Drawing.Point(8, 106)
        Me.cargandoB2.Name = "cargandoB2"
        Me.cargandoB2.Size = New System.Drawing.Size(16, 16)
        Me.cargandoB2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargandoB2.TabIndex = 198
        Me.cargandoB2.TabStop = False
        Me.cargandoB2.Visible = False
        '
        'rbDiferenciado
        '
        Me.rbDiferenciado.AutoSize = True
        Me.rbDiferenciado.Checked = True
        Me.rbDiferenciado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDiferenciado.Location = New System.Drawing.Point(134, 226)
        Me.rbDiferenciado.Name = "rbDiferenciado"
        Me.rbDiferenciado.Size = New System.Drawing.Size(181, 18)
        Me.rbDiferenciado.TabIndex = 200
        Me.rbDiferenciado.TabStop = True
        Me.rbDiferenciado.Text = "C2 - Diferenciado por municipios"
        Me.rbDiferenciado.UseVisualStyleBackColor = True
        Me.rbDiferenciado.Visible = False
        '
        'cargando1
        '
        Me.cargando1.Image = My.Resources.Resources.loading4
        Me.cargando1.Location = New System.Drawing.Point(8, 16)
        Me.cargando1.Name = "cargando1"
        Me.cargando1.Size = New System.Drawing.Size(16, 16)
        Me.cargando1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando1.TabIndex = 188
        Me.cargando1.TabStop = False
        Me.cargando1.Visible = False
        '
        'chkFC2
        '
        Me.chkFC2.AutoSize = True
        Me.chkFC2.Location = New System.Drawing.Point(30, 205)
        Me.chkFC2.Name = "chkFC2"
        Me.chkFC2.Size = New System.Drawing.Size(872, 18)
        Me.chkFC2.TabIndex = 196
        Me.chkFC2.Text = "Formulario C2 - Desglose de los importes devengados para dar cumplimiento de la Ta" &
    "sa de Ocupación de la Vía Pública ante las Administraciones Locales"
        Me.chkFC2.UseVisualStyleBackColor = True
        '
        'chkB2
        '
        Me.chkB2.AutoSize = True
        Me.chkB2.Location = New System.Drawing.Point(30, 104)
        Me.chkB2.Name = "chkB2"
        Me.chkB2.Size = New System.Drawing.Size(264, 18)
        Me.chkB2.TabIndex = 195
        Me.chkB2.Text = "Formulario B2 - Centros de Transformación"
        Me.chkB2.UseVisualStyleBackColor = True
        '
        'chkA1
        '
        Me.chkA1.AutoSize = True
        Me.chkA1.Location = New System.Drawing.Point(30, 16)
        Me.chkA1.Name = "chkA1"
        Me.chkA1.Size = New System.Drawing.Size(493, 18)
        Me.chkA1.TabIndex = 188
        Me.chkA1.Text = "Formulario A1 - Información relativa a la demanda, salvo suministros a distribuid" &
    "oras"
        Me.chkA1.UseVisualStyleBackColor = True
        '
        'chkA4
        '
        Me.chkA4.AutoSize = True
        Me.chkA4.Location = New System.Drawing.Point(30, 61)
        Me.chkA4.Name = "chkA4"
        Me.chkA4.Size = New System.Drawing.Size(442, 18)
        Me.chkA4.TabIndex = 204
        Me.chkA4.Text = "Formulario A4 - Información relativa a la conectividad de los clientes a la red"
        Me.chkA4.UseVisualStyleBackColor = True
        '
        'cargando4
        '
        Me.cargando4.Image = My.Resources.Resources.loading4
        Me.cargando4.Location = New System.Drawing.Point(8, 63)
        Me.cargando4.Name = "cargando4"
        Me.cargando4.Size = New System.Drawing.Size(16, 16)
        Me.cargando4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando4.TabIndex = 205
        Me.cargando4.TabStop = False
        Me.cargando4.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Location = New System.Drawing.Point(914, 236)
        Me.Panel1.MaximumSize = New System.Drawing.Size(495, 165)
        Me.Panel1.MinimumSize = New System.Drawing.Size(495, 165)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(495, 165)
        Me.Panel1.TabIndex = 187
        Me.Panel1.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.Controls.Add(Me.Label1)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Controls.Add(Me.Button1)
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(489, 159)
        Me.Panel3.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 14)
        Me.Label1.TabIndex = 189
        Me.Label1.Text = "Formulario 1"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.Info
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Location = New System.Drawing.Point(3, 38)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(480, 116)
        Me.Panel4.TabIndex = 188
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 14)
        Me.Label2.TabIndex = 190
        Me.Label2.Text = "Información necesaria."
        '
        'Button1
        '
        Me.Button1.BackgroundImage = My.Resources.Resources._exit
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button1.Location = New System.Drawing.Point(462, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 24)
        Me.Button1.TabIndex = 187
        Me.Button1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnImportarMunicipios
        '
        Me.btnImportarMunicipios.Location = New System.Drawing.Point(772, 391)
        Me.btnImportarMunicipios.Name = "btnImportarMunicipios"
        Me.btnImportarMunicipios.Size = New System.Drawing.Size(136, 31)
        Me.btnImportarMunicipios.TabIndex = 188
        Me.btnImportarMunicipios.Text = "Importar municipios"
        Me.btnImportarMunicipios.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnImportarMunicipios.UseVisualStyleBackColor = True
        '
        'pnlFechaAlta
        '
        Me.pnlFechaAlta.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnlFechaAlta.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.pnlFechaAlta.Controls.Add(Me.Panel6)
        Me.pnlFechaAlta.Location = New System.Drawing.Point(265, 131)
        Me.pnlFechaAlta.MaximumSize = New System.Drawing.Size(495, 165)
        Me.pnlFechaAlta.Name = "pnlFechaAlta"
        Me.pnlFechaAlta.Size = New System.Drawing.Size(332, 142)
        Me.pnlFechaAlta.TabIndex = 189
        Me.pnlFechaAlta.Visible = False
        '
        'Panel6
        '
        Me.Panel6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel6.BackColor = System.Drawing.SystemColors.Control
        Me.Panel6.Controls.Add(Me.GroupBox3)
        Me.Panel6.Controls.Add(Me.btnContinuarFechaAlta)
        Me.Panel6.Location = New System.Drawing.Point(12, 4)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(309, 133)
        Me.Panel6.TabIndex = 1
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RBFechaAlta)
        Me.GroupBox3.Controls.Add(Me.RBFechaAltaComer)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 9)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(286, 86)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Seleccione el campo usado como fecha de alta"
        '
        'RBFechaAlta
        '
        Me.RBFechaAlta.AutoSize = True
        Me.RBFechaAlta.Location = New System.Drawing.Point(21, 43)
        Me.RBFechaAlta.Name = "RBFechaAlta"
        Me.RBFechaAlta.Size = New System.Drawing.Size(78, 18)
        Me.RBFechaAlta.TabIndex = 1
        Me.RBFechaAlta.Text = "FechaAlta"
        Me.RBFechaAlta.UseVisualStyleBackColor = True
        '
        'RBFechaAltaComer
        '
        Me.RBFechaAltaComer.AutoSize = True
        Me.RBFechaAltaComer.Checked = True
        Me.RBFechaAltaComer.Location = New System.Drawing.Point(21, 19)
        Me.RBFechaAltaComer.Name = "RBFechaAltaComer"
        Me.RBFechaAltaComer.Size = New System.Drawing.Size(116, 18)
        Me.RBFechaAltaComer.TabIndex = 0
        Me.RBFechaAltaComer.TabStop = True
        Me.RBFechaAltaComer.Text = "FechaAltaComer"
        Me.RBFechaAltaComer.UseVisualStyleBackColor = True
        '
        'btnContinuarFechaAlta
        '
        Me.btnContinuarFechaAlta.Location = New System.Drawing.Point(195, 100)
        Me.btnContinuarFechaAlta.Name = "btnContinuarFechaAlta"
        Me.btnContinuarFechaAlta.Size = New System.Drawing.Size(84, 25)
        Me.btnContinuarFechaAlta.TabIndex = 187
        Me.btnContinuarFechaAlta.Text = "Continuar"
        Me.btnContinuarFechaAlta.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnContinuarFechaAlta.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 6.25!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(40, 364)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(583, 11)
        Me.Label3.TabIndex = 212
        Me.Label3.Text = "* Se debe haber generado los consumos en Utilidades-Enlaces REE-Perfilar y Calcul" &
    "ar Consumos (Paso 1 -Generar Consumos)"
        Me.Label3.Visible = False
        '
        'TxtCCAA
        '
        Me.TxtCCAA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtCCAA.Location = New System.Drawing.Point(223, 225)
        Me.TxtCCAA.Name = "TxtCCAA"
        Me.TxtCCAA.Size = New System.Drawing.Size(66, 20)
        Me.TxtCCAA.TabIndex = 213
        Me.TxtCCAA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(131, 228)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(90, 14)
        Me.Label16.TabIndex = 212
        Me.Label16.Text = "Ine Comunidad"
        '
        'frmGenerar82022
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(923, 441)
        Me.Controls.Add(Me.pnlFechaAlta)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnImportarMunicipios)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnGenerar)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(929, 314)
        Me.Name = "frmGenerar82022"
        Me.Text = "Generar ficheros circular 8/2021"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pnlZonaCalidad.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.cargando2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargandob21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargandoC2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargandoB2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlFechaAlta.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Explorer As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnGenerar As System.Windows.Forms.Button
End Class
