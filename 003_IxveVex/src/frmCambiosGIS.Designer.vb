<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCambiosGIS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCambiosGIS))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.btnActualizar = New System.Windows.Forms.Button()
        Me.gridPuntos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolBar.SuspendLayout()
        CType(Me.gridPuntos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.AliceBlue
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label2.Location = New System.Drawing.Point(6, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(395, 26)
        Me.Label2.TabIndex = 219
        Me.Label2.Text = "Datos de Puntos de Suministro Actuales"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir, Me.ToolStripButton1})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(970, 39)
        Me.ToolBar.TabIndex = 218
        Me.ToolBar.Text = "ToolStrip1"
        '
        'btnActualizar
        '
        Me.btnActualizar.Image = Global.IxveVex.My.Resources.Resources.Actualizar
        Me.btnActualizar.Location = New System.Drawing.Point(926, 48)
        Me.btnActualizar.Name = "btnActualizar"
        Me.btnActualizar.Size = New System.Drawing.Size(40, 40)
        Me.btnActualizar.TabIndex = 221
        Me.btnActualizar.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.btnActualizar.UseVisualStyleBackColor = True
        '
        'gridPuntos
        '
        Me.gridPuntos.EmptyRows = True
        Me.gridPuntos.Images.Add(CType(resources.GetObject("gridPuntos.Images"), System.Drawing.Image))
        Me.gridPuntos.Location = New System.Drawing.Point(4, 94)
        Me.gridPuntos.Name = "gridPuntos"
        Me.gridPuntos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridPuntos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridPuntos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridPuntos.PrintInfo.PageSettings = CType(resources.GetObject("gridPuntos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridPuntos.PropBag = resources.GetString("gridPuntos.PropBag")
        Me.gridPuntos.RecordSelectors = False
        Me.gridPuntos.Size = New System.Drawing.Size(962, 460)
        Me.gridPuntos.TabIndex = 220
        Me.gridPuntos.Text = "C1TrueDBGrid1"
        Me.gridPuntos.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2007Blue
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
        Me.ToolStripButton1.Image = Global.IxveVex.My.Resources.Resources.excel
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton1.Text = "Exportar excel"
        '
        'frmCambiosGIS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(970, 566)
        Me.Controls.Add(Me.btnActualizar)
        Me.Controls.Add(Me.gridPuntos)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(986, 605)
        Me.Name = "frmCambiosGIS"
        Me.Text = "Actualización GIS"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.gridPuntos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents gridPuntos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnActualizar As System.Windows.Forms.Button
End Class
