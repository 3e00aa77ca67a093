Partial Class frmGenerar42015
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenerar42015))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Explorer = New System.Windows.Forms.OpenFileDialog()
        Me.btnGenerar = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cargando1_1 = New System.Windows.Forms.PictureBox()
        Me.chkF1_1 = New System.Windows.Forms.CheckBox()
        Me.cargando2B = New System.Windows.Forms.PictureBox()
        Me.chkF2B = New System.Windows.Forms.CheckBox()
        Me.cargando12 = New System.Windows.Forms.PictureBox()
        Me.chkF12 = New System.Windows.Forms.CheckBox()
        Me.cargando20 = New System.Windows.Forms.PictureBox()
        Me.chkF20 = New System.Windows.Forms.CheckBox()
        Me.cargando0 = New System.Windows.Forms.PictureBox()
        Me.chkF0 = New System.Windows.Forms.CheckBox()
        Me.cargando26D = New System.Windows.Forms.PictureBox()
        Me.rbResumen = New System.Windows.Forms.RadioButton()
        Me.cargando11 = New System.Windows.Forms.PictureBox()
        Me.cargando1bis = New System.Windows.Forms.PictureBox()
        Me.rbDiferenciado = New System.Windows.Forms.RadioButton()
        Me.cargando1 = New System.Windows.Forms.PictureBox()
        Me.chkF26D = New System.Windows.Forms.CheckBox()
        Me.chkF11 = New System.Windows.Forms.CheckBox()
        Me.chkF1bis = New System.Windows.Forms.CheckBox()
        Me.chkF1 = New System.Windows.Forms.CheckBox()
        Me.pnlZonaCalidad = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnContinuarZonaCalidad = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbRD = New System.Windows.Forms.RadioButton()
        Me.rbRC = New System.Windows.Forms.RadioButton()
        Me.rbSU = New System.Windows.Forms.RadioButton()
        Me.rbU = New System.Windows.Forms.RadioButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnImportarMunicipios = New System.Windows.Forms.Button()
        Me.pnlFechaAlta = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnContinuarFechaAlta = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RBFechaAlta = New System.Windows.Forms.RadioButton()
        Me.RBFechaAltaComer = New System.Windows.Forms.RadioButton()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.cargando1_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando2B, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando26D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando1bis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargando1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlZonaCalidad.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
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
        Me.Label9.Size = New System.Drawing.Size(311, 26)
        Me.Label9.TabIndex = 174
        Me.Label9.Text = "Generar ficheros circular 4/2015"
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
        Me.GroupBox2.Controls.Add(Me.cargando1_1)
        Me.GroupBox2.Controls.Add(Me.chkF1_1)
        Me.GroupBox2.Controls.Add(Me.cargando2B)
        Me.GroupBox2.Controls.Add(Me.chkF2B)
        Me.GroupBox2.Controls.Add(Me.cargando12)
        Me.GroupBox2.Controls.Add(Me.chkF12)
        Me.GroupBox2.Controls.Add(Me.cargando20)
        Me.GroupBox2.Controls.Add(Me.chkF20)
        Me.GroupBox2.Controls.Add(Me.cargando0)
        Me.GroupBox2.Controls.Add(Me.chkF0)
        Me.GroupBox2.Controls.Add(Me.cargando26D)
        Me.GroupBox2.Controls.Add(Me.rbResumen)
        Me.GroupBox2.Controls.Add(Me.cargando11)
        Me.GroupBox2.Controls.Add(Me.cargando1bis)
        Me.GroupBox2.Controls.Add(Me.rbDiferenciado)
        Me.GroupBox2.Controls.Add(Me.cargando1)
        Me.GroupBox2.Controls.Add(Me.chkF26D)
        Me.GroupBox2.Controls.Add(Me.chkF11)
        Me.GroupBox2.Controls.Add(Me.chkF1bis)
        Me.GroupBox2.Controls.Add(Me.chkF1)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 90)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(895, 266)
        Me.GroupBox2.TabIndex = 185
        Me.GroupBox2.TabStop = False
        '
        'cargando1_1
        '
        Me.cargando1_1.Image = My.Resources.Resources.loading4
        Me.cargando1_1.Location = New System.Drawing.Point(8, 65)
        Me.cargando1_1.Name = "cargando1_1"
        Me.cargando1_1.Size = New System.Drawing.Size(16, 16)
        Me.cargando1_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando1_1.TabIndex = 210
        Me.cargando1_1.TabStop = False
        Me.cargando1_1.Visible = False
        '
        'chkF1_1
        '
        Me.chkF1_1.AutoSize = True
        Me.chkF1_1.Location = New System.Drawing.Point(30, 65)
        Me.chkF1_1.Name = "chkF1_1"
        Me.chkF1_1.Size = New System.Drawing.Size(493, 18)
        Me.chkF1_1.TabIndex = 211
        Me.chkF1_1.Text = "Formulario 1 - Información relativa a la demanda salvo suministros a distribuidore" & _
    "s. *"
        Me.chkF1_1.UseVisualStyleBackColor = True
        '
        'cargando2B
        '
        Me.cargando2B.Image = My.Resources.Resources.loading4
        Me.cargando2B.Location = New System.Drawing.Point(8, 112)
        Me.cargando2B.Name = "cargando2B"
        Me.cargando2B.Size = New System.Drawing.Size(16, 16)
        Me.cargando2B.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando2B.TabIndex = 209
        Me.cargando2B.TabStop = False
        Me.cargando2B.Visible = False
        '
        'chkF2B
        '
        Me.chkF2B.AutoSize = True
        Me.chkF2B.Location = New System.Drawing.Point(30, 110)
        Me.chkF2B.Name = "chkF2B"
        Me.chkF2B.Size = New System.Drawing.Size(491, 18)
        Me.chkF2B.TabIndex = 208
        Me.chkF2B.Text = "Formulario 2B -Información descriptiva a la composición de los mercados atendidos." & _
    ""
        Me.chkF2B.UseVisualStyleBackColor = True
        '
        'cargando12
        '
        Me.cargando12.Image = My.Resources.Resources.loading4
        Me.cargando12.Location = New System.Drawing.Point(8, 159)
        Me.cargando12.Name = "cargando12"
        Me.cargando12.Size = New System.Drawing.Size(16, 16)
        Me.cargando12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando12.TabIndex = 207
        Me.cargando12.TabStop = False
        Me.cargando12.Visible = False
        '
        'chkF12
        '
        Me.chkF12.AutoSize = True
        Me.chkF12.Location = New System.Drawing.Point(30, 157)
        Me.chkF12.Name = "chkF12"
        Me.chkF12.Size = New System.Drawing.Size(757, 18)
        Me.chkF12.TabIndex = 206
        Me.chkF12.Text = "Formulario 12 - Información relativa al inventario de instalaciones de distribució" & _
    "n reales. Composición de centros de transformación."
        Me.chkF12.UseVisualStyleBackColor = True
        '
        'cargando20
        '
        Me.cargando20.Image = My.Resources.Resources.loading4
        Me.cargando20.Location = New System.Drawing.Point(8, 183)
        Me.cargando20.Name = "cargando20"
        Me.cargando20.Size = New System.Drawing.Size(16, 16)
        Me.cargando20.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando20.TabIndex = 205
        Me.cargando20.TabStop = False
        Me.cargando20.Visible = False
        '
        'chkF20
        '
        Me.chkF20.AutoSize = True
        Me.chkF20.Location = New System.Drawing.Point(30, 181)
        Me.chkF20.Name = "chkF20"
        Me.chkF20.Size = New System.Drawing.Size(400, 18)
        Me.chkF20.TabIndex = 204
        Me.chkF20.Text = "Formulario 20 - Información relativa a la conectividad de los clientes."
        Me.chkF20.UseVisualStyleBackColor = True
        '
        'cargando0
        '
        Me.cargando0.Image = My.Resources.Resources.loading4
        Me.cargando0.Location = New System.Drawing.Point(8, 19)
        Me.cargando0.Name = "cargando0"
        Me.cargando0.Size = New System.Drawing.Size(16, 16)
        Me.cargando0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando0.TabIndex = 203
        Me.cargando0.TabStop = False
        Me.cargando0.Visible = False
        '
        'chkF0
        '
        Me.chkF0.AutoSize = True
        Me.chkF0.Location = New System.Drawing.Point(30, 19)
        Me.chkF0.Name = "chkF0"
        Me.chkF0.Size = New System.Drawing.Size(370, 18)
        Me.chkF0.TabIndex = 202
        Me.chkF0.Text = "Formulario 0 - Información relativa a la declaración presentada."
        Me.chkF0.UseVisualStyleBackColor = True
        '
        'cargando26D
        '
        Me.cargando26D.Image = My.Resources.Resources.loading4
        Me.cargando26D.Location = New System.Drawing.Point(8, 207)
        Me.cargando26D.Name = "cargando26D"
        Me.cargando26D.Size = New System.Drawing.Size(16, 16)
        Me.cargando26D.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando26D.TabIndex = 199
        Me.cargando26D.TabStop = False
        Me.cargando26D.Visible = False
        '
        'rbResumen
        '
        Me.rbResumen.AutoSize = True
        Me.rbResumen.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbResumen.Location = New System.Drawing.Point(349, 226)
        Me.rbResumen.Name = "rbResumen"
        Me.rbResumen.Size = New System.Drawing.Size(101, 18)
        Me.rbResumen.TabIndex = 201
        Me.rbResumen.TabStop = True
        Me.rbResumen.Text = "26D - Resumido"
        Me.rbResumen.UseVisualStyleBackColor = True
        '
        'cargando11
        '
        Me.cargando11.Image = My.Resources.Resources.loading4
        Me.cargando11.Location = New System.Drawing.Point(8, 135)
        Me.cargando11.Name = "cargando11"
        Me.cargando11.Size = New System.Drawing.Size(16, 16)
        Me.cargando11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando11.TabIndex = 198
        Me.cargando11.TabStop = False
        Me.cargando11.Visible = False
        '
        'cargando1bis
        '
        Me.cargando1bis.Image = My.Resources.Resources.loading4
        Me.cargando1bis.Location = New System.Drawing.Point(8, 89)
        Me.cargando1bis.Name = "cargando1bis"
        Me.cargando1bis.Size = New System.Drawing.Size(16, 16)
        Me.cargando1bis.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando1bis.TabIndex = 197
        Me.cargando1bis.TabStop = False
        Me.cargando1bis.Visible = False
        '
        'rbDiferenciado
        '
        Me.rbDiferenciado.AutoSize = True
        Me.rbDiferenciado.Checked = True
        Me.rbDiferenciado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbDiferenciado.Location = New System.Drawing.Point(134, 226)
        Me.rbDiferenciado.Name = "rbDiferenciado"
        Me.rbDiferenciado.Size = New System.Drawing.Size(187, 18)
        Me.rbDiferenciado.TabIndex = 200
        Me.rbDiferenciado.TabStop = True
        Me.rbDiferenciado.Text = "26D - Diferenciado por municipios"
        Me.rbDiferenciado.UseVisualStyleBackColor = True
        '
        'cargando1
        '
        Me.cargando1.Image = My.Resources.Resources.loading4
        Me.cargando1.Location = New System.Drawing.Point(8, 42)
        Me.cargando1.Name = "cargando1"
        Me.cargando1.Size = New System.Drawing.Size(16, 16)
        Me.cargando1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando1.TabIndex = 188
        Me.cargando1.TabStop = False
        Me.cargando1.Visible = False
        '
        'chkF26D
        '
        Me.chkF26D.AutoSize = True
        Me.chkF26D.Location = New System.Drawing.Point(30, 205)
        Me.chkF26D.Name = "chkF26D"
        Me.chkF26D.Size = New System.Drawing.Size(845, 18)
        Me.chkF26D.TabIndex = 196
        Me.chkF26D.Text = "Formulario 26D - Información económico-financiera que permite conocer el detalle m" & _
    "unicipal correspondiente a la tasa de ocupación de la vía pública."
        Me.chkF26D.UseVisualStyleBackColor = True
        '
        'chkF11
        '
        Me.chkF11.AutoSize = True
        Me.chkF11.Location = New System.Drawing.Point(30, 133)
        Me.chkF11.Name = "chkF11"
        Me.chkF11.Size = New System.Drawing.Size(766, 18)
        Me.chkF11.TabIndex = 195
        Me.chkF11.Text = "Formulario 11 - Información relativa al inventario de instalaciones de distribuci" & _
    "ón reales. Caracteristicas de centros de transformación."
        Me.chkF11.UseVisualStyleBackColor = True
        '
        'chkF1bis
        '
        Me.chkF1bis.AutoSize = True
        Me.chkF1bis.Location = New System.Drawing.Point(30, 87)
        Me.chkF1bis.Name = "chkF1bis"
        Me.chkF1bis.Size = New System.Drawing.Size(717, 18)
        Me.chkF1bis.TabIndex = 194
        Me.chkF1bis.Text = "Formulario 1bis - Información relativa a la lectura de contadores y equipos de me" & _
    "dida de los clientes conectados a sus redes."
        Me.chkF1bis.UseVisualStyleBackColor = True
        '
        'chkF1
        '
        Me.chkF1.AutoSize = True
        Me.chkF1.Location = New System.Drawing.Point(30, 42)
        Me.chkF1.Name = "chkF1"
        Me.chkF1.Size = New System.Drawing.Size(486, 18)
        Me.chkF1.TabIndex = 188
        Me.chkF1.Text = "Formulario 1 - Información relativa a la demanda salvo suministros a distribuidor" & _
    "es."
        Me.chkF1.UseVisualStyleBackColor = True
        '
        'pnlZonaCalidad
        '
        Me.pnlZonaCalidad.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.pnlZonaCalidad.Controls.Add(Me.Panel2)
        Me.pnlZonaCalidad.Location = New System.Drawing.Point(917, 54)
        Me.pnlZonaCalidad.MaximumSize = New System.Drawing.Size(495, 165)
        Me.pnlZonaCalidad.MinimumSize = New System.Drawing.Size(495, 165)
        Me.pnlZonaCalidad.Name = "pnlZonaCalidad"
        Me.pnlZonaCalidad.Size = New System.Drawing.Size(495, 165)
        Me.pnlZonaCalidad.TabIndex = 186
        Me.pnlZonaCalidad.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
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
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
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
        Me.pnlFechaAlta.Location = New System.Drawing.Point(914, 178)
        Me.pnlFechaAlta.MaximumSize = New System.Drawing.Size(495, 165)
        Me.pnlFechaAlta.Name = "pnlFechaAlta"
        Me.pnlFechaAlta.Size = New System.Drawing.Size(318, 144)
        Me.pnlFechaAlta.TabIndex = 189
        Me.pnlFechaAlta.Visible = False
        '
        'Panel6
        '
        Me.Panel6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Panel6.BackColor = System.Drawing.SystemColors.Control
        Me.Panel6.Controls.Add(Me.btnContinuarFechaAlta)
        Me.Panel6.Controls.Add(Me.GroupBox3)
        Me.Panel6.Location = New System.Drawing.Point(5, 5)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(309, 133)
        Me.Panel6.TabIndex = 1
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
        Me.Label3.Text = "* Se debe haber generado los consumos en Utilidades-Enlaces REE-Perfilar y Calcul" & _
    "ar Consumos (Paso 1 -Generar Consumos)"
        '
        'frmGenerar42016
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(923, 441)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.pnlFechaAlta)
        Me.Controls.Add(Me.btnImportarMunicipios)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlZonaCalidad)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnGenerar)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(929, 314)
        Me.Name = "frmGenerar42016"
        Me.Text = "Generar ficheros circular 4/2015"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.cargando1_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando2B, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando26D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando1bis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargando1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlZonaCalidad.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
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
End Class
