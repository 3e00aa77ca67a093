<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCrearGirosTarifaPlana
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
        Me.CrearGiros = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblFechaRecibo = New System.Windows.Forms.Label()
        Me.lblFechaRemesar = New System.Windows.Forms.Label()
        Me.TxtFechaRecibo = New System.Windows.Forms.TextBox()
        Me.TxtFechaRemesar = New System.Windows.Forms.TextBox()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblSuma = New System.Windows.Forms.Label()
        Me.txtSumaImporte = New System.Windows.Forms.TextBox()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Visualizar, Me.CrearGiros, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(800, 39)
        Me.ToolBar.TabIndex = 0
        '
        'Visualizar
        '
        Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Visualizar.Name = "Visualizar"
        Me.Visualizar.Size = New System.Drawing.Size(60, 36)
        Me.Visualizar.Text = "Visualizar"
        '
        'CrearGiros
        '
        Me.CrearGiros.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.CrearGiros.Name = "CrearGiros"
        Me.CrearGiros.Size = New System.Drawing.Size(70, 36)
        Me.CrearGiros.Text = "Crear Giros"
        '
        'Salir
        '
        Me.Salir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.Salir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Salir.Name = "Salir"
        Me.Salir.Size = New System.Drawing.Size(60, 36)
        Me.Salir.Text = "Salir"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.AliceBlue
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label9.Location = New System.Drawing.Point(12, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Crear Giros Tarifa Plana"
        '
        'lblFechaRecibo
        '
        Me.lblFechaRecibo.AutoSize = True
        Me.lblFechaRecibo.Location = New System.Drawing.Point(12, 90)
        Me.lblFechaRecibo.Name = "lblFechaRecibo"
        Me.lblFechaRecibo.Text = "Fecha Recibo"
        '
        'TxtFechaRecibo
        '
        Me.TxtFechaRecibo.Location = New System.Drawing.Point(12, 106)
        Me.TxtFechaRecibo.MaxLength = 10
        Me.TxtFechaRecibo.Name = "TxtFechaRecibo"
        Me.TxtFechaRecibo.Size = New System.Drawing.Size(90, 20)
        Me.TxtFechaRecibo.TabIndex = 1
        '
        'lblFechaRemesar
        '
        Me.lblFechaRemesar.AutoSize = True
        Me.lblFechaRemesar.Location = New System.Drawing.Point(110, 90)
        Me.lblFechaRemesar.Name = "lblFechaRemesar"
        Me.lblFechaRemesar.Text = "Fecha a Remesar"
        '
        'TxtFechaRemesar
        '
        Me.TxtFechaRemesar.Location = New System.Drawing.Point(110, 106)
        Me.TxtFechaRemesar.MaxLength = 10
        Me.TxtFechaRemesar.Name = "TxtFechaRemesar"
        Me.TxtFechaRemesar.Size = New System.Drawing.Size(90, 20)
        Me.TxtFechaRemesar.TabIndex = 2
        '
        'gridDatos
        '
        Me.gridDatos.AllowUpdate = False
        Me.gridDatos.AlternatingRows = True
        Me.gridDatos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.Location = New System.Drawing.Point(12, 140)
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.Size = New System.Drawing.Size(776, 320)
        Me.gridDatos.TabIndex = 3
        '
        'lblSuma
        '
        Me.lblSuma.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSuma.AutoSize = True
        Me.lblSuma.Location = New System.Drawing.Point(590, 473)
        Me.lblSuma.Name = "lblSuma"
        Me.lblSuma.Text = "Total"
        '
        'txtSumaImporte
        '
        Me.txtSumaImporte.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaImporte.Location = New System.Drawing.Point(640, 470)
        Me.txtSumaImporte.Name = "txtSumaImporte"
        Me.txtSumaImporte.ReadOnly = True
        Me.txtSumaImporte.Size = New System.Drawing.Size(148, 20)
        Me.txtSumaImporte.TabIndex = 4
        Me.txtSumaImporte.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FrmCrearGirosTarifaPlana
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 502)
        Me.Controls.Add(Me.txtSumaImporte)
        Me.Controls.Add(Me.lblSuma)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.lblFechaRecibo)
        Me.Controls.Add(Me.lblFechaRemesar)
        Me.Controls.Add(Me.TxtFechaRecibo)
        Me.Controls.Add(Me.TxtFechaRemesar)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Name = "FrmCrearGirosTarifaPlana"
        Me.Text = "Crear Giros Tarifa Plana"
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents CrearGiros As System.Windows.Forms.ToolStripButton
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblFechaRecibo As System.Windows.Forms.Label
    Friend WithEvents lblFechaRemesar As System.Windows.Forms.Label
    Friend WithEvents TxtFechaRecibo As System.Windows.Forms.TextBox
    Friend WithEvents TxtFechaRemesar As System.Windows.Forms.TextBox
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents lblSuma As System.Windows.Forms.Label
    Friend WithEvents txtSumaImporte As System.Windows.Forms.TextBox
End Class
