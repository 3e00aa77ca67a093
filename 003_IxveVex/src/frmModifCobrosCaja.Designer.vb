<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmModifCobrosCaja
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmModifCobrosCaja))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Guardar = New System.Windows.Forms.ToolStripButton()
        Me.Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtNumeroRecibo = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtFechaCobro = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNumeroFactura = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFecha = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtFechaPago = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtImporteFactura = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtImporteGastos = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtImporteCobrado = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtImporteGastosGuardar = New System.Windows.Forms.TextBox()
        Me.txtImporteCobradoGuardar = New System.Windows.Forms.TextBox()
        Me.txtFechaPagoGuardar = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbBorrar = New System.Windows.Forms.RadioButton()
        Me.rbModificar = New System.Windows.Forms.RadioButton()
        Me.dtpFechaCobro = New System.Windows.Forms.DateTimePicker()
        Me.txtCodAbonado = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNombreAbonado = New System.Windows.Forms.TextBox()
        Me.BtnCodPago = New System.Windows.Forms.Button()
        Me.GridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.btnMostrarRegistro = New System.Windows.Forms.Button()
        Me.dtpFechaPagoGuardar = New System.Windows.Forms.DateTimePicker()
        Me.ToolBar.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Guardar, Me.Cancelar, Me.ToolStripSeparator3, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(784, 39)
        Me.ToolBar.TabIndex = 23
        Me.ToolBar.Text = "ToolStrip1"
        '
        'Guardar
        '
        Me.Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Guardar.Image = CType(resources.GetObject("Guardar.Image"), System.Drawing.Image)
        Me.Guardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(36, 36)
        Me.Guardar.Text = "Guardar"
        '
        'Cancelar
        '
        Me.Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Cancelar.Image = CType(resources.GetObject("Cancelar.Image"), System.Drawing.Image)
        Me.Cancelar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Cancelar.Name = "Cancelar"
        Me.Cancelar.Size = New System.Drawing.Size(36, 36)
        Me.Cancelar.Text = "Cancelar"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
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
        Me.Label9.Location = New System.Drawing.Point(11, 49)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(270, 26)
        Me.Label9.TabIndex = 172
        Me.Label9.Text = "Modificaciones Cobros Caja"
        '
        'txtNumeroRecibo
        '
        Me.txtNumeroRecibo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumeroRecibo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroRecibo.Location = New System.Drawing.Point(135, 118)
        Me.txtNumeroRecibo.MaxLength = 12
        Me.txtNumeroRecibo.Name = "txtNumeroRecibo"
        Me.txtNumeroRecibo.Size = New System.Drawing.Size(81, 20)
        Me.txtNumeroRecibo.TabIndex = 187
        Me.txtNumeroRecibo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(28, 122)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(91, 14)
        Me.Label5.TabIndex = 186
        Me.Label5.Text = "Número Recibo"
        '
        'txtFechaCobro
        '
        Me.txtFechaCobro.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFechaCobro.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFechaCobro.Location = New System.Drawing.Point(341, 118)
        Me.txtFechaCobro.MaxLength = 10
        Me.txtFechaCobro.Name = "txtFechaCobro"
        Me.txtFechaCobro.Size = New System.Drawing.Size(81, 20)
        Me.txtFechaCobro.TabIndex = 189
        Me.txtFechaCobro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(259, 122)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 14)
        Me.Label1.TabIndex = 188
        Me.Label1.Text = "Fecha Cobro"
        '
        'txtNumeroFactura
        '
        Me.txtNumeroFactura.BackColor = System.Drawing.Color.LightCyan
        Me.txtNumeroFactura.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNumeroFactura.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroFactura.Location = New System.Drawing.Point(135, 234)
        Me.txtNumeroFactura.MaxLength = 12
        Me.txtNumeroFactura.Name = "txtNumeroFactura"
        Me.txtNumeroFactura.ReadOnly = True
        Me.txtNumeroFactura.Size = New System.Drawing.Size(81, 20)
        Me.txtNumeroFactura.TabIndex = 191
        Me.txtNumeroFactura.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 238)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 14)
        Me.Label2.TabIndex = 190
        Me.Label2.Text = "Número Factura"
        '
        'txtFecha
        '
        Me.txtFecha.BackColor = System.Drawing.Color.LightCyan
        Me.txtFecha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFecha.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFecha.Location = New System.Drawing.Point(135, 263)
        Me.txtFecha.MaxLength = 12
        Me.txtFecha.Name = "txtFecha"
        Me.txtFecha.ReadOnly = True
        Me.txtFecha.Size = New System.Drawing.Size(81, 20)
        Me.txtFecha.TabIndex = 193
        Me.txtFecha.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(29, 267)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 14)
        Me.Label3.TabIndex = 192
        Me.Label3.Text = "Fecha"
        '
        'txtFechaPago
        '
        Me.txtFechaPago.BackColor = System.Drawing.Color.LightCyan
        Me.txtFechaPago.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFechaPago.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFechaPago.Location = New System.Drawing.Point(135, 319)
        Me.txtFechaPago.MaxLength = 12
        Me.txtFechaPago.Name = "txtFechaPago"
        Me.txtFechaPago.ReadOnly = True
        Me.txtFechaPago.Size = New System.Drawing.Size(81, 20)
        Me.txtFechaPago.TabIndex = 197
        Me.txtFechaPago.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 323)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 14)
        Me.Label4.TabIndex = 196
        Me.Label4.Text = "Fecha Pago"
        '
        'txtImporteFactura
        '
        Me.txtImporteFactura.BackColor = System.Drawing.Color.LightCyan
        Me.txtImporteFactura.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImporteFactura.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImporteFactura.Location = New System.Drawing.Point(135, 291)
        Me.txtImporteFactura.MaxLength = 12
        Me.txtImporteFactura.Name = "txtImporteFactura"
        Me.txtImporteFactura.ReadOnly = True
        Me.txtImporteFactura.Size = New System.Drawing.Size(81, 20)
        Me.txtImporteFactura.TabIndex = 195
        Me.txtImporteFactura.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(28, 295)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 14)
        Me.Label6.TabIndex = 194
        Me.Label6.Text = "Importe Factura"
        '
        'txtImporteGastos
        '
        Me.txtImporteGastos.BackColor = System.Drawing.Color.LightCyan
        Me.txtImporteGastos.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImporteGastos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImporteGastos.Location = New System.Drawing.Point(135, 375)
        Me.txtImporteGastos.MaxLength = 12
        Me.txtImporteGastos.Name = "txtImporteGastos"
        Me.txtImporteGastos.ReadOnly = True
        Me.txtImporteGastos.Size = New System.Drawing.Size(81, 20)
        Me.txtImporteGastos.TabIndex = 201
        Me.txtImporteGastos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(28, 379)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(93, 14)
        Me.Label7.TabIndex = 200
        Me.Label7.Text = "Importe Gastos"
        '
        'txtImporteCobrado
        '
        Me.txtImporteCobrado.BackColor = System.Drawing.Color.LightCyan
        Me.txtImporteCobrado.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImporteCobrado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImporteCobrado.Location = New System.Drawing.Point(135, 347)
        Me.txtImporteCobrado.MaxLength = 12
        Me.txtImporteCobrado.Name = "txtImporteCobrado"
        Me.txtImporteCobrado.ReadOnly = True
        Me.txtImporteCobrado.Size = New System.Drawing.Size(81, 20)
        Me.txtImporteCobrado.TabIndex = 199
        Me.txtImporteCobrado.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(28, 351)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(101, 14)
        Me.Label8.TabIndex = 198
        Me.Label8.Text = "Importe Cobrado"
        '
        'txtImporteGastosGuardar
        '
        Me.txtImporteGastosGuardar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImporteGastosGuardar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImporteGastosGuardar.Location = New System.Drawing.Point(217, 375)
        Me.txtImporteGastosGuardar.MaxLength = 12
        Me.txtImporteGastosGuardar.Name = "txtImporteGastosGuardar"
        Me.txtImporteGastosGuardar.Size = New System.Drawing.Size(81, 20)
        Me.txtImporteGastosGuardar.TabIndex = 204
        Me.txtImporteGastosGuardar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtImporteCobradoGuardar
        '
        Me.txtImporteCobradoGuardar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtImporteCobradoGuardar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtImporteCobradoGuardar.Location = New System.Drawing.Point(217, 347)
        Me.txtImporteCobradoGuardar.MaxLength = 12
        Me.txtImporteCobradoGuardar.Name = "txtImporteCobradoGuardar"
        Me.txtImporteCobradoGuardar.Size = New System.Drawing.Size(81, 20)
        Me.txtImporteCobradoGuardar.TabIndex = 203
        Me.txtImporteCobradoGuardar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFechaPagoGuardar
        '
        Me.txtFechaPagoGuardar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFechaPagoGuardar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFechaPagoGuardar.Location = New System.Drawing.Point(217, 319)
        Me.txtFechaPagoGuardar.MaxLength = 12
        Me.txtFechaPagoGuardar.Name = "txtFechaPagoGuardar"
        Me.txtFechaPagoGuardar.Size = New System.Drawing.Size(81, 20)
        Me.txtFechaPagoGuardar.TabIndex = 202
        Me.txtFechaPagoGuardar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.rbBorrar)
        Me.Panel1.Controls.Add(Me.rbModificar)
        Me.Panel1.Location = New System.Drawing.Point(618, 83)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(154, 68)
        Me.Panel1.TabIndex = 205
        '
        'rbBorrar
        '
        Me.rbBorrar.AutoSize = True
        Me.rbBorrar.Location = New System.Drawing.Point(14, 36)
        Me.rbBorrar.Name = "rbBorrar"
        Me.rbBorrar.Size = New System.Drawing.Size(60, 18)
        Me.rbBorrar.TabIndex = 1
        Me.rbBorrar.Text = "Borrar"
        Me.rbBorrar.UseVisualStyleBackColor = True
        '
        'rbModificar
        '
        Me.rbModificar.AutoSize = True
        Me.rbModificar.Checked = True
        Me.rbModificar.Location = New System.Drawing.Point(14, 12)
        Me.rbModificar.Name = "rbModificar"
        Me.rbModificar.Size = New System.Drawing.Size(76, 18)
        Me.rbModificar.TabIndex = 0
        Me.rbModificar.TabStop = True
        Me.rbModificar.Text = "Modificar"
        Me.rbModificar.UseVisualStyleBackColor = True
        '
        'dtpFechaCobro
        '
        Me.dtpFechaCobro.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaCobro.Location = New System.Drawing.Point(341, 118)
        Me.dtpFechaCobro.Name = "dtpFechaCobro"
        Me.dtpFechaCobro.Size = New System.Drawing.Size(98, 20)
        Me.dtpFechaCobro.TabIndex = 206
        '
        'txtCodAbonado
        '
        Me.txtCodAbonado.BackColor = System.Drawing.Color.LightCyan
        Me.txtCodAbonado.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtCodAbonado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCodAbonado.Location = New System.Drawing.Point(135, 176)
        Me.txtCodAbonado.MaxLength = 12
        Me.txtCodAbonado.Name = "txtCodAbonado"
        Me.txtCodAbonado.ReadOnly = True
        Me.txtCodAbonado.Size = New System.Drawing.Size(81, 20)
        Me.txtCodAbonado.TabIndex = 208
        Me.txtCodAbonado.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(28, 180)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 14)
        Me.Label10.TabIndex = 207
        Me.Label10.Text = "Cliente"
        '
        'txtNombreAbonado
        '
        Me.txtNombreAbonado.BackColor = System.Drawing.Color.LightCyan
        Me.txtNombreAbonado.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNombreAbonado.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNombreAbonado.Location = New System.Drawing.Point(217, 176)
        Me.txtNombreAbonado.MaxLength = 12
        Me.txtNombreAbonado.Name = "txtNombreAbonado"
        Me.txtNombreAbonado.ReadOnly = True
        Me.txtNombreAbonado.Size = New System.Drawing.Size(343, 20)
        Me.txtNombreAbonado.TabIndex = 209
        '
        'BtnCodPago
        '
        Me.BtnCodPago.Image = CType(resources.GetObject("BtnCodPago.Image"), System.Drawing.Image)
        Me.BtnCodPago.Location = New System.Drawing.Point(216, 117)
        Me.BtnCodPago.Name = "BtnCodPago"
        Me.BtnCodPago.Size = New System.Drawing.Size(22, 22)
        Me.BtnCodPago.TabIndex = 210
        Me.BtnCodPago.UseVisualStyleBackColor = True
        '
        'GridBuscar
        '
        Me.GridBuscar.AllowColMove = False
        Me.GridBuscar.AllowColSelect = False
        Me.GridBuscar.AllowUpdate = False
        Me.GridBuscar.AllowUpdateOnBlur = False
        Me.GridBuscar.EmptyRows = True
        Me.GridBuscar.ExtendRightColumn = True
        Me.GridBuscar.Images.Add(CType(resources.GetObject("GridBuscar.Images"), System.Drawing.Image))
        Me.GridBuscar.Location = New System.Drawing.Point(135, 417)
        Me.GridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridBuscar.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridBuscar.Name = "GridBuscar"
        Me.GridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscar.PropBag = resources.GetString("GridBuscar.PropBag")
        Me.GridBuscar.RecordSelectors = False
        Me.GridBuscar.Size = New System.Drawing.Size(535, 116)
        Me.GridBuscar.TabIndex = 211
        Me.GridBuscar.Text = "C1TrueDBGrid1"
        Me.GridBuscar.Visible = False
        '
        'btnMostrarRegistro
        '
        Me.btnMostrarRegistro.Location = New System.Drawing.Point(458, 117)
        Me.btnMostrarRegistro.Name = "btnMostrarRegistro"
        Me.btnMostrarRegistro.Size = New System.Drawing.Size(103, 22)
        Me.btnMostrarRegistro.TabIndex = 212
        Me.btnMostrarRegistro.Text = "Mostrar Cobro"
        Me.btnMostrarRegistro.UseVisualStyleBackColor = True
        '
        'dtpFechaPagoGuardar
        '
        Me.dtpFechaPagoGuardar.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaPagoGuardar.Location = New System.Drawing.Point(218, 319)
        Me.dtpFechaPagoGuardar.Name = "dtpFechaPagoGuardar"
        Me.dtpFechaPagoGuardar.Size = New System.Drawing.Size(97, 20)
        Me.dtpFechaPagoGuardar.TabIndex = 213
        '
        'frmModifCobrosCaja
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.btnMostrarRegistro)
        Me.Controls.Add(Me.GridBuscar)
        Me.Controls.Add(Me.BtnCodPago)
        Me.Controls.Add(Me.txtNombreAbonado)
        Me.Controls.Add(Me.txtCodAbonado)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txtImporteGastosGuardar)
        Me.Controls.Add(Me.txtImporteCobradoGuardar)
        Me.Controls.Add(Me.txtFechaPagoGuardar)
        Me.Controls.Add(Me.txtImporteGastos)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtImporteCobrado)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtFechaPago)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtImporteFactura)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtFecha)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtNumeroFactura)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFechaCobro)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtNumeroRecibo)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.dtpFechaCobro)
        Me.Controls.Add(Me.dtpFechaPagoGuardar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "frmModifCobrosCaja"
        Me.Text = "Modificaciones Cobros Caja"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Guardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtNumeroRecibo As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtFechaCobro As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNumeroFactura As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFecha As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtFechaPago As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtImporteFactura As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtImporteGastos As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtImporteCobrado As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtImporteGastosGuardar As System.Windows.Forms.TextBox
    Friend WithEvents txtImporteCobradoGuardar As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaPagoGuardar As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbBorrar As System.Windows.Forms.RadioButton
    Friend WithEvents rbModificar As System.Windows.Forms.RadioButton
    Friend WithEvents dtpFechaCobro As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtCodAbonado As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtNombreAbonado As System.Windows.Forms.TextBox
    Friend WithEvents BtnCodPago As System.Windows.Forms.Button
    Friend WithEvents GridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnMostrarRegistro As System.Windows.Forms.Button
    Friend WithEvents dtpFechaPagoGuardar As System.Windows.Forms.DateTimePicker
End Class
