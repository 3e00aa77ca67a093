<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMantCodificaciones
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
        Me.Guardar = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblNIF = New System.Windows.Forms.Label()
        Me.lblRazonSocial = New System.Windows.Forms.Label()
        Me.lblDomicilio = New System.Windows.Forms.Label()
        Me.lblCAE = New System.Windows.Forms.Label()
        Me.lblCIE = New System.Windows.Forms.Label()
        Me.lblOficina = New System.Windows.Forms.Label()
        Me.lblPorcentaje = New System.Windows.Forms.Label()
        Me.txtNIF = New System.Windows.Forms.TextBox()
        Me.txtRazonSocial = New System.Windows.Forms.TextBox()
        Me.txtDomicilio = New System.Windows.Forms.TextBox()
        Me.txtCAE = New System.Windows.Forms.TextBox()
        Me.txtCIE = New System.Windows.Forms.TextBox()
        Me.txtOficina = New System.Windows.Forms.TextBox()
        Me.txtPorcentaje = New System.Windows.Forms.TextBox()
        Me.chkNoIncluirExentos = New System.Windows.Forms.CheckBox()
        Me.ToolBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Guardar, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(960, 39)
        Me.ToolBar.TabIndex = 0
        '
        'Guardar
        '
        Me.Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(60, 36)
        Me.Guardar.Text = "Guardar"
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
        Me.Label9.Text = "Codificaciones del I.E."
        '
        'lblNIF
        '
        Me.lblNIF.AutoSize = True
        Me.lblNIF.Location = New System.Drawing.Point(12, 90)
        Me.lblNIF.Name = "lblNIF"
        Me.lblNIF.Text = "NIF"
        '
        'txtNIF
        '
        Me.txtNIF.Location = New System.Drawing.Point(12, 106)
        Me.txtNIF.Name = "txtNIF"
        Me.txtNIF.Size = New System.Drawing.Size(90, 20)
        Me.txtNIF.TabIndex = 1
        '
        'lblRazonSocial
        '
        Me.lblRazonSocial.AutoSize = True
        Me.lblRazonSocial.Location = New System.Drawing.Point(110, 90)
        Me.lblRazonSocial.Name = "lblRazonSocial"
        Me.lblRazonSocial.Text = "Razón Social"
        '
        'txtRazonSocial
        '
        Me.txtRazonSocial.Location = New System.Drawing.Point(110, 106)
        Me.txtRazonSocial.Name = "txtRazonSocial"
        Me.txtRazonSocial.Size = New System.Drawing.Size(200, 20)
        Me.txtRazonSocial.TabIndex = 2
        '
        'lblDomicilio
        '
        Me.lblDomicilio.AutoSize = True
        Me.lblDomicilio.Location = New System.Drawing.Point(318, 90)
        Me.lblDomicilio.Name = "lblDomicilio"
        Me.lblDomicilio.Text = "Domicilio"
        '
        'txtDomicilio
        '
        Me.txtDomicilio.Location = New System.Drawing.Point(318, 106)
        Me.txtDomicilio.Name = "txtDomicilio"
        Me.txtDomicilio.Size = New System.Drawing.Size(200, 20)
        Me.txtDomicilio.TabIndex = 3
        '
        'lblCAE
        '
        Me.lblCAE.AutoSize = True
        Me.lblCAE.Location = New System.Drawing.Point(526, 90)
        Me.lblCAE.Name = "lblCAE"
        Me.lblCAE.Text = "CAE"
        '
        'txtCAE
        '
        Me.txtCAE.Location = New System.Drawing.Point(526, 106)
        Me.txtCAE.Name = "txtCAE"
        Me.txtCAE.Size = New System.Drawing.Size(110, 20)
        Me.txtCAE.TabIndex = 4
        '
        'lblCIE
        '
        Me.lblCIE.AutoSize = True
        Me.lblCIE.Location = New System.Drawing.Point(644, 90)
        Me.lblCIE.Name = "lblCIE"
        Me.lblCIE.Text = "CIE"
        '
        'txtCIE
        '
        Me.txtCIE.Location = New System.Drawing.Point(644, 106)
        Me.txtCIE.Name = "txtCIE"
        Me.txtCIE.Size = New System.Drawing.Size(110, 20)
        Me.txtCIE.TabIndex = 5
        '
        'lblOficina
        '
        Me.lblOficina.AutoSize = True
        Me.lblOficina.Location = New System.Drawing.Point(762, 90)
        Me.lblOficina.Name = "lblOficina"
        Me.lblOficina.Text = "Oficina Gestora"
        '
        'txtOficina
        '
        Me.txtOficina.Location = New System.Drawing.Point(762, 106)
        Me.txtOficina.Name = "txtOficina"
        Me.txtOficina.Size = New System.Drawing.Size(90, 20)
        Me.txtOficina.TabIndex = 6
        '
        'lblPorcentaje
        '
        Me.lblPorcentaje.AutoSize = True
        Me.lblPorcentaje.Location = New System.Drawing.Point(860, 90)
        Me.lblPorcentaje.Name = "lblPorcentaje"
        Me.lblPorcentaje.Text = "Porcentaje"
        '
        'txtPorcentaje
        '
        Me.txtPorcentaje.Location = New System.Drawing.Point(860, 106)
        Me.txtPorcentaje.Name = "txtPorcentaje"
        Me.txtPorcentaje.Size = New System.Drawing.Size(60, 20)
        Me.txtPorcentaje.TabIndex = 7
        '
        'chkNoIncluirExentos
        '
        Me.chkNoIncluirExentos.AutoSize = True
        Me.chkNoIncluirExentos.Location = New System.Drawing.Point(12, 134)
        Me.chkNoIncluirExentos.Name = "chkNoIncluirExentos"
        Me.chkNoIncluirExentos.TabIndex = 8
        Me.chkNoIncluirExentos.Text = "No incluir exentos en el 560"
        Me.chkNoIncluirExentos.UseVisualStyleBackColor = True
        '
        'frmMantCodificaciones
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(960, 165)
        Me.Controls.Add(Me.chkNoIncluirExentos)
        Me.Controls.Add(Me.lblNIF)
        Me.Controls.Add(Me.lblRazonSocial)
        Me.Controls.Add(Me.lblDomicilio)
        Me.Controls.Add(Me.lblCAE)
        Me.Controls.Add(Me.lblCIE)
        Me.Controls.Add(Me.lblOficina)
        Me.Controls.Add(Me.lblPorcentaje)
        Me.Controls.Add(Me.txtNIF)
        Me.Controls.Add(Me.txtRazonSocial)
        Me.Controls.Add(Me.txtDomicilio)
        Me.Controls.Add(Me.txtCAE)
        Me.Controls.Add(Me.txtCIE)
        Me.Controls.Add(Me.txtOficina)
        Me.Controls.Add(Me.txtPorcentaje)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Name = "frmMantCodificaciones"
        Me.Text = "Codificaciones del I.E."
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Guardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblNIF As System.Windows.Forms.Label
    Friend WithEvents lblRazonSocial As System.Windows.Forms.Label
    Friend WithEvents lblDomicilio As System.Windows.Forms.Label
    Friend WithEvents lblCAE As System.Windows.Forms.Label
    Friend WithEvents lblCIE As System.Windows.Forms.Label
    Friend WithEvents lblOficina As System.Windows.Forms.Label
    Friend WithEvents lblPorcentaje As System.Windows.Forms.Label
    Friend WithEvents txtNIF As System.Windows.Forms.TextBox
    Friend WithEvents txtRazonSocial As System.Windows.Forms.TextBox
    Friend WithEvents txtDomicilio As System.Windows.Forms.TextBox
    Friend WithEvents txtCAE As System.Windows.Forms.TextBox
    Friend WithEvents txtCIE As System.Windows.Forms.TextBox
    Friend WithEvents txtOficina As System.Windows.Forms.TextBox
    Friend WithEvents txtPorcentaje As System.Windows.Forms.TextBox
    Friend WithEvents chkNoIncluirExentos As System.Windows.Forms.CheckBox
End Class
