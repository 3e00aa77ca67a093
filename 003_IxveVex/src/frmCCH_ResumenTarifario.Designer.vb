<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCCH_ResumenTarifario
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCCH_ResumenTarifario))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.btnActualizar = New System.Windows.Forms.Button()
        Me.cargando = New System.Windows.Forms.PictureBox()
        Me.cmbAño = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pestañas = New C1.Win.C1Command.C1DockingTab()
        Me.tabTarViejas = New C1.Win.C1Command.C1DockingTabPage()
        Me.gridPuntos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.tabTarNuevas = New C1.Win.C1Command.C1DockingTabPage()
        Me.GridPuntosNuevos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ToolBar.SuspendLayout()
        CType(Me.cargando, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pestañas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pestañas.SuspendLayout()
        Me.tabTarViejas.SuspendLayout()
        CType(Me.gridPuntos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabTarNuevas.SuspendLayout()
        CType(Me.GridPuntosNuevos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.AliceBlue
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label2.Location = New System.Drawing.Point(6, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(341, 26)
        Me.Label2.TabIndex = 223
        Me.Label2.Text = "Datos de CCH por Grupo Tarifario"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir, Me.ToolStripButton1})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(970, 39)
        Me.ToolBar.TabIndex = 222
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
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = My.Resources.Resources.excel
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton1.Text = "Exportar excel"
        '
        'btnActualizar
        '
        Me.btnActualizar.Image = My.Resources.Resources.Actualizar
        Me.btnActualizar.Location = New System.Drawing.Point(921, 50)
        Me.btnActualizar.Name = "btnActualizar"
        Me.btnActualizar.Size = New System.Drawing.Size(40, 40)
        Me.btnActualizar.TabIndex = 225
        Me.btnActualizar.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnActualizar.UseVisualStyleBackColor = True
        '
        'cargando
        '
        Me.cargando.Image = My.Resources.Resources.loading4
        Me.cargando.Location = New System.Drawing.Point(891, 66)
        Me.cargando.Name = "cargando"
        Me.cargando.Size = New System.Drawing.Size(16, 16)
        Me.cargando.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.cargando.TabIndex = 226
        Me.cargando.TabStop = False
        Me.cargando.Visible = False
        '
        'cmbAño
        '
        Me.cmbAño.FormattingEnabled = True
        Me.cmbAño.Items.AddRange(New Object() {"2021", "2022", "2023", "2024", "2025"})
        Me.cmbAño.Location = New System.Drawing.Point(804, 66)
        Me.cmbAño.Name = "cmbAño"
        Me.cmbAño.Size = New System.Drawing.Size(71, 22)
        Me.cmbAño.TabIndex = 227
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(769, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 14)
        Me.Label1.TabIndex = 228
        Me.Label1.Text = "Año"
        '
        'pestañas
        '
        Me.pestañas.Controls.Add(Me.tabTarViejas)
        Me.pestañas.Controls.Add(Me.tabTarNuevas)
        Me.pestañas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pestañas.Location = New System.Drawing.Point(0, 96)
        Me.pestañas.Name = "pestañas"
        Me.pestañas.Size = New System.Drawing.Size(970, 470)
        Me.pestañas.TabIndex = 277
        Me.pestañas.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2010
        Me.pestañas.VisualStyle = C1.Win.C1Command.VisualStyle.Office2010Black
        Me.pestañas.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Black
        '
        'tabTarViejas
        '
        Me.tabTarViejas.Controls.Add(Me.gridPuntos)
        Me.tabTarViejas.Location = New System.Drawing.Point(1, 24)
        Me.tabTarViejas.Name = "tabTarViejas"
        Me.tabTarViejas.Size = New System.Drawing.Size(968, 445)
        Me.tabTarViejas.TabIndex = 1
        Me.tabTarViejas.Text = "Tarifas Viejas"
        '
        'gridPuntos
        '
        Me.gridPuntos.EmptyRows = True
        Me.gridPuntos.Images.Add(CType(resources.GetObject("gridPuntos.Images"), System.Drawing.Image))
        Me.gridPuntos.Location = New System.Drawing.Point(6, 3)
        Me.gridPuntos.Name = "gridPuntos"
        Me.gridPuntos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridPuntos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridPuntos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridPuntos.PrintInfo.PageSettings = CType(resources.GetObject("gridPuntos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridPuntos.PropBag = resources.GetString("gridPuntos.PropBag")
        Me.gridPuntos.RecordSelectors = False
        Me.gridPuntos.Size = New System.Drawing.Size(957, 439)
        Me.gridPuntos.TabIndex = 225
        Me.gridPuntos.Text = "C1TrueDBGrid1"
        Me.gridPuntos.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Blue
        '
        'tabTarNuevas
        '
        Me.tabTarNuevas.Controls.Add(Me.GridPuntosNuevos)
        Me.tabTarNuevas.Location = New System.Drawing.Point(1, 24)
        Me.tabTarNuevas.Name = "tabTarNuevas"
        Me.tabTarNuevas.Size = New System.Drawing.Size(968, 445)
        Me.tabTarNuevas.TabIndex = 2
        Me.tabTarNuevas.Text = "Tarifas Nuevas"
        '
        'GridPuntosNuevos
        '
        Me.GridPuntosNuevos.EmptyRows = True
        Me.GridPuntosNuevos.Images.Add(CType(resources.GetObject("GridPuntosNuevos.Images"), System.Drawing.Image))
        Me.GridPuntosNuevos.Location = New System.Drawing.Point(6, 3)
        Me.GridPuntosNuevos.Name = "GridPuntosNuevos"
        Me.GridPuntosNuevos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridPuntosNuevos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridPuntosNuevos.PreviewInfo.ZoomFactor = 75.0R
        Me.GridPuntosNuevos.PrintInfo.PageSettings = CType(resources.GetObject("GridPuntosNuevos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridPuntosNuevos.PropBag = resources.GetString("GridPuntosNuevos.PropBag")
        Me.GridPuntosNuevos.RecordSelectors = False
        Me.GridPuntosNuevos.Size = New System.Drawing.Size(957, 439)
        Me.GridPuntosNuevos.TabIndex = 226
        Me.GridPuntosNuevos.Text = "C1TrueDBGrid1"
        Me.GridPuntosNuevos.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Blue
        '
        'frmCCH_ResumenTarifario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(970, 566)
        Me.Controls.Add(Me.pestañas)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbAño)
        Me.Controls.Add(Me.cargando)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.btnActualizar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(986, 605)
        Me.Name = "frmCCH_ResumenTarifario"
        Me.Text = "CCH ResumenTarifario"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.cargando, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pestañas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pestañas.ResumeLayout(False)
        Me.tabTarViejas.ResumeLayout(False)
        CType(Me.gridPuntos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabTarNuevas.ResumeLayout(False)
        CType(Me.GridPuntosNuevos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnActualizar As System.Windows.Forms.Button
    Friend WithEvents cargando As System.Windows.Forms.PictureBox
    Friend WithEvents cmbAño As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pestañas As C1.Win.C1Command.C1DockingTab
    Friend WithEvents tabTarViejas As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents gridPuntos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents tabTarNuevas As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GridPuntosNuevos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
