<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTPLiquiDesvios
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
        Me.Liquidar = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblDesde = New System.Windows.Forms.Label()
        Me.lblHasta = New System.Windows.Forms.Label()
        Me.lblCliente = New System.Windows.Forms.Label()
        Me.TxtDesde = New System.Windows.Forms.TextBox()
        Me.TxtHasta = New System.Windows.Forms.TextBox()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.lblDocumento = New System.Windows.Forms.Label()
        Me.lblFechaDocumento = New System.Windows.Forms.Label()
        Me.TxtDocumento = New System.Windows.Forms.TextBox()
        Me.TxtFechaDocumento = New System.Windows.Forms.TextBox()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblSumaDesvioTP = New System.Windows.Forms.Label()
        Me.txtSumaDesvioTP = New System.Windows.Forms.TextBox()
        Me.lblSumaRDesvio = New System.Windows.Forms.Label()
        Me.txtSumaRDesvio = New System.Windows.Forms.TextBox()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Visualizar, Me.Liquidar, Me.Salir})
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
        'Liquidar
        '
        Me.Liquidar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Liquidar.Name = "Liquidar"
        Me.Liquidar.Size = New System.Drawing.Size(60, 36)
        Me.Liquidar.Text = "Liquidar"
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
        Me.Label9.Text = "Liquidación Desvíos Tarifa Plana"
        '
        'lblDesde
        '
        Me.lblDesde.AutoSize = True
        Me.lblDesde.Location = New System.Drawing.Point(12, 90)
        Me.lblDesde.Name = "lblDesde"
        Me.lblDesde.Text = "Fecha Desde"
        '
        'TxtDesde
        '
        Me.TxtDesde.Location = New System.Drawing.Point(12, 106)
        Me.TxtDesde.Name = "TxtDesde"
        Me.TxtDesde.Size = New System.Drawing.Size(90, 20)
        Me.TxtDesde.TabIndex = 1
        '
        'lblHasta
        '
        Me.lblHasta.AutoSize = True
        Me.lblHasta.Location = New System.Drawing.Point(110, 90)
        Me.lblHasta.Name = "lblHasta"
        Me.lblHasta.Text = "Fecha Hasta"
        '
        'TxtHasta
        '
        Me.TxtHasta.Location = New System.Drawing.Point(110, 106)
        Me.TxtHasta.Name = "TxtHasta"
        Me.TxtHasta.Size = New System.Drawing.Size(90, 20)
        Me.TxtHasta.TabIndex = 2
        '
        'lblCliente
        '
        Me.lblCliente.AutoSize = True
        Me.lblCliente.Location = New System.Drawing.Point(208, 90)
        Me.lblCliente.Name = "lblCliente"
        Me.lblCliente.Text = "Cliente"
        '
        'txtCliente
        '
        Me.txtCliente.Location = New System.Drawing.Point(208, 106)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(80, 20)
        Me.txtCliente.TabIndex = 3
        '
        'lblDocumento
        '
        Me.lblDocumento.AutoSize = True
        Me.lblDocumento.Location = New System.Drawing.Point(330, 90)
        Me.lblDocumento.Name = "lblDocumento"
        Me.lblDocumento.Text = "Factura / Recibo Liquidación"
        '
        'TxtDocumento
        '
        Me.TxtDocumento.Location = New System.Drawing.Point(330, 106)
        Me.TxtDocumento.Name = "TxtDocumento"
        Me.TxtDocumento.Size = New System.Drawing.Size(150, 20)
        Me.TxtDocumento.TabIndex = 4
        '
        'lblFechaDocumento
        '
        Me.lblFechaDocumento.AutoSize = True
        Me.lblFechaDocumento.Location = New System.Drawing.Point(488, 90)
        Me.lblFechaDocumento.Name = "lblFechaDocumento"
        Me.lblFechaDocumento.Text = "Fecha Liquidación"
        '
        'TxtFechaDocumento
        '
        Me.TxtFechaDocumento.Location = New System.Drawing.Point(488, 106)
        Me.TxtFechaDocumento.Name = "TxtFechaDocumento"
        Me.TxtFechaDocumento.Size = New System.Drawing.Size(90, 20)
        Me.TxtFechaDocumento.TabIndex = 5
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
        Me.gridDatos.Size = New System.Drawing.Size(1039, 324)
        Me.gridDatos.TabIndex = 6
        '
        'lblSumaDesvioTP
        '
        Me.lblSumaDesvioTP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSumaDesvioTP.AutoSize = True
        Me.lblSumaDesvioTP.Location = New System.Drawing.Point(640, 477)
        Me.lblSumaDesvioTP.Name = "lblSumaDesvioTP"
        Me.lblSumaDesvioTP.Text = "Desvío Factura"
        '
        'txtSumaDesvioTP
        '
        Me.txtSumaDesvioTP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaDesvioTP.Location = New System.Drawing.Point(725, 474)
        Me.txtSumaDesvioTP.Name = "txtSumaDesvioTP"
        Me.txtSumaDesvioTP.ReadOnly = True
        Me.txtSumaDesvioTP.Size = New System.Drawing.Size(100, 20)
        Me.txtSumaDesvioTP.TabIndex = 7
        Me.txtSumaDesvioTP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSumaRDesvio
        '
        Me.lblSumaRDesvio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSumaRDesvio.AutoSize = True
        Me.lblSumaRDesvio.Location = New System.Drawing.Point(840, 477)
        Me.lblSumaRDesvio.Name = "lblSumaRDesvio"
        Me.lblSumaRDesvio.Text = "Desvío Recibo"
        '
        'txtSumaRDesvio
        '
        Me.txtSumaRDesvio.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSumaRDesvio.Location = New System.Drawing.Point(951, 474)
        Me.txtSumaRDesvio.Name = "txtSumaRDesvio"
        Me.txtSumaRDesvio.ReadOnly = True
        Me.txtSumaRDesvio.Size = New System.Drawing.Size(100, 20)
        Me.txtSumaRDesvio.TabIndex = 8
        Me.txtSumaRDesvio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmTPLiquiDesvios
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1063, 506)
        Me.Controls.Add(Me.txtSumaRDesvio)
        Me.Controls.Add(Me.lblSumaRDesvio)
        Me.Controls.Add(Me.txtSumaDesvioTP)
        Me.Controls.Add(Me.lblSumaDesvioTP)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.lblDesde)
        Me.Controls.Add(Me.lblHasta)
        Me.Controls.Add(Me.lblCliente)
        Me.Controls.Add(Me.lblDocumento)
        Me.Controls.Add(Me.lblFechaDocumento)
        Me.Controls.Add(Me.TxtDesde)
        Me.Controls.Add(Me.TxtHasta)
        Me.Controls.Add(Me.txtCliente)
        Me.Controls.Add(Me.TxtDocumento)
        Me.Controls.Add(Me.TxtFechaDocumento)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Name = "frmTPLiquiDesvios"
        Me.Text = "Liquidación Desvíos Tarifa Plana"
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Liquidar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblDesde As System.Windows.Forms.Label
    Friend WithEvents lblHasta As System.Windows.Forms.Label
    Friend WithEvents lblCliente As System.Windows.Forms.Label
    Friend WithEvents TxtDesde As System.Windows.Forms.TextBox
    Friend WithEvents TxtHasta As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente As System.Windows.Forms.TextBox
    Friend WithEvents lblDocumento As System.Windows.Forms.Label
    Friend WithEvents lblFechaDocumento As System.Windows.Forms.Label
    Friend WithEvents TxtDocumento As System.Windows.Forms.TextBox
    Friend WithEvents TxtFechaDocumento As System.Windows.Forms.TextBox
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents lblSumaDesvioTP As System.Windows.Forms.Label
    Friend WithEvents txtSumaDesvioTP As System.Windows.Forms.TextBox
    Friend WithEvents lblSumaRDesvio As System.Windows.Forms.Label
    Friend WithEvents txtSumaRDesvio As System.Windows.Forms.TextBox
End Class
