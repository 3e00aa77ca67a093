<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMantRelacionProvCli
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMantRelacionProvCli))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Modificar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Guardar = New System.Windows.Forms.ToolStripButton()
        Me.Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtProvOmie = New System.Windows.Forms.TextBox()
        Me.txtCliOMIE = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCliMEFF = New System.Windows.Forms.TextBox()
        Me.txtProvMEFF = New System.Windows.Forms.TextBox()
        Me.txtCliOMEL = New System.Windows.Forms.TextBox()
        Me.txtProvOMEL = New System.Windows.Forms.TextBox()
        Me.txtCliCNMC = New System.Windows.Forms.TextBox()
        Me.txtProvCNMC = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Modificar, Me.ToolStripSeparator2, Me.Guardar, Me.Cancelar, Me.ToolStripSeparator3, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(509, 39)
        Me.ToolBar.TabIndex = 8
        Me.ToolBar.Text = "ToolStrip1"
        '
        'Modificar
        '
        Me.Modificar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Modificar.Image = CType(resources.GetObject("Modificar.Image"), System.Drawing.Image)
        Me.Modificar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Modificar.Name = "Modificar"
        Me.Modificar.Size = New System.Drawing.Size(36, 36)
        Me.Modificar.Text = "Modificar"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'Guardar
        '
        Me.Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Guardar.Image = CType(resources.GetObject("Guardar.Image"), System.Drawing.Image)
        Me.Guardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(36, 36)
        Me.Guardar.Text = "Guardar"
        '
        'Cancelar
        '
        Me.Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Cancelar.Image = CType(resources.GetObject("Cancelar.Image"), System.Drawing.Image)
        Me.Cancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cancelar.Name = "Cancelar"
        Me.Cancelar.Size = New System.Drawing.Size(36, 36)
        Me.Cancelar.Text = "Cancelar"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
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
        Me.Label9.Location = New System.Drawing.Point(16, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(286, 26)
        Me.Label9.TabIndex = 171
        Me.Label9.Text = "Relación Proveedor / Cliente"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(118, 103)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 16)
        Me.Label1.TabIndex = 175
        Me.Label1.Text = "Proveedor"
        '
        'txtProvOmie
        '
        Me.txtProvOmie.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProvOmie.Location = New System.Drawing.Point(115, 129)
        Me.txtProvOmie.MaxLength = 10
        Me.txtProvOmie.Name = "txtProvOmie"
        Me.txtProvOmie.Size = New System.Drawing.Size(80, 22)
        Me.txtProvOmie.TabIndex = 0
        '
        'txtCliOMIE
        '
        Me.txtCliOMIE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCliOMIE.Location = New System.Drawing.Point(222, 129)
        Me.txtCliOMIE.MaxLength = 10
        Me.txtCliOMIE.Name = "txtCliOMIE"
        Me.txtCliOMIE.Size = New System.Drawing.Size(80, 22)
        Me.txtCliOMIE.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(236, 103)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 16)
        Me.Label4.TabIndex = 183
        Me.Label4.Text = "Cliente"
        '
        'txtCliMEFF
        '
        Me.txtCliMEFF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCliMEFF.Location = New System.Drawing.Point(222, 157)
        Me.txtCliMEFF.MaxLength = 10
        Me.txtCliMEFF.Name = "txtCliMEFF"
        Me.txtCliMEFF.Size = New System.Drawing.Size(80, 22)
        Me.txtCliMEFF.TabIndex = 3
        '
        'txtProvMEFF
        '
        Me.txtProvMEFF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProvMEFF.Location = New System.Drawing.Point(115, 157)
        Me.txtProvMEFF.MaxLength = 10
        Me.txtProvMEFF.Name = "txtProvMEFF"
        Me.txtProvMEFF.Size = New System.Drawing.Size(80, 22)
        Me.txtProvMEFF.TabIndex = 2
        '
        'txtCliOMEL
        '
        Me.txtCliOMEL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCliOMEL.Location = New System.Drawing.Point(222, 185)
        Me.txtCliOMEL.MaxLength = 10
        Me.txtCliOMEL.Name = "txtCliOMEL"
        Me.txtCliOMEL.Size = New System.Drawing.Size(80, 22)
        Me.txtCliOMEL.TabIndex = 5
        '
        'txtProvOMEL
        '
        Me.txtProvOMEL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProvOMEL.Location = New System.Drawing.Point(115, 185)
        Me.txtProvOMEL.MaxLength = 10
        Me.txtProvOMEL.Name = "txtProvOMEL"
        Me.txtProvOMEL.Size = New System.Drawing.Size(80, 22)
        Me.txtProvOMEL.TabIndex = 4
        '
        'txtCliCNMC
        '
        Me.txtCliCNMC.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCliCNMC.Location = New System.Drawing.Point(222, 213)
        Me.txtCliCNMC.MaxLength = 10
        Me.txtCliCNMC.Name = "txtCliCNMC"
        Me.txtCliCNMC.Size = New System.Drawing.Size(80, 22)
        Me.txtCliCNMC.TabIndex = 7
        '
        'txtProvCNMC
        '
        Me.txtProvCNMC.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProvCNMC.Location = New System.Drawing.Point(115, 213)
        Me.txtProvCNMC.MaxLength = 10
        Me.txtProvCNMC.Name = "txtProvCNMC"
        Me.txtProvCNMC.Size = New System.Drawing.Size(80, 22)
        Me.txtProvCNMC.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(38, 132)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 16)
        Me.Label2.TabIndex = 191
        Me.Label2.Text = "OMIE"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(38, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 16)
        Me.Label3.TabIndex = 192
        Me.Label3.Text = "MEFF"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(38, 188)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 16)
        Me.Label5.TabIndex = 193
        Me.Label5.Text = "OMEL"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(38, 216)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(46, 16)
        Me.Label6.TabIndex = 194
        Me.Label6.Text = "CNMC"
        '
        'frmMantRelacionProvCli
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(509, 262)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCliCNMC)
        Me.Controls.Add(Me.txtProvCNMC)
        Me.Controls.Add(Me.txtCliOMEL)
        Me.Controls.Add(Me.txtProvOMEL)
        Me.Controls.Add(Me.txtCliMEFF)
        Me.Controls.Add(Me.txtProvMEFF)
        Me.Controls.Add(Me.txtCliOMIE)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtProvOmie)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(525, 300)
        Me.Name = "frmMantRelacionProvCli"
        Me.Text = "Relación Proveedor / Cliente"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As ToolStrip
    Friend WithEvents Modificar As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents Guardar As ToolStripButton
    Friend WithEvents Cancelar As ToolStripButton
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents Salir As ToolStripButton
    Friend WithEvents Label9 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents txtProvOmie As TextBox
    Friend WithEvents txtCliOMIE As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtCliMEFF As TextBox
    Friend WithEvents txtProvMEFF As TextBox
    Friend WithEvents txtCliOMEL As TextBox
    Friend WithEvents txtProvOMEL As TextBox
    Friend WithEvents txtCliCNMC As TextBox
    Friend WithEvents txtProvCNMC As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
End Class
