<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiscoDevoluciones34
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDiscoDevoluciones34))
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Generar = New System.Windows.Forms.ToolStripButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCodigoPresentador = New System.Windows.Forms.TextBox()
        Me.txtFechaConfeccionSoporte = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtNombrePresentador = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSituacion = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtEntidad = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtOficina = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtIBAN = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtNombreOficina = New System.Windows.Forms.TextBox()
        Me.txtNombreEntidad = New System.Windows.Forms.TextBox()
        Me.txtIMPRecibos = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNRecibos = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtImporte = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.pbr = New System.Windows.Forms.ProgressBar()
        Me.btnGenerarFichero = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtBIC = New System.Windows.Forms.TextBox()
        Me.txtRemesa = New System.Windows.Forms.TextBox()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.GridRemesas = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.dtpFechaCargo = New System.Windows.Forms.DateTimePicker()
        Me.ToolBar.SuspendLayout()
        CType(Me.GridRemesas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.AliceBlue
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label25.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label25.Location = New System.Drawing.Point(14, 42)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(571, 26)
        Me.Label25.TabIndex = 149
        Me.Label25.Text = "Creación Disco Banco Devoluciones a Clientes Norma SEPA"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir, Me.Generar})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(589, 39)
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 91)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(165, 14)
        Me.Label1.TabIndex = 150
        Me.Label1.Text = "Código del Presentador (NIF)"
        '
        'txtCodigoPresentador
        '
        Me.txtCodigoPresentador.BackColor = System.Drawing.Color.White
        Me.txtCodigoPresentador.Location = New System.Drawing.Point(227, 88)
        Me.txtCodigoPresentador.Name = "txtCodigoPresentador"
        Me.txtCodigoPresentador.ReadOnly = True
        Me.txtCodigoPresentador.Size = New System.Drawing.Size(116, 20)
        Me.txtCodigoPresentador.TabIndex = 151
        '
        'txtFechaConfeccionSoporte
        '
        Me.txtFechaConfeccionSoporte.BackColor = System.Drawing.Color.White
        Me.txtFechaConfeccionSoporte.Location = New System.Drawing.Point(227, 114)
        Me.txtFechaConfeccionSoporte.Name = "txtFechaConfeccionSoporte"
        Me.txtFechaConfeccionSoporte.ReadOnly = True
        Me.txtFechaConfeccionSoporte.Size = New System.Drawing.Size(68, 20)
        Me.txtFechaConfeccionSoporte.TabIndex = 153
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 14)
        Me.Label2.TabIndex = 152
        Me.Label2.Text = "Fecha Confección Soporte"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(33, 143)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 14)
        Me.Label3.TabIndex = 154
        Me.Label3.Text = "Fecha de Cargo"
        '
        'txtNombrePresentador
        '
        Me.txtNombrePresentador.BackColor = System.Drawing.Color.White
        Me.txtNombrePresentador.Location = New System.Drawing.Point(227, 166)
        Me.txtNombrePresentador.Name = "txtNombrePresentador"
        Me.txtNombrePresentador.ReadOnly = True
        Me.txtNombrePresentador.Size = New System.Drawing.Size(271, 20)
        Me.txtNombrePresentador.TabIndex = 157
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(33, 169)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(165, 14)
        Me.Label4.TabIndex = 156
        Me.Label4.Text = "Nombre Cliente Presentador"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(33, 210)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(123, 14)
        Me.Label5.TabIndex = 158
        Me.Label5.Text = "Código de la Remesa"
        '
        'txtSituacion
        '
        Me.txtSituacion.BackColor = System.Drawing.Color.White
        Me.txtSituacion.Location = New System.Drawing.Point(393, 207)
        Me.txtSituacion.Name = "txtSituacion"
        Me.txtSituacion.ReadOnly = True
        Me.txtSituacion.Size = New System.Drawing.Size(116, 20)
        Me.txtSituacion.TabIndex = 161
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(330, 210)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 14)
        Me.Label6.TabIndex = 160
        Me.Label6.Text = "Situación"
        '
        'txtEntidad
        '
        Me.txtEntidad.BackColor = System.Drawing.Color.White
        Me.txtEntidad.Location = New System.Drawing.Point(227, 275)
        Me.txtEntidad.Name = "txtEntidad"
        Me.txtEntidad.ReadOnly = True
        Me.txtEntidad.Size = New System.Drawing.Size(47, 20)
        Me.txtEntidad.TabIndex = 163
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(33, 252)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 14)
        Me.Label7.TabIndex = 162
        Me.Label7.Text = "Importe de la Remesa"
        '
        'txtOficina
        '
        Me.txtOficina.BackColor = System.Drawing.Color.White
        Me.txtOficina.Location = New System.Drawing.Point(227, 301)
        Me.txtOficina.Name = "txtOficina"
        Me.txtOficina.ReadOnly = True
        Me.txtOficina.Size = New System.Drawing.Size(47, 20)
        Me.txtOficina.TabIndex = 165
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(33, 278)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(173, 14)
        Me.Label8.TabIndex = 164
        Me.Label8.Text = "Entidad Receptora del Soporte"
        '
        'txtIBAN
        '
        Me.txtIBAN.BackColor = System.Drawing.Color.White
        Me.txtIBAN.Location = New System.Drawing.Point(227, 327)
        Me.txtIBAN.Name = "txtIBAN"
        Me.txtIBAN.ReadOnly = True
        Me.txtIBAN.Size = New System.Drawing.Size(172, 20)
        Me.txtIBAN.TabIndex = 167
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(33, 304)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(168, 14)
        Me.Label9.TabIndex = 166
        Me.Label9.Text = "Oficina receptora del Soporte"
        '
        'txtNombreOficina
        '
        Me.txtNombreOficina.BackColor = System.Drawing.Color.White
        Me.txtNombreOficina.Location = New System.Drawing.Point(280, 301)
        Me.txtNombreOficina.Name = "txtNombreOficina"
        Me.txtNombreOficina.ReadOnly = True
        Me.txtNombreOficina.Size = New System.Drawing.Size(218, 20)
        Me.txtNombreOficina.TabIndex = 169
        '
        'txtNombreEntidad
        '
        Me.txtNombreEntidad.BackColor = System.Drawing.Color.White
        Me.txtNombreEntidad.Location = New System.Drawing.Point(280, 275)
        Me.txtNombreEntidad.Name = "txtNombreEntidad"
        Me.txtNombreEntidad.ReadOnly = True
        Me.txtNombreEntidad.Size = New System.Drawing.Size(218, 20)
        Me.txtNombreEntidad.TabIndex = 168
        '
        'txtIMPRecibos
        '
        Me.txtIMPRecibos.BackColor = System.Drawing.Color.White
        Me.txtIMPRecibos.Location = New System.Drawing.Point(227, 404)
        Me.txtIMPRecibos.Name = "txtIMPRecibos"
        Me.txtIMPRecibos.ReadOnly = True
        Me.txtIMPRecibos.Size = New System.Drawing.Size(77, 20)
        Me.txtIMPRecibos.TabIndex = 173
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(33, 407)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(164, 14)
        Me.Label10.TabIndex = 172
        Me.Label10.Text = "Importe Total de los Recibos"
        '
        'txtNRecibos
        '
        Me.txtNRecibos.BackColor = System.Drawing.Color.White
        Me.txtNRecibos.Location = New System.Drawing.Point(227, 378)
        Me.txtNRecibos.Name = "txtNRecibos"
        Me.txtNRecibos.ReadOnly = True
        Me.txtNRecibos.Size = New System.Drawing.Size(68, 20)
        Me.txtNRecibos.TabIndex = 171
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(33, 381)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(188, 14)
        Me.Label11.TabIndex = 170
        Me.Label11.Text = "Número de recibos en la remesa"
        '
        'txtImporte
        '
        Me.txtImporte.BackColor = System.Drawing.Color.White
        Me.txtImporte.Location = New System.Drawing.Point(227, 249)
        Me.txtImporte.Name = "txtImporte"
        Me.txtImporte.ReadOnly = True
        Me.txtImporte.Size = New System.Drawing.Size(77, 20)
        Me.txtImporte.TabIndex = 177
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(33, 330)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(32, 14)
        Me.Label13.TabIndex = 178
        Me.Label13.Text = "IBAN"
        '
        'pbr
        '
        Me.pbr.Location = New System.Drawing.Point(11, 444)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(566, 10)
        Me.pbr.TabIndex = 179
        Me.pbr.Visible = False
        '
        'btnGenerarFichero
        '
        Me.btnGenerarFichero.Location = New System.Drawing.Point(393, 401)
        Me.btnGenerarFichero.Name = "btnGenerarFichero"
        Me.btnGenerarFichero.Size = New System.Drawing.Size(162, 33)
        Me.btnGenerarFichero.TabIndex = 180
        Me.btnGenerarFichero.Text = "Generar Fichero XML"
        Me.btnGenerarFichero.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(33, 356)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(25, 14)
        Me.Label14.TabIndex = 182
        Me.Label14.Text = "BIC"
        '
        'txtBIC
        '
        Me.txtBIC.BackColor = System.Drawing.Color.White
        Me.txtBIC.Location = New System.Drawing.Point(227, 353)
        Me.txtBIC.Name = "txtBIC"
        Me.txtBIC.ReadOnly = True
        Me.txtBIC.Size = New System.Drawing.Size(98, 20)
        Me.txtBIC.TabIndex = 181
        '
        'txtRemesa
        '
        Me.txtRemesa.BackColor = System.Drawing.Color.White
        Me.txtRemesa.Location = New System.Drawing.Point(227, 207)
        Me.txtRemesa.Name = "txtRemesa"
        Me.txtRemesa.Size = New System.Drawing.Size(47, 20)
        Me.txtRemesa.TabIndex = 189
        '
        'btnBuscar
        '
        Me.btnBuscar.Image = CType(resources.GetObject("btnBuscar.Image"), System.Drawing.Image)
        Me.btnBuscar.Location = New System.Drawing.Point(273, 205)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(24, 24)
        Me.btnBuscar.TabIndex = 188
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'GridRemesas
        '
        Me.GridRemesas.AllowColMove = False
        Me.GridRemesas.AllowColSelect = False
        Me.GridRemesas.AllowUpdate = False
        Me.GridRemesas.AllowUpdateOnBlur = False
        Me.GridRemesas.AlternatingRows = True
        Me.GridRemesas.EmptyRows = True
        Me.GridRemesas.ExtendRightColumn = True
        Me.GridRemesas.Images.Add(CType(resources.GetObject("GridRemesas.Images"), System.Drawing.Image))
        Me.GridRemesas.Location = New System.Drawing.Point(227, 229)
        Me.GridRemesas.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridRemesas.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridRemesas.Name = "GridRemesas"
        '
        '
        '
        Me.GridRemesas.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridRemesas.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridRemesas.PreviewInfo.ZoomFactor = 75.0R
        Me.GridRemesas.PrintInfo.PageSettings = CType(resources.GetObject("GridRemesas.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridRemesas.PropBag = resources.GetString("GridRemesas.PropBag")
        Me.GridRemesas.RecordSelectors = False
        Me.GridRemesas.Size = New System.Drawing.Size(213, 91)
        Me.GridRemesas.TabIndex = 187
        Me.GridRemesas.Text = "C1TrueDBGrid1"
        Me.GridRemesas.Visible = False
        '
        'dtpFechaCargo
        '
        Me.dtpFechaCargo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaCargo.Location = New System.Drawing.Point(227, 140)
        Me.dtpFechaCargo.Name = "dtpFechaCargo"
        Me.dtpFechaCargo.Size = New System.Drawing.Size(80, 20)
        Me.dtpFechaCargo.TabIndex = 190
        '
        'frmDiscoDevoluciones34
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 462)
        Me.Controls.Add(Me.dtpFechaCargo)
        Me.Controls.Add(Me.txtRemesa)
        Me.Controls.Add(Me.btnBuscar)
        Me.Controls.Add(Me.GridRemesas)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtBIC)
        Me.Controls.Add(Me.btnGenerarFichero)
        Me.Controls.Add(Me.pbr)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtImporte)
        Me.Controls.Add(Me.txtIMPRecibos)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtNRecibos)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtNombreOficina)
        Me.Controls.Add(Me.txtNombreEntidad)
        Me.Controls.Add(Me.txtIBAN)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtOficina)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtEntidad)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtSituacion)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtNombrePresentador)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtFechaConfeccionSoporte)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtCodigoPresentador)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(605, 500)
        Me.Name = "frmDiscoDevoluciones34"
        Me.Text = "Creación de DISCO Devoluciones BANCO Norma SEPA 34"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.GridRemesas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCodigoPresentador As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaConfeccionSoporte As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtNombrePresentador As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtSituacion As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtEntidad As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtOficina As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtIBAN As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtNombreOficina As System.Windows.Forms.TextBox
    Friend WithEvents txtNombreEntidad As System.Windows.Forms.TextBox
    Friend WithEvents txtIMPRecibos As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtNRecibos As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtImporte As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Generar As System.Windows.Forms.ToolStripButton
    Friend WithEvents pbr As System.Windows.Forms.ProgressBar
    Friend WithEvents btnGenerarFichero As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtBIC As System.Windows.Forms.TextBox
    Friend WithEvents txtRemesa As System.Windows.Forms.TextBox
    Friend WithEvents btnBuscar As System.Windows.Forms.Button
    Friend WithEvents GridRemesas As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents dtpFechaCargo As System.Windows.Forms.DateTimePicker
End Class
