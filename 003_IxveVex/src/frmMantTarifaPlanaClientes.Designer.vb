<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMantTarifaPlanaClientes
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
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Nuevo = New System.Windows.Forms.ToolStripButton()
        Me.Modificar = New System.Windows.Forms.ToolStripButton()
        Me.Eliminar = New System.Windows.Forms.ToolStripButton()
        Me.Guardar = New System.Windows.Forms.ToolStripButton()
        Me.Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblCliente = New System.Windows.Forms.Label()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblCodCliente = New System.Windows.Forms.Label()
        Me.txtCodCliente = New System.Windows.Forms.TextBox()
        Me.lblTipo = New System.Windows.Forms.Label()
        Me.cmbTipo = New System.Windows.Forms.ComboBox()
        Me.lblPeriodo = New System.Windows.Forms.Label()
        Me.cmbPeriodo = New System.Windows.Forms.ComboBox()
        Me.lblAplicacion = New System.Windows.Forms.Label()
        Me.cmbAplicacion = New System.Windows.Forms.ComboBox()
        Me.lblImporte = New System.Windows.Forms.Label()
        Me.txtImporte = New System.Windows.Forms.TextBox()
        Me.lblCodigoTarifa = New System.Windows.Forms.Label()
        Me.txtCodigoTarifa = New System.Windows.Forms.TextBox()
        Me.lblFechaInicio = New System.Windows.Forms.Label()
        Me.txtFechaInicio = New System.Windows.Forms.TextBox()
        Me.lblFechaFinal = New System.Windows.Forms.Label()
        Me.txtFechaFinal = New System.Windows.Forms.TextBox()
        Me.lblKwhControl = New System.Windows.Forms.Label()
        Me.txtKwhControl = New System.Windows.Forms.TextBox()
        Me.pnlEdicion = New System.Windows.Forms.Panel()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.pnlEdicion.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Visualizar, Me.ToolStripSeparator1, Me.Nuevo, Me.Modificar, Me.Eliminar, Me.Guardar, Me.Cancelar, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(900, 39)
        Me.ToolBar.TabIndex = 0
        '
        'Visualizar
        '
        Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Visualizar.Name = "Visualizar"
        Me.Visualizar.Size = New System.Drawing.Size(60, 36)
        Me.Visualizar.Text = "Visualizar"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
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
        Me.Label9.Text = "Clientes con Tarifa Plana"
        '
        'lblCliente
        '
        Me.lblCliente.AutoSize = True
        Me.lblCliente.Location = New System.Drawing.Point(12, 90)
        Me.lblCliente.Name = "lblCliente"
        Me.lblCliente.Text = "Cliente"
        '
        'txtCliente
        '
        Me.txtCliente.Location = New System.Drawing.Point(12, 106)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(80, 20)
        Me.txtCliente.TabIndex = 1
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
        Me.gridDatos.Size = New System.Drawing.Size(876, 354)
        Me.gridDatos.TabIndex = 3
        '
        'lblCodCliente
        '
        Me.lblCodCliente.AutoSize = True
        Me.lblCodCliente.Location = New System.Drawing.Point(4, 10)
        Me.lblCodCliente.Name = "lblCodCliente"
        Me.lblCodCliente.Text = "Cliente"
        '
        'txtCodCliente
        '
        Me.txtCodCliente.Location = New System.Drawing.Point(4, 26)
        Me.txtCodCliente.Name = "txtCodCliente"
        Me.txtCodCliente.Size = New System.Drawing.Size(60, 20)
        Me.txtCodCliente.TabIndex = 0
        '
        'lblTipo
        '
        Me.lblTipo.AutoSize = True
        Me.lblTipo.Location = New System.Drawing.Point(70, 10)
        Me.lblTipo.Name = "lblTipo"
        Me.lblTipo.Text = "Tipo"
        '
        'cmbTipo
        '
        Me.cmbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbTipo.FormattingEnabled = True
        Me.cmbTipo.Items.AddRange(New Object() {"RF"})
        Me.cmbTipo.Location = New System.Drawing.Point(70, 26)
        Me.cmbTipo.Name = "cmbTipo"
        Me.cmbTipo.Size = New System.Drawing.Size(50, 21)
        Me.cmbTipo.TabIndex = 1
        '
        'lblPeriodo
        '
        Me.lblPeriodo.AutoSize = True
        Me.lblPeriodo.Location = New System.Drawing.Point(126, 10)
        Me.lblPeriodo.Name = "lblPeriodo"
        Me.lblPeriodo.Text = "Periodo"
        '
        'cmbPeriodo
        '
        Me.cmbPeriodo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbPeriodo.FormattingEnabled = True
        Me.cmbPeriodo.Items.AddRange(New Object() {"S"})
        Me.cmbPeriodo.Location = New System.Drawing.Point(126, 26)
        Me.cmbPeriodo.Name = "cmbPeriodo"
        Me.cmbPeriodo.Size = New System.Drawing.Size(50, 21)
        Me.cmbPeriodo.TabIndex = 2
        '
        'lblAplicacion
        '
        Me.lblAplicacion.AutoSize = True
        Me.lblAplicacion.Location = New System.Drawing.Point(182, 10)
        Me.lblAplicacion.Name = "lblAplicacion"
        Me.lblAplicacion.Text = "Aplicación"
        '
        'cmbAplicacion
        '
        Me.cmbAplicacion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAplicacion.FormattingEnabled = True
        Me.cmbAplicacion.Items.AddRange(New Object() {"BI", "RE", "SR"})
        Me.cmbAplicacion.Location = New System.Drawing.Point(182, 26)
        Me.cmbAplicacion.Name = "cmbAplicacion"
        Me.cmbAplicacion.Size = New System.Drawing.Size(55, 21)
        Me.cmbAplicacion.TabIndex = 3
        '
        'lblImporte
        '
        Me.lblImporte.AutoSize = True
        Me.lblImporte.Location = New System.Drawing.Point(243, 10)
        Me.lblImporte.Name = "lblImporte"
        Me.lblImporte.Text = "Importe"
        '
        'txtImporte
        '
        Me.txtImporte.Location = New System.Drawing.Point(243, 26)
        Me.txtImporte.Name = "txtImporte"
        Me.txtImporte.Size = New System.Drawing.Size(80, 20)
        Me.txtImporte.TabIndex = 4
        '
        'lblCodigoTarifa
        '
        Me.lblCodigoTarifa.AutoSize = True
        Me.lblCodigoTarifa.Location = New System.Drawing.Point(329, 10)
        Me.lblCodigoTarifa.Name = "lblCodigoTarifa"
        Me.lblCodigoTarifa.Text = "Tarifa Plana"
        '
        'txtCodigoTarifa
        '
        Me.txtCodigoTarifa.Location = New System.Drawing.Point(329, 26)
        Me.txtCodigoTarifa.Name = "txtCodigoTarifa"
        Me.txtCodigoTarifa.Size = New System.Drawing.Size(60, 20)
        Me.txtCodigoTarifa.TabIndex = 5
        '
        'lblFechaInicio
        '
        Me.lblFechaInicio.AutoSize = True
        Me.lblFechaInicio.Location = New System.Drawing.Point(395, 10)
        Me.lblFechaInicio.Name = "lblFechaInicio"
        Me.lblFechaInicio.Text = "Fecha Inicio"
        '
        'txtFechaInicio
        '
        Me.txtFechaInicio.Location = New System.Drawing.Point(395, 26)
        Me.txtFechaInicio.Name = "txtFechaInicio"
        Me.txtFechaInicio.Size = New System.Drawing.Size(80, 20)
        Me.txtFechaInicio.TabIndex = 6
        '
        'lblFechaFinal
        '
        Me.lblFechaFinal.AutoSize = True
        Me.lblFechaFinal.Location = New System.Drawing.Point(481, 10)
        Me.lblFechaFinal.Name = "lblFechaFinal"
        Me.lblFechaFinal.Text = "Fecha Final"
        '
        'txtFechaFinal
        '
        Me.txtFechaFinal.Location = New System.Drawing.Point(481, 26)
        Me.txtFechaFinal.Name = "txtFechaFinal"
        Me.txtFechaFinal.Size = New System.Drawing.Size(80, 20)
        Me.txtFechaFinal.TabIndex = 7
        '
        'lblKwhControl
        '
        Me.lblKwhControl.AutoSize = True
        Me.lblKwhControl.Location = New System.Drawing.Point(567, 10)
        Me.lblKwhControl.Name = "lblKwhControl"
        Me.lblKwhControl.Text = "kWh Control"
        '
        'txtKwhControl
        '
        Me.txtKwhControl.Location = New System.Drawing.Point(567, 26)
        Me.txtKwhControl.Name = "txtKwhControl"
        Me.txtKwhControl.Size = New System.Drawing.Size(80, 20)
        Me.txtKwhControl.TabIndex = 8
        '
        'pnlEdicion
        '
        Me.pnlEdicion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEdicion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlEdicion.Controls.Add(Me.lblCodCliente)
        Me.pnlEdicion.Controls.Add(Me.txtCodCliente)
        Me.pnlEdicion.Controls.Add(Me.lblTipo)
        Me.pnlEdicion.Controls.Add(Me.cmbTipo)
        Me.pnlEdicion.Controls.Add(Me.lblPeriodo)
        Me.pnlEdicion.Controls.Add(Me.cmbPeriodo)
        Me.pnlEdicion.Controls.Add(Me.lblAplicacion)
        Me.pnlEdicion.Controls.Add(Me.cmbAplicacion)
        Me.pnlEdicion.Controls.Add(Me.lblImporte)
        Me.pnlEdicion.Controls.Add(Me.txtImporte)
        Me.pnlEdicion.Controls.Add(Me.lblCodigoTarifa)
        Me.pnlEdicion.Controls.Add(Me.txtCodigoTarifa)
        Me.pnlEdicion.Controls.Add(Me.lblFechaInicio)
        Me.pnlEdicion.Controls.Add(Me.txtFechaInicio)
        Me.pnlEdicion.Controls.Add(Me.lblFechaFinal)
        Me.pnlEdicion.Controls.Add(Me.txtFechaFinal)
        Me.pnlEdicion.Controls.Add(Me.lblKwhControl)
        Me.pnlEdicion.Controls.Add(Me.txtKwhControl)
        Me.pnlEdicion.Location = New System.Drawing.Point(12, 500)
        Me.pnlEdicion.Name = "pnlEdicion"
        Me.pnlEdicion.Size = New System.Drawing.Size(876, 50)
        Me.pnlEdicion.TabIndex = 4
        '
        'frmMantTarifaPlanaClientes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 562)
        Me.Controls.Add(Me.pnlEdicion)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.lblCliente)
        Me.Controls.Add(Me.txtCliente)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Name = "frmMantTarifaPlanaClientes"
        Me.Text = "Clientes con Tarifa Plana"
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.pnlEdicion.ResumeLayout(False)
        Me.pnlEdicion.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblCliente As System.Windows.Forms.Label
    Friend WithEvents txtCliente As System.Windows.Forms.TextBox
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Nuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Modificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Eliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Guardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblCodCliente As System.Windows.Forms.Label
    Friend WithEvents txtCodCliente As System.Windows.Forms.TextBox
    Friend WithEvents lblTipo As System.Windows.Forms.Label
    Friend WithEvents cmbTipo As System.Windows.Forms.ComboBox
    Friend WithEvents lblPeriodo As System.Windows.Forms.Label
    Friend WithEvents cmbPeriodo As System.Windows.Forms.ComboBox
    Friend WithEvents lblAplicacion As System.Windows.Forms.Label
    Friend WithEvents cmbAplicacion As System.Windows.Forms.ComboBox
    Friend WithEvents lblImporte As System.Windows.Forms.Label
    Friend WithEvents txtImporte As System.Windows.Forms.TextBox
    Friend WithEvents lblCodigoTarifa As System.Windows.Forms.Label
    Friend WithEvents txtCodigoTarifa As System.Windows.Forms.TextBox
    Friend WithEvents lblFechaInicio As System.Windows.Forms.Label
    Friend WithEvents txtFechaInicio As System.Windows.Forms.TextBox
    Friend WithEvents lblFechaFinal As System.Windows.Forms.Label
    Friend WithEvents txtFechaFinal As System.Windows.Forms.TextBox
    Friend WithEvents lblKwhControl As System.Windows.Forms.Label
    Friend WithEvents txtKwhControl As System.Windows.Forms.TextBox
    Friend WithEvents pnlEdicion As System.Windows.Forms.Panel
End Class
