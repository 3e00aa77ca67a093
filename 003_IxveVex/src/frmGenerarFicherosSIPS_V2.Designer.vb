<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenerarFicherosSIPS_V2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenerarFicherosSIPS_V2))
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cargandoConsumos = New System.Windows.Forms.PictureBox()
        Me.cargandoDatos = New System.Windows.Forms.PictureBox()
        Me.lblInfoConsumos = New System.Windows.Forms.Label()
        Me.lblInfoDatos = New System.Windows.Forms.Label()
        Me.chkAutorizacion = New System.Windows.Forms.CheckBox()
        Me.pnlProgreso = New System.Windows.Forms.Panel()
        Me.chkOpcionales = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCircular = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnPDF = New System.Windows.Forms.Button()
        Me.btnDatos = New System.Windows.Forms.Button()
        Me.btnConsumos = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Explorador = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.Panel4.SuspendLayout()
        CType(Me.cargandoConsumos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cargandoDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProgreso.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Controls.Add(Me.cargandoConsumos)
        Me.Panel4.Controls.Add(Me.cargandoDatos)
        Me.Panel4.Controls.Add(Me.lblInfoConsumos)
        Me.Panel4.Controls.Add(Me.lblInfoDatos)
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(470, 61)
        Me.Panel4.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Gainsboro
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(251, 11)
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
        Me.Label1.Location = New System.Drawing.Point(33, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 16)
        Me.Label1.TabIndex = 227
        Me.Label1.Text = "Fichero Datos"
        '
        'cargandoConsumos
        '
        Me.cargandoConsumos.Image = CType(resources.GetObject("cargandoConsumos.Image"), System.Drawing.Image)
        Me.cargandoConsumos.Location = New System.Drawing.Point(256, 32)
        Me.cargandoConsumos.Name = "cargandoConsumos"
        Me.cargandoConsumos.Size = New System.Drawing.Size(16, 16)
        Me.cargandoConsumos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.cargandoConsumos.TabIndex = 220
        Me.cargandoConsumos.TabStop = False
        Me.cargandoConsumos.Visible = False
        '
        'cargandoDatos
        '
        Me.cargandoDatos.Image = CType(resources.GetObject("cargandoDatos.Image"), System.Drawing.Image)
        Me.cargandoDatos.Location = New System.Drawing.Point(38, 32)
        Me.cargandoDatos.Name = "cargandoDatos"
        Me.cargandoDatos.Size = New System.Drawing.Size(16, 16)
        Me.cargandoDatos.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.cargandoDatos.TabIndex = 219
        Me.cargandoDatos.TabStop = False
        Me.cargandoDatos.Visible = False
        '
        'lblInfoConsumos
        '
        Me.lblInfoConsumos.AutoSize = True
        Me.lblInfoConsumos.Location = New System.Drawing.Point(278, 34)
        Me.lblInfoConsumos.Name = "lblInfoConsumos"
        Me.lblInfoConsumos.Size = New System.Drawing.Size(164, 14)
        Me.lblInfoConsumos.TabIndex = 222
        Me.lblInfoConsumos.Text = "... Obteniendo información ..."
        Me.lblInfoConsumos.Visible = False
        '
        'lblInfoDatos
        '
        Me.lblInfoDatos.AutoSize = True
        Me.lblInfoDatos.Location = New System.Drawing.Point(60, 32)
        Me.lblInfoDatos.Name = "lblInfoDatos"
        Me.lblInfoDatos.Size = New System.Drawing.Size(164, 14)
        Me.lblInfoDatos.TabIndex = 218
        Me.lblInfoDatos.Text = "... Obteniendo información ..."
        Me.lblInfoDatos.Visible = False
        '
        'chkAutorizacion
        '
        Me.chkAutorizacion.AutoSize = True
        Me.chkAutorizacion.Location = New System.Drawing.Point(256, 69)
        Me.chkAutorizacion.Name = "chkAutorizacion"
        Me.chkAutorizacion.Size = New System.Drawing.Size(199, 18)
        Me.chkAutorizacion.TabIndex = 224
        Me.chkAutorizacion.Text = "Incluir clientes sin Autorización"
        Me.chkAutorizacion.UseVisualStyleBackColor = True
        '
        'pnlProgreso
        '
        Me.pnlProgreso.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlProgreso.Controls.Add(Me.Panel4)
        Me.pnlProgreso.Location = New System.Drawing.Point(26, 227)
        Me.pnlProgreso.Name = "pnlProgreso"
        Me.pnlProgreso.Size = New System.Drawing.Size(476, 67)
        Me.pnlProgreso.TabIndex = 234
        '
        'chkOpcionales
        '
        Me.chkOpcionales.AutoSize = True
        Me.chkOpcionales.Location = New System.Drawing.Point(256, 85)
        Me.chkOpcionales.Name = "chkOpcionales"
        Me.chkOpcionales.Size = New System.Drawing.Size(172, 18)
        Me.chkOpcionales.TabIndex = 229
        Me.chkOpcionales.Text = "Añadir campos opcionales"
        Me.chkOpcionales.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.btnCircular)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.btnPDF)
        Me.Panel2.Controls.Add(Me.btnDatos)
        Me.Panel2.Controls.Add(Me.btnConsumos)
        Me.Panel2.Controls.Add(Me.chkAutorizacion)
        Me.Panel2.Controls.Add(Me.chkOpcionales)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(470, 115)
        Me.Panel2.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(49, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 14)
        Me.Label4.TabIndex = 237
        Me.Label4.Text = "Circular 138/16"
        '
        'btnCircular
        '
        Me.btnCircular.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnCircular.Image = CType(resources.GetObject("btnCircular.Image"), System.Drawing.Image)
        Me.btnCircular.Location = New System.Drawing.Point(23, 87)
        Me.btnCircular.Name = "btnCircular"
        Me.btnCircular.Size = New System.Drawing.Size(24, 22)
        Me.btnCircular.TabIndex = 236
        Me.btnCircular.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(49, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 14)
        Me.Label3.TabIndex = 235
        Me.Label3.Text = "Formato CNMC V2.0"
        '
        'btnPDF
        '
        Me.btnPDF.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnPDF.Image = CType(resources.GetObject("btnPDF.Image"), System.Drawing.Image)
        Me.btnPDF.Location = New System.Drawing.Point(23, 65)
        Me.btnPDF.Name = "btnPDF"
        Me.btnPDF.Size = New System.Drawing.Size(24, 22)
        Me.btnPDF.TabIndex = 230
        Me.btnPDF.UseVisualStyleBackColor = True
        '
        'btnDatos
        '
        Me.btnDatos.Image = CType(resources.GetObject("btnDatos.Image"), System.Drawing.Image)
        Me.btnDatos.Location = New System.Drawing.Point(23, 13)
        Me.btnDatos.Name = "btnDatos"
        Me.btnDatos.Size = New System.Drawing.Size(200, 50)
        Me.btnDatos.TabIndex = 215
        Me.btnDatos.Text = "Fichero de Datos"
        Me.btnDatos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDatos.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnDatos.UseVisualStyleBackColor = True
        '
        'btnConsumos
        '
        Me.btnConsumos.Image = CType(resources.GetObject("btnConsumos.Image"), System.Drawing.Image)
        Me.btnConsumos.Location = New System.Drawing.Point(244, 13)
        Me.btnConsumos.Name = "btnConsumos"
        Me.btnConsumos.Size = New System.Drawing.Size(200, 50)
        Me.btnConsumos.TabIndex = 216
        Me.btnConsumos.Text = "Fichero de Consumos"
        Me.btnConsumos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnConsumos.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnConsumos.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.SteelBlue
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(26, 100)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(476, 121)
        Me.Panel1.TabIndex = 233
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
        Me.Label9.Size = New System.Drawing.Size(253, 26)
        Me.Label9.TabIndex = 232
        Me.Label9.Text = "Generar Ficheros SIPS 2.0"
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
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(534, 39)
        Me.ToolBar.TabIndex = 231
        Me.ToolBar.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton1.Text = "Salir"
        '
        'frmGenerarFicherosSIPS_V2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(534, 301)
        Me.Controls.Add(Me.pnlProgreso)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximumSize = New System.Drawing.Size(550, 340)
        Me.MinimumSize = New System.Drawing.Size(550, 340)
        Me.Name = "frmGenerarFicherosSIPS_V2"
        Me.Text = "Generar Ficheros SIPS V2.0"
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.cargandoConsumos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cargandoDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProgreso.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDatos As System.Windows.Forms.Button
    Friend WithEvents cargandoConsumos As System.Windows.Forms.PictureBox
    Friend WithEvents cargandoDatos As System.Windows.Forms.PictureBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblInfoConsumos As System.Windows.Forms.Label
    Friend WithEvents lblInfoDatos As System.Windows.Forms.Label
    Friend WithEvents chkAutorizacion As System.Windows.Forms.CheckBox
    Friend WithEvents pnlProgreso As System.Windows.Forms.Panel
    Friend WithEvents btnConsumos As System.Windows.Forms.Button
    Friend WithEvents chkOpcionales As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Explorador As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnPDF As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCircular As System.Windows.Forms.Button
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
End Class
