<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportarIVAExterno
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportarIVAExterno))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbHojasExcel = New System.Windows.Forms.ComboBox()
        Me.Barra = New System.Windows.Forms.ProgressBar()
        Me.Explorer = New System.Windows.Forms.OpenFileDialog()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnExplorar = New System.Windows.Forms.Button()
        Me.btnGuardarExcel = New System.Windows.Forms.Button()
        Me.txtRutaExcel = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtEjercicio = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optRepercutido = New System.Windows.Forms.RadioButton()
        Me.optSoportado = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtOrden = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSerie = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkRespetar = New System.Windows.Forms.CheckBox()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(624, 39)
        Me.ToolBar.TabIndex = 25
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
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.AliceBlue
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label9.Location = New System.Drawing.Point(12, 39)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(427, 26)
        Me.Label9.TabIndex = 174
        Me.Label9.Text = "Importar IVA Externo de Otras Aplicaciones"
        '
        'cmbHojasExcel
        '
        Me.cmbHojasExcel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHojasExcel.FormattingEnabled = True
        Me.cmbHojasExcel.Location = New System.Drawing.Point(70, 239)
        Me.cmbHojasExcel.Name = "cmbHojasExcel"
        Me.cmbHojasExcel.Size = New System.Drawing.Size(188, 22)
        Me.cmbHojasExcel.TabIndex = 180
        '
        'Barra
        '
        Me.Barra.Location = New System.Drawing.Point(12, 414)
        Me.Barra.Name = "Barra"
        Me.Barra.Size = New System.Drawing.Size(600, 16)
        Me.Barra.TabIndex = 181
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(20, 242)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(30, 14)
        Me.Label14.TabIndex = 179
        Me.Label14.Text = "Hoja"
        '
        'btnExplorar
        '
        Me.btnExplorar.Image = CType(resources.GetObject("btnExplorar.Image"), System.Drawing.Image)
        Me.btnExplorar.Location = New System.Drawing.Point(555, 212)
        Me.btnExplorar.Name = "btnExplorar"
        Me.btnExplorar.Size = New System.Drawing.Size(22, 22)
        Me.btnExplorar.TabIndex = 177
        Me.btnExplorar.UseVisualStyleBackColor = True
        '
        'btnGuardarExcel
        '
        Me.btnGuardarExcel.Image = CType(resources.GetObject("btnGuardarExcel.Image"), System.Drawing.Image)
        Me.btnGuardarExcel.Location = New System.Drawing.Point(12, 342)
        Me.btnGuardarExcel.Name = "btnGuardarExcel"
        Me.btnGuardarExcel.Size = New System.Drawing.Size(600, 66)
        Me.btnGuardarExcel.TabIndex = 178
        Me.btnGuardarExcel.Text = "   Importar Datos"
        Me.btnGuardarExcel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGuardarExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnGuardarExcel.UseVisualStyleBackColor = True
        '
        'txtRutaExcel
        '
        Me.txtRutaExcel.Location = New System.Drawing.Point(70, 213)
        Me.txtRutaExcel.Name = "txtRutaExcel"
        Me.txtRutaExcel.Size = New System.Drawing.Size(484, 20)
        Me.txtRutaExcel.TabIndex = 176
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 216)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 14)
        Me.Label1.TabIndex = 175
        Me.Label1.Text = "Ruta"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 14)
        Me.Label2.TabIndex = 182
        Me.Label2.Text = "Ejercicio"
        '
        'txtEjercicio
        '
        Me.txtEjercicio.Location = New System.Drawing.Point(80, 85)
        Me.txtEjercicio.MaxLength = 4
        Me.txtEjercicio.Name = "txtEjercicio"
        Me.txtEjercicio.Size = New System.Drawing.Size(71, 20)
        Me.txtEjercicio.TabIndex = 183
        Me.txtEjercicio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optRepercutido)
        Me.GroupBox1.Controls.Add(Me.optSoportado)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 122)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(145, 75)
        Me.GroupBox1.TabIndex = 184
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tipo de Iva"
        '
        'optRepercutido
        '
        Me.optRepercutido.AutoSize = True
        Me.optRepercutido.Location = New System.Drawing.Point(20, 45)
        Me.optRepercutido.Name = "optRepercutido"
        Me.optRepercutido.Size = New System.Drawing.Size(92, 18)
        Me.optRepercutido.TabIndex = 1
        Me.optRepercutido.Text = "Repercutido"
        Me.optRepercutido.UseVisualStyleBackColor = True
        '
        'optSoportado
        '
        Me.optSoportado.AutoSize = True
        Me.optSoportado.Checked = True
        Me.optSoportado.Location = New System.Drawing.Point(20, 21)
        Me.optSoportado.Name = "optSoportado"
        Me.optSoportado.Size = New System.Drawing.Size(82, 18)
        Me.optSoportado.TabIndex = 0
        Me.optSoportado.TabStop = True
        Me.optSoportado.Text = "Soportado"
        Me.optSoportado.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtOrden)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtSerie)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.chkRespetar)
        Me.GroupBox2.Location = New System.Drawing.Point(226, 85)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(213, 112)
        Me.GroupBox2.TabIndex = 185
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Registro"
        '
        'txtOrden
        '
        Me.txtOrden.Location = New System.Drawing.Point(90, 77)
        Me.txtOrden.MaxLength = 4
        Me.txtOrden.Name = "txtOrden"
        Me.txtOrden.Size = New System.Drawing.Size(71, 20)
        Me.txtOrden.TabIndex = 187
        Me.txtOrden.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(31, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 14)
        Me.Label4.TabIndex = 186
        Me.Label4.Text = "Nº Orden"
        '
        'txtSerie
        '
        Me.txtSerie.Location = New System.Drawing.Point(90, 54)
        Me.txtSerie.MaxLength = 4
        Me.txtSerie.Name = "txtSerie"
        Me.txtSerie.Size = New System.Drawing.Size(37, 20)
        Me.txtSerie.TabIndex = 185
        Me.txtSerie.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(31, 57)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 14)
        Me.Label3.TabIndex = 184
        Me.Label3.Text = "Serie"
        '
        'chkRespetar
        '
        Me.chkRespetar.AutoSize = True
        Me.chkRespetar.Checked = True
        Me.chkRespetar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRespetar.Location = New System.Drawing.Point(22, 24)
        Me.chkRespetar.Name = "chkRespetar"
        Me.chkRespetar.Size = New System.Drawing.Size(140, 18)
        Me.chkRespetar.TabIndex = 0
        Me.chkRespetar.Text = "Respetar Nº Registro"
        Me.chkRespetar.UseVisualStyleBackColor = True
        '
        'frmImportarIVAExterno
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 442)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtEjercicio)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbHojasExcel)
        Me.Controls.Add(Me.Barra)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.btnExplorar)
        Me.Controls.Add(Me.btnGuardarExcel)
        Me.Controls.Add(Me.txtRutaExcel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "frmImportarIVAExterno"
        Me.Text = "Importar IVA Externo de Otras Aplicaciones"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbHojasExcel As System.Windows.Forms.ComboBox
    Friend WithEvents Barra As System.Windows.Forms.ProgressBar
    Friend WithEvents Explorer As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btnExplorar As System.Windows.Forms.Button
    Friend WithEvents btnGuardarExcel As System.Windows.Forms.Button
    Friend WithEvents txtRutaExcel As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtEjercicio As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optRepercutido As System.Windows.Forms.RadioButton
    Friend WithEvents optSoportado As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtOrden As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSerie As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkRespetar As System.Windows.Forms.CheckBox
End Class
