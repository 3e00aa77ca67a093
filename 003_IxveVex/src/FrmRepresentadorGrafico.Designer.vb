<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRepresentadorGrafico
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRepresentadorGrafico))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.BtnZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.BtnZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.BtnReset = New System.Windows.Forms.ToolStripButton()
        Me.grafico = New C1.Win.C1Chart.C1Chart()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lineas3D = New System.Windows.Forms.RadioButton()
        Me.Area3D = New System.Windows.Forms.RadioButton()
        Me.Col3D = New System.Windows.Forms.RadioButton()
        Me.Custom = New System.Windows.Forms.RadioButton()
        Me.Lineas = New System.Windows.Forms.RadioButton()
        Me.Pasos = New System.Windows.Forms.RadioButton()
        Me.Area = New System.Windows.Forms.RadioButton()
        Me.Curvas = New System.Windows.Forms.RadioButton()
        Me.Columnas = New System.Windows.Forms.RadioButton()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolBar.SuspendLayout()
        CType(Me.grafico, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator4, Me.Salir, Me.BtnZoomIn, Me.BtnZoomOut, Me.BtnReset, Me.ToolStripSeparator1, Me.ToolStripButton1})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(834, 39)
        Me.ToolBar.TabIndex = 46
        Me.ToolBar.Text = "ToolStrip1"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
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
        'BtnZoomIn
        '
        Me.BtnZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnZoomIn.Image = CType(resources.GetObject("BtnZoomIn.Image"), System.Drawing.Image)
        Me.BtnZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnZoomIn.Name = "BtnZoomIn"
        Me.BtnZoomIn.Size = New System.Drawing.Size(36, 36)
        Me.BtnZoomIn.Text = "Aumentar Zoom"
        '
        'BtnZoomOut
        '
        Me.BtnZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnZoomOut.Image = CType(resources.GetObject("BtnZoomOut.Image"), System.Drawing.Image)
        Me.BtnZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnZoomOut.Name = "BtnZoomOut"
        Me.BtnZoomOut.Size = New System.Drawing.Size(36, 36)
        Me.BtnZoomOut.Text = "Reducir Zoom"
        '
        'BtnReset
        '
        Me.BtnReset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnReset.Image = CType(resources.GetObject("BtnReset.Image"), System.Drawing.Image)
        Me.BtnReset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnReset.Name = "BtnReset"
        Me.BtnReset.Size = New System.Drawing.Size(36, 36)
        Me.BtnReset.Text = "Reset Zoom"
        '
        'grafico
        '
        Me.grafico.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grafico.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.grafico.BackColor = System.Drawing.Color.Gainsboro
        Me.grafico.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grafico.Location = New System.Drawing.Point(12, 129)
        Me.grafico.Name = "grafico"
        Me.grafico.PropBag = resources.GetString("grafico.PropBag")
        Me.grafico.Size = New System.Drawing.Size(810, 430)
        Me.grafico.TabIndex = 47
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Lineas3D)
        Me.GroupBox1.Controls.Add(Me.Area3D)
        Me.GroupBox1.Controls.Add(Me.Col3D)
        Me.GroupBox1.Controls.Add(Me.Custom)
        Me.GroupBox1.Controls.Add(Me.Lineas)
        Me.GroupBox1.Controls.Add(Me.Pasos)
        Me.GroupBox1.Controls.Add(Me.Area)
        Me.GroupBox1.Controls.Add(Me.Curvas)
        Me.GroupBox1.Controls.Add(Me.Columnas)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 80)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(810, 43)
        Me.GroupBox1.TabIndex = 52
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Formato de la Gráfica "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(577, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 14)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "3D"
        '
        'Lineas3D
        '
        Me.Lineas3D.Location = New System.Drawing.Point(580, 18)
        Me.Lineas3D.Name = "Lineas3D"
        Me.Lineas3D.Size = New System.Drawing.Size(60, 18)
        Me.Lineas3D.TabIndex = 9
        Me.Lineas3D.Text = "Líneas"
        Me.Lineas3D.UseVisualStyleBackColor = True
        '
        'Area3D
        '
        Me.Area3D.Location = New System.Drawing.Point(734, 18)
        Me.Area3D.Name = "Area3D"
        Me.Area3D.Size = New System.Drawing.Size(60, 18)
        Me.Area3D.TabIndex = 8
        Me.Area3D.Text = "Área"
        Me.Area3D.UseVisualStyleBackColor = True
        '
        'Col3D
        '
        Me.Col3D.Location = New System.Drawing.Point(646, 19)
        Me.Col3D.Name = "Col3D"
        Me.Col3D.Size = New System.Drawing.Size(82, 18)
        Me.Col3D.TabIndex = 6
        Me.Col3D.Text = "Columnas"
        Me.Col3D.UseVisualStyleBackColor = True
        '
        'Custom
        '
        Me.Custom.Location = New System.Drawing.Point(372, 19)
        Me.Custom.Name = "Custom"
        Me.Custom.Size = New System.Drawing.Size(103, 18)
        Me.Custom.TabIndex = 5
        Me.Custom.Text = "Personalizada"
        Me.Custom.UseVisualStyleBackColor = True
        '
        'Lineas
        '
        Me.Lineas.Location = New System.Drawing.Point(177, 18)
        Me.Lineas.Name = "Lineas"
        Me.Lineas.Size = New System.Drawing.Size(61, 18)
        Me.Lineas.TabIndex = 4
        Me.Lineas.Text = "Líneas"
        Me.Lineas.UseVisualStyleBackColor = True
        '
        'Pasos
        '
        Me.Pasos.Location = New System.Drawing.Point(306, 18)
        Me.Pasos.Name = "Pasos"
        Me.Pasos.Size = New System.Drawing.Size(60, 18)
        Me.Pasos.TabIndex = 3
        Me.Pasos.Text = "Pasos"
        Me.Pasos.UseVisualStyleBackColor = True
        '
        'Area
        '
        Me.Area.Location = New System.Drawing.Point(111, 18)
        Me.Area.Name = "Area"
        Me.Area.Size = New System.Drawing.Size(60, 18)
        Me.Area.TabIndex = 2
        Me.Area.Text = "Área"
        Me.Area.UseVisualStyleBackColor = True
        '
        'Curvas
        '
        Me.Curvas.Location = New System.Drawing.Point(244, 18)
        Me.Curvas.Name = "Curvas"
        Me.Curvas.Size = New System.Drawing.Size(59, 18)
        Me.Curvas.TabIndex = 1
        Me.Curvas.Text = "Curva"
        Me.Curvas.UseVisualStyleBackColor = True
        '
        'Columnas
        '
        Me.Columnas.Checked = True
        Me.Columnas.Location = New System.Drawing.Point(23, 18)
        Me.Columnas.Name = "Columnas"
        Me.Columnas.Size = New System.Drawing.Size(82, 18)
        Me.Columnas.TabIndex = 0
        Me.Columnas.TabStop = True
        Me.Columnas.Text = "Columnas"
        Me.Columnas.UseVisualStyleBackColor = True
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.BackColor = System.Drawing.Color.AliceBlue
        Me.lblTitulo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTitulo.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblTitulo.Location = New System.Drawing.Point(12, 48)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(329, 26)
        Me.lblTitulo.TabIndex = 173
        Me.lblTitulo.Text = "Visualización Gráfica de Compras"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
        Me.ToolStripButton1.Text = "Imprimir"
        '
        'frmRepresentadorGrafico
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(834, 571)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grafico)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRepresentadorGrafico"
        Me.Text = "Representación Gráfica"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.grafico, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents grafico As C1.Win.C1Chart.C1Chart
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Custom As System.Windows.Forms.RadioButton
    Friend WithEvents Lineas As System.Windows.Forms.RadioButton
    Friend WithEvents Pasos As System.Windows.Forms.RadioButton
    Friend WithEvents Area As System.Windows.Forms.RadioButton
    Friend WithEvents Curvas As System.Windows.Forms.RadioButton
    Friend WithEvents Columnas As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Lineas3D As System.Windows.Forms.RadioButton
    Friend WithEvents Area3D As System.Windows.Forms.RadioButton
    Friend WithEvents Col3D As System.Windows.Forms.RadioButton
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents BtnZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnReset As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
End Class
