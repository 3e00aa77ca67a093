<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPerfiladoVentasReal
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
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Visualizar = New System.Windows.Forms.ToolStripButton()
        Me.Perfilar = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblDesde = New System.Windows.Forms.Label()
        Me.lblHasta = New System.Windows.Forms.Label()
        Me.TxtDesde = New System.Windows.Forms.TextBox()
        Me.TxtHasta = New System.Windows.Forms.TextBox()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Visualizar, Me.Perfilar, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1063, 39)
        Me.ToolBar.TabIndex = 0
        '
        'Visualizar
        '
        Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Visualizar.Name = "Visualizar"
        Me.Visualizar.Size = New System.Drawing.Size(60, 36)
        Me.Visualizar.Text = "Visualizar"
        '
        'Perfilar
        '
        Me.Perfilar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Perfilar.Name = "Perfilar"
        Me.Perfilar.Size = New System.Drawing.Size(60, 36)
        Me.Perfilar.Text = "Perfilar"
        '
        'Salir
        '
        Me.Salir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Salir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Salir.Name = "Salir"
        Me.Salir.Size = New System.Drawing.Size(60, 36)
        Me.Salir.Text = "Salir"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.AliceBlue
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label3.Location = New System.Drawing.Point(12, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Perfilado de Facturas de ML"
        '
        'lblDesde
        '
        Me.lblDesde.AutoSize = True
        Me.lblDesde.Location = New System.Drawing.Point(12, 90)
        Me.lblDesde.Name = "lblDesde"
        Me.lblDesde.Text = "Desde"
        '
        'TxtDesde
        '
        Me.TxtDesde.Location = New System.Drawing.Point(12, 106)
        Me.TxtDesde.MaxLength = 10
        Me.TxtDesde.Name = "TxtDesde"
        Me.TxtDesde.Size = New System.Drawing.Size(90, 20)
        Me.TxtDesde.TabIndex = 1
        '
        'lblHasta
        '
        Me.lblHasta.AutoSize = True
        Me.lblHasta.Location = New System.Drawing.Point(110, 90)
        Me.lblHasta.Name = "lblHasta"
        Me.lblHasta.Text = "Hasta"
        '
        'TxtHasta
        '
        Me.TxtHasta.Location = New System.Drawing.Point(110, 106)
        Me.TxtHasta.MaxLength = 10
        Me.TxtHasta.Name = "TxtHasta"
        Me.TxtHasta.Size = New System.Drawing.Size(90, 20)
        Me.TxtHasta.TabIndex = 2
        '
        'gridDatos
        '
        Me.gridDatos.AllowUpdate = False
        Me.gridDatos.AlternatingRows = True
        Me.gridDatos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.Location = New System.Drawing.Point(12, 140)
        Me.gridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.Size = New System.Drawing.Size(1039, 354)
        Me.gridDatos.TabIndex = 3
        '
        'frmPerfiladoVentasReal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1063, 506)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.lblDesde)
        Me.Controls.Add(Me.lblHasta)
        Me.Controls.Add(Me.TxtDesde)
        Me.Controls.Add(Me.TxtHasta)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ToolBar)
        Me.Name = "frmPerfiladoVentasReal"
        Me.Text = "Perfilado Ventas Real"
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Perfilar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblDesde As System.Windows.Forms.Label
    Friend WithEvents lblHasta As System.Windows.Forms.Label
    Friend WithEvents TxtDesde As System.Windows.Forms.TextBox
    Friend WithEvents TxtHasta As System.Windows.Forms.TextBox
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
