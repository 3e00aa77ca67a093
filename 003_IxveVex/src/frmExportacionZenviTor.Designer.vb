<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportacionZenviTor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportacionZenviTor))
        Me.lbTitulo = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.btnSalir = New System.Windows.Forms.ToolStripButton()
        Me.txtHastaFecha = New System.Windows.Forms.TextBox()
        Me.txtDesdeFecha = New System.Windows.Forms.TextBox()
        Me.lbInicio = New System.Windows.Forms.Label()
        Me.dtFin = New System.Windows.Forms.DateTimePicker()
        Me.dtInicio = New System.Windows.Forms.DateTimePicker()
        Me.lbFin = New System.Windows.Forms.Label()
        Me.btnGenerarFichero = New System.Windows.Forms.Button()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbTitulo
        '
        Me.lbTitulo.AutoSize = True
        Me.lbTitulo.BackColor = System.Drawing.Color.AliceBlue
        Me.lbTitulo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbTitulo.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTitulo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lbTitulo.Location = New System.Drawing.Point(12, 39)
        Me.lbTitulo.Name = "lbTitulo"
        Me.lbTitulo.Size = New System.Drawing.Size(330, 26)
        Me.lbTitulo.TabIndex = 217
        Me.lbTitulo.Text = "Exportación de Datos de Facturas"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSalir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(414, 39)
        Me.ToolBar.TabIndex = 216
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
        'txtHastaFecha
        '
        Me.txtHastaFecha.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtHastaFecha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtHastaFecha.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHastaFecha.Location = New System.Drawing.Point(177, 132)
        Me.txtHastaFecha.Name = "txtHastaFecha"
        Me.txtHastaFecha.Size = New System.Drawing.Size(64, 20)
        Me.txtHastaFecha.TabIndex = 219
        Me.txtHastaFecha.TabStop = False
        Me.txtHastaFecha.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDesdeFecha
        '
        Me.txtDesdeFecha.BackColor = System.Drawing.SystemColors.HighlightText
        Me.txtDesdeFecha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDesdeFecha.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDesdeFecha.Location = New System.Drawing.Point(177, 106)
        Me.txtDesdeFecha.Name = "txtDesdeFecha"
        Me.txtDesdeFecha.Size = New System.Drawing.Size(64, 20)
        Me.txtDesdeFecha.TabIndex = 218
        Me.txtDesdeFecha.TabStop = False
        Me.txtDesdeFecha.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbInicio
        '
        Me.lbInicio.AutoSize = True
        Me.lbInicio.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbInicio.Location = New System.Drawing.Point(90, 110)
        Me.lbInicio.Name = "lbInicio"
        Me.lbInicio.Size = New System.Drawing.Size(74, 14)
        Me.lbInicio.TabIndex = 220
        Me.lbInicio.Text = "Fecha Inicio:"
        '
        'dtFin
        '
        Me.dtFin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtFin.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtFin.Location = New System.Drawing.Point(177, 132)
        Me.dtFin.Name = "dtFin"
        Me.dtFin.Size = New System.Drawing.Size(95, 20)
        Me.dtFin.TabIndex = 223
        '
        'dtInicio
        '
        Me.dtInicio.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtInicio.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtInicio.Location = New System.Drawing.Point(177, 106)
        Me.dtInicio.Name = "dtInicio"
        Me.dtInicio.Size = New System.Drawing.Size(95, 20)
        Me.dtInicio.TabIndex = 222
        '
        'lbFin
        '
        Me.lbFin.AutoSize = True
        Me.lbFin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFin.Location = New System.Drawing.Point(90, 136)
        Me.lbFin.Name = "lbFin"
        Me.lbFin.Size = New System.Drawing.Size(61, 14)
        Me.lbFin.TabIndex = 221
        Me.lbFin.Text = "Fecha Fin:"
        '
        'btnGenerarFichero
        '
        Me.btnGenerarFichero.Image = CType(resources.GetObject("btnGenerarFichero.Image"), System.Drawing.Image)
        Me.btnGenerarFichero.Location = New System.Drawing.Point(278, 106)
        Me.btnGenerarFichero.Name = "btnGenerarFichero"
        Me.btnGenerarFichero.Size = New System.Drawing.Size(47, 46)
        Me.btnGenerarFichero.TabIndex = 224
        Me.btnGenerarFichero.UseVisualStyleBackColor = True
        '
        'frmExportacionZenviTor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 207)
        Me.Controls.Add(Me.btnGenerarFichero)
        Me.Controls.Add(Me.txtHastaFecha)
        Me.Controls.Add(Me.txtDesdeFecha)
        Me.Controls.Add(Me.lbInicio)
        Me.Controls.Add(Me.dtFin)
        Me.Controls.Add(Me.dtInicio)
        Me.Controls.Add(Me.lbFin)
        Me.Controls.Add(Me.lbTitulo)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(430, 246)
        Me.Name = "frmExportacionZenviTor"
        Me.Text = "Exportación de Datos de Facturas"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbTitulo As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents btnSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtHastaFecha As System.Windows.Forms.TextBox
    Friend WithEvents txtDesdeFecha As System.Windows.Forms.TextBox
    Friend WithEvents lbInicio As System.Windows.Forms.Label
    Friend WithEvents dtFin As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtInicio As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbFin As System.Windows.Forms.Label
    Friend WithEvents btnGenerarFichero As System.Windows.Forms.Button
End Class
