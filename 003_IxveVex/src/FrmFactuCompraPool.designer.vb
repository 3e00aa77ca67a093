Partial Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFactuCompraPool))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Primero = New System.Windows.Forms.ToolStripButton()
        Me.Anterior = New System.Windows.Forms.ToolStripButton()
        Me.Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Nuevo = New System.Windows.Forms.ToolStripButton()
        Me.Modificar = New System.Windows.Forms.ToolStripButton()
        Me.Eliminar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Guardar = New System.Windows.Forms.ToolStripButton()
        Me.Cancelar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Importar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnNumFac = New System.Windows.Forms.Button()
        Me.BtnSerie = New System.Windows.Forms.Button()
        Me.ComboTipoFac = New System.Windows.Forms.ComboBox()
        Me.TxtPerMes = New System.Windows.Forms.TextBox()
        Me.TxtProceso = New System.Windows.Forms.TextBox()
        Me.TxtPerAño = New System.Windows.Forms.TextBox()
        Me.TxtHasta = New System.Windows.Forms.TextBox()
        Me.TxtDesde = New System.Windows.Forms.TextBox()
        Me.TxtFechaFac = New System.Windows.Forms.TextBox()
        Me.TxtFactura = New System.Windows.Forms.TextBox()
        Me.TxtSerie = New System.Windows.Forms.TextBox()
        Me.ComboTipo = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DTPFechaFac = New System.Windows.Forms.DateTimePicker()
        Me.DTPDesde = New System.Windows.Forms.DateTimePicker()
        Me.DTPHasta = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtDcIBAN = New System.Windows.Forms.TextBox()
        Me.txtPaisIBAN = New System.Windows.Forms.TextBox()
        Me.rbFoto = New System.Windows.Forms.RadioButton()
        Me.rbElectrica = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbAbonos = New System.Windows.Forms.RadioButton()
        Me.rbCargo = New System.Windows.Forms.RadioButton()
        Me.TxtCuenta4 = New System.Windows.Forms.TextBox()
        Me.TxtCuenta3 = New System.Windows.Forms.TextBox()
        Me.TxtCuenta2 = New System.Windows.Forms.TextBox()
        Me.BtnRecibo = New System.Windows.Forms.Button()
        Me.BtnNomPago2 = New System.Windows.Forms.Button()
        Me.BtnNomPago1 = New System.Windows.Forms.Button()
        Me.BtnCodPago = New System.Windows.Forms.Button()
        Me.TxtVto = New System.Windows.Forms.TextBox()
        Me.DTPVto = New System.Windows.Forms.DateTimePicker()
        Me.TxtRecibo = New System.Windows.Forms.TextBox()
        Me.TxtNomPago = New System.Windows.Forms.TextBox()
        Me.TxtCuenta1 = New System.Windows.Forms.TextBox()
        Me.TxtCodPago = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GridConceptos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.TxtCodProv = New System.Windows.Forms.TextBox()
        Me.TxtNomProv = New System.Windows.Forms.TextBox()
        Me.BtnCodProv = New System.Windows.Forms.Button()
        Me.Btn = New System.Windows.Forms.Button()
        Me.BtnNomProv2 = New System.Windows.Forms.Button()
        Me.GridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtCuotaIE = New System.Windows.Forms.TextBox()
        Me.txtPorcentajeIE = New System.Windows.Forms.TextBox()
        Me.txtBaseIE = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.chkISP3 = New System.Windows.Forms.CheckBox()
        Me.chkISP2 = New System.Windows.Forms.CheckBox()
        Me.chkISP1 = New System.Windows.Forms.CheckBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtImporteIVA3 = New System.Windows.Forms.TextBox()
        Me.txtImporteIVA2 = New System.Windows.Forms.TextBox()
        Me.txtImporteIVA1 = New System.Windows.Forms.TextBox()
        Me.txtImporte3 = New System.Windows.Forms.TextBox()
        Me.txtImporte2 = New System.Windows.Forms.TextBox()
        Me.txtImporte1 = New System.Windows.Forms.TextBox()
        Me.txtIVA3 = New System.Windows.Forms.TextBox()
        Me.txtIVA2 = New System.Windows.Forms.TextBox()
        Me.txtIVA1 = New System.Windows.Forms.TextBox()
        Me.txtBase3 = New System.Windows.Forms.TextBox()
        Me.txtBase2 = New System.Windows.Forms.TextBox()
        Me.txtBase1 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.chkIE3 = New System.Windows.Forms.CheckBox()
        Me.chkIE2 = New System.Windows.Forms.CheckBox()
        Me.chkIE1 = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtTotalFactura = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.PanelImportacion = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmbAñoOMIE = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.cmbProveedor = New System.Windows.Forms.ComboBox()
        Me.lbFicherosLocales = New System.Windows.Forms.ListBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.pbrImportacion = New System.Windows.Forms.ProgressBar()
        Me.btnCancelarImportacion = New System.Windows.Forms.Button()
        Me.btnOkImportacion = New System.Windows.Forms.Button()
        Me.Examinar = New System.Windows.Forms.Button()
        Me.txtRuta = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Examinador = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.txtEV = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtEC = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtLiquidador = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.GridConceptos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.PanelImportacion.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator1, Me.Nuevo, Me.Modificar, Me.Eliminar, Me.ToolStripSeparator2, Me.Guardar, Me.Cancelar, Me.ToolStripSeparator3, Me.Salir, Me.Importar, Me.ToolStripSeparator5, Me.Imprimir, Me.ToolStripSeparator4})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(965, 39)
        Me.ToolBar.TabIndex = 4
        Me.ToolBar.Text = "ToolStrip1"
        '
        'Primero
        '
        Me.Primero.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Primero.Image = CType(resources.GetObject("Primero.Image"), System.Drawing.Image)
        Me.Primero.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Primero.Name = "Primero"
        Me.Primero.Size = New System.Drawing.Size(36, 36)
        Me.Primero.Text = "Primero"
        Me.Primero.ToolTipText = "Primer Registro"
        '
        'Anterior
        '
        Me.Anterior.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Anterior.Image = CType(resources.GetObject("Anterior.Image"), System.Drawing.Image)
        Me.Anterior.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Anterior.Name = "Anterior"
        Me.Anterior.Size = New System.Drawing.Size(36, 36)
        Me.Anterior.Text = "Anterior"
        Me.Anterior.ToolTipText = "Anterior Registro"
        '
        'Siguiente
        '
        Me.Siguiente.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Siguiente.Image = CType(resources.GetObject("Siguiente.Image"), System.Drawing.Image)
        Me.Siguiente.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Siguiente.Name = "Siguiente"
        Me.Siguiente.Size = New System.Drawing.Size(36, 36)
        Me.Siguiente.Text = "Siguiente"
        Me.Siguiente.ToolTipText = "Siguiente Registro"
        '
        'Ultimo
        '
        Me.Ultimo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Ultimo.Image = CType(resources.GetObject("Ultimo.Image"), System.Drawing.Image)
        Me.Ultimo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Ultimo.Name = "Ultimo"
        Me.Ultimo.Size = New System.Drawing.Size(36, 36)
        Me.Ultimo.Text = "ToolStripButton4"
        Me.Ultimo.ToolTipText = "Ultimo Registro"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'Nuevo
        '
        Me.Nuevo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Nuevo.Image = CType(resources.GetObject("Nuevo.Image"), System.Drawing.Image)
        Me.Nuevo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Nuevo.Name = "Nuevo"
        Me.Nuevo.Size = New System.Drawing.Size(36, 36)
        Me.Nuevo.Text = "Nuevo"
        '
        'Modificar
        '
        Me.Modificar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Modificar.Image = CType(resources.GetObject("Modificar.Image"), System.Drawing.Image)
        Me.Modificar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Modificar.Name = "Modificar"
        Me.Modificar.Size = New System.Drawing.Size(36, 36)
        Me.Modificar.Text = "Modificar"
        '
        'Eliminar
        '
        Me.Eliminar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Eliminar.Image = CType(resources.GetObject("Eliminar.Image"), System.Drawing.Image)
        Me.Eliminar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Eliminar.Name = "Eliminar"
        Me.Eliminar.Size = New System.Drawing.Size(36, 36)
        Me.Eliminar.Text = "Eliminar"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'Guardar
        '
        Me.Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Guardar.Enabled = False
        Me.Guardar.Image = CType(resources.GetObject("Guardar.Image"), System.Drawing.Image)
        Me.Guardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(36, 36)
        Me.Guardar.Text = "Guardar"
        '
        'Cancelar
        '
        Me.Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Cancelar.Enabled = False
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
        'Importar
        '
        Me.Importar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Importar.Image = CType(resources.GetObject("Importar.Image"), System.Drawing.Image)
        Me.Importar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Importar.Name = "Importar"
        Me.Importar.Size = New System.Drawing.Size(36, 36)
        Me.Importar.Text = "Importar"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 39)
        '
        'Imprimir
        '
        Me.Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Imprimir.Image = CType(resources.GetObject("Imprimir.Image"), System.Drawing.Image)
        Me.Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Imprimir.Name = "Imprimir"
        Me.Imprimir.Size = New System.Drawing.Size(36, 36)
        Me.Imprimir.Text = "Imprimir"
        Me.Imprimir.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
        Me.ToolStripSeparator4.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 14)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Proveedor"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtLiquidador)
        Me.GroupBox1.Controls.Add(Me.Label32)
        Me.GroupBox1.Controls.Add(Me.BtnNumFac)
        Me.GroupBox1.Controls.Add(Me.BtnSerie)
        Me.GroupBox1.Controls.Add(Me.ComboTipoFac)
        Me.GroupBox1.Controls.Add(Me.TxtPerMes)
        Me.GroupBox1.Controls.Add(Me.TxtProceso)
        Me.GroupBox1.Controls.Add(Me.TxtPerAño)
        Me.GroupBox1.Controls.Add(Me.TxtHasta)
        Me.GroupBox1.Controls.Add(Me.TxtDesde)
        Me.GroupBox1.Controls.Add(Me.TxtFechaFac)
        Me.GroupBox1.Controls.Add(Me.TxtFactura)
        Me.GroupBox1.Controls.Add(Me.TxtSerie)
        Me.GroupBox1.Controls.Add(Me.ComboTipo)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.DTPFechaFac)
        Me.GroupBox1.Controls.Add(Me.DTPDesde)
        Me.GroupBox1.Controls.Add(Me.DTPHasta)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(14, 123)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(317, 247)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Datos Generales"
        '
        'BtnNumFac
        '
        Me.BtnNumFac.Image = CType(resources.GetObject("BtnNumFac.Image"), System.Drawing.Image)
        Me.BtnNumFac.Location = New System.Drawing.Point(281, 71)
        Me.BtnNumFac.Name = "BtnNumFac"
        Me.BtnNumFac.Size = New System.Drawing.Size(22, 22)
        Me.BtnNumFac.TabIndex = 51
        Me.BtnNumFac.UseVisualStyleBackColor = True
        '
        'BtnSerie
        '
        Me.BtnSerie.Image = CType(resources.GetObject("BtnSerie.Image"), System.Drawing.Image)
        Me.BtnSerie.Location = New System.Drawing.Point(281, 47)
        Me.BtnSerie.Name = "BtnSerie"
        Me.BtnSerie.Size = New System.Drawing.Size(22, 22)
        Me.BtnSerie.TabIndex = 50
        Me.BtnSerie.UseVisualStyleBackColor = True
        '
        'ComboTipoFac
        '
        Me.ComboTipoFac.DisplayMember = "Compra"
        Me.ComboTipoFac.Enabled = False
        Me.ComboTipoFac.FormattingEnabled = True
        Me.ComboTipoFac.Items.AddRange(New Object() {"Original", "Sustitutiva", "Complementaria"})
        Me.ComboTipoFac.Location = New System.Drawing.Point(133, 219)
        Me.ComboTipoFac.Name = "ComboTipoFac"
        Me.ComboTipoFac.Size = New System.Drawing.Size(148, 22)
        Me.ComboTipoFac.TabIndex = 9
        '
        'TxtPerMes
        '
        Me.TxtPerMes.Location = New System.Drawing.Point(184, 168)
        Me.TxtPerMes.MaxLength = 2
        Me.TxtPerMes.Name = "TxtPerMes"
        Me.TxtPerMes.ReadOnly = True
        Me.TxtPerMes.Size = New System.Drawing.Size(40, 20)
        Me.TxtPerMes.TabIndex = 7
        Me.TxtPerMes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtProceso
        '
        Me.TxtProceso.Location = New System.Drawing.Point(133, 192)
        Me.TxtProceso.MaxLength = 4
        Me.TxtProceso.Name = "TxtProceso"
        Me.TxtProceso.ReadOnly = True
        Me.TxtProceso.Size = New System.Drawing.Size(67, 20)
        Me.TxtProceso.TabIndex = 8
        '
        'TxtPerAño
        '
        Me.TxtPerAño.Location = New System.Drawing.Point(133, 168)
        Me.TxtPerAño.MaxLength = 4
        Me.TxtPerAño.Name = "TxtPerAño"
        Me.TxtPerAño.ReadOnly = True
        Me.TxtPerAño.Size = New System.Drawing.Size(45, 20)
        Me.TxtPerAño.TabIndex = 6
        Me.TxtPerAño.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtHasta
        '
        Me.TxtHasta.Location = New System.Drawing.Point(132, 144)
        Me.TxtHasta.MaxLength = 10
        Me.TxtHasta.Name = "TxtHasta"
        Me.TxtHasta.ReadOnly = True
        Me.TxtHasta.Size = New System.Drawing.Size(65, 20)
        Me.TxtHasta.TabIndex = 5
        Me.TxtHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtDesde
        '
        Me.TxtDesde.Location = New System.Drawing.Point(132, 120)
        Me.TxtDesde.MaxLength = 10
        Me.TxtDesde.Name = "TxtDesde"
        Me.TxtDesde.ReadOnly = True
        Me.TxtDesde.Size = New System.Drawing.Size(65, 20)
        Me.TxtDesde.TabIndex = 4
        Me.TxtDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtFechaFac
        '
        Me.TxtFechaFac.Location = New System.Drawing.Point(132, 96)
        Me.TxtFechaFac.MaxLength = 10
        Me.TxtFechaFac.Name = "TxtFechaFac"
        Me.TxtFechaFac.ReadOnly = True
        Me.TxtFechaFac.Size = New System.Drawing.Size(65, 20)
        Me.TxtFechaFac.TabIndex = 3
        Me.TxtFechaFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtFactura
        '
        Me.TxtFactura.Location = New System.Drawing.Point(133, 72)
        Me.TxtFactura.MaxLength = 20
        Me.TxtFactura.Name = "TxtFactura"
        Me.TxtFactura.Size = New System.Drawing.Size(148, 20)
        Me.TxtFactura.TabIndex = 2
        '
        'TxtSerie
        '
        Me.TxtSerie.Location = New System.Drawing.Point(133, 48)
        Me.TxtSerie.MaxLength = 20
        Me.TxtSerie.Name = "TxtSerie"
        Me.TxtSerie.Size = New System.Drawing.Size(148, 20)
        Me.TxtSerie.TabIndex = 1
        '
        'ComboTipo
        '
        Me.ComboTipo.DisplayMember = "Compra"
        Me.ComboTipo.Enabled = False
        Me.ComboTipo.FormattingEnabled = True
        Me.ComboTipo.Items.AddRange(New Object() {"Compra Energía", "Liquidación", "Fotovoltaicas"})
        Me.ComboTipo.Location = New System.Drawing.Point(133, 22)
        Me.ComboTipo.Name = "ComboTipo"
        Me.ComboTipo.Size = New System.Drawing.Size(148, 22)
        Me.ComboTipo.TabIndex = 0
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(11, 217)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(74, 14)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Tipo Factura"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(11, 193)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 14)
        Me.Label9.TabIndex = 33
        Me.Label9.Text = "Proceso"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(11, 169)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 14)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "Periodo"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(11, 145)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 14)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Hasta Fecha"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(11, 121)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 14)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Desde Fecha"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(11, 97)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 14)
        Me.Label5.TabIndex = 29
        Me.Label5.Text = "Fecha Factura"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(11, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 14)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Número Factura"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(11, 49)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 14)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Serie"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(11, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(117, 14)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Compra/Liquidación"
        '
        'DTPFechaFac
        '
        Me.DTPFechaFac.Enabled = False
        Me.DTPFechaFac.Location = New System.Drawing.Point(132, 96)
        Me.DTPFechaFac.Name = "DTPFechaFac"
        Me.DTPFechaFac.Size = New System.Drawing.Size(83, 20)
        Me.DTPFechaFac.TabIndex = 44
        '
        'DTPDesde
        '
        Me.DTPDesde.Enabled = False
        Me.DTPDesde.Location = New System.Drawing.Point(132, 120)
        Me.DTPDesde.Name = "DTPDesde"
        Me.DTPDesde.Size = New System.Drawing.Size(83, 20)
        Me.DTPDesde.TabIndex = 45
        '
        'DTPHasta
        '
        Me.DTPHasta.Enabled = False
        Me.DTPHasta.Location = New System.Drawing.Point(132, 144)
        Me.DTPHasta.Name = "DTPHasta"
        Me.DTPHasta.Size = New System.Drawing.Size(83, 20)
        Me.DTPHasta.TabIndex = 46
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtDcIBAN)
        Me.GroupBox3.Controls.Add(Me.txtPaisIBAN)
        Me.GroupBox3.Controls.Add(Me.rbFoto)
        Me.GroupBox3.Controls.Add(Me.rbElectrica)
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.TxtCuenta4)
        Me.GroupBox3.Controls.Add(Me.TxtCuenta3)
        Me.GroupBox3.Controls.Add(Me.TxtCuenta2)
        Me.GroupBox3.Controls.Add(Me.BtnRecibo)
        Me.GroupBox3.Controls.Add(Me.BtnNomPago2)
        Me.GroupBox3.Controls.Add(Me.BtnNomPago1)
        Me.GroupBox3.Controls.Add(Me.BtnCodPago)
        Me.GroupBox3.Controls.Add(Me.TxtVto)
        Me.GroupBox3.Controls.Add(Me.DTPVto)
        Me.GroupBox3.Controls.Add(Me.TxtRecibo)
        Me.GroupBox3.Controls.Add(Me.TxtNomPago)
        Me.GroupBox3.Controls.Add(Me.TxtCuenta1)
        Me.GroupBox3.Controls.Add(Me.TxtCodPago)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(340, 123)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(608, 124)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Datos Bancarios"
        '
        'txtDcIBAN
        '
        Me.txtDcIBAN.Location = New System.Drawing.Point(169, 48)
        Me.txtDcIBAN.MaxLength = 5
        Me.txtDcIBAN.Name = "txtDcIBAN"
        Me.txtDcIBAN.ReadOnly = True
        Me.txtDcIBAN.Size = New System.Drawing.Size(21, 20)
        Me.txtDcIBAN.TabIndex = 58
        Me.txtDcIBAN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPaisIBAN
        '
        Me.txtPaisIBAN.Location = New System.Drawing.Point(143, 48)
        Me.txtPaisIBAN.MaxLength = 2
        Me.txtPaisIBAN.Name = "txtPaisIBAN"
        Me.txtPaisIBAN.ReadOnly = True
        Me.txtPaisIBAN.Size = New System.Drawing.Size(25, 20)
        Me.txtPaisIBAN.TabIndex = 57
        '
        'rbFoto
        '
        Me.rbFoto.AutoSize = True
        Me.rbFoto.Enabled = False
        Me.rbFoto.ForeColor = System.Drawing.Color.Black
        Me.rbFoto.Location = New System.Drawing.Point(134, 99)
        Me.rbFoto.Name = "rbFoto"
        Me.rbFoto.Size = New System.Drawing.Size(97, 18)
        Me.rbFoto.TabIndex = 1
        Me.rbFoto.Text = "Fotovoltaicas"
        Me.rbFoto.UseVisualStyleBackColor = True
        '
        'rbElectrica
        '
        Me.rbElectrica.AutoSize = True
        Me.rbElectrica.Checked = True
        Me.rbElectrica.Enabled = False
        Me.rbElectrica.ForeColor = System.Drawing.Color.Black
        Me.rbElectrica.Location = New System.Drawing.Point(14, 99)
        Me.rbElectrica.Name = "rbElectrica"
        Me.rbElectrica.Size = New System.Drawing.Size(115, 18)
        Me.rbElectrica.TabIndex = 0
        Me.rbElectrica.TabStop = True
        Me.rbElectrica.Text = "Energía Eléctrica"
        Me.rbElectrica.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbAbonos)
        Me.GroupBox5.Controls.Add(Me.rbCargo)
        Me.GroupBox5.Location = New System.Drawing.Point(441, 47)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(158, 64)
        Me.GroupBox5.TabIndex = 56
        Me.GroupBox5.TabStop = False
        '
        'rbAbonos
        '
        Me.rbAbonos.AutoSize = True
        Me.rbAbonos.Enabled = False
        Me.rbAbonos.ForeColor = System.Drawing.Color.Black
        Me.rbAbonos.Location = New System.Drawing.Point(9, 39)
        Me.rbAbonos.Name = "rbAbonos"
        Me.rbAbonos.Size = New System.Drawing.Size(113, 18)
        Me.rbAbonos.TabIndex = 1
        Me.rbAbonos.Text = "Facturas Ventas"
        Me.rbAbonos.UseVisualStyleBackColor = True
        '
        'rbCargo
        '
        Me.rbCargo.AutoSize = True
        Me.rbCargo.Checked = True
        Me.rbCargo.Enabled = False
        Me.rbCargo.ForeColor = System.Drawing.Color.Black
        Me.rbCargo.Location = New System.Drawing.Point(9, 15)
        Me.rbCargo.Name = "rbCargo"
        Me.rbCargo.Size = New System.Drawing.Size(119, 18)
        Me.rbCargo.TabIndex = 0
        Me.rbCargo.TabStop = True
        Me.rbCargo.Text = "Facturas Compra"
        Me.rbCargo.UseVisualStyleBackColor = True
        '
        'TxtCuenta4
        '
        Me.TxtCuenta4.Location = New System.Drawing.Point(345, 48)
        Me.TxtCuenta4.MaxLength = 10
        Me.TxtCuenta4.Name = "TxtCuenta4"
        Me.TxtCuenta4.ReadOnly = True
        Me.TxtCuenta4.Size = New System.Drawing.Size(79, 20)
        Me.TxtCuenta4.TabIndex = 5
        Me.TxtCuenta4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtCuenta3
        '
        Me.TxtCuenta3.Location = New System.Drawing.Point(308, 48)
        Me.TxtCuenta3.MaxLength = 5
        Me.TxtCuenta3.Name = "TxtCuenta3"
        Me.TxtCuenta3.ReadOnly = True
        Me.TxtCuenta3.Size = New System.Drawing.Size(35, 20)
        Me.TxtCuenta3.TabIndex = 4
        Me.TxtCuenta3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtCuenta2
        '
        Me.TxtCuenta2.Location = New System.Drawing.Point(250, 48)
        Me.TxtCuenta2.MaxLength = 4
        Me.TxtCuenta2.Name = "TxtCuenta2"
        Me.TxtCuenta2.ReadOnly = True
        Me.TxtCuenta2.Size = New System.Drawing.Size(56, 20)
        Me.TxtCuenta2.TabIndex = 3
        Me.TxtCuenta2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BtnRecibo
        '
        Me.BtnRecibo.Enabled = False
        Me.BtnRecibo.Image = CType(resources.GetObject("BtnRecibo.Image"), System.Drawing.Image)
        Me.BtnRecibo.Location = New System.Drawing.Point(210, 71)
        Me.BtnRecibo.Name = "BtnRecibo"
        Me.BtnRecibo.Size = New System.Drawing.Size(22, 22)
        Me.BtnRecibo.TabIndex = 55
        Me.BtnRecibo.UseVisualStyleBackColor = True
        '
        'BtnNomPago2
        '
        Me.BtnNomPago2.Enabled = False
        Me.BtnNomPago2.Image = CType(resources.GetObject("BtnNomPago2.Image"), System.Drawing.Image)
        Me.BtnNomPago2.Location = New System.Drawing.Point(566, 24)
        Me.BtnNomPago2.Name = "BtnNomPago2"
        Me.BtnNomPago2.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomPago2.TabIndex = 51
        Me.BtnNomPago2.UseVisualStyleBackColor = True
        '
        'BtnNomPago1
        '
        Me.BtnNomPago1.Enabled = False
        Me.BtnNomPago1.Image = CType(resources.GetObject("BtnNomPago1.Image"), System.Drawing.Image)
        Me.BtnNomPago1.Location = New System.Drawing.Point(232, 24)
        Me.BtnNomPago1.Name = "BtnNomPago1"
        Me.BtnNomPago1.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomPago1.TabIndex = 50
        Me.BtnNomPago1.UseVisualStyleBackColor = True
        '
        'BtnCodPago
        '
        Me.BtnCodPago.Enabled = False
        Me.BtnCodPago.Image = CType(resources.GetObject("BtnCodPago.Image"), System.Drawing.Image)
        Me.BtnCodPago.Location = New System.Drawing.Point(210, 24)
        Me.BtnCodPago.Name = "BtnCodPago"
        Me.BtnCodPago.Size = New System.Drawing.Size(22, 22)
        Me.BtnCodPago.TabIndex = 49
        Me.BtnCodPago.UseVisualStyleBackColor = True
        '
        'TxtVto
        '
        Me.TxtVto.Location = New System.Drawing.Point(352, 71)
        Me.TxtVto.MaxLength = 10
        Me.TxtVto.Name = "TxtVto"
        Me.TxtVto.ReadOnly = True
        Me.TxtVto.Size = New System.Drawing.Size(65, 20)
        Me.TxtVto.TabIndex = 7
        Me.TxtVto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DTPVto
        '
        Me.DTPVto.Enabled = False
        Me.DTPVto.Location = New System.Drawing.Point(352, 72)
        Me.DTPVto.Name = "DTPVto"
        Me.DTPVto.Size = New System.Drawing.Size(80, 20)
        Me.DTPVto.TabIndex = 5
        '
        'TxtRecibo
        '
        Me.TxtRecibo.Location = New System.Drawing.Point(143, 72)
        Me.TxtRecibo.MaxLength = 0
        Me.TxtRecibo.Name = "TxtRecibo"
        Me.TxtRecibo.ReadOnly = True
        Me.TxtRecibo.Size = New System.Drawing.Size(67, 20)
        Me.TxtRecibo.TabIndex = 6
        Me.TxtRecibo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtNomPago
        '
        Me.TxtNomPago.Location = New System.Drawing.Point(254, 26)
        Me.TxtNomPago.MaxLength = 0
        Me.TxtNomPago.Name = "TxtNomPago"
        Me.TxtNomPago.ReadOnly = True
        Me.TxtNomPago.Size = New System.Drawing.Size(310, 20)
        Me.TxtNomPago.TabIndex = 1
        '
        'TxtCuenta1
        '
        Me.TxtCuenta1.Location = New System.Drawing.Point(192, 48)
        Me.TxtCuenta1.MaxLength = 4
        Me.TxtCuenta1.Name = "TxtCuenta1"
        Me.TxtCuenta1.ReadOnly = True
        Me.TxtCuenta1.Size = New System.Drawing.Size(56, 20)
        Me.TxtCuenta1.TabIndex = 2
        Me.TxtCuenta1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtCodPago
        '
        Me.TxtCodPago.Location = New System.Drawing.Point(143, 25)
        Me.TxtCodPago.MaxLength = 0
        Me.TxtCodPago.Name = "TxtCodPago"
        Me.TxtCodPago.ReadOnly = True
        Me.TxtCodPago.Size = New System.Drawing.Size(67, 20)
        Me.TxtCodPago.TabIndex = 0
        Me.TxtCodPago.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(258, 73)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(76, 14)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Vencimiento"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(11, 73)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(44, 14)
        Me.Label14.TabIndex = 30
        Me.Label14.Text = "Recibo"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(11, 49)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(128, 14)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "Domiciliación Bancaria"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(11, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(89, 14)
        Me.Label12.TabIndex = 28
        Me.Label12.Text = "Forma de Pago"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.GridConceptos)
        Me.GroupBox4.Location = New System.Drawing.Point(14, 376)
        Me.GroupBox4.MaximumSize = New System.Drawing.Size(934, 419)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(934, 296)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        '
        'GridConceptos
        '
        Me.GridConceptos.AllowColMove = False
        Me.GridConceptos.AllowColSelect = False
        Me.GridConceptos.AllowDelete = True
        Me.GridConceptos.AlternatingRows = True
        Me.GridConceptos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.GridConceptos.EmptyRows = True
        Me.GridConceptos.ExtendRightColumn = True
        Me.GridConceptos.Images.Add(CType(resources.GetObject("GridConceptos.Images"), System.Drawing.Image))
        Me.GridConceptos.Location = New System.Drawing.Point(17, 18)
        Me.GridConceptos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.GridConceptos.MaximumSize = New System.Drawing.Size(900, 370)
        Me.GridConceptos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridConceptos.Name = "GridConceptos"
        Me.GridConceptos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridConceptos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridConceptos.PreviewInfo.ZoomFactor = 75.0R
        Me.GridConceptos.PrintInfo.PageSettings = CType(resources.GetObject("GridConceptos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridConceptos.PropBag = resources.GetString("GridConceptos.PropBag")
        Me.GridConceptos.RecordSelectors = False
        Me.GridConceptos.Size = New System.Drawing.Size(900, 260)
        Me.GridConceptos.TabIndex = 0
        Me.GridConceptos.Text = "C1TrueDBGrid1"
        '
        'TxtCodProv
        '
        Me.TxtCodProv.Location = New System.Drawing.Point(94, 88)
        Me.TxtCodProv.MaxLength = 0
        Me.TxtCodProv.Name = "TxtCodProv"
        Me.TxtCodProv.Size = New System.Drawing.Size(67, 20)
        Me.TxtCodProv.TabIndex = 1
        Me.TxtCodProv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtNomProv
        '
        Me.TxtNomProv.Location = New System.Drawing.Point(207, 88)
        Me.TxtNomProv.MaxLength = 0
        Me.TxtNomProv.Name = "TxtNomProv"
        Me.TxtNomProv.Size = New System.Drawing.Size(349, 20)
        Me.TxtNomProv.TabIndex = 2
        '
        'BtnCodProv
        '
        Me.BtnCodProv.Image = CType(resources.GetObject("BtnCodProv.Image"), System.Drawing.Image)
        Me.BtnCodProv.Location = New System.Drawing.Point(162, 87)
        Me.BtnCodProv.Name = "BtnCodProv"
        Me.BtnCodProv.Size = New System.Drawing.Size(22, 22)
        Me.BtnCodProv.TabIndex = 50
        Me.BtnCodProv.UseVisualStyleBackColor = True
        '
        'Btn
        '
        Me.Btn.Image = CType(resources.GetObject("Btn.Image"), System.Drawing.Image)
        Me.Btn.Location = New System.Drawing.Point(184, 87)
        Me.Btn.Name = "Btn"
        Me.Btn.Size = New System.Drawing.Size(22, 22)
        Me.Btn.TabIndex = 51
        Me.Btn.UseVisualStyleBackColor = True
        '
        'BtnNomProv2
        '
        Me.BtnNomProv2.Image = CType(resources.GetObject("BtnNomProv2.Image"), System.Drawing.Image)
        Me.BtnNomProv2.Location = New System.Drawing.Point(557, 87)
        Me.BtnNomProv2.Name = "BtnNomProv2"
        Me.BtnNomProv2.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomProv2.TabIndex = 52
        Me.BtnNomProv2.UseVisualStyleBackColor = True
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
        Me.GridBuscar.Location = New System.Drawing.Point(961, 370)
        Me.GridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridBuscar.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridBuscar.Name = "GridBuscar"
        Me.GridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscar.PropBag = resources.GetString("GridBuscar.PropBag")
        Me.GridBuscar.RecordSelectors = False
        Me.GridBuscar.Size = New System.Drawing.Size(248, 116)
        Me.GridBuscar.TabIndex = 59
        Me.GridBuscar.Text = "C1TrueDBGrid1"
        Me.GridBuscar.Visible = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.Color.AliceBlue
        Me.Label21.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label21.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label21.Location = New System.Drawing.Point(12, 50)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(440, 26)
        Me.Label21.TabIndex = 148
        Me.Label21.Text = "Facturas de Compras y Liquidaciones en Pool"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.txtCuotaIE)
        Me.GroupBox2.Controls.Add(Me.txtPorcentajeIE)
        Me.GroupBox2.Controls.Add(Me.txtBaseIE)
        Me.GroupBox2.Controls.Add(Me.Label31)
        Me.GroupBox2.Controls.Add(Me.chkISP3)
        Me.GroupBox2.Controls.Add(Me.chkISP2)
        Me.GroupBox2.Controls.Add(Me.chkISP1)
        Me.GroupBox2.Controls.Add(Me.Label27)
        Me.GroupBox2.Controls.Add(Me.Label23)
        Me.GroupBox2.Controls.Add(Me.txtImporteIVA3)
        Me.GroupBox2.Controls.Add(Me.txtImporteIVA2)
        Me.GroupBox2.Controls.Add(Me.txtImporteIVA1)
        Me.GroupBox2.Controls.Add(Me.txtImporte3)
        Me.GroupBox2.Controls.Add(Me.txtImporte2)
        Me.GroupBox2.Controls.Add(Me.txtImporte1)
        Me.GroupBox2.Controls.Add(Me.txtIVA3)
        Me.GroupBox2.Controls.Add(Me.txtIVA2)
        Me.GroupBox2.Controls.Add(Me.txtIVA1)
        Me.GroupBox2.Controls.Add(Me.txtBase3)
        Me.GroupBox2.Controls.Add(Me.txtBase2)
        Me.GroupBox2.Controls.Add(Me.txtBase1)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.ForeColor = System.Drawing.Color.DarkBlue
        Me.GroupBox2.Location = New System.Drawing.Point(340, 251)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(432, 119)
        Me.GroupBox2.TabIndex = 149
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Importes"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.ForeColor = System.Drawing.Color.Black
        Me.Label30.Location = New System.Drawing.Point(309, 91)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(39, 14)
        Me.Label30.TabIndex = 70
        Me.Label30.Text = "Cuota"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.ForeColor = System.Drawing.Color.Black
        Me.Label29.Location = New System.Drawing.Point(332, 67)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(16, 14)
        Me.Label29.TabIndex = 69
        Me.Label29.Text = "%"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.ForeColor = System.Drawing.Color.Black
        Me.Label28.Location = New System.Drawing.Point(314, 46)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(34, 14)
        Me.Label28.TabIndex = 68
        Me.Label28.Text = "Base"
        '
        'txtCuotaIE
        '
        Me.txtCuotaIE.BackColor = System.Drawing.Color.AliceBlue
        Me.txtCuotaIE.Location = New System.Drawing.Point(354, 88)
        Me.txtCuotaIE.Name = "txtCuotaIE"
        Me.txtCuotaIE.ReadOnly = True
        Me.txtCuotaIE.Size = New System.Drawing.Size(66, 20)
        Me.txtCuotaIE.TabIndex = 67
        Me.txtCuotaIE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtPorcentajeIE
        '
        Me.txtPorcentajeIE.BackColor = System.Drawing.Color.AliceBlue
        Me.txtPorcentajeIE.Location = New System.Drawing.Point(354, 65)
        Me.txtPorcentajeIE.Name = "txtPorcentajeIE"
        Me.txtPorcentajeIE.ReadOnly = True
        Me.txtPorcentajeIE.Size = New System.Drawing.Size(66, 20)
        Me.txtPorcentajeIE.TabIndex = 66
        Me.txtPorcentajeIE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBaseIE
        '
        Me.txtBaseIE.BackColor = System.Drawing.Color.AliceBlue
        Me.txtBaseIE.Location = New System.Drawing.Point(354, 42)
        Me.txtBaseIE.Name = "txtBaseIE"
        Me.txtBaseIE.ReadOnly = True
        Me.txtBaseIE.Size = New System.Drawing.Size(66, 20)
        Me.txtBaseIE.TabIndex = 65
        Me.txtBaseIE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.ForeColor = System.Drawing.Color.Black
        Me.Label31.Location = New System.Drawing.Point(376, 25)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(22, 14)
        Me.Label31.TabIndex = 64
        Me.Label31.Text = "I.E."
        '
        'chkISP3
        '
        Me.chkISP3.AutoSize = True
        Me.chkISP3.Enabled = False
        Me.chkISP3.Location = New System.Drawing.Point(292, 92)
        Me.chkISP3.Name = "chkISP3"
        Me.chkISP3.Size = New System.Drawing.Size(15, 14)
        Me.chkISP3.TabIndex = 53
        Me.chkISP3.UseVisualStyleBackColor = True
        '
        'chkISP2
        '
        Me.chkISP2.AutoSize = True
        Me.chkISP2.Enabled = False
        Me.chkISP2.Location = New System.Drawing.Point(292, 69)
        Me.chkISP2.Name = "chkISP2"
        Me.chkISP2.Size = New System.Drawing.Size(15, 14)
        Me.chkISP2.TabIndex = 52
        Me.chkISP2.UseVisualStyleBackColor = True
        '
        'chkISP1
        '
        Me.chkISP1.AutoSize = True
        Me.chkISP1.Enabled = False
        Me.chkISP1.Location = New System.Drawing.Point(292, 44)
        Me.chkISP1.Name = "chkISP1"
        Me.chkISP1.Size = New System.Drawing.Size(15, 14)
        Me.chkISP1.TabIndex = 51
        Me.chkISP1.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.ForeColor = System.Drawing.Color.Black
        Me.Label27.Location = New System.Drawing.Point(289, 25)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(24, 14)
        Me.Label27.TabIndex = 50
        Me.Label27.Text = "ISP"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.Black
        Me.Label23.Location = New System.Drawing.Point(136, 25)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(72, 14)
        Me.Label23.TabIndex = 49
        Me.Label23.Text = "Importe IVA"
        '
        'txtImporteIVA3
        '
        Me.txtImporteIVA3.Location = New System.Drawing.Point(138, 88)
        Me.txtImporteIVA3.Name = "txtImporteIVA3"
        Me.txtImporteIVA3.ReadOnly = True
        Me.txtImporteIVA3.Size = New System.Drawing.Size(68, 20)
        Me.txtImporteIVA3.TabIndex = 48
        Me.txtImporteIVA3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtImporteIVA2
        '
        Me.txtImporteIVA2.Location = New System.Drawing.Point(138, 65)
        Me.txtImporteIVA2.Name = "txtImporteIVA2"
        Me.txtImporteIVA2.ReadOnly = True
        Me.txtImporteIVA2.Size = New System.Drawing.Size(68, 20)
        Me.txtImporteIVA2.TabIndex = 47
        Me.txtImporteIVA2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtImporteIVA1
        '
        Me.txtImporteIVA1.Location = New System.Drawing.Point(138, 42)
        Me.txtImporteIVA1.Name = "txtImporteIVA1"
        Me.txtImporteIVA1.ReadOnly = True
        Me.txtImporteIVA1.Size = New System.Drawing.Size(68, 20)
        Me.txtImporteIVA1.TabIndex = 46
        Me.txtImporteIVA1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtImporte3
        '
        Me.txtImporte3.Location = New System.Drawing.Point(209, 88)
        Me.txtImporte3.Name = "txtImporte3"
        Me.txtImporte3.ReadOnly = True
        Me.txtImporte3.Size = New System.Drawing.Size(77, 20)
        Me.txtImporte3.TabIndex = 43
        Me.txtImporte3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtImporte2
        '
        Me.txtImporte2.Location = New System.Drawing.Point(209, 65)
        Me.txtImporte2.Name = "txtImporte2"
        Me.txtImporte2.ReadOnly = True
        Me.txtImporte2.Size = New System.Drawing.Size(77, 20)
        Me.txtImporte2.TabIndex = 42
        Me.txtImporte2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtImporte1
        '
        Me.txtImporte1.Location = New System.Drawing.Point(209, 42)
        Me.txtImporte1.Name = "txtImporte1"
        Me.txtImporte1.ReadOnly = True
        Me.txtImporte1.Size = New System.Drawing.Size(77, 20)
        Me.txtImporte1.TabIndex = 41
        Me.txtImporte1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIVA3
        '
        Me.txtIVA3.Location = New System.Drawing.Point(86, 88)
        Me.txtIVA3.Name = "txtIVA3"
        Me.txtIVA3.ReadOnly = True
        Me.txtIVA3.Size = New System.Drawing.Size(49, 20)
        Me.txtIVA3.TabIndex = 40
        Me.txtIVA3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIVA2
        '
        Me.txtIVA2.Location = New System.Drawing.Point(86, 65)
        Me.txtIVA2.Name = "txtIVA2"
        Me.txtIVA2.ReadOnly = True
        Me.txtIVA2.Size = New System.Drawing.Size(49, 20)
        Me.txtIVA2.TabIndex = 39
        Me.txtIVA2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtIVA1
        '
        Me.txtIVA1.Location = New System.Drawing.Point(86, 42)
        Me.txtIVA1.Name = "txtIVA1"
        Me.txtIVA1.ReadOnly = True
        Me.txtIVA1.Size = New System.Drawing.Size(49, 20)
        Me.txtIVA1.TabIndex = 38
        Me.txtIVA1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBase3
        '
        Me.txtBase3.Location = New System.Drawing.Point(16, 88)
        Me.txtBase3.Name = "txtBase3"
        Me.txtBase3.ReadOnly = True
        Me.txtBase3.Size = New System.Drawing.Size(67, 20)
        Me.txtBase3.TabIndex = 37
        Me.txtBase3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBase2
        '
        Me.txtBase2.Location = New System.Drawing.Point(16, 65)
        Me.txtBase2.Name = "txtBase2"
        Me.txtBase2.ReadOnly = True
        Me.txtBase2.Size = New System.Drawing.Size(67, 20)
        Me.txtBase2.TabIndex = 36
        Me.txtBase2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtBase1
        '
        Me.txtBase1.Location = New System.Drawing.Point(16, 42)
        Me.txtBase1.Name = "txtBase1"
        Me.txtBase1.ReadOnly = True
        Me.txtBase1.Size = New System.Drawing.Size(67, 20)
        Me.txtBase1.TabIndex = 35
        Me.txtBase1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(207, 25)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(80, 14)
        Me.Label20.TabIndex = 34
        Me.Label20.Text = "Importe Total"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.ForeColor = System.Drawing.Color.Black
        Me.Label19.Location = New System.Drawing.Point(94, 25)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(37, 14)
        Me.Label19.TabIndex = 33
        Me.Label19.Text = "% IVA"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(22, 25)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(55, 14)
        Me.Label18.TabIndex = 32
        Me.Label18.Text = "Base IVA"
        '
        'chkIE3
        '
        Me.chkIE3.AutoSize = True
        Me.chkIE3.Enabled = False
        Me.chkIE3.Location = New System.Drawing.Point(929, 117)
        Me.chkIE3.Name = "chkIE3"
        Me.chkIE3.Size = New System.Drawing.Size(15, 14)
        Me.chkIE3.TabIndex = 57
        Me.chkIE3.UseVisualStyleBackColor = True
        Me.chkIE3.Visible = False
        '
        'chkIE2
        '
        Me.chkIE2.AutoSize = True
        Me.chkIE2.Enabled = False
        Me.chkIE2.Location = New System.Drawing.Point(929, 94)
        Me.chkIE2.Name = "chkIE2"
        Me.chkIE2.Size = New System.Drawing.Size(15, 14)
        Me.chkIE2.TabIndex = 56
        Me.chkIE2.UseVisualStyleBackColor = True
        Me.chkIE2.Visible = False
        '
        'chkIE1
        '
        Me.chkIE1.AutoSize = True
        Me.chkIE1.Enabled = False
        Me.chkIE1.Location = New System.Drawing.Point(929, 69)
        Me.chkIE1.Name = "chkIE1"
        Me.chkIE1.Size = New System.Drawing.Size(15, 14)
        Me.chkIE1.TabIndex = 55
        Me.chkIE1.UseVisualStyleBackColor = True
        Me.chkIE1.Visible = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(926, 50)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(22, 14)
        Me.Label17.TabIndex = 54
        Me.Label17.Text = "I.E."
        Me.Label17.Visible = False
        '
        'txtTotalFactura
        '
        Me.txtTotalFactura.BackColor = System.Drawing.Color.AliceBlue
        Me.txtTotalFactura.Location = New System.Drawing.Point(87, 13)
        Me.txtTotalFactura.Name = "txtTotalFactura"
        Me.txtTotalFactura.ReadOnly = True
        Me.txtTotalFactura.Size = New System.Drawing.Size(66, 20)
        Me.txtTotalFactura.TabIndex = 44
        Me.txtTotalFactura.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.Black
        Me.Label22.Location = New System.Drawing.Point(9, 16)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(51, 14)
        Me.Label22.TabIndex = 45
        Me.Label22.Text = "Importe"
        '
        'PanelImportacion
        '
        Me.PanelImportacion.BackColor = System.Drawing.Color.Navy
        Me.PanelImportacion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelImportacion.Controls.Add(Me.Panel2)
        Me.PanelImportacion.Location = New System.Drawing.Point(244, 226)
        Me.PanelImportacion.Name = "PanelImportacion"
        Me.PanelImportacion.Size = New System.Drawing.Size(497, 233)
        Me.PanelImportacion.TabIndex = 150
        Me.PanelImportacion.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.cmbAñoOMIE)
        Me.Panel2.Controls.Add(Me.Label26)
        Me.Panel2.Controls.Add(Me.cmbProveedor)
        Me.Panel2.Controls.Add(Me.lbFicherosLocales)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.pbrImportacion)
        Me.Panel2.Controls.Add(Me.btnCancelarImportacion)
        Me.Panel2.Controls.Add(Me.btnOkImportacion)
        Me.Panel2.Controls.Add(Me.Examinar)
        Me.Panel2.Controls.Add(Me.txtRuta)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(489, 225)
        Me.Panel2.TabIndex = 151
        '
        'cmbAñoOMIE
        '
        Me.cmbAñoOMIE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAñoOMIE.FormattingEnabled = True
        Me.cmbAñoOMIE.Items.AddRange(New Object() {"<= 2015 ", ">= 2016"})
        Me.cmbAñoOMIE.Location = New System.Drawing.Point(378, 87)
        Me.cmbAñoOMIE.Name = "cmbAñoOMIE"
        Me.cmbAñoOMIE.Size = New System.Drawing.Size(83, 22)
        Me.cmbAñoOMIE.TabIndex = 178
        Me.cmbAñoOMIE.Visible = False
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.ForeColor = System.Drawing.Color.Black
        Me.Label26.Location = New System.Drawing.Point(185, 90)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(65, 14)
        Me.Label26.TabIndex = 176
        Me.Label26.Text = "Proveedor"
        '
        'cmbProveedor
        '
        Me.cmbProveedor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProveedor.FormattingEnabled = True
        Me.cmbProveedor.Items.AddRange(New Object() {"OMIE", "MEFF"})
        Me.cmbProveedor.Location = New System.Drawing.Point(256, 87)
        Me.cmbProveedor.Name = "cmbProveedor"
        Me.cmbProveedor.Size = New System.Drawing.Size(121, 22)
        Me.cmbProveedor.TabIndex = 175
        '
        'lbFicherosLocales
        '
        Me.lbFicherosLocales.FormattingEnabled = True
        Me.lbFicherosLocales.ItemHeight = 14
        Me.lbFicherosLocales.Location = New System.Drawing.Point(296, 166)
        Me.lbFicherosLocales.Name = "lbFicherosLocales"
        Me.lbFicherosLocales.Size = New System.Drawing.Size(165, 32)
        Me.lbFicherosLocales.TabIndex = 168
        Me.lbFicherosLocales.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.AliceBlue
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label16.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label16.Location = New System.Drawing.Point(84, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(318, 26)
        Me.Label16.TabIndex = 167
        Me.Label16.Text = "Importación de Facturas en XML"
        '
        'pbrImportacion
        '
        Me.pbrImportacion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbrImportacion.Location = New System.Drawing.Point(3, 207)
        Me.pbrImportacion.Name = "pbrImportacion"
        Me.pbrImportacion.Size = New System.Drawing.Size(481, 13)
        Me.pbrImportacion.TabIndex = 166
        '
        'btnCancelarImportacion
        '
        Me.btnCancelarImportacion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarImportacion.Image = CType(resources.GetObject("btnCancelarImportacion.Image"), System.Drawing.Image)
        Me.btnCancelarImportacion.Location = New System.Drawing.Point(243, 166)
        Me.btnCancelarImportacion.Name = "btnCancelarImportacion"
        Me.btnCancelarImportacion.Size = New System.Drawing.Size(39, 38)
        Me.btnCancelarImportacion.TabIndex = 165
        Me.btnCancelarImportacion.UseVisualStyleBackColor = True
        '
        'btnOkImportacion
        '
        Me.btnOkImportacion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOkImportacion.Image = CType(resources.GetObject("btnOkImportacion.Image"), System.Drawing.Image)
        Me.btnOkImportacion.Location = New System.Drawing.Point(201, 166)
        Me.btnOkImportacion.Name = "btnOkImportacion"
        Me.btnOkImportacion.Size = New System.Drawing.Size(39, 38)
        Me.btnOkImportacion.TabIndex = 164
        Me.btnOkImportacion.UseVisualStyleBackColor = True
        '
        'Examinar
        '
        Me.Examinar.Image = CType(resources.GetObject("Examinar.Image"), System.Drawing.Image)
        Me.Examinar.Location = New System.Drawing.Point(462, 57)
        Me.Examinar.Name = "Examinar"
        Me.Examinar.Size = New System.Drawing.Size(22, 22)
        Me.Examinar.TabIndex = 52
        Me.Examinar.UseVisualStyleBackColor = True
        '
        'txtRuta
        '
        Me.txtRuta.Location = New System.Drawing.Point(44, 58)
        Me.txtRuta.MaxLength = 0
        Me.txtRuta.Name = "txtRuta"
        Me.txtRuta.Size = New System.Drawing.Size(417, 20)
        Me.txtRuta.TabIndex = 27
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 61)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(31, 14)
        Me.Label11.TabIndex = 26
        Me.Label11.Text = "Ruta"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtEV)
        Me.GroupBox6.Controls.Add(Me.Label25)
        Me.GroupBox6.Controls.Add(Me.txtEC)
        Me.GroupBox6.Controls.Add(Me.Label24)
        Me.GroupBox6.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox6.Location = New System.Drawing.Point(778, 251)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(170, 71)
        Me.GroupBox6.TabIndex = 151
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Energía (MWh)"
        '
        'txtEV
        '
        Me.txtEV.BackColor = System.Drawing.Color.AliceBlue
        Me.txtEV.Location = New System.Drawing.Point(87, 46)
        Me.txtEV.Name = "txtEV"
        Me.txtEV.ReadOnly = True
        Me.txtEV.Size = New System.Drawing.Size(66, 20)
        Me.txtEV.TabIndex = 48
        Me.txtEV.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.Color.Black
        Me.Label25.Location = New System.Drawing.Point(9, 49)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(51, 14)
        Me.Label25.TabIndex = 49
        Me.Label25.Text = "Vendida"
        '
        'txtEC
        '
        Me.txtEC.BackColor = System.Drawing.Color.AliceBlue
        Me.txtEC.Location = New System.Drawing.Point(87, 22)
        Me.txtEC.Name = "txtEC"
        Me.txtEC.ReadOnly = True
        Me.txtEC.Size = New System.Drawing.Size(66, 20)
        Me.txtEC.TabIndex = 46
        Me.txtEC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.Black
        Me.Label24.Location = New System.Drawing.Point(9, 25)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(64, 14)
        Me.Label24.TabIndex = 47
        Me.Label24.Text = "Comprada"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.txtTotalFactura)
        Me.GroupBox7.Controls.Add(Me.Label22)
        Me.GroupBox7.Location = New System.Drawing.Point(778, 329)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(170, 41)
        Me.GroupBox7.TabIndex = 152
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Total Factura"
        '
        'txtLiquidador
        '
        Me.txtLiquidador.Location = New System.Drawing.Point(237, 192)
        Me.txtLiquidador.MaxLength = 4
        Me.txtLiquidador.Name = "txtLiquidador"
        Me.txtLiquidador.ReadOnly = True
        Me.txtLiquidador.Size = New System.Drawing.Size(76, 20)
        Me.txtLiquidador.TabIndex = 54
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.ForeColor = System.Drawing.Color.Black
        Me.Label32.Location = New System.Drawing.Point(206, 195)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(27, 14)
        Me.Label32.TabIndex = 55
        Me.Label32.Text = "Suj."
        '
        'FrmFactuCompraPool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(965, 684)
        Me.Controls.Add(Me.PanelImportacion)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.chkIE3)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.chkIE2)
        Me.Controls.Add(Me.GridBuscar)
        Me.Controls.Add(Me.chkIE1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.BtnNomProv2)
        Me.Controls.Add(Me.Btn)
        Me.Controls.Add(Me.BtnCodProv)
        Me.Controls.Add(Me.TxtNomProv)
        Me.Controls.Add(Me.TxtCodProv)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(981, 722)
        Me.Name = "FrmFactuCompraPool"
        Me.Text = "Facturas de Compras y Liquidaciones en Pool"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.GridConceptos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.PanelImportacion.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
