Partial Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FacturasXmlTD))
        Me.rbRechazado = New System.Windows.Forms.RadioButton()
        Me.rbTodos = New System.Windows.Forms.RadioButton()
        Me.rbCerrado = New System.Windows.Forms.RadioButton()
        Me.rbAbierto = New System.Windows.Forms.RadioButton()
        Me.lbHasta = New System.Windows.Forms.Label()
        Me.tpHasta = New System.Windows.Forms.DateTimePicker()
        Me.lbDesde = New System.Windows.Forms.Label()
        Me.tpDesde = New System.Windows.Forms.DateTimePicker()
        Me.rbTipoTodos = New System.Windows.Forms.RadioButton()
        Me.rbVarios = New System.Windows.Forms.RadioButton()
        Me.rbEnergia = New System.Windows.Forms.RadioButton()
        Me.cbIncidencias = New System.Windows.Forms.CheckBox()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.lbCargando = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.cbTipoFactura = New System.Windows.Forms.ComboBox()
        Me.btnFiltrar = New System.Windows.Forms.Button()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.cbTipoIncidencia = New System.Windows.Forms.ComboBox()
        Me.gbEstado = New System.Windows.Forms.GroupBox()
        Me.gbFecha = New System.Windows.Forms.GroupBox()
        Me.tbHasta = New System.Windows.Forms.TextBox()
        Me.tbDesde = New System.Windows.Forms.TextBox()
        Me.gbTipo = New System.Windows.Forms.GroupBox()
        Me.gbTipoFactura = New System.Windows.Forms.GroupBox()
        Me.gbIncidencias = New System.Windows.Forms.GroupBox()
        Me.gbTipoIncidencia = New System.Windows.Forms.GroupBox()
        Me.lbTitulo = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.btnImportaDefecto = New System.Windows.Forms.ToolStripButton()
        Me.btnImportaSeleccion = New System.Windows.Forms.ToolStripButton()
        Me.btnSalir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnProcesar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnBorrar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExcelExport = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportarInventarioManual = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRecargarSuplementosTerritoriales = New System.Windows.Forms.ToolStripButton()
        Me.BtnCerrar = New System.Windows.Forms.ToolStripButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbConta = New System.Windows.Forms.Label()
        Me.gbff = New System.Windows.Forms.GroupBox()
        Me.txtFechaHasta = New System.Windows.Forms.TextBox()
        Me.txtFechaDesde = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dtHasta = New System.Windows.Forms.DateTimePicker()
        Me.dtDesde = New System.Windows.Forms.DateTimePicker()
        Me.tbCups = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnNombre = New System.Windows.Forms.Button()
        Me.btnCodigo = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.tbNombre = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbCodigo = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ComboPeriodo = New System.Windows.Forms.ComboBox()
        Me.gbCierre = New System.Windows.Forms.GroupBox()
        Me.rbCierreTodos = New System.Windows.Forms.RadioButton()
        Me.rbCierreCerrados = New System.Windows.Forms.RadioButton()
        Me.rbCierreAbiertos = New System.Windows.Forms.RadioButton()
        Me.cbRetardo = New System.Windows.Forms.CheckBox()
        Me.Panel9.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel10.SuspendLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbEstado.SuspendLayout()
        Me.gbFecha.SuspendLayout()
        Me.gbTipo.SuspendLayout()
        Me.gbTipoFactura.SuspendLayout()
        Me.gbIncidencias.SuspendLayout()
        Me.gbTipoIncidencia.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.gbff.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.gbCierre.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbRechazado
        '
        Me.rbRechazado.AutoSize = True
        Me.rbRechazado.Location = New System.Drawing.Point(17, 55)
        Me.rbRechazado.Name = "rbRechazado"
        Me.rbRechazado.Size = New System.Drawing.Size(84, 18)
        Me.rbRechazado.TabIndex = 5
        Me.rbRechazado.Text = "Rechazado"
        Me.rbRechazado.UseVisualStyleBackColor = True
        '
        'rbTodos
        '
        Me.rbTodos.AutoSize = True
        Me.rbTodos.Location = New System.Drawing.Point(17, 74)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(59, 18)
        Me.rbTodos.TabIndex = 3
        Me.rbTodos.Text = "Todos"
        Me.rbTodos.UseVisualStyleBackColor = True
        '
        'rbCerrado
        '
        Me.rbCerrado.AutoSize = True
        Me.rbCerrado.Location = New System.Drawing.Point(17, 36)
        Me.rbCerrado.Name = "rbCerrado"
        Me.rbCerrado.Size = New System.Drawing.Size(84, 18)
        Me.rbCerrado.TabIndex = 1
        Me.rbCerrado.Text = "Procesado"
        Me.rbCerrado.UseVisualStyleBackColor = True
        '
        'rbAbierto
        '
        Me.rbAbierto.AutoSize = True
        Me.rbAbierto.Checked = True
        Me.rbAbierto.Location = New System.Drawing.Point(17, 17)
        Me.rbAbierto.Name = "rbAbierto"
        Me.rbAbierto.Size = New System.Drawing.Size(66, 18)
        Me.rbAbierto.TabIndex = 0
        Me.rbAbierto.TabStop = True
        Me.rbAbierto.Text = "Abierto"
        Me.rbAbierto.UseVisualStyleBackColor = True
        '
        'lbHasta
        '
        Me.lbHasta.AutoSize = True
        Me.lbHasta.Location = New System.Drawing.Point(23, 47)
        Me.lbHasta.Name = "lbHasta"
        Me.lbHasta.Size = New System.Drawing.Size(37, 14)
        Me.lbHasta.TabIndex = 4
        Me.lbHasta.Text = "Hasta"
        '
        'tpHasta
        '
        Me.tpHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.tpHasta.Location = New System.Drawing.Point(70, 45)
        Me.tpHasta.Name = "tpHasta"
        Me.tpHasta.Size = New System.Drawing.Size(91, 20)
        Me.tpHasta.TabIndex = 3
        '
        'lbDesde
        '
        Me.lbDesde.AutoSize = True
        Me.lbDesde.Location = New System.Drawing.Point(23, 24)
        Me.lbDesde.Name = "lbDesde"
        Me.lbDesde.Size = New System.Drawing.Size(42, 14)
        Me.lbDesde.TabIndex = 2
        Me.lbDesde.Text = "Desde"
        '
        'tpDesde
        '
        Me.tpDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.tpDesde.Location = New System.Drawing.Point(70, 20)
        Me.tpDesde.Name = "tpDesde"
        Me.tpDesde.Size = New System.Drawing.Size(91, 20)
        Me.tpDesde.TabIndex = 1
        '
        'rbTipoTodos
        '
        Me.rbTipoTodos.AutoSize = True
        Me.rbTipoTodos.Checked = True
        Me.rbTipoTodos.Location = New System.Drawing.Point(22, 53)
        Me.rbTipoTodos.Name = "rbTipoTodos"
        Me.rbTipoTodos.Size = New System.Drawing.Size(59, 18)
        Me.rbTipoTodos.TabIndex = 3
        Me.rbTipoTodos.TabStop = True
        Me.rbTipoTodos.Text = "Todos"
        Me.rbTipoTodos.UseVisualStyleBackColor = True
        '
        'rbVarios
        '
        Me.rbVarios.AutoSize = True
        Me.rbVarios.Location = New System.Drawing.Point(22, 35)
        Me.rbVarios.Name = "rbVarios"
        Me.rbVarios.Size = New System.Drawing.Size(60, 18)
        Me.rbVarios.TabIndex = 2
        Me.rbVarios.Text = "Varios"
        Me.rbVarios.UseVisualStyleBackColor = True
        '
        'rbEnergia
        '
        Me.rbEnergia.AutoSize = True
        Me.rbEnergia.Location = New System.Drawing.Point(23, 17)
        Me.rbEnergia.Name = "rbEnergia"
        Me.rbEnergia.Size = New System.Drawing.Size(66, 18)
        Me.rbEnergia.TabIndex = 1
        Me.rbEnergia.Text = "Energia"
        Me.rbEnergia.UseVisualStyleBackColor = True
        '
        'cbIncidencias
        '
        Me.cbIncidencias.AutoSize = True
        Me.cbIncidencias.Location = New System.Drawing.Point(23, 15)
        Me.cbIncidencias.Name = "cbIncidencias"
        Me.cbIncidencias.Size = New System.Drawing.Size(138, 18)
        Me.cbIncidencias.TabIndex = 1
        Me.cbIncidencias.Text = "Solo con Incidencias"
        Me.cbIncidencias.UseVisualStyleBackColor = True
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Panel9.Controls.Add(Me.lbCargando)
        Me.Panel9.Controls.Add(Me.PictureBox1)
        Me.Panel9.Location = New System.Drawing.Point(3, 3)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(170, 59)
        Me.Panel9.TabIndex = 7
        '
        'lbCargando
        '
        Me.lbCargando.AutoSize = True
        Me.lbCargando.Location = New System.Drawing.Point(43, 39)
        Me.lbCargando.Name = "lbCargando"
        Me.lbCargando.Size = New System.Drawing.Size(69, 14)
        Me.lbCargando.TabIndex = 1
        Me.lbCargando.Text = "Cargando..."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(172, 37)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.SystemColors.Desktop
        Me.Panel10.Controls.Add(Me.Panel9)
        Me.Panel10.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Panel10.Location = New System.Drawing.Point(548, 312)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(177, 66)
        Me.Panel10.TabIndex = 8
        Me.Panel10.Visible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Multiselect = True
        '
        'cbTipoFactura
        '
        Me.cbTipoFactura.FormattingEnabled = True
        Me.cbTipoFactura.Location = New System.Drawing.Point(7, 23)
        Me.cbTipoFactura.Name = "cbTipoFactura"
        Me.cbTipoFactura.Size = New System.Drawing.Size(164, 22)
        Me.cbTipoFactura.TabIndex = 1
        Me.cbTipoFactura.Text = "Todos"
        '
        'btnFiltrar
        '
        Me.btnFiltrar.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnFiltrar.Image = CType(resources.GetObject("btnFiltrar.Image"), System.Drawing.Image)
        Me.btnFiltrar.Location = New System.Drawing.Point(1136, 134)
        Me.btnFiltrar.Name = "btnFiltrar"
        Me.btnFiltrar.Size = New System.Drawing.Size(108, 68)
        Me.btnFiltrar.TabIndex = 10
        Me.btnFiltrar.UseVisualStyleBackColor = False
        '
        'gridDatos
        '
        Me.gridDatos.AllowSort = False
        Me.gridDatos.AllowUpdate = False
        Me.gridDatos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.CaptionHeight = 19
        Me.gridDatos.EmptyRows = True
        Me.gridDatos.FetchRowStyles = True
        Me.gridDatos.Images.Add(CType(resources.GetObject("gridDatos.Images"), System.Drawing.Image))
        Me.gridDatos.Location = New System.Drawing.Point(27, 226)
        Me.gridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatos.PrintInfo.PageSettings = CType(resources.GetObject("gridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatos.PropBag = resources.GetString("gridDatos.PropBag")
        Me.gridDatos.RowHeight = 17
        Me.gridDatos.Size = New System.Drawing.Size(1886, 435)
        Me.gridDatos.TabIndex = 11
        Me.gridDatos.Text = "C1TrueDBGrid1"
        Me.gridDatos.VisualStyle = C1.Win.C1TrueDBGrid.VisualStyle.Office2010Silver
        '
        'cbTipoIncidencia
        '
        Me.cbTipoIncidencia.FormattingEnabled = True
        Me.cbTipoIncidencia.Items.AddRange(New Object() {"Todas", "Distribuidora origen inexistente", "Comercializadora destino inexistente", "Cups inexistente", "Cliente sin lecturas en el sistema", "Cliente con lectura anterior diferente", "Base + Iva <> Total", "Iva = 0", "Contador diferente al instalado", "Recargo ICP", "Abonos/Rectificativas", "Lectura mensual en cliente bimestral", "Lectura inicial grabada", "Potencia-Maxim-Tarifa <> Contrato", "Ajuste de KWh", "Alta Medida en Baja", "Consumo Total diferente Consumos Individuales", "Potencia <> Contrato", "Maxim-Tarifa <> Contrato", "Inspección-Lectura Adicional Existente", "Fichero sin Medidas", "Regularizadora", "Complementaria", "Reactiva en Tarifa no Aplicable", "Cambio de Equipo", "Autoconsumo <> Contrato", "Coeficiente Reparto <> Existente", "Consumos Periodo <> Calendario horas", "Contador no Adaptado", "Rectificativa-Lectura Adicional Existente"})
        Me.cbTipoIncidencia.Location = New System.Drawing.Point(7, 16)
        Me.cbTipoIncidencia.Name = "cbTipoIncidencia"
        Me.cbTipoIncidencia.Size = New System.Drawing.Size(214, 22)
        Me.cbTipoIncidencia.TabIndex = 1
        Me.cbTipoIncidencia.Text = "Todas"
        '
        'gbEstado
        '
        Me.gbEstado.Controls.Add(Me.rbRechazado)
        Me.gbEstado.Controls.Add(Me.rbAbierto)
        Me.gbEstado.Controls.Add(Me.rbCerrado)
        Me.gbEstado.Controls.Add(Me.rbTodos)
        Me.gbEstado.Location = New System.Drawing.Point(967, 57)
        Me.gbEstado.Name = "gbEstado"
        Me.gbEstado.Size = New System.Drawing.Size(118, 98)
        Me.gbEstado.TabIndex = 15
        Me.gbEstado.TabStop = False
        Me.gbEstado.Text = "Estado"
        '
        'gbFecha
        '
        Me.gbFecha.Controls.Add(Me.tbHasta)
        Me.gbFecha.Controls.Add(Me.tbDesde)
        Me.gbFecha.Controls.Add(Me.lbHasta)
        Me.gbFecha.Controls.Add(Me.lbDesde)
        Me.gbFecha.Controls.Add(Me.tpHasta)
        Me.gbFecha.Controls.Add(Me.tpDesde)
        Me.gbFecha.Location = New System.Drawing.Point(464, 56)
        Me.gbFecha.Name = "gbFecha"
        Me.gbFecha.Size = New System.Drawing.Size(184, 73)
        Me.gbFecha.TabIndex = 16
        Me.gbFecha.TabStop = False
        Me.gbFecha.Text = "Fecha Importación"
        '
        'tbHasta
        '
        Me.tbHasta.Location = New System.Drawing.Point(70, 45)
        Me.tbHasta.Name = "tbHasta"
        Me.tbHasta.Size = New System.Drawing.Size(75, 20)
        Me.tbHasta.TabIndex = 172
        '
        'tbDesde
        '
        Me.tbDesde.Location = New System.Drawing.Point(70, 20)
        Me.tbDesde.Name = "tbDesde"
        Me.tbDesde.Size = New System.Drawing.Size(75, 20)
        Me.tbDesde.TabIndex = 7
        '
        'gbTipo
        '
        Me.gbTipo.Controls.Add(Me.rbTipoTodos)
        Me.gbTipo.Controls.Add(Me.rbEnergia)
        Me.gbTipo.Controls.Add(Me.rbVarios)
        Me.gbTipo.Location = New System.Drawing.Point(849, 56)
        Me.gbTipo.Name = "gbTipo"
        Me.gbTipo.Size = New System.Drawing.Size(112, 74)
        Me.gbTipo.TabIndex = 17
        Me.gbTipo.TabStop = False
        Me.gbTipo.Text = "Tipo"
        '
        'gbTipoFactura
        '
        Me.gbTipoFactura.Controls.Add(Me.cbTipoFactura)
        Me.gbTipoFactura.Location = New System.Drawing.Point(1104, 56)
        Me.gbTipoFactura.Name = "gbTipoFactura"
        Me.gbTipoFactura.Size = New System.Drawing.Size(182, 57)
        Me.gbTipoFactura.TabIndex = 18
        Me.gbTipoFactura.TabStop = False
        Me.gbTipoFactura.Text = "Tipo de Factura"
        '
        'gbIncidencias
        '
        Me.gbIncidencias.Controls.Add(Me.cbIncidencias)
        Me.gbIncidencias.Location = New System.Drawing.Point(464, 184)
        Me.gbIncidencias.Name = "gbIncidencias"
        Me.gbIncidencias.Size = New System.Drawing.Size(183, 36)
        Me.gbIncidencias.TabIndex = 19
        Me.gbIncidencias.TabStop = False
        Me.gbIncidencias.Text = "Incidencias"
        '
        'gbTipoIncidencia
        '
        Me.gbTipoIncidencia.Controls.Add(Me.cbTipoIncidencia)
        Me.gbTipoIncidencia.Location = New System.Drawing.Point(463, 130)
        Me.gbTipoIncidencia.Name = "gbTipoIncidencia"
        Me.gbTipoIncidencia.Size = New System.Drawing.Size(221, 48)
        Me.gbTipoIncidencia.TabIndex = 20
        Me.gbTipoIncidencia.TabStop = False
        Me.gbTipoIncidencia.Text = "Tipo de Incidencia"
        '
        'lbTitulo
        '
        Me.lbTitulo.AutoSize = True
        Me.lbTitulo.BackColor = System.Drawing.Color.AliceBlue
        Me.lbTitulo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbTitulo.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTitulo.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lbTitulo.Location = New System.Drawing.Point(27, 57)
        Me.lbTitulo.Name = "lbTitulo"
        Me.lbTitulo.Size = New System.Drawing.Size(214, 26)
        Me.lbTitulo.TabIndex = 164
        Me.lbTitulo.Text = "Importación F1 (XML)"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(40, 40)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnImportaDefecto, Me.btnImportaSeleccion, Me.btnSalir, Me.ToolStripSeparator2, Me.btnProcesar, Me.ToolStripSeparator1, Me.btnBorrar, Me.ToolStripSeparator3, Me.ExcelExport, Me.ToolStripSeparator4, Me.ImportarInventarioManual, Me.ToolStripSeparator5, Me.btnRecargarSuplementosTerritoriales, Me.BtnCerrar})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1904, 47)
        Me.ToolBar.TabIndex = 165
        '
        'btnImportaDefecto
        '
        Me.btnImportaDefecto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnImportaDefecto.Image = CType(resources.GetObject("btnImportaDefecto.Image"), System.Drawing.Image)
        Me.btnImportaDefecto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnImportaDefecto.Name = "btnImportaDefecto"
        Me.btnImportaDefecto.Size = New System.Drawing.Size(44, 44)
        Me.btnImportaDefecto.Text = "Importar de carpeta por defecto"
        '
        'btnImportaSeleccion
        '
        Me.btnImportaSeleccion.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnImportaSeleccion.Image = CType(resources.GetObject("btnImportaSeleccion.Image"), System.Drawing.Image)
        Me.btnImportaSeleccion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnImportaSeleccion.Name = "btnImportaSeleccion"
        Me.btnImportaSeleccion.Size = New System.Drawing.Size(44, 44)
        Me.btnImportaSeleccion.Text = "Seleccionar archivos de una carpeta"
        '
        'btnSalir
        '
        Me.btnSalir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnSalir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSalir.Image = CType(resources.GetObject("btnSalir.Image"), System.Drawing.Image)
        Me.btnSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(44, 44)
        Me.btnSalir.Text = "Salir"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 47)
        '
        'btnProcesar
        '
        Me.btnProcesar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnProcesar.Image = CType(resources.GetObject("btnProcesar.Image"), System.Drawing.Image)
        Me.btnProcesar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnProcesar.Name = "btnProcesar"
        Me.btnProcesar.Size = New System.Drawing.Size(44, 44)
        Me.btnProcesar.Text = "Procesar Ficheros"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 47)
        '
        'btnBorrar
        '
        Me.btnBorrar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBorrar.Image = CType(resources.GetObject("btnBorrar.Image"), System.Drawing.Image)
        Me.btnBorrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBorrar.Name = "btnBorrar"
        Me.btnBorrar.Size = New System.Drawing.Size(44, 44)
        Me.btnBorrar.Text = "Borrar ficheros"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 47)
        '
        'ExcelExport
        '
        Me.ExcelExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ExcelExport.Image = My.Resources.Resources.excel
        Me.ExcelExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ExcelExport.Name = "ExcelExport"
        Me.ExcelExport.Size = New System.Drawing.Size(44, 44)
        Me.ExcelExport.Text = "Excel"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 47)
        '
        'ImportarInventarioManual
        '
        Me.ImportarInventarioManual.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ImportarInventarioManual.Image = CType(resources.GetObject("ImportarInventarioManual.Image"), System.Drawing.Image)
        Me.ImportarInventarioManual.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ImportarInventarioManual.Name = "ImportarInventarioManual"
        Me.ImportarInventarioManual.Size = New System.Drawing.Size(44, 44)
        Me.ImportarInventarioManual.Text = "Importar Inventario Manual"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 47)
        '
        'btnRecargarSuplementosTerritoriales
        '
        Me.btnRecargarSuplementosTerritoriales.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRecargarSuplementosTerritoriales.Image = CType(resources.GetObject("btnRecargarSuplementosTerritoriales.Image"), System.Drawing.Image)
        Me.btnRecargarSuplementosTerritoriales.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRecargarSuplementosTerritoriales.Name = "btnRecargarSuplementosTerritoriales"
        Me.btnRecargarSuplementosTerritoriales.Size = New System.Drawing.Size(44, 44)
        Me.btnRecargarSuplementosTerritoriales.Text = "Recargar Suplementos Territoriales"
        '
        'BtnCerrar
        '
        Me.BtnCerrar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnCerrar.Image = CType(resources.GetObject("BtnCerrar.Image"), System.Drawing.Image)
        Me.BtnCerrar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCerrar.Name = "BtnCerrar"
        Me.BtnCerrar.Size = New System.Drawing.Size(44, 44)
        Me.BtnCerrar.Text = "Cerrar Ficheros"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(47, 209)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 14)
        Me.Label1.TabIndex = 166
        Me.Label1.Text = "Filas: "
        '
        'lbConta
        '
        Me.lbConta.AutoSize = True
        Me.lbConta.Location = New System.Drawing.Point(81, 209)
        Me.lbConta.Name = "lbConta"
        Me.lbConta.Size = New System.Drawing.Size(13, 14)
        Me.lbConta.TabIndex = 167
        Me.lbConta.Text = "0"
        '
        'gbff
        '
        Me.gbff.Controls.Add(Me.txtFechaHasta)
        Me.gbff.Controls.Add(Me.txtFechaDesde)
        Me.gbff.Controls.Add(Me.Label2)
        Me.gbff.Controls.Add(Me.Label3)
        Me.gbff.Controls.Add(Me.dtHasta)
        Me.gbff.Controls.Add(Me.dtDesde)
        Me.gbff.Location = New System.Drawing.Point(659, 56)
        Me.gbff.Name = "gbff"
        Me.gbff.Size = New System.Drawing.Size(184, 73)
        Me.gbff.TabIndex = 17
        Me.gbff.TabStop = False
        Me.gbff.Text = "Fecha Factura"
        '
        'txtFechaHasta
        '
        Me.txtFechaHasta.Location = New System.Drawing.Point(71, 44)
        Me.txtFechaHasta.Name = "txtFechaHasta"
        Me.txtFechaHasta.Size = New System.Drawing.Size(75, 20)
        Me.txtFechaHasta.TabIndex = 6
        '
        'txtFechaDesde
        '
        Me.txtFechaDesde.Location = New System.Drawing.Point(71, 19)
        Me.txtFechaDesde.Name = "txtFechaDesde"
        Me.txtFechaDesde.Size = New System.Drawing.Size(75, 20)
        Me.txtFechaDesde.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(25, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 14)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Hasta"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 14)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Desde"
        '
        'dtHasta
        '
        Me.dtHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtHasta.Location = New System.Drawing.Point(71, 44)
        Me.dtHasta.Name = "dtHasta"
        Me.dtHasta.Size = New System.Drawing.Size(91, 20)
        Me.dtHasta.TabIndex = 3
        '
        'dtDesde
        '
        Me.dtDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtDesde.Location = New System.Drawing.Point(71, 19)
        Me.dtDesde.Name = "dtDesde"
        Me.dtDesde.Size = New System.Drawing.Size(91, 20)
        Me.dtDesde.TabIndex = 1
        Me.dtDesde.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'tbCups
        '
        Me.tbCups.Location = New System.Drawing.Point(10, 16)
        Me.tbCups.Name = "tbCups"
        Me.tbCups.Size = New System.Drawing.Size(171, 20)
        Me.tbCups.TabIndex = 168
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.tbCups)
        Me.GroupBox1.Location = New System.Drawing.Point(265, 57)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(189, 45)
        Me.GroupBox1.TabIndex = 170
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "CUPS"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnNombre)
        Me.GroupBox2.Controls.Add(Me.btnCodigo)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.tbNombre)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.tbCodigo)
        Me.GroupBox2.Location = New System.Drawing.Point(27, 120)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(427, 82)
        Me.GroupBox2.TabIndex = 171
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Cliente"
        '
        'btnNombre
        '
        Me.btnNombre.Image = CType(resources.GetObject("btnNombre.Image"), System.Drawing.Image)
        Me.btnNombre.Location = New System.Drawing.Point(367, 49)
        Me.btnNombre.Name = "btnNombre"
        Me.btnNombre.Size = New System.Drawing.Size(27, 26)
        Me.btnNombre.TabIndex = 173
        Me.btnNombre.UseVisualStyleBackColor = True
        '
        'btnCodigo
        '
        Me.btnCodigo.Image = CType(resources.GetObject("btnCodigo.Image"), System.Drawing.Image)
        Me.btnCodigo.Location = New System.Drawing.Point(214, 20)
        Me.btnCodigo.Name = "btnCodigo"
        Me.btnCodigo.Size = New System.Drawing.Size(27, 26)
        Me.btnCodigo.TabIndex = 172
        Me.btnCodigo.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(34, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 14)
        Me.Label5.TabIndex = 171
        Me.Label5.Text = "Nombre"
        '
        'tbNombre
        '
        Me.tbNombre.Location = New System.Drawing.Point(88, 52)
        Me.tbNombre.Name = "tbNombre"
        Me.tbNombre.Size = New System.Drawing.Size(273, 20)
        Me.tbNombre.TabIndex = 170
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 14)
        Me.Label4.TabIndex = 169
        Me.Label4.Text = "Código"
        '
        'tbCodigo
        '
        Me.tbCodigo.Location = New System.Drawing.Point(88, 23)
        Me.tbCodigo.Name = "tbCodigo"
        Me.tbCodigo.Size = New System.Drawing.Size(117, 20)
        Me.tbCodigo.TabIndex = 168
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ComboPeriodo)
        Me.GroupBox3.Location = New System.Drawing.Point(686, 135)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(206, 67)
        Me.GroupBox3.TabIndex = 172
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Periodicidad Facturación"
        '
        'ComboPeriodo
        '
        Me.ComboPeriodo.FormattingEnabled = True
        Me.ComboPeriodo.Location = New System.Drawing.Point(10, 23)
        Me.ComboPeriodo.Name = "ComboPeriodo"
        Me.ComboPeriodo.Size = New System.Drawing.Size(173, 22)
        Me.ComboPeriodo.TabIndex = 0
        Me.ComboPeriodo.Text = "Todos"
        '
        'gbCierre
        '
        Me.gbCierre.Controls.Add(Me.rbCierreTodos)
        Me.gbCierre.Controls.Add(Me.rbCierreCerrados)
        Me.gbCierre.Controls.Add(Me.rbCierreAbiertos)
        Me.gbCierre.Location = New System.Drawing.Point(898, 161)
        Me.gbCierre.Name = "gbCierre"
        Me.gbCierre.Size = New System.Drawing.Size(187, 62)
        Me.gbCierre.TabIndex = 173
        Me.gbCierre.TabStop = False
        Me.gbCierre.Text = "Cierre"
        '
        'rbCierreTodos
        '
        Me.rbCierreTodos.AutoSize = True
        Me.rbCierreTodos.Checked = True
        Me.rbCierreTodos.Location = New System.Drawing.Point(106, 19)
        Me.rbCierreTodos.Name = "rbCierreTodos"
        Me.rbCierreTodos.Size = New System.Drawing.Size(59, 18)
        Me.rbCierreTodos.TabIndex = 3
        Me.rbCierreTodos.TabStop = True
        Me.rbCierreTodos.Text = "Todos"
        Me.rbCierreTodos.UseVisualStyleBackColor = True
        '
        'rbCierreCerrados
        '
        Me.rbCierreCerrados.AutoSize = True
        Me.rbCierreCerrados.Location = New System.Drawing.Point(23, 17)
        Me.rbCierreCerrados.Name = "rbCierreCerrados"
        Me.rbCierreCerrados.Size = New System.Drawing.Size(77, 18)
        Me.rbCierreCerrados.TabIndex = 1
        Me.rbCierreCerrados.Text = "Cerrados"
        Me.rbCierreCerrados.UseVisualStyleBackColor = True
        '
        'rbCierreAbiertos
        '
        Me.rbCierreAbiertos.AutoSize = True
        Me.rbCierreAbiertos.Location = New System.Drawing.Point(22, 35)
        Me.rbCierreAbiertos.Name = "rbCierreAbiertos"
        Me.rbCierreAbiertos.Size = New System.Drawing.Size(73, 18)
        Me.rbCierreAbiertos.TabIndex = 2
        Me.rbCierreAbiertos.Text = "Abiertos"
        Me.rbCierreAbiertos.UseVisualStyleBackColor = True
        '
        'cbRetardo
        '
        Me.cbRetardo.AutoSize = True
        Me.cbRetardo.Location = New System.Drawing.Point(687, 203)
        Me.cbRetardo.Name = "cbRetardo"
        Me.cbRetardo.Size = New System.Drawing.Size(174, 18)
        Me.cbRetardo.TabIndex = 174
        Me.cbRetardo.Text = "Retardos de Autoconsumo"
        Me.cbRetardo.UseVisualStyleBackColor = True
        '
        'FacturasXmlTD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1904, 685)
        Me.Controls.Add(Me.cbRetardo)
        Me.Controls.Add(Me.gbCierre)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbEstado)
        Me.Controls.Add(Me.gbff)
        Me.Controls.Add(Me.lbConta)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.lbTitulo)
        Me.Controls.Add(Me.gbTipoIncidencia)
        Me.Controls.Add(Me.gbIncidencias)
        Me.Controls.Add(Me.gbTipoFactura)
        Me.Controls.Add(Me.gbTipo)
        Me.Controls.Add(Me.gbFecha)
        Me.Controls.Add(Me.btnFiltrar)
        Me.Controls.Add(Me.Panel10)
        Me.Controls.Add(Me.gridDatos)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FacturasXmlTD"
        Me.Text = "Facturas"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel10.ResumeLayout(False)
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbEstado.ResumeLayout(False)
        Me.gbEstado.PerformLayout()
        Me.gbFecha.ResumeLayout(False)
        Me.gbFecha.PerformLayout()
        Me.gbTipo.ResumeLayout(False)
        Me.gbTipo.PerformLayout()
        Me.gbTipoFactura.ResumeLayout(False)
        Me.gbIncidencias.ResumeLayout(False)
        Me.gbIncidencias.PerformLayout()
        Me.gbTipoIncidencia.ResumeLayout(False)
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.gbff.ResumeLayout(False)
        Me.gbff.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.gbCierre.ResumeLayout(False)
        Me.gbCierre.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
