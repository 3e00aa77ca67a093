<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiscoBanco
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDiscoBanco))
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
        Me.chkGastos = New System.Windows.Forms.CheckBox()
        Me.txtGastos = New System.Windows.Forms.TextBox()
        Me.txtImporte = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.pbr = New System.Windows.Forms.ProgressBar()
        Me.btnGenerarFichero = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtBIC = New System.Windows.Forms.TextBox()
        Me.GridRemesas = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.btnBuscar = New System.Windows.Forms.Button()
        Me.txtRemesa = New System.Windows.Forms.TextBox()
        Me.dtpFechaCargo = New System.Windows.Forms.DateTimePicker()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cmbCORE = New System.Windows.Forms.ComboBox()
        Me.imgInfo = New System.Windows.Forms.PictureBox()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkDatosFacturacion = New System.Windows.Forms.CheckBox()
        Me.C1Label1 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        CType(Me.GridRemesas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.AliceBlue
        Me.Label25.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label25.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label25.Location = New System.Drawing.Point(10, 42)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(536, 26)
        Me.Label25.TabIndex = 149
        Me.Label25.Text = "Creación DISCO para BANCO Norma SEPA 19.14 CORE"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir, Me.Generar})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(585, 39)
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
        Me.Label5.Location = New System.Drawing.Point(33, 197)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(123, 14)
        Me.Label5.TabIndex = 158
        Me.Label5.Text = "Código de la Remesa"
        '
        'txtSituacion
        '
        Me.txtSituacion.BackColor = System.Drawing.Color.White
        Me.txtSituacion.Location = New System.Drawing.Point(393, 194)
        Me.txtSituacion.Name = "txtSituacion"
        Me.txtSituacion.ReadOnly = True
        Me.txtSituacion.Size = New System.Drawing.Size(116, 20)
        Me.txtSituacion.TabIndex = 161
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(330, 197)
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
        Me.txtIBAN.Size = New System.Drawing.Size(170, 20)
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
        Me.txtIMPRecibos.Location = New System.Drawing.Point(227, 406)
        Me.txtIMPRecibos.Name = "txtIMPRecibos"
        Me.txtIMPRecibos.ReadOnly = True
        Me.txtIMPRecibos.Size = New System.Drawing.Size(77, 20)
        Me.txtIMPRecibos.TabIndex = 173
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(33, 409)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(164, 14)
        Me.Label10.TabIndex = 172
        Me.Label10.Text = "Importe Total de los Recibos"
        '
        'txtNRecibos
        '
        Me.txtNRecibos.BackColor = System.Drawing.Color.White
        Me.txtNRecibos.Location = New System.Drawing.Point(227, 380)
        Me.txtNRecibos.Name = "txtNRecibos"
        Me.txtNRecibos.ReadOnly = True
        Me.txtNRecibos.Size = New System.Drawing.Size(68, 20)
        Me.txtNRecibos.TabIndex = 171
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(33, 383)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(188, 14)
        Me.Label11.TabIndex = 170
        Me.Label11.Text = "Número de recibos en la remesa"
        '
        'chkGastos
        '
        Me.chkGastos.AutoSize = True
        Me.chkGastos.Location = New System.Drawing.Point(38, 436)
        Me.chkGastos.Name = "chkGastos"
        Me.chkGastos.Size = New System.Drawing.Size(159, 18)
        Me.chkGastos.TabIndex = 174
        Me.chkGastos.Text = "Incluir Gastos Impagado"
        Me.chkGastos.UseVisualStyleBackColor = True
        '
        'txtGastos
        '
        Me.txtGastos.Location = New System.Drawing.Point(227, 434)
        Me.txtGastos.Name = "txtGastos"
        Me.txtGastos.Size = New System.Drawing.Size(47, 20)
        Me.txtGastos.TabIndex = 176
        Me.txtGastos.Visible = False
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
        Me.pbr.Location = New System.Drawing.Point(8, 477)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(565, 10)
        Me.pbr.TabIndex = 179
        Me.pbr.Visible = False
        '
        'btnGenerarFichero
        '
        Me.btnGenerarFichero.Location = New System.Drawing.Point(367, 436)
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
        Me.GridRemesas.Location = New System.Drawing.Point(227, 215)
        Me.GridRemesas.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridRemesas.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridRemesas.Name = "GridRemesas"
        Me.GridRemesas.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridRemesas.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridRemesas.PreviewInfo.ZoomFactor = 75.0R
        Me.GridRemesas.PrintInfo.PageSettings = CType(resources.GetObject("GridRemesas.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridRemesas.PropBag = resources.GetString("GridRemesas.PropBag")
        Me.GridRemesas.RecordSelectors = False
        Me.GridRemesas.Size = New System.Drawing.Size(213, 91)
        Me.GridRemesas.TabIndex = 183
        Me.GridRemesas.Text = "C1TrueDBGrid1"
        Me.GridRemesas.Visible = False
        '
        'btnBuscar
        '
        Me.btnBuscar.Image = CType(resources.GetObject("btnBuscar.Image"), System.Drawing.Image)
        Me.btnBuscar.Location = New System.Drawing.Point(274, 193)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(24, 24)
        Me.btnBuscar.TabIndex = 184
        Me.btnBuscar.UseVisualStyleBackColor = True
        '
        'txtRemesa
        '
        Me.txtRemesa.BackColor = System.Drawing.Color.White
        Me.txtRemesa.Location = New System.Drawing.Point(227, 194)
        Me.txtRemesa.Name = "txtRemesa"
        Me.txtRemesa.Size = New System.Drawing.Size(47, 20)
        Me.txtRemesa.TabIndex = 185
        '
        'dtpFechaCargo
        '
        Me.dtpFechaCargo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaCargo.Location = New System.Drawing.Point(227, 140)
        Me.dtpFechaCargo.Name = "dtpFechaCargo"
        Me.dtpFechaCargo.Size = New System.Drawing.Size(80, 20)
        Me.dtpFechaCargo.TabIndex = 186
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(33, 226)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(58, 14)
        Me.Label15.TabIndex = 187
        Me.Label15.Text = "Esquema"
        '
        'cmbCORE
        '
        Me.cmbCORE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCORE.FormattingEnabled = True
        Me.cmbCORE.Items.AddRange(New Object() {"CORE", "COR1"})
        Me.cmbCORE.Location = New System.Drawing.Point(227, 221)
        Me.cmbCORE.Name = "cmbCORE"
        Me.cmbCORE.Size = New System.Drawing.Size(58, 22)
        Me.cmbCORE.TabIndex = 188
        '
        'imgInfo
        '
        Me.imgInfo.Image = CType(resources.GetObject("imgInfo.Image"), System.Drawing.Image)
        Me.imgInfo.Location = New System.Drawing.Point(288, 224)
        Me.imgInfo.Name = "imgInfo"
        Me.imgInfo.Size = New System.Drawing.Size(16, 16)
        Me.imgInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.imgInfo.TabIndex = 189
        Me.imgInfo.TabStop = False
        '
        'pnlInfo
        '
        Me.pnlInfo.BackColor = System.Drawing.Color.White
        Me.pnlInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlInfo.Controls.Add(Me.Label22)
        Me.pnlInfo.Controls.Add(Me.Label16)
        Me.pnlInfo.Controls.Add(Me.Label17)
        Me.pnlInfo.Controls.Add(Me.Label20)
        Me.pnlInfo.Controls.Add(Me.Label19)
        Me.pnlInfo.Controls.Add(Me.Label18)
        Me.pnlInfo.Controls.Add(Me.C1Label1)
        Me.pnlInfo.Location = New System.Drawing.Point(227, 241)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(353, 127)
        Me.pnlInfo.TabIndex = 191
        Me.pnlInfo.Visible = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(71, 19)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(0, 14)
        Me.Label22.TabIndex = 192
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.Gold
        Me.Label16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(264, 10)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(39, 15)
        Me.Label16.TabIndex = 188
        Me.Label16.Text = "COR1"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Gold
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(142, 10)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(39, 15)
        Me.Label17.TabIndex = 189
        Me.Label17.Text = "CORE"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(228, 33)
        Me.Label20.Name = "Label20"
        Me.Label20.Padding = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label20.Size = New System.Drawing.Size(118, 88)
        Me.Label20.TabIndex = 192
        Me.Label20.Text = "Todas las Operaciones (primeras, únicas, recurrentes y últimas): 1 día hábil" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(97, 33)
        Me.Label19.Name = "Label19"
        Me.Label19.Padding = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label19.Size = New System.Drawing.Size(126, 88)
        Me.Label19.TabIndex = 191
        Me.Label19.Text = "Operación primera o única: 7 días hábiles mínimo. Operación recurrente o última: " &
    "4 días habiles mínimo." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(4, 33)
        Me.Label18.Name = "Label18"
        Me.Label18.Padding = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.Label18.Size = New System.Drawing.Size(88, 88)
        Me.Label18.TabIndex = 190
        Me.Label18.Text = "Plazos de Presentación antes de la fecha de vencimiento del adeudo"
        '
        'chkDatosFacturacion
        '
        Me.chkDatosFacturacion.AutoSize = True
        Me.chkDatosFacturacion.Location = New System.Drawing.Point(367, 406)
        Me.chkDatosFacturacion.Name = "chkDatosFacturacion"
        Me.chkDatosFacturacion.Size = New System.Drawing.Size(168, 18)
        Me.chkDatosFacturacion.TabIndex = 192
        Me.chkDatosFacturacion.Text = "Nombre datos facturación"
        Me.chkDatosFacturacion.UseVisualStyleBackColor = True
        '
        'C1Label1
        '
        Me.C1Label1.BackColor = System.Drawing.Color.Gold
        Me.C1Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.C1Label1.Location = New System.Drawing.Point(7, 4)
        Me.C1Label1.Name = "C1Label1"
        Me.C1Label1.Size = New System.Drawing.Size(338, 26)
        Me.C1Label1.TabIndex = 193
        '
        'frmDiscoBanco
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(585, 495)
        Me.Controls.Add(Me.GridRemesas)
        Me.Controls.Add(Me.pnlInfo)
        Me.Controls.Add(Me.chkDatosFacturacion)
        Me.Controls.Add(Me.imgInfo)
        Me.Controls.Add(Me.cmbCORE)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.dtpFechaCargo)
        Me.Controls.Add(Me.txtRemesa)
        Me.Controls.Add(Me.btnBuscar)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtBIC)
        Me.Controls.Add(Me.btnGenerarFichero)
        Me.Controls.Add(Me.pbr)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtImporte)
        Me.Controls.Add(Me.txtGastos)
        Me.Controls.Add(Me.chkGastos)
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
        Me.MinimumSize = New System.Drawing.Size(601, 533)
        Me.Name = "frmDiscoBanco"
        Me.Text = "Creación DISCO para BANCO Norma SEPA 19.14 CORE"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.GridRemesas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label25 As Label
    Friend WithEvents ToolBar As ToolStrip
    Friend WithEvents Salir As ToolStripButton
    Friend WithEvents Label1 As Label
    Friend WithEvents txtCodigoPresentador As TextBox
    Friend WithEvents txtFechaConfeccionSoporte As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtNombrePresentador As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtSituacion As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtEntidad As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtOficina As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents txtIBAN As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtNombreOficina As TextBox
    Friend WithEvents txtNombreEntidad As TextBox
    Friend WithEvents txtIMPRecibos As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents txtNRecibos As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents chkGastos As CheckBox
    Friend WithEvents txtGastos As TextBox
    Friend WithEvents txtImporte As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Generar As ToolStripButton
    Friend WithEvents pbr As ProgressBar
    Friend WithEvents btnGenerarFichero As Button
    Friend WithEvents Label14 As Label
    Friend WithEvents txtBIC As TextBox
    Friend WithEvents GridRemesas As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnBuscar As Button
    Friend WithEvents txtRemesa As TextBox
    Friend WithEvents dtpFechaCargo As DateTimePicker
    Friend WithEvents Label15 As Label
    Friend WithEvents cmbCORE As ComboBox
    Friend WithEvents imgInfo As PictureBox
    Friend WithEvents pnlInfo As Panel
    Friend WithEvents Label16 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents chkDatosFacturacion As CheckBox
    Friend WithEvents C1Label1 As Label
End Class
