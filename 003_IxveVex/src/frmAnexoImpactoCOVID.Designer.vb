<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnexoImpactoCOVID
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnexoImpactoCOVID))
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab()
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GridPotFactSus = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GridRegMesSus = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.C1DockingTabPage5 = New C1.Win.C1Command.C1DockingTabPage()
        Me.GridPotFactMod19 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GridPotFactMod20 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GridRegMod = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.btnSalir = New System.Windows.Forms.ToolStripButton()
        Me.btnDescargaPrecios = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnCalculoIndependientePorClase = New System.Windows.Forms.ToolStripButton()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        CType(Me.GridPotFactSus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridRegMesSus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTabPage5.SuspendLayout()
        CType(Me.GridPotFactMod19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridPotFactMod20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridRegMod, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.C1DockingTab1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage2)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage5)
        Me.C1DockingTab1.Location = New System.Drawing.Point(12, 87)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.SelectedIndex = 4
        Me.C1DockingTab1.Size = New System.Drawing.Size(1192, 805)
        Me.C1DockingTab1.TabIndex = 286
        Me.C1DockingTab1.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1DockingTab1.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Black
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.Label2)
        Me.C1DockingTabPage2.Controls.Add(Me.GridPotFactSus)
        Me.C1DockingTabPage2.Controls.Add(Me.GridRegMesSus)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 27)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(1190, 777)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.Text = "Anexo Suspesión"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.AliceBlue
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label2.Location = New System.Drawing.Point(15, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(353, 26)
        Me.Label2.TabIndex = 289
        Me.Label2.Text = "Suspensión temporal del suministro"
        '
        'GridPotFactSus
        '
        Me.GridPotFactSus.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridPotFactSus.AllowUpdate = False
        Me.GridPotFactSus.AllowUpdateOnBlur = False
        Me.GridPotFactSus.AlternatingRows = True
        Me.GridPotFactSus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridPotFactSus.Caption = "Potencia Facturada"
        Me.GridPotFactSus.CaptionHeight = 25
        Me.GridPotFactSus.ColumnFooters = True
        Me.GridPotFactSus.EmptyRows = True
        Me.GridPotFactSus.ExtendRightColumn = True
        Me.GridPotFactSus.Images.Add(CType(resources.GetObject("GridPotFactSus.Images"), System.Drawing.Image))
        Me.GridPotFactSus.Location = New System.Drawing.Point(28, 308)
        Me.GridPotFactSus.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridPotFactSus.Name = "GridPotFactSus"
        Me.GridPotFactSus.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridPotFactSus.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridPotFactSus.PreviewInfo.ZoomFactor = 75.0R
        Me.GridPotFactSus.PrintInfo.PageSettings = CType(resources.GetObject("GridPotFactSus.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridPotFactSus.PropBag = resources.GetString("GridPotFactSus.PropBag")
        Me.GridPotFactSus.RecordSelectors = False
        Me.GridPotFactSus.RowHeight = 17
        Me.GridPotFactSus.Size = New System.Drawing.Size(523, 211)
        Me.GridPotFactSus.TabIndex = 288
        Me.GridPotFactSus.Text = "GridPotFactSus"
        '
        'GridRegMesSus
        '
        Me.GridRegMesSus.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridRegMesSus.AllowUpdate = False
        Me.GridRegMesSus.AllowUpdateOnBlur = False
        Me.GridRegMesSus.AlternatingRows = True
        Me.GridRegMesSus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridRegMesSus.Caption = "Registros por Mes"
        Me.GridRegMesSus.CaptionHeight = 25
        Me.GridRegMesSus.ColumnFooters = True
        Me.GridRegMesSus.EmptyRows = True
        Me.GridRegMesSus.ExtendRightColumn = True
        Me.GridRegMesSus.Images.Add(CType(resources.GetObject("GridRegMesSus.Images"), System.Drawing.Image))
        Me.GridRegMesSus.Location = New System.Drawing.Point(28, 74)
        Me.GridRegMesSus.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridRegMesSus.Name = "GridRegMesSus"
        Me.GridRegMesSus.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridRegMesSus.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridRegMesSus.PreviewInfo.ZoomFactor = 75.0R
        Me.GridRegMesSus.PrintInfo.PageSettings = CType(resources.GetObject("GridRegMesSus.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridRegMesSus.PropBag = resources.GetString("GridRegMesSus.PropBag")
        Me.GridRegMesSus.RecordSelectors = False
        Me.GridRegMesSus.RowHeight = 17
        Me.GridRegMesSus.Size = New System.Drawing.Size(523, 211)
        Me.GridRegMesSus.TabIndex = 287
        Me.GridRegMesSus.Text = "GridRegMesSus"
        '
        'C1DockingTabPage5
        '
        Me.C1DockingTabPage5.Controls.Add(Me.GridPotFactMod19)
        Me.C1DockingTabPage5.Controls.Add(Me.Label1)
        Me.C1DockingTabPage5.Controls.Add(Me.GridPotFactMod20)
        Me.C1DockingTabPage5.Controls.Add(Me.GridRegMod)
        Me.C1DockingTabPage5.Location = New System.Drawing.Point(1, 27)
        Me.C1DockingTabPage5.Name = "C1DockingTabPage5"
        Me.C1DockingTabPage5.Size = New System.Drawing.Size(1190, 777)
        Me.C1DockingTabPage5.TabIndex = 4
        Me.C1DockingTabPage5.Text = "Anexo Modificación Potencia"
        '
        'GridPotFactMod19
        '
        Me.GridPotFactMod19.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridPotFactMod19.AllowUpdate = False
        Me.GridPotFactMod19.AllowUpdateOnBlur = False
        Me.GridPotFactMod19.AlternatingRows = True
        Me.GridPotFactMod19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridPotFactMod19.Caption = "Potencia Facturada 2019"
        Me.GridPotFactMod19.CaptionHeight = 25
        Me.GridPotFactMod19.ColumnFooters = True
        Me.GridPotFactMod19.EmptyRows = True
        Me.GridPotFactMod19.ExtendRightColumn = True
        Me.GridPotFactMod19.Images.Add(CType(resources.GetObject("GridPotFactMod19.Images"), System.Drawing.Image))
        Me.GridPotFactMod19.Location = New System.Drawing.Point(595, 308)
        Me.GridPotFactMod19.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridPotFactMod19.Name = "GridPotFactMod19"
        Me.GridPotFactMod19.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridPotFactMod19.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridPotFactMod19.PreviewInfo.ZoomFactor = 75.0R
        Me.GridPotFactMod19.PrintInfo.PageSettings = CType(resources.GetObject("GridPotFactMod19.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridPotFactMod19.PropBag = resources.GetString("GridPotFactMod19.PropBag")
        Me.GridPotFactMod19.RecordSelectors = False
        Me.GridPotFactMod19.RowHeight = 17
        Me.GridPotFactMod19.Size = New System.Drawing.Size(523, 211)
        Me.GridPotFactMod19.TabIndex = 292
        Me.GridPotFactMod19.Text = "GridPotFactMod19"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.AliceBlue
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label1.Location = New System.Drawing.Point(15, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(504, 26)
        Me.Label1.TabIndex = 291
        Me.Label1.Text = "Modificación temporal de las potencias contratadas"
        '
        'GridPotFactMod20
        '
        Me.GridPotFactMod20.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridPotFactMod20.AllowUpdate = False
        Me.GridPotFactMod20.AllowUpdateOnBlur = False
        Me.GridPotFactMod20.AlternatingRows = True
        Me.GridPotFactMod20.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridPotFactMod20.Caption = "Potencia Facturada 2020"
        Me.GridPotFactMod20.CaptionHeight = 25
        Me.GridPotFactMod20.ColumnFooters = True
        Me.GridPotFactMod20.EmptyRows = True
        Me.GridPotFactMod20.ExtendRightColumn = True
        Me.GridPotFactMod20.Images.Add(CType(resources.GetObject("GridPotFactMod20.Images"), System.Drawing.Image))
        Me.GridPotFactMod20.Location = New System.Drawing.Point(28, 308)
        Me.GridPotFactMod20.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridPotFactMod20.Name = "GridPotFactMod20"
        Me.GridPotFactMod20.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridPotFactMod20.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridPotFactMod20.PreviewInfo.ZoomFactor = 75.0R
        Me.GridPotFactMod20.PrintInfo.PageSettings = CType(resources.GetObject("GridPotFactMod20.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridPotFactMod20.PropBag = resources.GetString("GridPotFactMod20.PropBag")
        Me.GridPotFactMod20.RecordSelectors = False
        Me.GridPotFactMod20.RowHeight = 17
        Me.GridPotFactMod20.Size = New System.Drawing.Size(523, 211)
        Me.GridPotFactMod20.TabIndex = 290
        Me.GridPotFactMod20.Text = "GridPotFactMod"
        '
        'GridRegMod
        '
        Me.GridRegMod.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridRegMod.AllowUpdate = False
        Me.GridRegMod.AllowUpdateOnBlur = False
        Me.GridRegMod.AlternatingRows = True
        Me.GridRegMod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridRegMod.Caption = "Registros por Mes"
        Me.GridRegMod.CaptionHeight = 25
        Me.GridRegMod.ColumnFooters = True
        Me.GridRegMod.EmptyRows = True
        Me.GridRegMod.ExtendRightColumn = True
        Me.GridRegMod.Images.Add(CType(resources.GetObject("GridRegMod.Images"), System.Drawing.Image))
        Me.GridRegMod.Location = New System.Drawing.Point(28, 74)
        Me.GridRegMod.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridRegMod.Name = "GridRegMod"
        Me.GridRegMod.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridRegMod.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridRegMod.PreviewInfo.ZoomFactor = 75.0R
        Me.GridRegMod.PrintInfo.PageSettings = CType(resources.GetObject("GridRegMod.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridRegMod.PropBag = resources.GetString("GridRegMod.PropBag")
        Me.GridRegMod.RecordSelectors = False
        Me.GridRegMod.RowHeight = 17
        Me.GridRegMod.Size = New System.Drawing.Size(523, 211)
        Me.GridRegMod.TabIndex = 289
        Me.GridRegMod.Text = "GridRegMod"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSalir, Me.btnDescargaPrecios, Me.ToolStripSeparator1, Me.btnCalculoIndependientePorClase})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1216, 39)
        Me.ToolBar.TabIndex = 287
        '
        'btnSalir
        '
        Me.btnSalir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnSalir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSalir.Image = CType(resources.GetObject("btnSalir.Image"), System.Drawing.Image)
        Me.btnSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(36, 36)
        Me.btnSalir.Text = "Salir"
        '
        'btnDescargaPrecios
        '
        Me.btnDescargaPrecios.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnDescargaPrecios.Image = Global.IxveVex.My.Resources.Resources.Actualizar
        Me.btnDescargaPrecios.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnDescargaPrecios.Name = "btnDescargaPrecios"
        Me.btnDescargaPrecios.Size = New System.Drawing.Size(36, 36)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'btnCalculoIndependientePorClase
        '
        Me.btnCalculoIndependientePorClase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCalculoIndependientePorClase.Image = Global.IxveVex.My.Resources.Resources.excel
        Me.btnCalculoIndependientePorClase.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCalculoIndependientePorClase.Name = "btnCalculoIndependientePorClase"
        Me.btnCalculoIndependientePorClase.Size = New System.Drawing.Size(36, 36)
        '
        'frmAnexoImpactoCOVID
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1216, 904)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1232, 700)
        Me.Name = "frmAnexoImpactoCOVID"
        Me.Text = "Anexo Impacto COVID"
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage2.ResumeLayout(False)
        CType(Me.GridPotFactSus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridRegMesSus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTabPage5.ResumeLayout(False)
        CType(Me.GridPotFactMod19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridPotFactMod20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridRegMod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage5 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GridRegMesSus As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GridPotFactSus As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDescargaPrecios As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCalculoIndependientePorClase As System.Windows.Forms.ToolStripButton
    Friend WithEvents GridPotFactMod20 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GridRegMod As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents GridPotFactMod19 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
