<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportacionMedidas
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportacionMedidas))
        Me.Explorer = New System.Windows.Forms.OpenFileDialog()
        Me.cmbHojasExcel = New System.Windows.Forms.ComboBox()
        Me.btnExplorar = New System.Windows.Forms.Button()
        Me.btnGuardarExcel = New System.Windows.Forms.Button()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Barra = New System.Windows.Forms.ProgressBar()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.txtRutaExcel = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbHojasExcel
        '
        Me.cmbHojasExcel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHojasExcel.FormattingEnabled = True
        Me.cmbHojasExcel.Location = New System.Drawing.Point(75, 108)
        Me.cmbHojasExcel.Name = "cmbHojasExcel"
        Me.cmbHojasExcel.Size = New System.Drawing.Size(188, 22)
        Me.cmbHojasExcel.TabIndex = 174
        '
        'btnExplorar
        '
        Me.btnExplorar.Image = CType(resources.GetObject("btnExplorar.Image"), System.Drawing.Image)
        Me.btnExplorar.Location = New System.Drawing.Point(560, 81)
        Me.btnExplorar.Name = "btnExplorar"
        Me.btnExplorar.Size = New System.Drawing.Size(22, 22)
        Me.btnExplorar.TabIndex = 171
        Me.btnExplorar.UseVisualStyleBackColor = True
        '
        'btnGuardarExcel
        '
        Me.btnGuardarExcel.Image = CType(resources.GetObject("btnGuardarExcel.Image"), System.Drawing.Image)
        Me.btnGuardarExcel.Location = New System.Drawing.Point(12, 187)
        Me.btnGuardarExcel.Name = "btnGuardarExcel"
        Me.btnGuardarExcel.Size = New System.Drawing.Size(613, 45)
        Me.btnGuardarExcel.TabIndex = 172
        Me.btnGuardarExcel.Text = "   Importar Datos"
        Me.btnGuardarExcel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGuardarExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGuardarExcel.UseVisualStyleBackColor = True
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
        'Barra
        '
        Me.Barra.Location = New System.Drawing.Point(12, 238)
        Me.Barra.Name = "Barra"
        Me.Barra.Size = New System.Drawing.Size(613, 16)
        Me.Barra.TabIndex = 176
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.AliceBlue
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label21.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label21.Location = New System.Drawing.Point(12, 43)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(257, 26)
        Me.Label21.TabIndex = 175
        Me.Label21.Text = "Importar Curvas de Carga"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(25, 111)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(30, 14)
        Me.Label14.TabIndex = 173
        Me.Label14.Text = "Hoja"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(637, 39)
        Me.ToolBar.TabIndex = 170
        Me.ToolBar.Text = "ToolStrip1"
        '
        'txtRutaExcel
        '
        Me.txtRutaExcel.Location = New System.Drawing.Point(75, 82)
        Me.txtRutaExcel.Name = "txtRutaExcel"
        Me.txtRutaExcel.Size = New System.Drawing.Size(484, 20)
        Me.txtRutaExcel.TabIndex = 169
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 85)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 14)
        Me.Label1.TabIndex = 168
        Me.Label1.Text = "Ruta"
        '
        'frmImportacionMedidas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(637, 259)
        Me.Controls.Add(Me.cmbHojasExcel)
        Me.Controls.Add(Me.btnExplorar)
        Me.Controls.Add(Me.btnGuardarExcel)
        Me.Controls.Add(Me.Barra)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.txtRutaExcel)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(653, 297)
        Me.Name = "frmImportacionMedidas"
        Me.Text = "Importar Medidas"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Explorer As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cmbHojasExcel As System.Windows.Forms.ComboBox
    Friend WithEvents btnExplorar As System.Windows.Forms.Button
    Friend WithEvents btnGuardarExcel As System.Windows.Forms.Button
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Barra As System.Windows.Forms.ProgressBar
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents txtRutaExcel As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
