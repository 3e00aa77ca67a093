<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportaLecturasSSMWeb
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportaLecturasSSMWeb))
        Me.LabelLecturas = New System.Windows.Forms.Label()
        Me.pbr = New System.Windows.Forms.ProgressBar()
        Me.chkRestaFecha = New System.Windows.Forms.CheckBox()
        Me.cbPeriodo = New System.Windows.Forms.ComboBox()
        Me.btnImportaCierresEndesa = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPeriodo = New System.Windows.Forms.TextBox()
        Me.txtAño = New System.Windows.Forms.TextBox()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.lblEndesa = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelLecturas
        '
        Me.LabelLecturas.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLecturas.Location = New System.Drawing.Point(12, 237)
        Me.LabelLecturas.Name = "LabelLecturas"
        Me.LabelLecturas.Size = New System.Drawing.Size(351, 20)
        Me.LabelLecturas.TabIndex = 238
        Me.LabelLecturas.Text = "......"
        Me.LabelLecturas.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelLecturas.Visible = False
        '
        'pbr
        '
        Me.pbr.Location = New System.Drawing.Point(15, 219)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(348, 12)
        Me.pbr.TabIndex = 237
        '
        'chkRestaFecha
        '
        Me.chkRestaFecha.AutoSize = True
        Me.chkRestaFecha.Checked = True
        Me.chkRestaFecha.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRestaFecha.Location = New System.Drawing.Point(15, 140)
        Me.chkRestaFecha.Name = "chkRestaFecha"
        Me.chkRestaFecha.Size = New System.Drawing.Size(119, 18)
        Me.chkRestaFecha.TabIndex = 236
        Me.chkRestaFecha.Text = "Fecha Lectura - 1"
        Me.chkRestaFecha.UseVisualStyleBackColor = True
        '
        'cbPeriodo
        '
        Me.cbPeriodo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPeriodo.FormattingEnabled = True
        Me.cbPeriodo.Items.AddRange(New Object() {"Mensual", "Bimestral"})
        Me.cbPeriodo.Location = New System.Drawing.Point(260, 138)
        Me.cbPeriodo.Name = "cbPeriodo"
        Me.cbPeriodo.Size = New System.Drawing.Size(103, 22)
        Me.cbPeriodo.TabIndex = 233
        '
        'btnImportaCierresEndesa
        '
        Me.btnImportaCierresEndesa.Location = New System.Drawing.Point(15, 164)
        Me.btnImportaCierresEndesa.Name = "btnImportaCierresEndesa"
        Me.btnImportaCierresEndesa.Size = New System.Drawing.Size(348, 49)
        Me.btnImportaCierresEndesa.TabIndex = 232
        Me.btnImportaCierresEndesa.Text = "Importar"
        Me.btnImportaCierresEndesa.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(177, 141)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(77, 14)
        Me.Label9.TabIndex = 231
        Me.Label9.Text = "Tipo Periodo"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(259, 115)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 14)
        Me.Label8.TabIndex = 230
        Me.Label8.Text = "Periodo"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(280, 89)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 14)
        Me.Label7.TabIndex = 229
        Me.Label7.Text = "Año"
        '
        'txtPeriodo
        '
        Me.txtPeriodo.Location = New System.Drawing.Point(323, 112)
        Me.txtPeriodo.Name = "txtPeriodo"
        Me.txtPeriodo.Size = New System.Drawing.Size(40, 20)
        Me.txtPeriodo.TabIndex = 227
        Me.txtPeriodo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtAño
        '
        Me.txtAño.Location = New System.Drawing.Point(323, 86)
        Me.txtAño.Name = "txtAño"
        Me.txtAño.Size = New System.Drawing.Size(40, 20)
        Me.txtAño.TabIndex = 226
        Me.txtAño.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(375, 39)
        Me.ToolBar.TabIndex = 237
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
        'lblEndesa
        '
        Me.lblEndesa.AutoSize = True
        Me.lblEndesa.BackColor = System.Drawing.Color.AliceBlue
        Me.lblEndesa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEndesa.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndesa.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblEndesa.Location = New System.Drawing.Point(12, 39)
        Me.lblEndesa.Name = "lblEndesa"
        Me.lblEndesa.Size = New System.Drawing.Size(273, 26)
        Me.lblEndesa.TabIndex = 238
        Me.lblEndesa.Text = "Importación Cierres Endesa"
        '
        'frmImportaLecturasSSMWeb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(375, 266)
        Me.Controls.Add(Me.LabelLecturas)
        Me.Controls.Add(Me.lblEndesa)
        Me.Controls.Add(Me.pbr)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.chkRestaFecha)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtAño)
        Me.Controls.Add(Me.cbPeriodo)
        Me.Controls.Add(Me.txtPeriodo)
        Me.Controls.Add(Me.btnImportaCierresEndesa)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(391, 305)
        Me.Name = "frmImportaLecturasSSMWeb"
        Me.Text = "Importación Cierres Endesa"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelLecturas As Label
    Friend WithEvents pbr As ProgressBar
    Friend WithEvents chkRestaFecha As CheckBox
    Friend WithEvents cbPeriodo As ComboBox
    Friend WithEvents btnImportaCierresEndesa As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtPeriodo As TextBox
    Friend WithEvents txtAño As TextBox
    Friend WithEvents ToolBar As ToolStrip
    Friend WithEvents Salir As ToolStripButton
    Friend WithEvents lblEndesa As Label
End Class
