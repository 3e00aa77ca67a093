<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmGenerar42014
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenerar42014))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Explorer = New System.Windows.Forms.OpenFileDialog()
        Me.btnGenerar = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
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
        Me.btnAyuda26D = New System.Windows.Forms.Button()
        Me.btnAyuda11 = New System.Windows.Forms.Button()
        Me.btnAyuda1bis = New System.Windows.Forms.Button()
        Me.btnAyuda1 = New System.Windows.Forms.Button()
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
        Me.ToolBar.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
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
        Me.Label9.Size = New System.Drawing.Size(312, 26)
        Me.Label9.TabIndex = 174
        Me.Label9.Text = "Generar ficheros circular 4/2014"
        '
        'btnGenerar
        '
        Me.btnGenerar.Location = New System.Drawing.Point(332, 234)
        Me.btnGenerar.Name = "btnGenerar"
        Me.btnGenerar.Size = New System.Drawing.Size(205, 44)
        Me.btnGenerar.TabIndex = 178
        Me.btnGenerar.Text = "Generar ficheros"
        Me.btnGenerar.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGenerar.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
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
        Me.GroupBox2.Controls.Add(Me.btnAyuda26D)
        Me.GroupBox2.Controls.Add(Me.btnAyuda11)
        Me.GroupBox2.Controls.Add(Me.btnAyuda1bis)
        Me.GroupBox2.Controls.Add(Me.btnAyuda1)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 90)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(895, 136)
        Me.GroupBox2.TabIndex = 185
        Me.GroupBox2.TabStop = False
        '
        'cargando26D
        '
        Me.cargando26D.Image = My.Resources.Resources.loading4
        Me.cargando26D.Location = New System.Drawing.Point(8, 93)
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
        Me.rbResumen.Location = New System.Drawing.Point(349, 112)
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
        Me.cargando11.Location = New System.Drawing.Point(8, 71)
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
        Me.cargando1bis.Location = New System.Drawing.Point(8, 49)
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
        Me.rbDiferenciado.Location = New System.Drawing.Point(134, 112)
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
        Me.cargando1.Location = New System.Drawing.Point(8, 25)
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
        Me.chkF26D.Location = New System.Drawing.Point(30, 91)
        Me.chkF26D.Name = "chkF26D"
        Me.chkF26D.Size = New System.Drawing.Size(845, 18)
        Me.chkF26D.TabIndex = 196
        Me.chkF26D.Text = "Formulario 26D - Información económico-financiera que permite conocer el detalle m" &
    "unicipal correspondiente a la tasa de ocupación de la vía pública."
        Me.chkF26D.UseVisualStyleBackColor = True
        '
        'chkF11
        '
        Me.chkF11.AutoSize = True
        Me.chkF11.Location = New System.Drawing.Point(30, 69)
        Me.chkF11.Name = "chkF11"
        Me.chkF11.Size = New System.Drawing.Size(665, 18)
        Me.chkF11.TabIndex = 195
        Me.chkF11.Text = "Formulario 11 - Información relativa al inventario de instalaciones de distribuci" &
    "ón reales. Centros de transformación."
        Me.chkF11.UseVisualStyleBackColor = True
        '
        'chkF1bis
        '
        Me.chkF1bis.AutoSize = True
        Me.chkF1bis.Location = New System.Drawing.Point(30, 47)
        Me.chkF1bis.Name = "chkF1bis"
        Me.chkF1bis.Size = New System.Drawing.Size(717, 18)
        Me.chkF1bis.TabIndex = 194
        Me.chkF1bis.Text = "Formulario 1bis - Información relativa a la lectura de contadores y equipos de med" &
    "ida de los clientes conectados a sus redes."
        Me.chkF1bis.UseVisualStyleBackColor = True
        '
        'chkF1
        '
        Me.chkF1.AutoSize = True
        Me.chkF1.Location = New System.Drawing.Point(30, 25)
        Me.chkF1.Name = "chkF1"
        Me.chkF1.Size = New System.Drawing.Size(486, 18)
        Me.chkF1.TabIndex = 188
        Me.chkF1.Text = "Formulario 1 - Información relativa a la demanda salvo suministros a distribuidore" &
    "s."
        Me.chkF1.UseVisualStyleBackColor = True
        '
        'btnAyuda26D
        '
        Me.btnAyuda26D.BackgroundImage = My.Resources.Resources.about
        Me.btnAyuda26D.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnAyuda26D.Location = New System.Drawing.Point(864, 85)
        Me.btnAyuda26D.Name = "btnAyuda26D"
        Me.btnAyuda26D.Size = New System.Drawing.Size(25, 22)
        Me.btnAyuda26D.TabIndex = 193
        Me.btnAyuda26D.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAyuda26D.UseVisualStyleBackColor = True
        Me.btnAyuda26D.Visible = False
        '
        'btnAyuda11
        '
        Me.btnAyuda11.BackgroundImage = My.Resources.Resources.about
        Me.btnAyuda11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnAyuda11.Location = New System.Drawing.Point(864, 63)
        Me.btnAyuda11.Name = "btnAyuda11"
        Me.btnAyuda11.Size = New System.Drawing.Size(25, 22)
        Me.btnAyuda11.TabIndex = 189
        Me.btnAyuda11.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAyuda11.UseVisualStyleBackColor = True
        Me.btnAyuda11.Visible = False
        '
        'btnAyuda1bis
        '
        Me.btnAyuda1bis.BackgroundImage = My.Resources.Resources.about
        Me.btnAyuda1bis.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnAyuda1bis.Location = New System.Drawing.Point(864, 41)
        Me.btnAyuda1bis.Name = "btnAyuda1bis"
        Me.btnAyuda1bis.Size = New System.Drawing.Size(25, 22)
        Me.btnAyuda1bis.TabIndex = 188
        Me.btnAyuda1bis.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAyuda1bis.UseVisualStyleBackColor = True
        Me.btnAyuda1bis.Visible = False
        '
        'btnAyuda1
        '
        Me.btnAyuda1.BackgroundImage = My.Resources.Resources.about
        Me.btnAyuda1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnAyuda1.Location = New System.Drawing.Point(864, 19)
        Me.btnAyuda1.Name = "btnAyuda1"
        Me.btnAyuda1.Size = New System.Drawing.Size(25, 22)
        Me.btnAyuda1.TabIndex = 187
        Me.btnAyuda1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAyuda1.UseVisualStyleBackColor = True
        Me.btnAyuda1.Visible = False
        '
        'pnlZonaCalidad
        '
        Me.pnlZonaCalidad.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.pnlZonaCalidad.Controls.Add(Me.Panel2)
        Me.pnlZonaCalidad.Location = New System.Drawing.Point(914, 45)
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
        Me.btnImportarMunicipios.Location = New System.Drawing.Point(772, 241)
        Me.btnImportarMunicipios.Name = "btnImportarMunicipios"
        Me.btnImportarMunicipios.Size = New System.Drawing.Size(136, 31)
        Me.btnImportarMunicipios.TabIndex = 188
        Me.btnImportarMunicipios.Text = "Importar municipios"
        Me.btnImportarMunicipios.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnImportarMunicipios.UseVisualStyleBackColor = True
        '
        'frmGenerar42014
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(923, 286)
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
        Me.MaximumSize = New System.Drawing.Size(929, 314)
        Me.MinimumSize = New System.Drawing.Size(929, 314)
        Me.Name = "frmGenerar42014"
        Me.Text = "Generar ficheros circular 4/2014"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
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
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolBar As ToolStrip
    Friend WithEvents Salir As ToolStripButton
    Friend WithEvents Label9 As Label
    Friend WithEvents Explorer As OpenFileDialog
    Friend WithEvents btnGenerar As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents pnlZonaCalidad As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rbRD As RadioButton
    Friend WithEvents rbRC As RadioButton
    Friend WithEvents rbSU As RadioButton
    Friend WithEvents rbU As RadioButton
    Friend WithEvents btnContinuarZonaCalidad As Button
    Friend WithEvents btnAyuda1 As Button
    Friend WithEvents btnAyuda11 As Button
    Friend WithEvents btnAyuda1bis As Button
    Friend WithEvents btnAyuda26D As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Button1 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Label2 As Label
    Friend WithEvents chkF26D As CheckBox
    Friend WithEvents chkF11 As CheckBox
    Friend WithEvents chkF1bis As CheckBox
    Friend WithEvents chkF1 As CheckBox
    Friend WithEvents cargando1 As PictureBox
    Friend WithEvents cargando26D As PictureBox
    Friend WithEvents cargando11 As PictureBox
    Friend WithEvents cargando1bis As PictureBox
    Friend WithEvents btnImportarMunicipios As Button
    Friend WithEvents rbResumen As RadioButton
    Friend WithEvents rbDiferenciado As RadioButton
End Class
