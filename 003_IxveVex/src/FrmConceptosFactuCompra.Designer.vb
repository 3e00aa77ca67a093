<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConceptosFactuCompra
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
        Me.Nuevo = New System.Windows.Forms.ToolStripButton()
        Me.Modificar = New System.Windows.Forms.ToolStripButton()
        Me.Eliminar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Guardar = New System.Windows.Forms.ToolStripButton()
        Me.Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblCodigo = New System.Windows.Forms.Label()
        Me.lblNombre = New System.Windows.Forms.Label()
        Me.lblOrden = New System.Windows.Forms.Label()
        Me.lblCodigoContable = New System.Windows.Forms.Label()
        Me.lblTipoFactura = New System.Windows.Forms.Label()
        Me.txtCodigo = New System.Windows.Forms.TextBox()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.txtOrden = New System.Windows.Forms.TextBox()
        Me.txtCodigoContable = New System.Windows.Forms.TextBox()
        Me.chkISP = New System.Windows.Forms.CheckBox()
        Me.chkIE = New System.Windows.Forms.CheckBox()
        Me.cmbTipoFactura = New System.Windows.Forms.ComboBox()
        Me.pnlEdicion = New System.Windows.Forms.Panel()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.pnlEdicion.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Nuevo, Me.Modificar, Me.Eliminar, Me.ToolStripSeparator1, Me.Guardar, Me.Cancelar, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(720, 39)
        Me.ToolBar.TabIndex = 0
        '
        'Nuevo
        '
        Me.Nuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Nuevo.Name = "Nuevo"
        Me.Nuevo.Size = New System.Drawing.Size(60, 36)
        Me.Nuevo.Text = "Nuevo"
        '
        'Modificar
        '
        Me.Modificar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Modificar.Name = "Modificar"
        Me.Modificar.Size = New System.Drawing.Size(60, 36)
        Me.Modificar.Text = "Modificar"
        '
        'Eliminar
        '
        Me.Eliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Eliminar.Name = "Eliminar"
        Me.Eliminar.Size = New System.Drawing.Size(60, 36)
        Me.Eliminar.Text = "Eliminar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'Guardar
        '
        Me.Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(60, 36)
        Me.Guardar.Text = "Guardar"
        '
        'Cancelar
        '
        Me.Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Cancelar.Name = "Cancelar"
        Me.Cancelar.Size = New System.Drawing.Size(60, 36)
        Me.Cancelar.Text = "Cancelar"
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
        Me.Label9.Text = "Conceptos de Facturas de Compra de Energía"
        '
        'lblCodigo
        '
        Me.lblCodigo.AutoSize = True
        Me.lblCodigo.Location = New System.Drawing.Point(6, 10)
        Me.lblCodigo.Name = "lblCodigo"
        Me.lblCodigo.Text = "Concepto"
        '
        'txtCodigo
        '
        Me.txtCodigo.Location = New System.Drawing.Point(6, 26)
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Size = New System.Drawing.Size(80, 20)
        Me.txtCodigo.TabIndex = 1
        '
        'lblNombre
        '
        Me.lblNombre.AutoSize = True
        Me.lblNombre.Location = New System.Drawing.Point(94, 10)
        Me.lblNombre.Name = "lblNombre"
        Me.lblNombre.Text = "Descripción"
        '
        'txtNombre
        '
        Me.txtNombre.Location = New System.Drawing.Point(94, 26)
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(250, 20)
        Me.txtNombre.TabIndex = 2
        '
        'lblOrden
        '
        Me.lblOrden.AutoSize = True
        Me.lblOrden.Location = New System.Drawing.Point(352, 10)
        Me.lblOrden.Name = "lblOrden"
        Me.lblOrden.Text = "Orden"
        '
        'txtOrden
        '
        Me.txtOrden.Location = New System.Drawing.Point(352, 26)
        Me.txtOrden.Name = "txtOrden"
        Me.txtOrden.Size = New System.Drawing.Size(50, 20)
        Me.txtOrden.TabIndex = 3
        '
        'lblCodigoContable
        '
        Me.lblCodigoContable.AutoSize = True
        Me.lblCodigoContable.Location = New System.Drawing.Point(410, 10)
        Me.lblCodigoContable.Name = "lblCodigoContable"
        Me.lblCodigoContable.Text = "Código Contable"
        '
        'txtCodigoContable
        '
        Me.txtCodigoContable.Location = New System.Drawing.Point(410, 26)
        Me.txtCodigoContable.Name = "txtCodigoContable"
        Me.txtCodigoContable.Size = New System.Drawing.Size(100, 20)
        Me.txtCodigoContable.TabIndex = 4
        '
        'chkISP
        '
        Me.chkISP.AutoSize = True
        Me.chkISP.Location = New System.Drawing.Point(518, 28)
        Me.chkISP.Name = "chkISP"
        Me.chkISP.TabIndex = 5
        Me.chkISP.Text = "ISP"
        Me.chkISP.UseVisualStyleBackColor = True
        '
        'chkIE
        '
        Me.chkIE.AutoSize = True
        Me.chkIE.Location = New System.Drawing.Point(571, 28)
        Me.chkIE.Name = "chkIE"
        Me.chkIE.TabIndex = 6
        Me.chkIE.Text = "I.E."
        Me.chkIE.UseVisualStyleBackColor = True
        '
        'lblTipoFactura
        '
        Me.lblTipoFactura.AutoSize = True
        Me.lblTipoFactura.Location = New System.Drawing.Point(624, 10)
        Me.lblTipoFactura.Name = "lblTipoFactura"
        Me.lblTipoFactura.Text = "Tipo"
        '
        'cmbTipoFactura
        '
        Me.cmbTipoFactura.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoFactura.FormattingEnabled = True
        Me.cmbTipoFactura.Items.AddRange(New Object() {"C", "V", "L", "F"})
        Me.cmbTipoFactura.Location = New System.Drawing.Point(624, 26)
        Me.cmbTipoFactura.Name = "cmbTipoFactura"
        Me.cmbTipoFactura.Size = New System.Drawing.Size(45, 21)
        Me.cmbTipoFactura.TabIndex = 7
        '
        'pnlEdicion
        '
        Me.pnlEdicion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEdicion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlEdicion.Controls.Add(Me.lblCodigo)
        Me.pnlEdicion.Controls.Add(Me.lblNombre)
        Me.pnlEdicion.Controls.Add(Me.lblOrden)
        Me.pnlEdicion.Controls.Add(Me.lblCodigoContable)
        Me.pnlEdicion.Controls.Add(Me.lblTipoFactura)
        Me.pnlEdicion.Controls.Add(Me.txtCodigo)
        Me.pnlEdicion.Controls.Add(Me.txtNombre)
        Me.pnlEdicion.Controls.Add(Me.txtOrden)
        Me.pnlEdicion.Controls.Add(Me.txtCodigoContable)
        Me.pnlEdicion.Controls.Add(Me.chkISP)
        Me.pnlEdicion.Controls.Add(Me.chkIE)
        Me.pnlEdicion.Controls.Add(Me.cmbTipoFactura)
        Me.pnlEdicion.Location = New System.Drawing.Point(12, 455)
        Me.pnlEdicion.Name = "pnlEdicion"
        Me.pnlEdicion.Size = New System.Drawing.Size(696, 50)
        Me.pnlEdicion.TabIndex = 8
        '
        'gridDatos
        '
        Me.gridDatos.AllowUpdate = False
        Me.gridDatos.AlternatingRows = True
        Me.gridDatos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.Location = New System.Drawing.Point(12, 90)
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.Size = New System.Drawing.Size(696, 357)
        Me.gridDatos.TabIndex = 9
        '
        'FrmConceptosFactuCompra
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 517)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.pnlEdicion)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Name = "FrmConceptosFactuCompra"
        Me.Text = "Conceptos de Facturas de Compra de Energía"
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.pnlEdicion.ResumeLayout(False)
        Me.pnlEdicion.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Nuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Modificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Eliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Guardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblCodigo As System.Windows.Forms.Label
    Friend WithEvents lblNombre As System.Windows.Forms.Label
    Friend WithEvents lblOrden As System.Windows.Forms.Label
    Friend WithEvents lblCodigoContable As System.Windows.Forms.Label
    Friend WithEvents lblTipoFactura As System.Windows.Forms.Label
    Friend WithEvents txtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents txtOrden As System.Windows.Forms.TextBox
    Friend WithEvents txtCodigoContable As System.Windows.Forms.TextBox
    Friend WithEvents chkISP As System.Windows.Forms.CheckBox
    Friend WithEvents chkIE As System.Windows.Forms.CheckBox
    Friend WithEvents cmbTipoFactura As System.Windows.Forms.ComboBox
    Friend WithEvents pnlEdicion As System.Windows.Forms.Panel
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
