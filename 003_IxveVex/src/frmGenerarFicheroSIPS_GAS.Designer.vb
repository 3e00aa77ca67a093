<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenerarFicheroSIPS_GAS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenerarFicheroSIPS_GAS))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Explorador = New System.Windows.Forms.FolderBrowserDialog()
        Me.lblInfoDatos = New System.Windows.Forms.Label()
        Me.lblInfoConsumos = New System.Windows.Forms.Label()
        Me.lblInfoLOPD = New System.Windows.Forms.Label()
        Me.chkAutorizacion = New System.Windows.Forms.CheckBox()
        Me.btnGenerarTodos = New System.Windows.Forms.Button()
        Me.cargandoLOPD = New System.Windows.Forms.PictureBox()
        Me.cargandoConsumos = New System.Windows.Forms.PictureBox()
        Me.cargandoDatos = New System.Windows.Forms.PictureBox()
        Me.btnLOPD = New System.Windows.Forms.Button()
        Me.btnConsumos = New System.Windows.Forms.Button()
        Me.btnDatos = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.pnlProgreso = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        CType(Me.cargandoLOPD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargandoConsumos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargandoDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlProgreso.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(771, 39)
        Me.ToolBar.TabIndex = 24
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
        Me.Label9.Location = New System.Drawing.Point(12, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(218, 26)
        Me.Label9.TabIndex = 173
        Me.Label9.Text = "Generar Ficheros SIPS"
        '
        'lblInfoDatos
        '
        Me.lblInfoDatos.AutoSize = True
        Me.lblInfoDatos.Location = New System.Drawing.Point(43, 29)
        Me.lblInfoDatos.Name = "lblInfoDatos"
        Me.lblInfoDatos.Size = New System.Drawing.Size(164, 14)
        Me.lblInfoDatos.TabIndex = 218
        Me.lblInfoDatos.Text = "... Obteniendo información ..."
        Me.lblInfoDatos.Visible = False
        '
        'lblInfoConsumos
        '
        Me.lblInfoConsumos.AutoSize = True
        Me.lblInfoConsumos.Location = New System.Drawing.Point(270, 31)
        Me.lblInfoConsumos.Name = "lblInfoConsumos"
        Me.lblInfoConsumos.Size = New System.Drawing.Size(164, 14)
        Me.lblInfoConsumos.TabIndex = 222
        Me.lblInfoConsumos.Text = "... Obteniendo información ..."
        Me.lblInfoConsumos.Visible = False
        '
        'lblInfoLOPD
        '
        Me.lblInfoLOPD.AutoSize = True
        Me.lblInfoLOPD.Location = New System.Drawing.Point(498, 31)
        Me.lblInfoLOPD.Name = "lblInfoLOPD"
        Me.lblInfoLOPD.Size = New System.Drawing.Size(164, 14)
        Me.lblInfoLOPD.TabIndex = 223
        Me.lblInfoLOPD.Text = "... Obteniendo información ..."
        Me.lblInfoLOPD.Visible = False
        '
        'chkAutorizacion
        '
        Me.chkAutorizacion.AutoSize = True
        Me.chkAutorizacion.Location = New System.Drawing.Point(502, 217)
        Me.chkAutorizacion.Name = "chkAutorizacion"
        Me.chkAutorizacion.Size = New System.Drawing.Size(199, 18)
        Me.chkAutorizacion.TabIndex = 224
        Me.chkAutorizacion.Text = "Incluir clientes sin Autorización"
        Me.chkAutorizacion.UseVisualStyleBackColor = True
        '
        'btnGenerarTodos
        '
        Me.btnGenerarTodos.Image = My.Resources.Resources.Enviar
        Me.btnGenerarTodos.Location = New System.Drawing.Point(16, 13)
        Me.btnGenerarTodos.Name = "btnGenerarTodos"
        Me.btnGenerarTodos.Size = New System.Drawing.Size(200, 50)
        Me.btnGenerarTodos.TabIndex = 225
        Me.btnGenerarTodos.Text = "Generar todos y subir a Portal Sige"
        Me.btnGenerarTodos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGenerarTodos.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnGenerarTodos.UseVisualStyleBackColor = True
        '
        'cargandoLOPD
        '
        Me.cargandoLOPD.Image = My.Resources.Resources.loading4
        Me.cargandoLOPD.Location = New System.Drawing.Point(476, 29)
        Me.cargandoLOPD.Name = "cargandoLOPD"
        Me.cargandoLOPD.Size = New System.Drawing.Size(16, 16)
        Me.cargandoLOPD.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargandoLOPD.TabIndex = 221
        Me.cargandoLOPD.TabStop = False
        Me.cargandoLOPD.Visible = False
        '
        'cargandoConsumos
        '
        Me.cargandoConsumos.Image = My.Resources.Resources.loading4
        Me.cargandoConsumos.Location = New System.Drawing.Point(248, 29)
        Me.cargandoConsumos.Name = "cargandoConsumos"
        Me.cargandoConsumos.Size = New System.Drawing.Size(16, 16)
        Me.cargandoConsumos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargandoConsumos.TabIndex = 220
        Me.cargandoConsumos.TabStop = False
        Me.cargandoConsumos.Visible = False
        '
        'cargandoDatos
        '
        Me.cargandoDatos.Image = My.Resources.Resources.loading4
        Me.cargandoDatos.Location = New System.Drawing.Point(21, 29)
        Me.cargandoDatos.Name = "cargandoDatos"
        Me.cargandoDatos.Size = New System.Drawing.Size(16, 16)
        Me.cargandoDatos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargandoDatos.TabIndex = 219
        Me.cargandoDatos.TabStop = False
        Me.cargandoDatos.Visible = False
        '
        'btnLOPD
        '
        Me.btnLOPD.Image = My.Resources.Resources.auction_hammer
        Me.btnLOPD.Location = New System.Drawing.Point(233, 13)
        Me.btnLOPD.Name = "btnLOPD"
        Me.btnLOPD.Size = New System.Drawing.Size(200, 50)
        Me.btnLOPD.TabIndex = 217
        Me.btnLOPD.Text = "Fichero LOPD"
        Me.btnLOPD.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnLOPD.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnLOPD.UseVisualStyleBackColor = True
        '
        'btnConsumos
        '
        Me.btnConsumos.Image = My.Resources.Resources.flash_yellow
        Me.btnConsumos.Location = New System.Drawing.Point(15, 76)
        Me.btnConsumos.Name = "btnConsumos"
        Me.btnConsumos.Size = New System.Drawing.Size(200, 50)
        Me.btnConsumos.TabIndex = 216
        Me.btnConsumos.Text = "Fichero de Consumos"
        Me.btnConsumos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnConsumos.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnConsumos.UseVisualStyleBackColor = True
        '
        'btnDatos
        '
        Me.btnDatos.Image = My.Resources.Resources.floppy_disk_information
        Me.btnDatos.Location = New System.Drawing.Point(15, 13)
        Me.btnDatos.Name = "btnDatos"
        Me.btnDatos.Size = New System.Drawing.Size(200, 50)
        Me.btnDatos.TabIndex = 215
        Me.btnDatos.Text = "Fichero de Datos"
        Me.btnDatos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDatos.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnDatos.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(32, 118)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(454, 145)
        Me.Panel1.TabIndex = 226
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.btnDatos)
        Me.Panel2.Controls.Add(Me.btnConsumos)
        Me.Panel2.Controls.Add(Me.btnLOPD)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(448, 139)
        Me.Panel2.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Location = New System.Drawing.Point(492, 118)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(236, 85)
        Me.Panel3.TabIndex = 227
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel4.Controls.Add(Me.btnGenerarTodos)
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(230, 79)
        Me.Panel4.TabIndex = 0
        '
        'pnlProgreso
        '
        Me.pnlProgreso.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlProgreso.Controls.Add(Me.Panel6)
        Me.pnlProgreso.Location = New System.Drawing.Point(32, 269)
        Me.pnlProgreso.Name = "pnlProgreso"
        Me.pnlProgreso.Size = New System.Drawing.Size(696, 57)
        Me.pnlProgreso.TabIndex = 228
        Me.pnlProgreso.Visible = False
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel6.Controls.Add(Me.Label3)
        Me.Panel6.Controls.Add(Me.cargandoLOPD)
        Me.Panel6.Controls.Add(Me.Label2)
        Me.Panel6.Controls.Add(Me.lblInfoLOPD)
        Me.Panel6.Controls.Add(Me.Label1)
        Me.Panel6.Controls.Add(Me.cargandoConsumos)
        Me.Panel6.Controls.Add(Me.lblInfoConsumos)
        Me.Panel6.Controls.Add(Me.lblInfoDatos)
        Me.Panel6.Controls.Add(Me.cargandoDatos)
        Me.Panel6.Location = New System.Drawing.Point(3, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(690, 51)
        Me.Panel6.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Gainsboro
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Location = New System.Drawing.Point(471, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 16)
        Me.Label3.TabIndex = 229
        Me.Label3.Text = "Fichero LOPD"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Gainsboro
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(243, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 16)
        Me.Label2.TabIndex = 228
        Me.Label2.Text = "Fichero Consumos"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Gainsboro
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 16)
        Me.Label1.TabIndex = 227
        Me.Label1.Text = "Fichero Datos"
        '
        'frmGenerarFicheroSIPS
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(771, 332)
        Me.Controls.Add(Me.pnlProgreso)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkAutorizacion)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(787, 370)
        Me.MinimumSize = New System.Drawing.Size(787, 370)
        Me.Name = "frmGenerarFicheroSIPS"
        Me.Text = "Generar Ficheros SIPS"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.cargandoLOPD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargandoConsumos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargandoDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.pnlProgreso.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnDatos As Button
    Friend WithEvents Explorador As FolderBrowserDialog
    Friend WithEvents btnConsumos As Button
    Friend WithEvents btnLOPD As Button
    Friend WithEvents lblInfoDatos As Label
    Friend WithEvents cargandoDatos As PictureBox
    Friend WithEvents cargandoConsumos As PictureBox
    Friend WithEvents cargandoLOPD As PictureBox
    Friend WithEvents lblInfoConsumos As Label
    Friend WithEvents lblInfoLOPD As Label
    Friend WithEvents chkAutorizacion As CheckBox
    Friend WithEvents btnGenerarTodos As Button
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents pnlProgreso As Panel
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
End Class
