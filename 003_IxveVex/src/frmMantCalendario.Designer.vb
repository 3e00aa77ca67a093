Partial Class frmMantCalendario
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMantCalendario))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Primero = New System.Windows.Forms.ToolStripButton()
        Me.Anterior = New System.Windows.Forms.ToolStripButton()
        Me.Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.lbl7 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbl5 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbl6 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lbl9 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lbl8 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.lbl11 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.lbl10 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lbl12 = New System.Windows.Forms.Label()
        Me.pnl7 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.pnl6 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.pnl5 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.pnl4 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.pnl2 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnl3 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pnl1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnl21 = New System.Windows.Forms.Panel()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.pnl14 = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.pnl20 = New System.Windows.Forms.Panel()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.pnl13 = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.pnl19 = New System.Windows.Forms.Panel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.pnl12 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnl18 = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.pnl11 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.pnl16 = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.pnl9 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnl17 = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.pnl10 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.pnl15 = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.pnl8 = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnl35 = New System.Windows.Forms.Panel()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.pnl28 = New System.Windows.Forms.Panel()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.pnl34 = New System.Windows.Forms.Panel()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.pnl27 = New System.Windows.Forms.Panel()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.pnl33 = New System.Windows.Forms.Panel()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.pnl26 = New System.Windows.Forms.Panel()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.pnl32 = New System.Windows.Forms.Panel()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.pnl25 = New System.Windows.Forms.Panel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.pnl30 = New System.Windows.Forms.Panel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.pnl23 = New System.Windows.Forms.Panel()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.pnl31 = New System.Windows.Forms.Panel()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.pnl24 = New System.Windows.Forms.Panel()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.pnl29 = New System.Windows.Forms.Panel()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.pnl22 = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.pnl42 = New System.Windows.Forms.Panel()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.pnl41 = New System.Windows.Forms.Panel()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.pnl40 = New System.Windows.Forms.Panel()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.pnl39 = New System.Windows.Forms.Panel()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.pnl37 = New System.Windows.Forms.Panel()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.pnl38 = New System.Windows.Forms.Panel()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.pnl36 = New System.Windows.Forms.Panel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Panel50 = New System.Windows.Forms.Panel()
        Me.lblMES = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel54 = New System.Windows.Forms.Panel()
        Me.Panel53 = New System.Windows.Forms.Panel()
        Me.Panel52 = New System.Windows.Forms.Panel()
        Me.Panel51 = New System.Windows.Forms.Panel()
        Me.rbINACTIVO = New System.Windows.Forms.RadioButton()
        Me.rbVISPERA = New System.Windows.Forms.RadioButton()
        Me.rbFESTIVO = New System.Windows.Forms.RadioButton()
        Me.rbNORMAL = New System.Windows.Forms.RadioButton()
        Me.BtnNomTipo2 = New System.Windows.Forms.Button()
        Me.BtnNomTipo1 = New System.Windows.Forms.Button()
        Me.BtnCodTipo = New System.Windows.Forms.Button()
        Me.TxtTipo2 = New System.Windows.Forms.TextBox()
        Me.TxtTipo1 = New System.Windows.Forms.TextBox()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.ComboMes = New System.Windows.Forms.ComboBox()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.TxtAño = New System.Windows.Forms.TextBox()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.btnCargar = New System.Windows.Forms.Button()
        Me.gridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ToolBar.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.pnl7.SuspendLayout()
        Me.pnl6.SuspendLayout()
        Me.pnl5.SuspendLayout()
        Me.pnl4.SuspendLayout()
        Me.pnl2.SuspendLayout()
        Me.pnl3.SuspendLayout()
        Me.pnl1.SuspendLayout()
        Me.pnl21.SuspendLayout()
        Me.pnl14.SuspendLayout()
        Me.pnl20.SuspendLayout()
        Me.pnl13.SuspendLayout()
        Me.pnl19.SuspendLayout()
        Me.pnl12.SuspendLayout()
        Me.pnl18.SuspendLayout()
        Me.pnl11.SuspendLayout()
        Me.pnl16.SuspendLayout()
        Me.pnl9.SuspendLayout()
        Me.pnl17.SuspendLayout()
        Me.pnl10.SuspendLayout()
        Me.pnl15.SuspendLayout()
        Me.pnl8.SuspendLayout()
        Me.pnl35.SuspendLayout()
        Me.pnl28.SuspendLayout()
        Me.pnl34.SuspendLayout()
        Me.pnl27.SuspendLayout()
        Me.pnl33.SuspendLayout()
        Me.pnl26.SuspendLayout()
        Me.pnl32.SuspendLayout()
        Me.pnl25.SuspendLayout()
        Me.pnl30.SuspendLayout()
        Me.pnl23.SuspendLayout()
        Me.pnl31.SuspendLayout()
        Me.pnl24.SuspendLayout()
        Me.pnl29.SuspendLayout()
        Me.pnl22.SuspendLayout()
        Me.pnl42.SuspendLayout()
        Me.pnl41.SuspendLayout()
        Me.pnl40.SuspendLayout()
        Me.pnl39.SuspendLayout()
        Me.pnl37.SuspendLayout()
        Me.pnl38.SuspendLayout()
        Me.pnl36.SuspendLayout()
        Me.Panel50.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir, Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(863, 39)
        Me.ToolBar.TabIndex = 41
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
        Me.Primero.Text = "Primer Registro"
        '
        'Anterior
        '
        Me.Anterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Anterior.Image = CType(resources.GetObject("Anterior.Image"), System.Drawing.Image)
        Me.Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Anterior.Name = "Anterior"
        Me.Anterior.Size = New System.Drawing.Size(36, 36)
        Me.Anterior.Text = "ToolStripButton2"
        Me.Anterior.ToolTipText = "Anterior Registro"
        '
        'Siguiente
        '
        Me.Siguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Siguiente.Image = CType(resources.GetObject("Siguiente.Image"), System.Drawing.Image)
        Me.Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Siguiente.Name = "Siguiente"
        Me.Siguiente.Size = New System.Drawing.Size(36, 36)
        Me.Siguiente.Text = "ToolStripButton3"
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
        Me.Ultimo.ToolTipText = "Último Registro"
        '
        'lbl7
        '
        Me.lbl7.AutoSize = True
        Me.lbl7.BackColor = System.Drawing.Color.AliceBlue
        Me.lbl7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl7.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl7.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lbl7.Location = New System.Drawing.Point(12, 52)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.Size = New System.Drawing.Size(306, 26)
        Me.lbl7.TabIndex = 164
        Me.lbl7.Text = "Mantenimiento de Calendarios"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lbl5)
        Me.Panel1.Location = New System.Drawing.Point(27, 198)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(97, 58)
        Me.Panel1.TabIndex = 165
        '
        'lbl5
        '
        Me.lbl5.BackColor = System.Drawing.Color.Gold
        Me.lbl5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl5.Location = New System.Drawing.Point(0, 0)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(95, 56)
        Me.lbl5.TabIndex = 1
        Me.lbl5.Text = "LUNES"
        Me.lbl5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.lbl6)
        Me.Panel2.Location = New System.Drawing.Point(123, 198)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(97, 58)
        Me.Panel2.TabIndex = 166
        '
        'lbl6
        '
        Me.lbl6.BackColor = System.Drawing.Color.Gold
        Me.lbl6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl6.Location = New System.Drawing.Point(0, 0)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(95, 56)
        Me.lbl6.TabIndex = 1
        Me.lbl6.Text = "MARTES"
        Me.lbl6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.lbl9)
        Me.Panel3.Location = New System.Drawing.Point(315, 198)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(97, 58)
        Me.Panel3.TabIndex = 168
        '
        'lbl9
        '
        Me.lbl9.BackColor = System.Drawing.Color.Gold
        Me.lbl9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl9.Location = New System.Drawing.Point(0, 0)
        Me.lbl9.Name = "lbl9"
        Me.lbl9.Size = New System.Drawing.Size(95, 56)
        Me.lbl9.TabIndex = 1
        Me.lbl9.Text = "JUEVES"
        Me.lbl9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.lbl8)
        Me.Panel4.Location = New System.Drawing.Point(219, 198)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(97, 58)
        Me.Panel4.TabIndex = 167
        '
        'lbl8
        '
        Me.lbl8.BackColor = System.Drawing.Color.Gold
        Me.lbl8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl8.Location = New System.Drawing.Point(0, 0)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.Size = New System.Drawing.Size(95, 56)
        Me.lbl8.TabIndex = 1
        Me.lbl8.Text = "MIÉRCOLES"
        Me.lbl8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.lbl11)
        Me.Panel5.Location = New System.Drawing.Point(507, 198)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(97, 58)
        Me.Panel5.TabIndex = 170
        '
        'lbl11
        '
        Me.lbl11.BackColor = System.Drawing.Color.Gold
        Me.lbl11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl11.Location = New System.Drawing.Point(0, 0)
        Me.lbl11.Name = "lbl11"
        Me.lbl11.Size = New System.Drawing.Size(95, 56)
        Me.lbl11.TabIndex = 1
        Me.lbl11.Text = "SÁBADO"
        Me.lbl11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.lbl10)
        Me.Panel6.Location = New System.Drawing.Point(411, 198)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(97, 58)
        Me.Panel6.TabIndex = 169
        '
        'lbl10
        '
        Me.lbl10.BackColor = System.Drawing.Color.Gold
        Me.lbl10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl10.Location = New System.Drawing.Point(0, 0)
        Me.lbl10.Name = "lbl10"
        Me.lbl10.Size = New System.Drawing.Size(95, 56)
        Me.lbl10.TabIndex = 1
        Me.lbl10.Text = "VIERNES"
        Me.lbl10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.lbl12)
        Me.Panel7.Location = New System.Drawing.Point(603, 198)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(97, 58)
        Me.Panel7.TabIndex = 171
        '
        'lbl12
        '
        Me.lbl12.BackColor = System.Drawing.Color.Gold
        Me.lbl12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl12.Location = New System.Drawing.Point(0, 0)
        Me.lbl12.Name = "lbl12"
        Me.lbl12.Size = New System.Drawing.Size(95, 56)
        Me.lbl12.TabIndex = 1
        Me.lbl12.Text = "DOMINGO"
        Me.lbl12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl7
        '
        Me.pnl7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl7.Controls.Add(Me.Label7)
        Me.pnl7.Location = New System.Drawing.Point(603, 255)
        Me.pnl7.Name = "pnl7"
        Me.pnl7.Size = New System.Drawing.Size(97, 58)
        Me.pnl7.TabIndex = 178
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(70, 41)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "7"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl6
        '
        Me.pnl6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl6.Controls.Add(Me.Label6)
        Me.pnl6.Location = New System.Drawing.Point(507, 255)
        Me.pnl6.Name = "pnl6"
        Me.pnl6.Size = New System.Drawing.Size(97, 58)
        Me.pnl6.TabIndex = 177
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(12, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 41)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "6"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl5
        '
        Me.pnl5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl5.Controls.Add(Me.Label5)
        Me.pnl5.Location = New System.Drawing.Point(411, 255)
        Me.pnl5.Name = "pnl5"
        Me.pnl5.Size = New System.Drawing.Size(97, 58)
        Me.pnl5.TabIndex = 176
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(12, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 41)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "5"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl4
        '
        Me.pnl4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl4.Controls.Add(Me.Label4)
        Me.pnl4.Location = New System.Drawing.Point(315, 255)
        Me.pnl4.Name = "pnl4"
        Me.pnl4.Size = New System.Drawing.Size(97, 58)
        Me.pnl4.TabIndex = 175
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 41)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "4"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl2
        '
        Me.pnl2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl2.Controls.Add(Me.Label2)
        Me.pnl2.Location = New System.Drawing.Point(123, 255)
        Me.pnl2.Name = "pnl2"
        Me.pnl2.Size = New System.Drawing.Size(97, 58)
        Me.pnl2.TabIndex = 173
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 41)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "2"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl3
        '
        Me.pnl3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl3.Controls.Add(Me.Label3)
        Me.pnl3.Location = New System.Drawing.Point(219, 255)
        Me.pnl3.Name = "pnl3"
        Me.pnl3.Size = New System.Drawing.Size(97, 58)
        Me.pnl3.TabIndex = 174
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 41)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "3"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl1
        '
        Me.pnl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl1.Controls.Add(Me.Label1)
        Me.pnl1.Location = New System.Drawing.Point(27, 255)
        Me.pnl1.Name = "pnl1"
        Me.pnl1.Size = New System.Drawing.Size(97, 58)
        Me.pnl1.TabIndex = 172
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 41)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl21
        '
        Me.pnl21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl21.Controls.Add(Me.Label21)
        Me.pnl21.Location = New System.Drawing.Point(603, 369)
        Me.pnl21.Name = "pnl21"
        Me.pnl21.Size = New System.Drawing.Size(97, 58)
        Me.pnl21.TabIndex = 192
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(12, 8)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(70, 41)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "21"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl14
        '
        Me.pnl14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl14.Controls.Add(Me.Label14)
        Me.pnl14.Location = New System.Drawing.Point(603, 312)
        Me.pnl14.Name = "pnl14"
        Me.pnl14.Size = New System.Drawing.Size(97, 58)
        Me.pnl14.TabIndex = 185
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(12, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(70, 41)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "14"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl20
        '
        Me.pnl20.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl20.Controls.Add(Me.Label20)
        Me.pnl20.Location = New System.Drawing.Point(507, 369)
        Me.pnl20.Name = "pnl20"
        Me.pnl20.Size = New System.Drawing.Size(97, 58)
        Me.pnl20.TabIndex = 191
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(12, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(70, 41)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "20"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl13
        '
        Me.pnl13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl13.Controls.Add(Me.Label13)
        Me.pnl13.Location = New System.Drawing.Point(507, 312)
        Me.pnl13.Name = "pnl13"
        Me.pnl13.Size = New System.Drawing.Size(97, 58)
        Me.pnl13.TabIndex = 184
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 41)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "13"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl19
        '
        Me.pnl19.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl19.Controls.Add(Me.Label19)
        Me.pnl19.Location = New System.Drawing.Point(411, 369)
        Me.pnl19.Name = "pnl19"
        Me.pnl19.Size = New System.Drawing.Size(97, 58)
        Me.pnl19.TabIndex = 190
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(12, 8)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(70, 41)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "19"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl12
        '
        Me.pnl12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl12.Controls.Add(Me.Label12)
        Me.pnl12.Location = New System.Drawing.Point(411, 312)
        Me.pnl12.Name = "pnl12"
        Me.pnl12.Size = New System.Drawing.Size(97, 58)
        Me.pnl12.TabIndex = 183
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(70, 41)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "12"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl18
        '
        Me.pnl18.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl18.Controls.Add(Me.Label18)
        Me.pnl18.Location = New System.Drawing.Point(315, 369)
        Me.pnl18.Name = "pnl18"
        Me.pnl18.Size = New System.Drawing.Size(97, 58)
        Me.pnl18.TabIndex = 189
        '
        'Label18
        '
        Me.Label18.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(12, 8)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(70, 41)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "18"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl11
        '
        Me.pnl11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl11.Controls.Add(Me.Label11)
        Me.pnl11.Location = New System.Drawing.Point(315, 312)
        Me.pnl11.Name = "pnl11"
        Me.pnl11.Size = New System.Drawing.Size(97, 58)
        Me.pnl11.TabIndex = 182
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 41)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "11"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl16
        '
        Me.pnl16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl16.Controls.Add(Me.Label16)
        Me.pnl16.Location = New System.Drawing.Point(123, 369)
        Me.pnl16.Name = "pnl16"
        Me.pnl16.Size = New System.Drawing.Size(97, 58)
        Me.pnl16.TabIndex = 187
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(70, 41)
        Me.Label16.TabIndex = 1
        Me.Label16.Text = "16"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl9
        '
        Me.pnl9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl9.Controls.Add(Me.Label9)
        Me.pnl9.Location = New System.Drawing.Point(123, 312)
        Me.pnl9.Name = "pnl9"
        Me.pnl9.Size = New System.Drawing.Size(97, 58)
        Me.pnl9.TabIndex = 180
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(70, 41)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "9"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl17
        '
        Me.pnl17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl17.Controls.Add(Me.Label17)
        Me.pnl17.Location = New System.Drawing.Point(219, 369)
        Me.pnl17.Name = "pnl17"
        Me.pnl17.Size = New System.Drawing.Size(97, 58)
        Me.pnl17.TabIndex = 188
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(12, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(70, 41)
        Me.Label17.TabIndex = 1
        Me.Label17.Text = "17"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl10
        '
        Me.pnl10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl10.Controls.Add(Me.Label10)
        Me.pnl10.Location = New System.Drawing.Point(219, 312)
        Me.pnl10.Name = "pnl10"
        Me.pnl10.Size = New System.Drawing.Size(97, 58)
        Me.pnl10.TabIndex = 181
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(12, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 41)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "10"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl15
        '
        Me.pnl15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl15.Controls.Add(Me.Label15)
        Me.pnl15.Location = New System.Drawing.Point(27, 369)
        Me.pnl15.Name = "pnl15"
        Me.pnl15.Size = New System.Drawing.Size(97, 58)
        Me.pnl15.TabIndex = 186
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(70, 41)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "15"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl8
        '
        Me.pnl8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl8.Controls.Add(Me.Label8)
        Me.pnl8.Location = New System.Drawing.Point(27, 312)
        Me.pnl8.Name = "pnl8"
        Me.pnl8.Size = New System.Drawing.Size(97, 58)
        Me.pnl8.TabIndex = 179
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(12, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 41)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "8"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl35
        '
        Me.pnl35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl35.Controls.Add(Me.Label35)
        Me.pnl35.Location = New System.Drawing.Point(603, 483)
        Me.pnl35.Name = "pnl35"
        Me.pnl35.Size = New System.Drawing.Size(97, 58)
        Me.pnl35.TabIndex = 206
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(12, 8)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(70, 41)
        Me.Label35.TabIndex = 1
        Me.Label35.Text = "35"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl28
        '
        Me.pnl28.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl28.Controls.Add(Me.Label28)
        Me.pnl28.Location = New System.Drawing.Point(603, 426)
        Me.pnl28.Name = "pnl28"
        Me.pnl28.Size = New System.Drawing.Size(97, 58)
        Me.pnl28.TabIndex = 199
        '
        'Label28
        '
        Me.Label28.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(12, 8)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(70, 41)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "28"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl34
        '
        Me.pnl34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl34.Controls.Add(Me.Label34)
        Me.pnl34.Location = New System.Drawing.Point(507, 483)
        Me.pnl34.Name = "pnl34"
        Me.pnl34.Size = New System.Drawing.Size(97, 58)
        Me.pnl34.TabIndex = 205
        '
        'Label34
        '
        Me.Label34.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(12, 8)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(70, 41)
        Me.Label34.TabIndex = 1
        Me.Label34.Text = "34"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl27
        '
        Me.pnl27.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl27.Controls.Add(Me.Label27)
        Me.pnl27.Location = New System.Drawing.Point(507, 426)
        Me.pnl27.Name = "pnl27"
        Me.pnl27.Size = New System.Drawing.Size(97, 58)
        Me.pnl27.TabIndex = 198
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(12, 8)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(70, 41)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "27"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl33
        '
        Me.pnl33.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl33.Controls.Add(Me.Label33)
        Me.pnl33.Location = New System.Drawing.Point(411, 483)
        Me.pnl33.Name = "pnl33"
        Me.pnl33.Size = New System.Drawing.Size(97, 58)
        Me.pnl33.TabIndex = 204
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(12, 8)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(70, 41)
        Me.Label33.TabIndex = 1
        Me.Label33.Text = "33"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl26
        '
        Me.pnl26.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl26.Controls.Add(Me.Label26)
        Me.pnl26.Location = New System.Drawing.Point(411, 426)
        Me.pnl26.Name = "pnl26"
        Me.pnl26.Size = New System.Drawing.Size(97, 58)
        Me.pnl26.TabIndex = 197
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(12, 8)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(70, 41)
        Me.Label26.TabIndex = 1
        Me.Label26.Text = "26"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl32
        '
        Me.pnl32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl32.Controls.Add(Me.Label32)
        Me.pnl32.Location = New System.Drawing.Point(315, 483)
        Me.pnl32.Name = "pnl32"
        Me.pnl32.Size = New System.Drawing.Size(97, 58)
        Me.pnl32.TabIndex = 203
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(12, 8)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(70, 41)
        Me.Label32.TabIndex = 1
        Me.Label32.Text = "32"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl25
        '
        Me.pnl25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl25.Controls.Add(Me.Label25)
        Me.pnl25.Location = New System.Drawing.Point(315, 426)
        Me.pnl25.Name = "pnl25"
        Me.pnl25.Size = New System.Drawing.Size(97, 58)
        Me.pnl25.TabIndex = 196
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(12, 8)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(70, 41)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = "25"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl30
        '
        Me.pnl30.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl30.Controls.Add(Me.Label30)
        Me.pnl30.Location = New System.Drawing.Point(123, 483)
        Me.pnl30.Name = "pnl30"
        Me.pnl30.Size = New System.Drawing.Size(97, 58)
        Me.pnl30.TabIndex = 201
        '
        'Label30
        '
        Me.Label30.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(12, 8)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(70, 41)
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "30"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl23
        '
        Me.pnl23.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl23.Controls.Add(Me.Label23)
        Me.pnl23.Location = New System.Drawing.Point(123, 426)
        Me.pnl23.Name = "pnl23"
        Me.pnl23.Size = New System.Drawing.Size(97, 58)
        Me.pnl23.TabIndex = 194
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(12, 8)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(70, 41)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "23"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl31
        '
        Me.pnl31.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl31.Controls.Add(Me.Label31)
        Me.pnl31.Location = New System.Drawing.Point(219, 483)
        Me.pnl31.Name = "pnl31"
        Me.pnl31.Size = New System.Drawing.Size(97, 58)
        Me.pnl31.TabIndex = 202
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(12, 8)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(70, 41)
        Me.Label31.TabIndex = 1
        Me.Label31.Text = "31"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl24
        '
        Me.pnl24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl24.Controls.Add(Me.Label24)
        Me.pnl24.Location = New System.Drawing.Point(219, 426)
        Me.pnl24.Name = "pnl24"
        Me.pnl24.Size = New System.Drawing.Size(97, 58)
        Me.pnl24.TabIndex = 195
        '
        'Label24
        '
        Me.Label24.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(12, 8)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(70, 41)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = "24"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl29
        '
        Me.pnl29.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl29.Controls.Add(Me.Label29)
        Me.pnl29.Location = New System.Drawing.Point(27, 483)
        Me.pnl29.Name = "pnl29"
        Me.pnl29.Size = New System.Drawing.Size(97, 58)
        Me.pnl29.TabIndex = 200
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(12, 8)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(70, 41)
        Me.Label29.TabIndex = 1
        Me.Label29.Text = "29"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl22
        '
        Me.pnl22.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl22.Controls.Add(Me.Label22)
        Me.pnl22.Location = New System.Drawing.Point(27, 426)
        Me.pnl22.Name = "pnl22"
        Me.pnl22.Size = New System.Drawing.Size(97, 58)
        Me.pnl22.TabIndex = 193
        '
        'Label22
        '
        Me.Label22.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(12, 8)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(70, 41)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "22"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl42
        '
        Me.pnl42.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl42.Controls.Add(Me.Label42)
        Me.pnl42.Location = New System.Drawing.Point(603, 540)
        Me.pnl42.Name = "pnl42"
        Me.pnl42.Size = New System.Drawing.Size(97, 58)
        Me.pnl42.TabIndex = 213
        '
        'Label42
        '
        Me.Label42.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(12, 8)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(70, 41)
        Me.Label42.TabIndex = 1
        Me.Label42.Text = "42"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl41
        '
        Me.pnl41.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl41.Controls.Add(Me.Label41)
        Me.pnl41.Location = New System.Drawing.Point(507, 540)
        Me.pnl41.Name = "pnl41"
        Me.pnl41.Size = New System.Drawing.Size(97, 58)
        Me.pnl41.TabIndex = 212
        '
        'Label41
        '
        Me.Label41.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(12, 8)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(70, 41)
        Me.Label41.TabIndex = 1
        Me.Label41.Text = "41"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl40
        '
        Me.pnl40.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl40.Controls.Add(Me.Label40)
        Me.pnl40.Location = New System.Drawing.Point(411, 540)
        Me.pnl40.Name = "pnl40"
        Me.pnl40.Size = New System.Drawing.Size(97, 58)
        Me.pnl40.TabIndex = 211
        '
        'Label40
        '
        Me.Label40.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(12, 8)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(70, 41)
        Me.Label40.TabIndex = 1
        Me.Label40.Text = "40"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl39
        '
        Me.pnl39.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl39.Controls.Add(Me.Label39)
        Me.pnl39.Location = New System.Drawing.Point(315, 540)
        Me.pnl39.Name = "pnl39"
        Me.pnl39.Size = New System.Drawing.Size(97, 58)
        Me.pnl39.TabIndex = 210
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(12, 8)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(70, 41)
        Me.Label39.TabIndex = 1
        Me.Label39.Text = "39"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl37
        '
        Me.pnl37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl37.Controls.Add(Me.Label37)
        Me.pnl37.Location = New System.Drawing.Point(123, 540)
        Me.pnl37.Name = "pnl37"
        Me.pnl37.Size = New System.Drawing.Size(97, 58)
        Me.pnl37.TabIndex = 208
        '
        'Label37
        '
        Me.Label37.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(12, 8)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(70, 41)
        Me.Label37.TabIndex = 1
        Me.Label37.Text = "37"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl38
        '
        Me.pnl38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl38.Controls.Add(Me.Label38)
        Me.pnl38.Location = New System.Drawing.Point(219, 540)
        Me.pnl38.Name = "pnl38"
        Me.pnl38.Size = New System.Drawing.Size(97, 58)
        Me.pnl38.TabIndex = 209
        '
        'Label38
        '
        Me.Label38.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(12, 8)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(70, 41)
        Me.Label38.TabIndex = 1
        Me.Label38.Text = "38"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnl36
        '
        Me.pnl36.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl36.Controls.Add(Me.Label36)
        Me.pnl36.Location = New System.Drawing.Point(27, 540)
        Me.pnl36.Name = "pnl36"
        Me.pnl36.Size = New System.Drawing.Size(97, 58)
        Me.pnl36.TabIndex = 207
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(12, 8)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(70, 41)
        Me.Label36.TabIndex = 1
        Me.Label36.Text = "36"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel50
        '
        Me.Panel50.BackColor = System.Drawing.Color.DarkOrange
        Me.Panel50.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel50.Controls.Add(Me.lblMES)
        Me.Panel50.Location = New System.Drawing.Point(27, 141)
        Me.Panel50.Name = "Panel50"
        Me.Panel50.Size = New System.Drawing.Size(673, 58)
        Me.Panel50.TabIndex = 166
        '
        'lblMES
        '
        Me.lblMES.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMES.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMES.Location = New System.Drawing.Point(0, 0)
        Me.lblMES.Name = "lblMES"
        Me.lblMES.Size = New System.Drawing.Size(671, 56)
        Me.lblMES.TabIndex = 0
        Me.lblMES.Text = "MES"
        Me.lblMES.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Panel54)
        Me.GroupBox1.Controls.Add(Me.Panel53)
        Me.GroupBox1.Controls.Add(Me.Panel52)
        Me.GroupBox1.Controls.Add(Me.Panel51)
        Me.GroupBox1.Controls.Add(Me.rbINACTIVO)
        Me.GroupBox1.Controls.Add(Me.rbVISPERA)
        Me.GroupBox1.Controls.Add(Me.rbFESTIVO)
        Me.GroupBox1.Controls.Add(Me.rbNORMAL)
        Me.GroupBox1.Location = New System.Drawing.Point(706, 248)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(142, 134)
        Me.GroupBox1.TabIndex = 214
        Me.GroupBox1.TabStop = False
        '
        'Panel54
        '
        Me.Panel54.BackColor = System.Drawing.Color.MediumBlue
        Me.Panel54.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel54.Location = New System.Drawing.Point(100, 102)
        Me.Panel54.Name = "Panel54"
        Me.Panel54.Size = New System.Drawing.Size(29, 22)
        Me.Panel54.TabIndex = 5
        '
        'Panel53
        '
        Me.Panel53.BackColor = System.Drawing.Color.Red
        Me.Panel53.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel53.Location = New System.Drawing.Point(100, 74)
        Me.Panel53.Name = "Panel53"
        Me.Panel53.Size = New System.Drawing.Size(29, 22)
        Me.Panel53.TabIndex = 5
        '
        'Panel52
        '
        Me.Panel52.BackColor = System.Drawing.Color.HotPink
        Me.Panel52.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel52.Location = New System.Drawing.Point(100, 46)
        Me.Panel52.Name = "Panel52"
        Me.Panel52.Size = New System.Drawing.Size(29, 22)
        Me.Panel52.TabIndex = 5
        '
        'Panel51
        '
        Me.Panel51.BackColor = System.Drawing.Color.Cyan
        Me.Panel51.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel51.Location = New System.Drawing.Point(100, 18)
        Me.Panel51.Name = "Panel51"
        Me.Panel51.Size = New System.Drawing.Size(29, 22)
        Me.Panel51.TabIndex = 4
        '
        'rbINACTIVO
        '
        Me.rbINACTIVO.Location = New System.Drawing.Point(10, 104)
        Me.rbINACTIVO.Name = "rbINACTIVO"
        Me.rbINACTIVO.Size = New System.Drawing.Size(85, 18)
        Me.rbINACTIVO.TabIndex = 3
        Me.rbINACTIVO.Text = "NO ACTIVO"
        Me.rbINACTIVO.UseVisualStyleBackColor = True
        '
        'rbVISPERA
        '
        Me.rbVISPERA.Location = New System.Drawing.Point(10, 76)
        Me.rbVISPERA.Name = "rbVISPERA"
        Me.rbVISPERA.Size = New System.Drawing.Size(85, 18)
        Me.rbVISPERA.TabIndex = 2
        Me.rbVISPERA.Text = "VISPERA"
        Me.rbVISPERA.UseVisualStyleBackColor = True
        '
        'rbFESTIVO
        '
        Me.rbFESTIVO.Location = New System.Drawing.Point(10, 49)
        Me.rbFESTIVO.Name = "rbFESTIVO"
        Me.rbFESTIVO.Size = New System.Drawing.Size(85, 18)
        Me.rbFESTIVO.TabIndex = 1
        Me.rbFESTIVO.Text = "FESTIVO"
        Me.rbFESTIVO.UseVisualStyleBackColor = True
        '
        'rbNORMAL
        '
        Me.rbNORMAL.Checked = True
        Me.rbNORMAL.Location = New System.Drawing.Point(10, 20)
        Me.rbNORMAL.Name = "rbNORMAL"
        Me.rbNORMAL.Size = New System.Drawing.Size(85, 18)
        Me.rbNORMAL.TabIndex = 0
        Me.rbNORMAL.TabStop = True
        Me.rbNORMAL.Text = "NORMAL"
        Me.rbNORMAL.UseVisualStyleBackColor = True
        '
        'BtnNomTipo2
        '
        Me.BtnNomTipo2.Image = CType(resources.GetObject("BtnNomTipo2.Image"), System.Drawing.Image)
        Me.BtnNomTipo2.Location = New System.Drawing.Point(493, 102)
        Me.BtnNomTipo2.Name = "BtnNomTipo2"
        Me.BtnNomTipo2.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomTipo2.TabIndex = 220
        Me.BtnNomTipo2.UseVisualStyleBackColor = True
        '
        'BtnNomTipo1
        '
        Me.BtnNomTipo1.Image = CType(resources.GetObject("BtnNomTipo1.Image"), System.Drawing.Image)
        Me.BtnNomTipo1.Location = New System.Drawing.Point(254, 102)
        Me.BtnNomTipo1.Name = "BtnNomTipo1"
        Me.BtnNomTipo1.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomTipo1.TabIndex = 219
        Me.BtnNomTipo1.UseVisualStyleBackColor = True
        '
        'BtnCodTipo
        '
        Me.BtnCodTipo.Image = CType(resources.GetObject("BtnCodTipo.Image"), System.Drawing.Image)
        Me.BtnCodTipo.Location = New System.Drawing.Point(232, 102)
        Me.BtnCodTipo.Name = "BtnCodTipo"
        Me.BtnCodTipo.Size = New System.Drawing.Size(22, 22)
        Me.BtnCodTipo.TabIndex = 218
        Me.BtnCodTipo.UseVisualStyleBackColor = True
        '
        'TxtTipo2
        '
        Me.TxtTipo2.Location = New System.Drawing.Point(277, 103)
        Me.TxtTipo2.MaxLength = 0
        Me.TxtTipo2.Name = "TxtTipo2"
        Me.TxtTipo2.Size = New System.Drawing.Size(215, 20)
        Me.TxtTipo2.TabIndex = 216
        '
        'TxtTipo1
        '
        Me.TxtTipo1.Location = New System.Drawing.Point(164, 103)
        Me.TxtTipo1.MaxLength = 0
        Me.TxtTipo1.Name = "TxtTipo1"
        Me.TxtTipo1.Size = New System.Drawing.Size(67, 20)
        Me.TxtTipo1.TabIndex = 215
        Me.TxtTipo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Location = New System.Drawing.Point(68, 105)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(93, 14)
        Me.lbl2.TabIndex = 217
        Me.lbl2.Text = "Tipo Calendario"
        '
        'ComboMes
        '
        Me.ComboMes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMes.FormattingEnabled = True
        Me.ComboMes.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.ComboMes.Location = New System.Drawing.Point(727, 218)
        Me.ComboMes.Name = "ComboMes"
        Me.ComboMes.Size = New System.Drawing.Size(108, 22)
        Me.ComboMes.TabIndex = 222
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.Location = New System.Drawing.Point(722, 198)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(31, 14)
        Me.lbl3.TabIndex = 224
        Me.lbl3.Text = "Mes"
        '
        'TxtAño
        '
        Me.TxtAño.Location = New System.Drawing.Point(768, 163)
        Me.TxtAño.MaxLength = 4
        Me.TxtAño.Name = "TxtAño"
        Me.TxtAño.Size = New System.Drawing.Size(67, 20)
        Me.TxtAño.TabIndex = 221
        Me.TxtAño.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl4
        '
        Me.lbl4.AutoSize = True
        Me.lbl4.Location = New System.Drawing.Point(724, 142)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(29, 14)
        Me.lbl4.TabIndex = 223
        Me.lbl4.Text = "Año"
        '
        'btnCargar
        '
        Me.btnCargar.Image = CType(resources.GetObject("btnCargar.Image"), System.Drawing.Image)
        Me.btnCargar.Location = New System.Drawing.Point(727, 52)
        Me.btnCargar.Name = "btnCargar"
        Me.btnCargar.Size = New System.Drawing.Size(108, 67)
        Me.btnCargar.TabIndex = 225
        Me.btnCargar.Text = "Cargar"
        Me.btnCargar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCargar.UseVisualStyleBackColor = True
        '
        'gridBuscar
        '
        Me.gridBuscar.AllowAddNew = True
        Me.gridBuscar.AllowArrows = False
        Me.gridBuscar.AllowColMove = False
        Me.gridBuscar.AllowColSelect = False
        Me.gridBuscar.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridBuscar.AllowUpdate = False
        Me.gridBuscar.AlternatingRows = True
        Me.gridBuscar.EmptyRows = True
        Me.gridBuscar.ExtendRightColumn = True
        Me.gridBuscar.Images.Add(CType(resources.GetObject("gridBuscar.Images"), System.Drawing.Image))
        Me.gridBuscar.Location = New System.Drawing.Point(727, 435)
        Me.gridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBuscar.Name = "gridBuscar"
        Me.gridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("gridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBuscar.PropBag = resources.GetString("gridBuscar.PropBag")
        Me.gridBuscar.RecordSelectors = False
        Me.gridBuscar.Size = New System.Drawing.Size(351, 138)
        Me.gridBuscar.TabIndex = 226
        Me.gridBuscar.Text = "C1TrueDBGrid2"
        Me.gridBuscar.Visible = False
        '
        'frmMantCalendario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(863, 622)
        Me.Controls.Add(Me.gridBuscar)
        Me.Controls.Add(Me.btnCargar)
        Me.Controls.Add(Me.ComboMes)
        Me.Controls.Add(Me.lbl3)
        Me.Controls.Add(Me.TxtAño)
        Me.Controls.Add(Me.lbl4)
        Me.Controls.Add(Me.BtnNomTipo2)
        Me.Controls.Add(Me.BtnNomTipo1)
        Me.Controls.Add(Me.BtnCodTipo)
        Me.Controls.Add(Me.TxtTipo2)
        Me.Controls.Add(Me.TxtTipo1)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Panel50)
        Me.Controls.Add(Me.pnl42)
        Me.Controls.Add(Me.pnl35)
        Me.Controls.Add(Me.pnl41)
        Me.Controls.Add(Me.pnl28)
        Me.Controls.Add(Me.pnl40)
        Me.Controls.Add(Me.pnl34)
        Me.Controls.Add(Me.pnl39)
        Me.Controls.Add(Me.pnl37)
        Me.Controls.Add(Me.pnl27)
        Me.Controls.Add(Me.pnl38)
        Me.Controls.Add(Me.pnl33)
        Me.Controls.Add(Me.pnl36)
        Me.Controls.Add(Me.pnl26)
        Me.Controls.Add(Me.pnl32)
        Me.Controls.Add(Me.pnl25)
        Me.Controls.Add(Me.pnl30)
        Me.Controls.Add(Me.pnl23)
        Me.Controls.Add(Me.pnl31)
        Me.Controls.Add(Me.pnl24)
        Me.Controls.Add(Me.pnl29)
        Me.Controls.Add(Me.pnl22)
        Me.Controls.Add(Me.pnl21)
        Me.Controls.Add(Me.pnl7)
        Me.Controls.Add(Me.pnl14)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.pnl20)
        Me.Controls.Add(Me.pnl6)
        Me.Controls.Add(Me.pnl13)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.pnl19)
        Me.Controls.Add(Me.pnl5)
        Me.Controls.Add(Me.pnl12)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.pnl18)
        Me.Controls.Add(Me.pnl4)
        Me.Controls.Add(Me.pnl11)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.pnl16)
        Me.Controls.Add(Me.pnl2)
        Me.Controls.Add(Me.pnl9)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnl17)
        Me.Controls.Add(Me.pnl3)
        Me.Controls.Add(Me.pnl10)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.pnl15)
        Me.Controls.Add(Me.pnl1)
        Me.Controls.Add(Me.pnl8)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lbl7)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(879, 660)
        Me.Name = "frmMantCalendario"
        Me.Text = "Mantenimiento de Calendarios"
        Me.ToolBar.ResumeLayout(false)
        Me.ToolBar.PerformLayout
        Me.Panel1.ResumeLayout(false)
        Me.Panel2.ResumeLayout(false)
        Me.Panel3.ResumeLayout(false)
        Me.Panel4.ResumeLayout(false)
        Me.Panel5.ResumeLayout(false)
        Me.Panel6.ResumeLayout(false)
        Me.Panel7.ResumeLayout(false)
        Me.pnl7.ResumeLayout(false)
        Me.pnl6.ResumeLayout(false)
        Me.pnl5.ResumeLayout(false)
        Me.pnl4.ResumeLayout(false)
        Me.pnl2.ResumeLayout(false)
        Me.pnl3.ResumeLayout(false)
        Me.pnl1.ResumeLayout(false)
        Me.pnl21.ResumeLayout(false)
        Me.pnl14.ResumeLayout(false)
        Me.pnl20.ResumeLayout(false)
        Me.pnl13.ResumeLayout(false)
        Me.pnl19.ResumeLayout(false)
        Me.pnl12.ResumeLayout(false)
        Me.pnl18.ResumeLayout(false)
        Me.pnl11.ResumeLayout(false)
        Me.pnl16.ResumeLayout(false)
        Me.pnl9.ResumeLayout(false)
        Me.pnl17.ResumeLayout(false)
        Me.pnl10.ResumeLayout(false)
        Me.pnl15.ResumeLayout(false)
        Me.pnl8.ResumeLayout(false)
        Me.pnl35.ResumeLayout(false)
        Me.pnl28.ResumeLayout(false)
        Me.pnl34.ResumeLayout(false)
        Me.pnl27.ResumeLayout(false)
        Me.pnl33.ResumeLayout(false)
        Me.pnl26.ResumeLayout(false)
        Me.pnl32.ResumeLayout(false)
        Me.pnl25.ResumeLayout(false)
        Me.pnl30.ResumeLayout(false)
        Me.pnl23.ResumeLayout(false)
        Me.pnl31.ResumeLayout(false)
        Me.pnl24.ResumeLayout(false)
        Me.pnl29.ResumeLayout(false)
        Me.pnl22.ResumeLayout(false)
        Me.pnl42.ResumeLayout(false)
        Me.pnl41.ResumeLayout(false)
        Me.pnl40.ResumeLayout(false)
        Me.pnl39.ResumeLayout(false)
        Me.pnl37.ResumeLayout(false)
        Me.pnl38.ResumeLayout(false)
        Me.pnl36.ResumeLayout(false)
        Me.Panel50.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
End Class
