<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTraspasoInformacion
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTraspasoInformacion))
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Generar = New System.Windows.Forms.ToolStripButton()
        Me.pbr = New System.Windows.Forms.ProgressBar()
        Me.btnExportarClientes = New System.Windows.Forms.Button()
        Me.btnExportarProveedores = New System.Windows.Forms.Button()
        Me.btnExportarFacturas = New System.Windows.Forms.Button()
        Me.SaveFile = New System.Windows.Forms.SaveFileDialog()
        Me.chkDesgloseFacturas = New System.Windows.Forms.CheckBox()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.AliceBlue
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label25.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label25.Location = New System.Drawing.Point(14, 42)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(244, 26)
        Me.Label25.TabIndex = 149
        Me.Label25.Text = "Traspaso de Información"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir, Me.Generar})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(567, 39)
        Me.ToolBar.TabIndex = 148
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
        'Generar
        '
        Me.Generar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Generar.Image = CType(resources.GetObject("Generar.Image"), System.Drawing.Image)
        Me.Generar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Generar.Name = "Generar"
        Me.Generar.Size = New System.Drawing.Size(36, 36)
        Me.Generar.Text = "ToolStripButton1"
        Me.Generar.Visible = False
        '
        'pbr
        '
        Me.pbr.Location = New System.Drawing.Point(12, 342)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(543, 10)
        Me.pbr.TabIndex = 179
        Me.pbr.Visible = False
        '
        'btnExportarClientes
        '
        Me.btnExportarClientes.Location = New System.Drawing.Point(91, 142)
        Me.btnExportarClientes.Name = "btnExportarClientes"
        Me.btnExportarClientes.Size = New System.Drawing.Size(254, 33)
        Me.btnExportarClientes.TabIndex = 180
        Me.btnExportarClientes.Text = "Clientes"
        Me.btnExportarClientes.UseVisualStyleBackColor = True
        '
        'btnExportarProveedores
        '
        Me.btnExportarProveedores.Location = New System.Drawing.Point(91, 181)
        Me.btnExportarProveedores.Name = "btnExportarProveedores"
        Me.btnExportarProveedores.Size = New System.Drawing.Size(254, 33)
        Me.btnExportarProveedores.TabIndex = 181
        Me.btnExportarProveedores.Text = "Proveedores"
        Me.btnExportarProveedores.UseVisualStyleBackColor = True
        '
        'btnExportarFacturas
        '
        Me.btnExportarFacturas.Location = New System.Drawing.Point(91, 220)
        Me.btnExportarFacturas.Name = "btnExportarFacturas"
        Me.btnExportarFacturas.Size = New System.Drawing.Size(254, 33)
        Me.btnExportarFacturas.TabIndex = 182
        Me.btnExportarFacturas.Text = "Facturas de Compra"
        Me.btnExportarFacturas.UseVisualStyleBackColor = True
        '
        'chkDesgloseFacturas
        '
        Me.chkDesgloseFacturas.AutoSize = True
        Me.chkDesgloseFacturas.Location = New System.Drawing.Point(359, 228)
        Me.chkDesgloseFacturas.Name = "chkDesgloseFacturas"
        Me.chkDesgloseFacturas.Size = New System.Drawing.Size(150, 18)
        Me.chkDesgloseFacturas.TabIndex = 183
        Me.chkDesgloseFacturas.Text = "Desglosar Bases e IVA"
        Me.chkDesgloseFacturas.UseVisualStyleBackColor = True
        '
        'frmTraspasoInformacion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(567, 364)
        Me.Controls.Add(Me.chkDesgloseFacturas)
        Me.Controls.Add(Me.btnExportarFacturas)
        Me.Controls.Add(Me.btnExportarProveedores)
        Me.Controls.Add(Me.btnExportarClientes)
        Me.Controls.Add(Me.pbr)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(583, 402)
        Me.MinimumSize = New System.Drawing.Size(583, 402)
        Me.Name = "frmTraspasoInformacion"
        Me.Text = "Traspaso de Información"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Generar As System.Windows.Forms.ToolStripButton
    Friend WithEvents pbr As System.Windows.Forms.ProgressBar
    Friend WithEvents btnExportarClientes As System.Windows.Forms.Button
    Friend WithEvents btnExportarProveedores As System.Windows.Forms.Button
    Friend WithEvents btnExportarFacturas As System.Windows.Forms.Button
    Friend WithEvents SaveFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents chkDesgloseFacturas As CheckBox
End Class
