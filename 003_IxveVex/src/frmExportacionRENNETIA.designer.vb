<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportacionRENNETIA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportacionRENNETIA))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.Importar = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnInstalacion = New System.Windows.Forms.Button()
        Me.btnContrato = New System.Windows.Forms.Button()
        Me.btnLiquidacion = New System.Windows.Forms.Button()
        Me.btnPrecios = New System.Windows.Forms.Button()
        Me.BtnNomDesde = New System.Windows.Forms.Button()
        Me.BtnCodDesde = New System.Windows.Forms.Button()
        Me.TxtNomDesde = New System.Windows.Forms.TextBox()
        Me.TxtCodDesde = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnNomHasta = New System.Windows.Forms.Button()
        Me.BtnCodHasta = New System.Windows.Forms.Button()
        Me.txtNomHasta = New System.Windows.Forms.TextBox()
        Me.txtCodHasta = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lb = New System.Windows.Forms.ListBox()
        Me.pnlExcel = New System.Windows.Forms.Panel()
        Me.btnCerrarExcel = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.pnlExcel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.Importar})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(763, 39)
        Me.ToolBar.TabIndex = 128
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
        'Importar
        '
        Me.Importar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Importar.Image = My.Resources.Resources.excel
        Me.Importar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Importar.Name = "Importar"
        Me.Importar.Size = New System.Drawing.Size(36, 36)
        Me.Importar.Text = "Importar Excel"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(353, 22)
        Me.Label1.TabIndex = 129
        Me.Label1.Text = "Exportación de Clientes y Consumos"
        '
        'btnInstalacion
        '
        Me.btnInstalacion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInstalacion.Location = New System.Drawing.Point(25, 197)
        Me.btnInstalacion.Name = "btnInstalacion"
        Me.btnInstalacion.Size = New System.Drawing.Size(173, 72)
        Me.btnInstalacion.TabIndex = 130
        Me.btnInstalacion.Text = "1 - Instalación"
        Me.btnInstalacion.UseVisualStyleBackColor = True
        '
        'btnContrato
        '
        Me.btnContrato.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnContrato.Location = New System.Drawing.Point(204, 197)
        Me.btnContrato.Name = "btnContrato"
        Me.btnContrato.Size = New System.Drawing.Size(173, 72)
        Me.btnContrato.TabIndex = 131
        Me.btnContrato.Text = "2- Contrato"
        Me.btnContrato.UseVisualStyleBackColor = True
        '
        'btnLiquidacion
        '
        Me.btnLiquidacion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLiquidacion.Location = New System.Drawing.Point(383, 197)
        Me.btnLiquidacion.Name = "btnLiquidacion"
        Me.btnLiquidacion.Size = New System.Drawing.Size(173, 72)
        Me.btnLiquidacion.TabIndex = 132
        Me.btnLiquidacion.Text = "5 - Liquidación"
        Me.btnLiquidacion.UseVisualStyleBackColor = True
        '
        'btnPrecios
        '
        Me.btnPrecios.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrecios.Location = New System.Drawing.Point(562, 197)
        Me.btnPrecios.Name = "btnPrecios"
        Me.btnPrecios.Size = New System.Drawing.Size(173, 72)
        Me.btnPrecios.TabIndex = 133
        Me.btnPrecios.Text = "6 - Precios"
        Me.btnPrecios.UseVisualStyleBackColor = True
        '
        'BtnNomDesde
        '
        Me.BtnNomDesde.Image = CType(resources.GetObject("BtnNomDesde.Image"), System.Drawing.Image)
        Me.BtnNomDesde.Location = New System.Drawing.Point(474, 21)
        Me.BtnNomDesde.Name = "BtnNomDesde"
        Me.BtnNomDesde.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomDesde.TabIndex = 139
        Me.BtnNomDesde.UseVisualStyleBackColor = True
        '
        'BtnCodDesde
        '
        Me.BtnCodDesde.Image = CType(resources.GetObject("BtnCodDesde.Image"), System.Drawing.Image)
        Me.BtnCodDesde.Location = New System.Drawing.Point(155, 21)
        Me.BtnCodDesde.Name = "BtnCodDesde"
        Me.BtnCodDesde.Size = New System.Drawing.Size(22, 22)
        Me.BtnCodDesde.TabIndex = 137
        Me.BtnCodDesde.UseVisualStyleBackColor = True
        '
        'TxtNomDesde
        '
        Me.TxtNomDesde.Location = New System.Drawing.Point(178, 22)
        Me.TxtNomDesde.MaxLength = 0
        Me.TxtNomDesde.Name = "TxtNomDesde"
        Me.TxtNomDesde.Size = New System.Drawing.Size(295, 20)
        Me.TxtNomDesde.TabIndex = 135
        '
        'TxtCodDesde
        '
        Me.TxtCodDesde.Location = New System.Drawing.Point(87, 22)
        Me.TxtCodDesde.MaxLength = 0
        Me.TxtCodDesde.Name = "TxtCodDesde"
        Me.TxtCodDesde.Size = New System.Drawing.Size(67, 20)
        Me.TxtCodDesde.TabIndex = 134
        Me.TxtCodDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 14)
        Me.Label2.TabIndex = 136
        Me.Label2.Text = "Desde"
        '
        'BtnNomHasta
        '
        Me.BtnNomHasta.Image = CType(resources.GetObject("BtnNomHasta.Image"), System.Drawing.Image)
        Me.BtnNomHasta.Location = New System.Drawing.Point(474, 45)
        Me.BtnNomHasta.Name = "BtnNomHasta"
        Me.BtnNomHasta.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomHasta.TabIndex = 145
        Me.BtnNomHasta.UseVisualStyleBackColor = True
        '
        'BtnCodHasta
        '
        Me.BtnCodHasta.Image = CType(resources.GetObject("BtnCodHasta.Image"), System.Drawing.Image)
        Me.BtnCodHasta.Location = New System.Drawing.Point(155, 45)
        Me.BtnCodHasta.Name = "BtnCodHasta"
        Me.BtnCodHasta.Size = New System.Drawing.Size(22, 22)
        Me.BtnCodHasta.TabIndex = 143
        Me.BtnCodHasta.UseVisualStyleBackColor = True
        '
        'txtNomHasta
        '
        Me.txtNomHasta.Location = New System.Drawing.Point(178, 46)
        Me.txtNomHasta.MaxLength = 0
        Me.txtNomHasta.Name = "txtNomHasta"
        Me.txtNomHasta.Size = New System.Drawing.Size(295, 20)
        Me.txtNomHasta.TabIndex = 141
        '
        'txtCodHasta
        '
        Me.txtCodHasta.Location = New System.Drawing.Point(87, 46)
        Me.txtCodHasta.MaxLength = 0
        Me.txtCodHasta.Name = "txtCodHasta"
        Me.txtCodHasta.Size = New System.Drawing.Size(67, 20)
        Me.txtCodHasta.TabIndex = 140
        Me.txtCodHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 14)
        Me.Label3.TabIndex = 142
        Me.Label3.Text = "Hasta"
        '
        'GridBuscar
        '
        Me.GridBuscar.AllowColMove = False
        Me.GridBuscar.AllowColSelect = False
        Me.GridBuscar.AllowUpdate = False
        Me.GridBuscar.AllowUpdateOnBlur = False
        Me.GridBuscar.EmptyRows = True
        Me.GridBuscar.ExtendRightColumn = True
        Me.GridBuscar.Images.Add(CType(resources.GetObject("GridBuscar.Images"), System.Drawing.Image))
        Me.GridBuscar.Location = New System.Drawing.Point(736, 66)
        Me.GridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridBuscar.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridBuscar.Name = "GridBuscar"
        Me.GridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscar.PropBag = resources.GetString("GridBuscar.PropBag")
        Me.GridBuscar.RecordSelectors = False
        Me.GridBuscar.Size = New System.Drawing.Size(409, 116)
        Me.GridBuscar.TabIndex = 146
        Me.GridBuscar.Text = "C1TrueDBGrid1"
        Me.GridBuscar.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnNomHasta)
        Me.GroupBox1.Controls.Add(Me.BtnCodHasta)
        Me.GroupBox1.Controls.Add(Me.txtNomHasta)
        Me.GroupBox1.Controls.Add(Me.txtCodHasta)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.BtnNomDesde)
        Me.GroupBox1.Controls.Add(Me.BtnCodDesde)
        Me.GroupBox1.Controls.Add(Me.TxtNomDesde)
        Me.GroupBox1.Controls.Add(Me.TxtCodDesde)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 84)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(511, 78)
        Me.GroupBox1.TabIndex = 147
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Abonados"
        '
        'lb
        '
        Me.lb.FormattingEnabled = True
        Me.lb.ItemHeight = 14
        Me.lb.Location = New System.Drawing.Point(13, 28)
        Me.lb.Name = "lb"
        Me.lb.Size = New System.Drawing.Size(74, 116)
        Me.lb.TabIndex = 148
        '
        'pnlExcel
        '
        Me.pnlExcel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlExcel.Controls.Add(Me.lb)
        Me.pnlExcel.Controls.Add(Me.Label4)
        Me.pnlExcel.Controls.Add(Me.btnCerrarExcel)
        Me.pnlExcel.Location = New System.Drawing.Point(562, 38)
        Me.pnlExcel.Name = "pnlExcel"
        Me.pnlExcel.Size = New System.Drawing.Size(103, 153)
        Me.pnlExcel.TabIndex = 149
        Me.pnlExcel.Visible = False
        '
        'btnCerrarExcel
        '
        Me.btnCerrarExcel.Image = CType(resources.GetObject("btnCerrarExcel.Image"), System.Drawing.Image)
        Me.btnCerrarExcel.Location = New System.Drawing.Point(77, 3)
        Me.btnCerrarExcel.Name = "btnCerrarExcel"
        Me.btnCerrarExcel.Size = New System.Drawing.Size(21, 21)
        Me.btnCerrarExcel.TabIndex = 0
        Me.btnCerrarExcel.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 14)
        Me.Label4.TabIndex = 146
        Me.Label4.Text = "Excel:"
        '
        'frmExportacionRENNETIA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(763, 290)
        Me.Controls.Add(Me.pnlExcel)
        Me.Controls.Add(Me.GridBuscar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnPrecios)
        Me.Controls.Add(Me.btnLiquidacion)
        Me.Controls.Add(Me.btnContrato)
        Me.Controls.Add(Me.btnInstalacion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(779, 328)
        Me.MinimumSize = New System.Drawing.Size(779, 328)
        Me.Name = "frmExportacionRENNETIA"
        Me.Text = "Exportación de Clientes y Consumos"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlExcel.ResumeLayout(False)
        Me.pnlExcel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As Label
    Friend WithEvents btnInstalacion As Button
    Friend WithEvents btnContrato As Button
    Friend WithEvents btnLiquidacion As Button
    Friend WithEvents btnPrecios As Button
    Friend WithEvents BtnNomDesde As Button
    Friend WithEvents BtnCodDesde As Button
    Friend WithEvents TxtNomDesde As TextBox
    Friend WithEvents TxtCodDesde As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents BtnNomHasta As Button
    Friend WithEvents BtnCodHasta As Button
    Friend WithEvents txtNomHasta As TextBox
    Friend WithEvents txtCodHasta As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents GridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Importar As System.Windows.Forms.ToolStripButton
    Friend WithEvents lb As System.Windows.Forms.ListBox
    Friend WithEvents pnlExcel As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCerrarExcel As System.Windows.Forms.Button
End Class
