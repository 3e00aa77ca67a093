Partial Class frmSincronizacionGIS_SIGE
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSincronizacionGIS_SIGE))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Explorer = New System.Windows.Forms.OpenFileDialog()
        Me.txtNomCentro = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabControl1 = New System.Windows.Forms.TabControl()
        Me.tabAbonados = New System.Windows.Forms.TabPage()
        Me.lblResultados = New System.Windows.Forms.Label()
        Me.chkSeleccionarTodos = New System.Windows.Forms.CheckBox()
        Me.btnDesmarcarSincronizarAbonados = New System.Windows.Forms.Button()
        Me.gridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.btnVerMarcados = New System.Windows.Forms.Button()
        Me.btnBuscarAbonados = New System.Windows.Forms.Button()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.txtContador = New System.Windows.Forms.TextBox()
        Me.btnMarcarSincronizarAbonados = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtDNI = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtNombreAbonado = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNumero = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCalle = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPoblacion = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtCodAbonado = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtCUPS = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtFechaHasta = New System.Windows.Forms.TextBox()
        Me.txtFechaDesde = New System.Windows.Forms.TextBox()
        Me.dtpFechaHasta = New System.Windows.Forms.DateTimePicker()
        Me.dtpFechaDesde = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnBuscarCentroCod = New System.Windows.Forms.Button()
        Me.txtCodCentro = New System.Windows.Forms.TextBox()
        Me.btnBuscarCentroNom = New System.Windows.Forms.Button()
        Me.pnlMarcados = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbActualizar = New System.Windows.Forms.RadioButton()
        Me.rbInsertar = New System.Windows.Forms.RadioButton()
        Me.btnCerrarPanelMarcados = New System.Windows.Forms.Button()
        Me.btnDesmarcarTodos = New System.Windows.Forms.Button()
        Me.btnExcelAbonados = New System.Windows.Forms.Button()
        Me.lblResultadosMarcados = New System.Windows.Forms.Label()
        Me.btnEnviarAbonados = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.gridMarcados = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.tabAbonadosLog = New System.Windows.Forms.TabPage()
        Me.lblResultadoAbonadosLog = New System.Windows.Forms.Label()
        Me.txtResultadoAbonadoLog = New System.Windows.Forms.TextBox()
        Me.txtPoblacionAbonadoLog = New System.Windows.Forms.TextBox()
        Me.txtCentroAbonadoLog = New System.Windows.Forms.TextBox()
        Me.txtNombreAbonadoLog = New System.Windows.Forms.TextBox()
        Me.txtCodAbonadoLog = New System.Windows.Forms.TextBox()
        Me.txtCUPSLog = New System.Windows.Forms.TextBox()
        Me.txtFechaHastaAbonadosLog = New System.Windows.Forms.TextBox()
        Me.txtFechaDesdeAbonadosLog = New System.Windows.Forms.TextBox()
        Me.dtpFechaHastaAbonadosLog = New System.Windows.Forms.DateTimePicker()
        Me.dtpFechaDesdeAbonadosLog = New System.Windows.Forms.DateTimePicker()
        Me.gridAbonadosLog = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.tabCentros = New System.Windows.Forms.TabPage()
        Me.btnVerMarcadosCentros = New System.Windows.Forms.Button()
        Me.btnDesmarcarSincronizarCentro = New System.Windows.Forms.Button()
        Me.btnMarcarSincronizarCentro = New System.Windows.Forms.Button()
        Me.chkSeleccionarTodosCentros = New System.Windows.Forms.CheckBox()
        Me.lblResultadosCentros = New System.Windows.Forms.Label()
        Me.gridBuscarCentros = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gridDatosCentros = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.btnBuscarCentros = New System.Windows.Forms.Button()
        Me.txtCPCentro = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtCalleCentro = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtPoblacionCentro = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.btnBuscarCentroCod2 = New System.Windows.Forms.Button()
        Me.txtCodCentro2 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtNomCentro2 = New System.Windows.Forms.TextBox()
        Me.btnBuscarCentroNom2 = New System.Windows.Forms.Button()
        Me.pnlMarcadosCentros = New System.Windows.Forms.Panel()
        Me.lblResultadosMarcadosCentros = New System.Windows.Forms.Label()
        Me.gridMarcadosCentros = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.btnCerrarPanelMarcadosCentros = New System.Windows.Forms.Button()
        Me.btnDesmarcarTodosCentros = New System.Windows.Forms.Button()
        Me.btnExportarExcelCentros = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btnEnviarCentros = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.tabCentrosLog = New System.Windows.Forms.TabPage()
        Me.lblResultadoLogCentros = New System.Windows.Forms.Label()
        Me.txtResultadoCentroLog = New System.Windows.Forms.TextBox()
        Me.txtCPCentroLog = New System.Windows.Forms.TextBox()
        Me.txtPoblacionCentroLog = New System.Windows.Forms.TextBox()
        Me.txtDireccionCentroLog = New System.Windows.Forms.TextBox()
        Me.txtNombreCentroLog = New System.Windows.Forms.TextBox()
        Me.txtCodCentroLog = New System.Windows.Forms.TextBox()
        Me.txtFechaHastaLogCentros = New System.Windows.Forms.TextBox()
        Me.txtFechaDesdeLogCentros = New System.Windows.Forms.TextBox()
        Me.gridCentrosLog = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.dtpFechaHastaLogCentros = New System.Windows.Forms.DateTimePicker()
        Me.dtpFechaDesdeLogCentros = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.ToolBar.SuspendLayout()
        Me.tabControl1.SuspendLayout()
        Me.tabAbonados.SuspendLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.pnlMarcados.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.gridMarcados, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAbonadosLog.SuspendLayout()
        CType(Me.gridAbonadosLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCentros.SuspendLayout()
        CType(Me.gridBuscarCentros, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridDatosCentros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMarcadosCentros.SuspendLayout()
        CType(Me.gridMarcadosCentros, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCentrosLog.SuspendLayout()
        CType(Me.gridCentrosLog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1029, 39)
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
        Me.Label9.Size = New System.Drawing.Size(243, 26)
        Me.Label9.TabIndex = 174
        Me.Label9.Text = "Sincronización GIS - SIGE"
        '
        'txtNomCentro
        '
        Me.txtNomCentro.Location = New System.Drawing.Point(265, 17)
        Me.txtNomCentro.Name = "txtNomCentro"
        Me.txtNomCentro.Size = New System.Drawing.Size(364, 20)
        Me.txtNomCentro.TabIndex = 176
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 14)
        Me.Label1.TabIndex = 175
        Me.Label1.Text = "Centro de transformación"
        '
        'tabControl1
        '
        Me.tabControl1.Controls.Add(Me.tabAbonados)
        Me.tabControl1.Controls.Add(Me.tabAbonadosLog)
        Me.tabControl1.Controls.Add(Me.tabCentros)
        Me.tabControl1.Controls.Add(Me.tabCentrosLog)
        Me.tabControl1.Location = New System.Drawing.Point(12, 82)
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.SelectedIndex = 0
        Me.tabControl1.Size = New System.Drawing.Size(1005, 500)
        Me.tabControl1.TabIndex = 186
        '
        'tabAbonados
        '
        Me.tabAbonados.Controls.Add(Me.GroupBox2)
        Me.tabAbonados.Controls.Add(Me.lblResultados)
        Me.tabAbonados.Controls.Add(Me.chkSeleccionarTodos)
        Me.tabAbonados.Controls.Add(Me.btnDesmarcarSincronizarAbonados)
        Me.tabAbonados.Controls.Add(Me.gridBuscar)
        Me.tabAbonados.Controls.Add(Me.btnVerMarcados)
        Me.tabAbonados.Controls.Add(Me.btnBuscarAbonados)
        Me.tabAbonados.Controls.Add(Me.gridDatos)
        Me.tabAbonados.Controls.Add(Me.txtContador)
        Me.tabAbonados.Controls.Add(Me.btnMarcarSincronizarAbonados)
        Me.tabAbonados.Controls.Add(Me.Label12)
        Me.tabAbonados.Controls.Add(Me.txtDNI)
        Me.tabAbonados.Controls.Add(Me.Label11)
        Me.tabAbonados.Controls.Add(Me.txtNombreAbonado)
        Me.tabAbonados.Controls.Add(Me.Label10)
        Me.tabAbonados.Controls.Add(Me.txtNumero)
        Me.tabAbonados.Controls.Add(Me.Label8)
        Me.tabAbonados.Controls.Add(Me.txtCalle)
        Me.tabAbonados.Controls.Add(Me.Label7)
        Me.tabAbonados.Controls.Add(Me.txtPoblacion)
        Me.tabAbonados.Controls.Add(Me.Label6)
        Me.tabAbonados.Controls.Add(Me.txtCodAbonado)
        Me.tabAbonados.Controls.Add(Me.Label5)
        Me.tabAbonados.Controls.Add(Me.txtCUPS)
        Me.tabAbonados.Controls.Add(Me.Label4)
        Me.tabAbonados.Controls.Add(Me.GroupBox1)
        Me.tabAbonados.Controls.Add(Me.btnBuscarCentroCod)
        Me.tabAbonados.Controls.Add(Me.txtCodCentro)
        Me.tabAbonados.Controls.Add(Me.Label1)
        Me.tabAbonados.Controls.Add(Me.txtNomCentro)
        Me.tabAbonados.Controls.Add(Me.btnBuscarCentroNom)
        Me.tabAbonados.Controls.Add(Me.pnlMarcados)
        Me.tabAbonados.Location = New System.Drawing.Point(4, 23)
        Me.tabAbonados.Name = "tabAbonados"
        Me.tabAbonados.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAbonados.Size = New System.Drawing.Size(997, 473)
        Me.tabAbonados.TabIndex = 0
        Me.tabAbonados.Text = "Abonados"
        Me.tabAbonados.UseVisualStyleBackColor = True
        '
        'lblResultados
        '
        Me.lblResultados.AutoSize = True
        Me.lblResultados.Location = New System.Drawing.Point(458, 417)
        Me.lblResultados.Name = "lblResultados"
        Me.lblResultados.Size = New System.Drawing.Size(0, 14)
        Me.lblResultados.TabIndex = 217
        '
        'chkSeleccionarTodos
        '
        Me.chkSeleccionarTodos.AutoSize = True
        Me.chkSeleccionarTodos.Location = New System.Drawing.Point(15, 410)
        Me.chkSeleccionarTodos.Name = "chkSeleccionarTodos"
        Me.chkSeleccionarTodos.Size = New System.Drawing.Size(125, 18)
        Me.chkSeleccionarTodos.TabIndex = 221
        Me.chkSeleccionarTodos.Text = "Seleccionar todos"
        Me.chkSeleccionarTodos.UseVisualStyleBackColor = True
        '
        'btnDesmarcarSincronizarAbonados
        '
        Me.btnDesmarcarSincronizarAbonados.Image = My.Resources.Resources.delete2
        Me.btnDesmarcarSincronizarAbonados.Location = New System.Drawing.Point(200, 430)
        Me.btnDesmarcarSincronizarAbonados.Name = "btnDesmarcarSincronizarAbonados"
        Me.btnDesmarcarSincronizarAbonados.Size = New System.Drawing.Size(191, 35)
        Me.btnDesmarcarSincronizarAbonados.TabIndex = 220
        Me.btnDesmarcarSincronizarAbonados.Text = "Desmarcar para Sincronizar"
        Me.btnDesmarcarSincronizarAbonados.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDesmarcarSincronizarAbonados.UseVisualStyleBackColor = True
        '
        'gridBuscar
        '
        Me.gridBuscar.AllowColMove = False
        Me.gridBuscar.AllowColSelect = False
        Me.gridBuscar.AllowFilter = False
        Me.gridBuscar.AllowSort = False
        Me.gridBuscar.AllowUpdate = False
        Me.gridBuscar.AllowUpdateOnBlur = False
        Me.gridBuscar.EmptyRows = True
        Me.gridBuscar.ExtendRightColumn = True
        Me.gridBuscar.Images.Add(CType(resources.GetObject("gridBuscar.Images"), System.Drawing.Image))
        Me.gridBuscar.Location = New System.Drawing.Point(181, 38)
        Me.gridBuscar.Name = "gridBuscar"
        Me.gridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("gridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBuscar.PropBag = resources.GetString("gridBuscar.PropBag")
        Me.gridBuscar.RecordSelectors = False
        Me.gridBuscar.Size = New System.Drawing.Size(472, 83)
        Me.gridBuscar.TabIndex = 215
        Me.gridBuscar.Text = "C1TrueDBGrid1"
        Me.gridBuscar.Visible = False
        '
        'btnVerMarcados
        '
        Me.btnVerMarcados.Image = My.Resources.Resources.find
        Me.btnVerMarcados.Location = New System.Drawing.Point(790, 430)
        Me.btnVerMarcados.Name = "btnVerMarcados"
        Me.btnVerMarcados.Size = New System.Drawing.Size(194, 35)
        Me.btnVerMarcados.TabIndex = 218
        Me.btnVerMarcados.Text = "Ver todos los marcados"
        Me.btnVerMarcados.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVerMarcados.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnVerMarcados.UseVisualStyleBackColor = True
        '
        'btnBuscarAbonados
        '
        Me.btnBuscarAbonados.Image = My.Resources.Resources.Computer_Monitor_icon
        Me.btnBuscarAbonados.Location = New System.Drawing.Point(847, 20)
        Me.btnBuscarAbonados.Name = "btnBuscarAbonados"
        Me.btnBuscarAbonados.Size = New System.Drawing.Size(137, 75)
        Me.btnBuscarAbonados.TabIndex = 216
        Me.btnBuscarAbonados.Text = "Buscar Abonados"
        Me.btnBuscarAbonados.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBuscarAbonados.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarAbonados.UseVisualStyleBackColor = True
        '
        'gridDatos
        '
        Me.gridDatos.AllowColMove = False
        Me.gridDatos.AllowColSelect = False
        Me.gridDatos.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridDatos.AllowSort = False
        Me.gridDatos.AllowUpdate = False
        Me.gridDatos.AllowUpdateOnBlur = False
        Me.gridDatos.AlternatingRows = True
        Me.gridDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.EmptyRows = True
        Me.gridDatos.FetchRowStyles = True
        Me.gridDatos.Images.Add(CType(resources.GetObject("gridDatos.Images"), System.Drawing.Image))
        Me.gridDatos.Location = New System.Drawing.Point(12, 144)
        Me.gridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        Me.gridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatos.PrintInfo.PageSettings = CType(resources.GetObject("gridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatos.PropBag = resources.GetString("gridDatos.PropBag")
        Me.gridDatos.Size = New System.Drawing.Size(972, 238)
        Me.gridDatos.TabIndex = 214
        Me.gridDatos.Text = "C1TrueDBGrid1"
        '
        'txtContador
        '
        Me.txtContador.Location = New System.Drawing.Point(543, 75)
        Me.txtContador.Name = "txtContador"
        Me.txtContador.Size = New System.Drawing.Size(111, 20)
        Me.txtContador.TabIndex = 206
        '
        'btnMarcarSincronizarAbonados
        '
        Me.btnMarcarSincronizarAbonados.Image = My.Resources.Resources.add2
        Me.btnMarcarSincronizarAbonados.Location = New System.Drawing.Point(12, 430)
        Me.btnMarcarSincronizarAbonados.Name = "btnMarcarSincronizarAbonados"
        Me.btnMarcarSincronizarAbonados.Size = New System.Drawing.Size(179, 35)
        Me.btnMarcarSincronizarAbonados.TabIndex = 178
        Me.btnMarcarSincronizarAbonados.Text = "Marcar para Sincronizar"
        Me.btnMarcarSincronizarAbonados.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnMarcarSincronizarAbonados.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(479, 78)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 14)
        Me.Label12.TabIndex = 205
        Me.Label12.Text = "Contador"
        '
        'txtDNI
        '
        Me.txtDNI.Location = New System.Drawing.Point(292, 104)
        Me.txtDNI.Name = "txtDNI"
        Me.txtDNI.Size = New System.Drawing.Size(116, 20)
        Me.txtDNI.TabIndex = 204
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(262, 107)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 14)
        Me.Label11.TabIndex = 203
        Me.Label11.Text = "DNI"
        '
        'txtNombreAbonado
        '
        Me.txtNombreAbonado.Location = New System.Drawing.Point(76, 104)
        Me.txtNombreAbonado.Name = "txtNombreAbonado"
        Me.txtNombreAbonado.Size = New System.Drawing.Size(163, 20)
        Me.txtNombreAbonado.TabIndex = 202
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(19, 107)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(51, 14)
        Me.Label10.TabIndex = 201
        Me.Label10.Text = "Nombre"
        '
        'txtNumero
        '
        Me.txtNumero.Location = New System.Drawing.Point(590, 45)
        Me.txtNumero.Name = "txtNumero"
        Me.txtNumero.Size = New System.Drawing.Size(64, 20)
        Me.txtNumero.TabIndex = 200
        Me.txtNumero.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(533, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 14)
        Me.Label8.TabIndex = 199
        Me.Label8.Text = "Número"
        '
        'txtCalle
        '
        Me.txtCalle.Location = New System.Drawing.Point(318, 45)
        Me.txtCalle.Name = "txtCalle"
        Me.txtCalle.Size = New System.Drawing.Size(190, 20)
        Me.txtCalle.TabIndex = 198
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(278, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(34, 14)
        Me.Label7.TabIndex = 197
        Me.Label7.Text = "Calle"
        '
        'txtPoblacion
        '
        Me.txtPoblacion.Location = New System.Drawing.Point(85, 45)
        Me.txtPoblacion.Name = "txtPoblacion"
        Me.txtPoblacion.Size = New System.Drawing.Size(174, 20)
        Me.txtPoblacion.TabIndex = 196
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 14)
        Me.Label6.TabIndex = 193
        Me.Label6.Text = "Población"
        '
        'txtCodAbonado
        '
        Me.txtCodAbonado.Location = New System.Drawing.Point(368, 75)
        Me.txtCodAbonado.Name = "txtCodAbonado"
        Me.txtCodAbonado.Size = New System.Drawing.Size(83, 20)
        Me.txtCodAbonado.TabIndex = 192
        Me.txtCodAbonado.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(264, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 14)
        Me.Label5.TabIndex = 191
        Me.Label5.Text = "Código Abonado"
        '
        'txtCUPS
        '
        Me.txtCUPS.Location = New System.Drawing.Point(61, 75)
        Me.txtCUPS.Name = "txtCUPS"
        Me.txtCUPS.Size = New System.Drawing.Size(178, 20)
        Me.txtCUPS.TabIndex = 190
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 14)
        Me.Label4.TabIndex = 189
        Me.Label4.Text = "CUPS"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtFechaHasta)
        Me.GroupBox1.Controls.Add(Me.txtFechaDesde)
        Me.GroupBox1.Controls.Add(Me.dtpFechaHasta)
        Me.GroupBox1.Controls.Add(Me.dtpFechaDesde)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(672, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(158, 79)
        Me.GroupBox1.TabIndex = 188
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Fecha de alta"
        '
        'txtFechaHasta
        '
        Me.txtFechaHasta.Location = New System.Drawing.Point(68, 46)
        Me.txtFechaHasta.Name = "txtFechaHasta"
        Me.txtFechaHasta.Size = New System.Drawing.Size(62, 20)
        Me.txtFechaHasta.TabIndex = 219
        '
        'txtFechaDesde
        '
        Me.txtFechaDesde.Location = New System.Drawing.Point(68, 20)
        Me.txtFechaDesde.Name = "txtFechaDesde"
        Me.txtFechaDesde.Size = New System.Drawing.Size(62, 20)
        Me.txtFechaDesde.TabIndex = 218
        '
        'dtpFechaHasta
        '
        Me.dtpFechaHasta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaHasta.Location = New System.Drawing.Point(68, 46)
        Me.dtpFechaHasta.Name = "dtpFechaHasta"
        Me.dtpFechaHasta.Size = New System.Drawing.Size(80, 20)
        Me.dtpFechaHasta.TabIndex = 188
        '
        'dtpFechaDesde
        '
        Me.dtpFechaDesde.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaDesde.Location = New System.Drawing.Point(68, 20)
        Me.dtpFechaDesde.Name = "dtpFechaDesde"
        Me.dtpFechaDesde.Size = New System.Drawing.Size(80, 20)
        Me.dtpFechaDesde.TabIndex = 187
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 51)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 14)
        Me.Label3.TabIndex = 184
        Me.Label3.Text = "Hasta"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 14)
        Me.Label2.TabIndex = 183
        Me.Label2.Text = "Desde"
        '
        'btnBuscarCentroCod
        '
        Me.btnBuscarCentroCod.Image = CType(resources.GetObject("btnBuscarCentroCod.Image"), System.Drawing.Image)
        Me.btnBuscarCentroCod.Location = New System.Drawing.Point(241, 16)
        Me.btnBuscarCentroCod.Name = "btnBuscarCentroCod"
        Me.btnBuscarCentroCod.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarCentroCod.TabIndex = 182
        Me.btnBuscarCentroCod.UseVisualStyleBackColor = True
        '
        'txtCodCentro
        '
        Me.txtCodCentro.Location = New System.Drawing.Point(182, 17)
        Me.txtCodCentro.Name = "txtCodCentro"
        Me.txtCodCentro.Size = New System.Drawing.Size(57, 20)
        Me.txtCodCentro.TabIndex = 181
        Me.txtCodCentro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnBuscarCentroNom
        '
        Me.btnBuscarCentroNom.Image = CType(resources.GetObject("btnBuscarCentroNom.Image"), System.Drawing.Image)
        Me.btnBuscarCentroNom.Location = New System.Drawing.Point(632, 16)
        Me.btnBuscarCentroNom.Name = "btnBuscarCentroNom"
        Me.btnBuscarCentroNom.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarCentroNom.TabIndex = 177
        Me.btnBuscarCentroNom.UseVisualStyleBackColor = True
        '
        'pnlMarcados
        '
        Me.pnlMarcados.Controls.Add(Me.btnCerrarPanelMarcados)
        Me.pnlMarcados.Controls.Add(Me.btnDesmarcarTodos)
        Me.pnlMarcados.Controls.Add(Me.btnExcelAbonados)
        Me.pnlMarcados.Controls.Add(Me.lblResultadosMarcados)
        Me.pnlMarcados.Controls.Add(Me.btnEnviarAbonados)
        Me.pnlMarcados.Controls.Add(Me.Label13)
        Me.pnlMarcados.Controls.Add(Me.gridMarcados)
        Me.pnlMarcados.Location = New System.Drawing.Point(6, 6)
        Me.pnlMarcados.Name = "pnlMarcados"
        Me.pnlMarcados.Size = New System.Drawing.Size(985, 459)
        Me.pnlMarcados.TabIndex = 219
        Me.pnlMarcados.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbActualizar)
        Me.GroupBox2.Controls.Add(Me.rbInsertar)
        Me.GroupBox2.Location = New System.Drawing.Point(417, 418)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(182, 44)
        Me.GroupBox2.TabIndex = 222
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Operación"
        '
        'rbActualizar
        '
        Me.rbActualizar.AutoSize = True
        Me.rbActualizar.Checked = True
        Me.rbActualizar.Location = New System.Drawing.Point(8, 19)
        Me.rbActualizar.Name = "rbActualizar"
        Me.rbActualizar.Size = New System.Drawing.Size(79, 18)
        Me.rbActualizar.TabIndex = 1
        Me.rbActualizar.TabStop = True
        Me.rbActualizar.Text = "Actualizar"
        Me.rbActualizar.UseVisualStyleBackColor = True
        '
        'rbInsertar
        '
        Me.rbInsertar.AutoSize = True
        Me.rbInsertar.Location = New System.Drawing.Point(103, 19)
        Me.rbInsertar.Name = "rbInsertar"
        Me.rbInsertar.Size = New System.Drawing.Size(69, 18)
        Me.rbInsertar.TabIndex = 0
        Me.rbInsertar.TabStop = True
        Me.rbInsertar.Text = "Insertar"
        Me.rbInsertar.UseVisualStyleBackColor = True
        '
        'btnCerrarPanelMarcados
        '
        Me.btnCerrarPanelMarcados.Image = My.Resources.Resources.exit2
        Me.btnCerrarPanelMarcados.Location = New System.Drawing.Point(945, 0)
        Me.btnCerrarPanelMarcados.Name = "btnCerrarPanelMarcados"
        Me.btnCerrarPanelMarcados.Size = New System.Drawing.Size(38, 38)
        Me.btnCerrarPanelMarcados.TabIndex = 221
        Me.btnCerrarPanelMarcados.UseVisualStyleBackColor = True
        '
        'btnDesmarcarTodos
        '
        Me.btnDesmarcarTodos.Image = My.Resources.Resources.delete2
        Me.btnDesmarcarTodos.Location = New System.Drawing.Point(841, 413)
        Me.btnDesmarcarTodos.Name = "btnDesmarcarTodos"
        Me.btnDesmarcarTodos.Size = New System.Drawing.Size(138, 35)
        Me.btnDesmarcarTodos.TabIndex = 222
        Me.btnDesmarcarTodos.Text = "Desmarcar todos"
        Me.btnDesmarcarTodos.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDesmarcarTodos.UseVisualStyleBackColor = True
        '
        'btnExcelAbonados
        '
        Me.btnExcelAbonados.Image = My.Resources.Resources.excel
        Me.btnExcelAbonados.Location = New System.Drawing.Point(6, 411)
        Me.btnExcelAbonados.Name = "btnExcelAbonados"
        Me.btnExcelAbonados.Size = New System.Drawing.Size(40, 40)
        Me.btnExcelAbonados.TabIndex = 225
        Me.btnExcelAbonados.UseVisualStyleBackColor = True
        '
        'lblResultadosMarcados
        '
        Me.lblResultadosMarcados.AutoSize = True
        Me.lblResultadosMarcados.Location = New System.Drawing.Point(695, 411)
        Me.lblResultadosMarcados.Name = "lblResultadosMarcados"
        Me.lblResultadosMarcados.Size = New System.Drawing.Size(0, 14)
        Me.lblResultadosMarcados.TabIndex = 224
        '
        'btnEnviarAbonados
        '
        Me.btnEnviarAbonados.Image = My.Resources.Resources.Enviar
        Me.btnEnviarAbonados.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnEnviarAbonados.Location = New System.Drawing.Point(401, 411)
        Me.btnEnviarAbonados.Name = "btnEnviarAbonados"
        Me.btnEnviarAbonados.Size = New System.Drawing.Size(177, 44)
        Me.btnEnviarAbonados.TabIndex = 223
        Me.btnEnviarAbonados.Text = "  Enviar abonados a GIS"
        Me.btnEnviarAbonados.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEnviarAbonados.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(301, 13)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(367, 15)
        Me.Label13.TabIndex = 222
        Me.Label13.Text = "Consulta de Todos los Abonados Marcados para Sincronización"
        '
        'gridMarcados
        '
        Me.gridMarcados.AllowColMove = False
        Me.gridMarcados.AllowColSelect = False
        Me.gridMarcados.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridMarcados.AllowSort = False
        Me.gridMarcados.AllowUpdate = False
        Me.gridMarcados.AllowUpdateOnBlur = False
        Me.gridMarcados.AlternatingRows = True
        Me.gridMarcados.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridMarcados.EmptyRows = True
        Me.gridMarcados.FetchRowStyles = True
        Me.gridMarcados.Images.Add(CType(resources.GetObject("gridMarcados.Images"), System.Drawing.Image))
        Me.gridMarcados.Location = New System.Drawing.Point(7, 42)
        Me.gridMarcados.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        Me.gridMarcados.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridMarcados.Name = "gridMarcados"
        Me.gridMarcados.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridMarcados.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridMarcados.PreviewInfo.ZoomFactor = 75.0R
        Me.gridMarcados.PrintInfo.PageSettings = CType(resources.GetObject("gridMarcados.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridMarcados.PropBag = resources.GetString("gridMarcados.PropBag")
        Me.gridMarcados.RecordSelectors = False
        Me.gridMarcados.Size = New System.Drawing.Size(972, 367)
        Me.gridMarcados.TabIndex = 220
        Me.gridMarcados.Text = "C1TrueDBGrid1"
        '
        'tabAbonadosLog
        '
        Me.tabAbonadosLog.Controls.Add(Me.lblResultadoAbonadosLog)
        Me.tabAbonadosLog.Controls.Add(Me.txtResultadoAbonadoLog)
        Me.tabAbonadosLog.Controls.Add(Me.txtPoblacionAbonadoLog)
        Me.tabAbonadosLog.Controls.Add(Me.txtCentroAbonadoLog)
        Me.tabAbonadosLog.Controls.Add(Me.txtNombreAbonadoLog)
        Me.tabAbonadosLog.Controls.Add(Me.txtCodAbonadoLog)
        Me.tabAbonadosLog.Controls.Add(Me.txtCUPSLog)
        Me.tabAbonadosLog.Controls.Add(Me.txtFechaHastaAbonadosLog)
        Me.tabAbonadosLog.Controls.Add(Me.txtFechaDesdeAbonadosLog)
        Me.tabAbonadosLog.Controls.Add(Me.dtpFechaHastaAbonadosLog)
        Me.tabAbonadosLog.Controls.Add(Me.dtpFechaDesdeAbonadosLog)
        Me.tabAbonadosLog.Controls.Add(Me.gridAbonadosLog)
        Me.tabAbonadosLog.Location = New System.Drawing.Point(4, 22)
        Me.tabAbonadosLog.Name = "tabAbonadosLog"
        Me.tabAbonadosLog.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAbonadosLog.Size = New System.Drawing.Size(997, 474)
        Me.tabAbonadosLog.TabIndex = 2
        Me.tabAbonadosLog.Text = "Abonados - Log"
        Me.tabAbonadosLog.UseVisualStyleBackColor = True
        '
        'lblResultadoAbonadosLog
        '
        Me.lblResultadoAbonadosLog.AutoSize = True
        Me.lblResultadoAbonadosLog.Location = New System.Drawing.Point(458, 449)
        Me.lblResultadoAbonadosLog.Name = "lblResultadoAbonadosLog"
        Me.lblResultadoAbonadosLog.Size = New System.Drawing.Size(0, 14)
        Me.lblResultadoAbonadosLog.TabIndex = 237
        '
        'txtResultadoAbonadoLog
        '
        Me.txtResultadoAbonadoLog.Location = New System.Drawing.Point(818, 420)
        Me.txtResultadoAbonadoLog.Name = "txtResultadoAbonadoLog"
        Me.txtResultadoAbonadoLog.Size = New System.Drawing.Size(160, 20)
        Me.txtResultadoAbonadoLog.TabIndex = 236
        '
        'txtPoblacionAbonadoLog
        '
        Me.txtPoblacionAbonadoLog.Location = New System.Drawing.Point(657, 420)
        Me.txtPoblacionAbonadoLog.Name = "txtPoblacionAbonadoLog"
        Me.txtPoblacionAbonadoLog.Size = New System.Drawing.Size(159, 20)
        Me.txtPoblacionAbonadoLog.TabIndex = 235
        '
        'txtCentroAbonadoLog
        '
        Me.txtCentroAbonadoLog.Location = New System.Drawing.Point(507, 420)
        Me.txtCentroAbonadoLog.Name = "txtCentroAbonadoLog"
        Me.txtCentroAbonadoLog.Size = New System.Drawing.Size(148, 20)
        Me.txtCentroAbonadoLog.TabIndex = 234
        '
        'txtNombreAbonadoLog
        '
        Me.txtNombreAbonadoLog.Location = New System.Drawing.Point(293, 420)
        Me.txtNombreAbonadoLog.Name = "txtNombreAbonadoLog"
        Me.txtNombreAbonadoLog.Size = New System.Drawing.Size(212, 20)
        Me.txtNombreAbonadoLog.TabIndex = 233
        '
        'txtCodAbonadoLog
        '
        Me.txtCodAbonadoLog.Location = New System.Drawing.Point(231, 420)
        Me.txtCodAbonadoLog.Name = "txtCodAbonadoLog"
        Me.txtCodAbonadoLog.Size = New System.Drawing.Size(60, 20)
        Me.txtCodAbonadoLog.TabIndex = 232
        '
        'txtCUPSLog
        '
        Me.txtCUPSLog.Location = New System.Drawing.Point(89, 420)
        Me.txtCUPSLog.Name = "txtCUPSLog"
        Me.txtCUPSLog.Size = New System.Drawing.Size(140, 20)
        Me.txtCUPSLog.TabIndex = 231
        '
        'txtFechaHastaAbonadosLog
        '
        Me.txtFechaHastaAbonadosLog.Location = New System.Drawing.Point(8, 446)
        Me.txtFechaHastaAbonadosLog.Name = "txtFechaHastaAbonadosLog"
        Me.txtFechaHastaAbonadosLog.Size = New System.Drawing.Size(62, 20)
        Me.txtFechaHastaAbonadosLog.TabIndex = 230
        '
        'txtFechaDesdeAbonadosLog
        '
        Me.txtFechaDesdeAbonadosLog.Location = New System.Drawing.Point(8, 420)
        Me.txtFechaDesdeAbonadosLog.Name = "txtFechaDesdeAbonadosLog"
        Me.txtFechaDesdeAbonadosLog.Size = New System.Drawing.Size(62, 20)
        Me.txtFechaDesdeAbonadosLog.TabIndex = 229
        '
        'dtpFechaHastaAbonadosLog
        '
        Me.dtpFechaHastaAbonadosLog.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaHastaAbonadosLog.Location = New System.Drawing.Point(8, 446)
        Me.dtpFechaHastaAbonadosLog.Name = "dtpFechaHastaAbonadosLog"
        Me.dtpFechaHastaAbonadosLog.Size = New System.Drawing.Size(80, 20)
        Me.dtpFechaHastaAbonadosLog.TabIndex = 228
        '
        'dtpFechaDesdeAbonadosLog
        '
        Me.dtpFechaDesdeAbonadosLog.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaDesdeAbonadosLog.Location = New System.Drawing.Point(8, 420)
        Me.dtpFechaDesdeAbonadosLog.Name = "dtpFechaDesdeAbonadosLog"
        Me.dtpFechaDesdeAbonadosLog.Size = New System.Drawing.Size(80, 20)
        Me.dtpFechaDesdeAbonadosLog.TabIndex = 227
        '
        'gridAbonadosLog
        '
        Me.gridAbonadosLog.AllowColMove = False
        Me.gridAbonadosLog.AllowColSelect = False
        Me.gridAbonadosLog.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridAbonadosLog.AllowSort = False
        Me.gridAbonadosLog.AllowUpdate = False
        Me.gridAbonadosLog.AllowUpdateOnBlur = False
        Me.gridAbonadosLog.AlternatingRows = True
        Me.gridAbonadosLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridAbonadosLog.EmptyRows = True
        Me.gridAbonadosLog.ExtendRightColumn = True
        Me.gridAbonadosLog.FetchRowStyles = True
        Me.gridAbonadosLog.Images.Add(CType(resources.GetObject("gridAbonadosLog.Images"), System.Drawing.Image))
        Me.gridAbonadosLog.Location = New System.Drawing.Point(8, 9)
        Me.gridAbonadosLog.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        Me.gridAbonadosLog.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridAbonadosLog.Name = "gridAbonadosLog"
        Me.gridAbonadosLog.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridAbonadosLog.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridAbonadosLog.PreviewInfo.ZoomFactor = 75.0R
        Me.gridAbonadosLog.PrintInfo.PageSettings = CType(resources.GetObject("gridAbonadosLog.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridAbonadosLog.PropBag = resources.GetString("gridAbonadosLog.PropBag")
        Me.gridAbonadosLog.RecordSelectors = False
        Me.gridAbonadosLog.Size = New System.Drawing.Size(983, 395)
        Me.gridAbonadosLog.TabIndex = 215
        Me.gridAbonadosLog.Text = "C1TrueDBGrid1"
        '
        'tabCentros
        '
        Me.tabCentros.Controls.Add(Me.GroupBox3)
        Me.tabCentros.Controls.Add(Me.btnVerMarcadosCentros)
        Me.tabCentros.Controls.Add(Me.btnDesmarcarSincronizarCentro)
        Me.tabCentros.Controls.Add(Me.btnMarcarSincronizarCentro)
        Me.tabCentros.Controls.Add(Me.chkSeleccionarTodosCentros)
        Me.tabCentros.Controls.Add(Me.lblResultadosCentros)
        Me.tabCentros.Controls.Add(Me.gridBuscarCentros)
        Me.tabCentros.Controls.Add(Me.gridDatosCentros)
        Me.tabCentros.Controls.Add(Me.btnBuscarCentros)
        Me.tabCentros.Controls.Add(Me.txtCPCentro)
        Me.tabCentros.Controls.Add(Me.Label17)
        Me.tabCentros.Controls.Add(Me.txtCalleCentro)
        Me.tabCentros.Controls.Add(Me.Label15)
        Me.tabCentros.Controls.Add(Me.txtPoblacionCentro)
        Me.tabCentros.Controls.Add(Me.Label16)
        Me.tabCentros.Controls.Add(Me.btnBuscarCentroCod2)
        Me.tabCentros.Controls.Add(Me.txtCodCentro2)
        Me.tabCentros.Controls.Add(Me.Label14)
        Me.tabCentros.Controls.Add(Me.txtNomCentro2)
        Me.tabCentros.Controls.Add(Me.btnBuscarCentroNom2)
        Me.tabCentros.Controls.Add(Me.pnlMarcadosCentros)
        Me.tabCentros.Location = New System.Drawing.Point(4, 23)
        Me.tabCentros.Name = "tabCentros"
        Me.tabCentros.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCentros.Size = New System.Drawing.Size(997, 473)
        Me.tabCentros.TabIndex = 1
        Me.tabCentros.Text = "Centros de Transformación"
        Me.tabCentros.UseVisualStyleBackColor = True
        '
        'btnVerMarcadosCentros
        '
        Me.btnVerMarcadosCentros.Image = My.Resources.Resources.find
        Me.btnVerMarcadosCentros.Location = New System.Drawing.Point(669, 405)
        Me.btnVerMarcadosCentros.Name = "btnVerMarcadosCentros"
        Me.btnVerMarcadosCentros.Size = New System.Drawing.Size(194, 35)
        Me.btnVerMarcadosCentros.TabIndex = 225
        Me.btnVerMarcadosCentros.Text = "Ver todos los marcados"
        Me.btnVerMarcadosCentros.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnVerMarcadosCentros.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnVerMarcadosCentros.UseVisualStyleBackColor = True
        '
        'btnDesmarcarSincronizarCentro
        '
        Me.btnDesmarcarSincronizarCentro.Image = My.Resources.Resources.delete2
        Me.btnDesmarcarSincronizarCentro.Location = New System.Drawing.Point(322, 405)
        Me.btnDesmarcarSincronizarCentro.Name = "btnDesmarcarSincronizarCentro"
        Me.btnDesmarcarSincronizarCentro.Size = New System.Drawing.Size(191, 35)
        Me.btnDesmarcarSincronizarCentro.TabIndex = 224
        Me.btnDesmarcarSincronizarCentro.Text = "Desmarcar para Sincronizar"
        Me.btnDesmarcarSincronizarCentro.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDesmarcarSincronizarCentro.UseVisualStyleBackColor = True
        '
        'btnMarcarSincronizarCentro
        '
        Me.btnMarcarSincronizarCentro.Image = My.Resources.Resources.add2
        Me.btnMarcarSincronizarCentro.Location = New System.Drawing.Point(134, 405)
        Me.btnMarcarSincronizarCentro.Name = "btnMarcarSincronizarCentro"
        Me.btnMarcarSincronizarCentro.Size = New System.Drawing.Size(179, 35)
        Me.btnMarcarSincronizarCentro.TabIndex = 223
        Me.btnMarcarSincronizarCentro.Text = "Marcar para Sincronizar"
        Me.btnMarcarSincronizarCentro.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnMarcarSincronizarCentro.UseVisualStyleBackColor = True
        '
        'chkSeleccionarTodosCentros
        '
        Me.chkSeleccionarTodosCentros.AutoSize = True
        Me.chkSeleccionarTodosCentros.Location = New System.Drawing.Point(134, 381)
        Me.chkSeleccionarTodosCentros.Name = "chkSeleccionarTodosCentros"
        Me.chkSeleccionarTodosCentros.Size = New System.Drawing.Size(125, 18)
        Me.chkSeleccionarTodosCentros.TabIndex = 222
        Me.chkSeleccionarTodosCentros.Text = "Seleccionar todos"
        Me.chkSeleccionarTodosCentros.UseVisualStyleBackColor = True
        '
        'lblResultadosCentros
        '
        Me.lblResultadosCentros.AutoSize = True
        Me.lblResultadosCentros.Location = New System.Drawing.Point(446, 382)
        Me.lblResultadosCentros.Name = "lblResultadosCentros"
        Me.lblResultadosCentros.Size = New System.Drawing.Size(0, 14)
        Me.lblResultadosCentros.TabIndex = 219
        '
        'gridBuscarCentros
        '
        Me.gridBuscarCentros.AllowColMove = False
        Me.gridBuscarCentros.AllowColSelect = False
        Me.gridBuscarCentros.AllowFilter = False
        Me.gridBuscarCentros.AllowSort = False
        Me.gridBuscarCentros.AllowUpdate = False
        Me.gridBuscarCentros.AllowUpdateOnBlur = False
        Me.gridBuscarCentros.EmptyRows = True
        Me.gridBuscarCentros.ExtendRightColumn = True
        Me.gridBuscarCentros.Images.Add(CType(resources.GetObject("gridBuscarCentros.Images"), System.Drawing.Image))
        Me.gridBuscarCentros.Location = New System.Drawing.Point(182, 38)
        Me.gridBuscarCentros.Name = "gridBuscarCentros"
        Me.gridBuscarCentros.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBuscarCentros.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBuscarCentros.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBuscarCentros.PrintInfo.PageSettings = CType(resources.GetObject("gridBuscarCentros.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBuscarCentros.PropBag = resources.GetString("gridBuscarCentros.PropBag")
        Me.gridBuscarCentros.RecordSelectors = False
        Me.gridBuscarCentros.Size = New System.Drawing.Size(472, 84)
        Me.gridBuscarCentros.TabIndex = 216
        Me.gridBuscarCentros.Text = "C1TrueDBGrid1"
        Me.gridBuscarCentros.Visible = False
        '
        'gridDatosCentros
        '
        Me.gridDatosCentros.AllowColMove = False
        Me.gridDatosCentros.AllowColSelect = False
        Me.gridDatosCentros.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridDatosCentros.AllowSort = False
        Me.gridDatosCentros.AllowUpdate = False
        Me.gridDatosCentros.AllowUpdateOnBlur = False
        Me.gridDatosCentros.AlternatingRows = True
        Me.gridDatosCentros.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridDatosCentros.EmptyRows = True
        Me.gridDatosCentros.FetchRowStyles = True
        Me.gridDatosCentros.Images.Add(CType(resources.GetObject("gridDatosCentros.Images"), System.Drawing.Image))
        Me.gridDatosCentros.Location = New System.Drawing.Point(134, 110)
        Me.gridDatosCentros.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        Me.gridDatosCentros.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridDatosCentros.Name = "gridDatosCentros"
        Me.gridDatosCentros.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatosCentros.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatosCentros.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatosCentros.PrintInfo.PageSettings = CType(resources.GetObject("gridDatosCentros.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatosCentros.PropBag = resources.GetString("gridDatosCentros.PropBag")
        Me.gridDatosCentros.Size = New System.Drawing.Size(729, 257)
        Me.gridDatosCentros.TabIndex = 218
        Me.gridDatosCentros.Text = "C1TrueDBGrid1"
        '
        'btnBuscarCentros
        '
        Me.btnBuscarCentros.Image = My.Resources.Resources.Computer_Monitor_icon
        Me.btnBuscarCentros.Location = New System.Drawing.Point(845, 17)
        Me.btnBuscarCentros.Name = "btnBuscarCentros"
        Me.btnBuscarCentros.Size = New System.Drawing.Size(137, 75)
        Me.btnBuscarCentros.TabIndex = 217
        Me.btnBuscarCentros.Text = "Buscar Centros"
        Me.btnBuscarCentros.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBuscarCentros.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnBuscarCentros.UseVisualStyleBackColor = True
        '
        'txtCPCentro
        '
        Me.txtCPCentro.Location = New System.Drawing.Point(590, 45)
        Me.txtCPCentro.Name = "txtCPCentro"
        Me.txtCPCentro.Size = New System.Drawing.Size(64, 20)
        Me.txtCPCentro.TabIndex = 204
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(562, 48)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(22, 14)
        Me.Label17.TabIndex = 203
        Me.Label17.Text = "CP"
        '
        'txtCalleCentro
        '
        Me.txtCalleCentro.Location = New System.Drawing.Point(318, 45)
        Me.txtCalleCentro.Name = "txtCalleCentro"
        Me.txtCalleCentro.Size = New System.Drawing.Size(210, 20)
        Me.txtCalleCentro.TabIndex = 202
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(278, 48)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(34, 14)
        Me.Label15.TabIndex = 201
        Me.Label15.Text = "Calle"
        '
        'txtPoblacionCentro
        '
        Me.txtPoblacionCentro.Location = New System.Drawing.Point(85, 45)
        Me.txtPoblacionCentro.Name = "txtPoblacionCentro"
        Me.txtPoblacionCentro.Size = New System.Drawing.Size(174, 20)
        Me.txtPoblacionCentro.TabIndex = 200
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(19, 48)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(60, 14)
        Me.Label16.TabIndex = 199
        Me.Label16.Text = "Población"
        '
        'btnBuscarCentroCod2
        '
        Me.btnBuscarCentroCod2.Image = CType(resources.GetObject("btnBuscarCentroCod2.Image"), System.Drawing.Image)
        Me.btnBuscarCentroCod2.Location = New System.Drawing.Point(241, 16)
        Me.btnBuscarCentroCod2.Name = "btnBuscarCentroCod2"
        Me.btnBuscarCentroCod2.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarCentroCod2.TabIndex = 187
        Me.btnBuscarCentroCod2.UseVisualStyleBackColor = True
        '
        'txtCodCentro2
        '
        Me.txtCodCentro2.Location = New System.Drawing.Point(182, 17)
        Me.txtCodCentro2.Name = "txtCodCentro2"
        Me.txtCodCentro2.Size = New System.Drawing.Size(57, 20)
        Me.txtCodCentro2.TabIndex = 186
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(19, 20)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(150, 14)
        Me.Label14.TabIndex = 183
        Me.Label14.Text = "Centro de transformación"
        '
        'txtNomCentro2
        '
        Me.txtNomCentro2.Location = New System.Drawing.Point(265, 17)
        Me.txtNomCentro2.Name = "txtNomCentro2"
        Me.txtNomCentro2.Size = New System.Drawing.Size(364, 20)
        Me.txtNomCentro2.TabIndex = 184
        '
        'btnBuscarCentroNom2
        '
        Me.btnBuscarCentroNom2.Image = CType(resources.GetObject("btnBuscarCentroNom2.Image"), System.Drawing.Image)
        Me.btnBuscarCentroNom2.Location = New System.Drawing.Point(632, 16)
        Me.btnBuscarCentroNom2.Name = "btnBuscarCentroNom2"
        Me.btnBuscarCentroNom2.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarCentroNom2.TabIndex = 185
        Me.btnBuscarCentroNom2.UseVisualStyleBackColor = True
        '
        'pnlMarcadosCentros
        '
        Me.pnlMarcadosCentros.Controls.Add(Me.lblResultadosMarcadosCentros)
        Me.pnlMarcadosCentros.Controls.Add(Me.gridMarcadosCentros)
        Me.pnlMarcadosCentros.Controls.Add(Me.btnCerrarPanelMarcadosCentros)
        Me.pnlMarcadosCentros.Controls.Add(Me.btnDesmarcarTodosCentros)
        Me.pnlMarcadosCentros.Controls.Add(Me.btnExportarExcelCentros)
        Me.pnlMarcadosCentros.Controls.Add(Me.Label18)
        Me.pnlMarcadosCentros.Controls.Add(Me.btnEnviarCentros)
        Me.pnlMarcadosCentros.Controls.Add(Me.Label19)
        Me.pnlMarcadosCentros.Location = New System.Drawing.Point(6, 7)
        Me.pnlMarcadosCentros.Name = "pnlMarcadosCentros"
        Me.pnlMarcadosCentros.Size = New System.Drawing.Size(985, 459)
        Me.pnlMarcadosCentros.TabIndex = 226
        Me.pnlMarcadosCentros.Visible = False
        '
        'lblResultadosMarcadosCentros
        '
        Me.lblResultadosMarcadosCentros.AutoSize = True
        Me.lblResultadosMarcadosCentros.Location = New System.Drawing.Point(746, 396)
        Me.lblResultadosMarcadosCentros.Name = "lblResultadosMarcadosCentros"
        Me.lblResultadosMarcadosCentros.Size = New System.Drawing.Size(0, 14)
        Me.lblResultadosMarcadosCentros.TabIndex = 227
        '
        'gridMarcadosCentros
        '
        Me.gridMarcadosCentros.AllowColMove = False
        Me.gridMarcadosCentros.AllowColSelect = False
        Me.gridMarcadosCentros.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridMarcadosCentros.AllowSort = False
        Me.gridMarcadosCentros.AllowUpdate = False
        Me.gridMarcadosCentros.AllowUpdateOnBlur = False
        Me.gridMarcadosCentros.AlternatingRows = True
        Me.gridMarcadosCentros.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridMarcadosCentros.EmptyRows = True
        Me.gridMarcadosCentros.FetchRowStyles = True
        Me.gridMarcadosCentros.Images.Add(CType(resources.GetObject("gridMarcadosCentros.Images"), System.Drawing.Image))
        Me.gridMarcadosCentros.Location = New System.Drawing.Point(128, 41)
        Me.gridMarcadosCentros.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        Me.gridMarcadosCentros.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridMarcadosCentros.Name = "gridMarcadosCentros"
        Me.gridMarcadosCentros.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridMarcadosCentros.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridMarcadosCentros.PreviewInfo.ZoomFactor = 75.0R
        Me.gridMarcadosCentros.PrintInfo.PageSettings = CType(resources.GetObject("gridMarcadosCentros.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridMarcadosCentros.PropBag = resources.GetString("gridMarcadosCentros.PropBag")
        Me.gridMarcadosCentros.Size = New System.Drawing.Size(729, 348)
        Me.gridMarcadosCentros.TabIndex = 226
        Me.gridMarcadosCentros.Text = "C1TrueDBGrid1"
        '
        'btnCerrarPanelMarcadosCentros
        '
        Me.btnCerrarPanelMarcadosCentros.Image = My.Resources.Resources.exit2
        Me.btnCerrarPanelMarcadosCentros.Location = New System.Drawing.Point(945, 0)
        Me.btnCerrarPanelMarcadosCentros.Name = "btnCerrarPanelMarcadosCentros"
        Me.btnCerrarPanelMarcadosCentros.Size = New System.Drawing.Size(38, 38)
        Me.btnCerrarPanelMarcadosCentros.TabIndex = 221
        Me.btnCerrarPanelMarcadosCentros.UseVisualStyleBackColor = True
        '
        'btnDesmarcarTodosCentros
        '
        Me.btnDesmarcarTodosCentros.Image = My.Resources.Resources.delete2
        Me.btnDesmarcarTodosCentros.Location = New System.Drawing.Point(841, 413)
        Me.btnDesmarcarTodosCentros.Name = "btnDesmarcarTodosCentros"
        Me.btnDesmarcarTodosCentros.Size = New System.Drawing.Size(138, 35)
        Me.btnDesmarcarTodosCentros.TabIndex = 222
        Me.btnDesmarcarTodosCentros.Text = "Desmarcar todos"
        Me.btnDesmarcarTodosCentros.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDesmarcarTodosCentros.UseVisualStyleBackColor = True
        '
        'btnExportarExcelCentros
        '
        Me.btnExportarExcelCentros.Image = My.Resources.Resources.excel
        Me.btnExportarExcelCentros.Location = New System.Drawing.Point(6, 411)
        Me.btnExportarExcelCentros.Name = "btnExportarExcelCentros"
        Me.btnExportarExcelCentros.Size = New System.Drawing.Size(40, 40)
        Me.btnExportarExcelCentros.TabIndex = 225
        Me.btnExportarExcelCentros.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(849, 411)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(0, 14)
        Me.Label18.TabIndex = 224
        '
        'btnEnviarCentros
        '
        Me.btnEnviarCentros.Image = My.Resources.Resources.Enviar
        Me.btnEnviarCentros.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnEnviarCentros.Location = New System.Drawing.Point(401, 411)
        Me.btnEnviarCentros.Name = "btnEnviarCentros"
        Me.btnEnviarCentros.Size = New System.Drawing.Size(177, 44)
        Me.btnEnviarCentros.TabIndex = 223
        Me.btnEnviarCentros.Text = "  Enviar Centros a GIS"
        Me.btnEnviarCentros.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEnviarCentros.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(263, 13)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(465, 15)
        Me.Label19.TabIndex = 222
        Me.Label19.Text = "Consulta de Todos los Centros de Transformación Marcados para Sincronización"
        '
        'tabCentrosLog
        '
        Me.tabCentrosLog.Controls.Add(Me.lblResultadoLogCentros)
        Me.tabCentrosLog.Controls.Add(Me.txtResultadoCentroLog)
        Me.tabCentrosLog.Controls.Add(Me.txtCPCentroLog)
        Me.tabCentrosLog.Controls.Add(Me.txtPoblacionCentroLog)
        Me.tabCentrosLog.Controls.Add(Me.txtDireccionCentroLog)
        Me.tabCentrosLog.Controls.Add(Me.txtNombreCentroLog)
        Me.tabCentrosLog.Controls.Add(Me.txtCodCentroLog)
        Me.tabCentrosLog.Controls.Add(Me.txtFechaHastaLogCentros)
        Me.tabCentrosLog.Controls.Add(Me.txtFechaDesdeLogCentros)
        Me.tabCentrosLog.Controls.Add(Me.gridCentrosLog)
        Me.tabCentrosLog.Controls.Add(Me.dtpFechaHastaLogCentros)
        Me.tabCentrosLog.Controls.Add(Me.dtpFechaDesdeLogCentros)
        Me.tabCentrosLog.Location = New System.Drawing.Point(4, 22)
        Me.tabCentrosLog.Name = "tabCentrosLog"
        Me.tabCentrosLog.Size = New System.Drawing.Size(997, 474)
        Me.tabCentrosLog.TabIndex = 3
        Me.tabCentrosLog.Text = "Centros de Transformación - Log"
        Me.tabCentrosLog.UseVisualStyleBackColor = True
        '
        'lblResultadoLogCentros
        '
        Me.lblResultadoLogCentros.AutoSize = True
        Me.lblResultadoLogCentros.Location = New System.Drawing.Point(447, 451)
        Me.lblResultadoLogCentros.Name = "lblResultadoLogCentros"
        Me.lblResultadoLogCentros.Size = New System.Drawing.Size(0, 14)
        Me.lblResultadoLogCentros.TabIndex = 226
        '
        'txtResultadoCentroLog
        '
        Me.txtResultadoCentroLog.Location = New System.Drawing.Point(775, 419)
        Me.txtResultadoCentroLog.Name = "txtResultadoCentroLog"
        Me.txtResultadoCentroLog.Size = New System.Drawing.Size(198, 20)
        Me.txtResultadoCentroLog.TabIndex = 225
        '
        'txtCPCentroLog
        '
        Me.txtCPCentroLog.Location = New System.Drawing.Point(725, 419)
        Me.txtCPCentroLog.Name = "txtCPCentroLog"
        Me.txtCPCentroLog.Size = New System.Drawing.Size(49, 20)
        Me.txtCPCentroLog.TabIndex = 224
        '
        'txtPoblacionCentroLog
        '
        Me.txtPoblacionCentroLog.Location = New System.Drawing.Point(542, 419)
        Me.txtPoblacionCentroLog.Name = "txtPoblacionCentroLog"
        Me.txtPoblacionCentroLog.Size = New System.Drawing.Size(182, 20)
        Me.txtPoblacionCentroLog.TabIndex = 223
        '
        'txtDireccionCentroLog
        '
        Me.txtDireccionCentroLog.Location = New System.Drawing.Point(342, 419)
        Me.txtDireccionCentroLog.Name = "txtDireccionCentroLog"
        Me.txtDireccionCentroLog.Size = New System.Drawing.Size(199, 20)
        Me.txtDireccionCentroLog.TabIndex = 222
        '
        'txtNombreCentroLog
        '
        Me.txtNombreCentroLog.Location = New System.Drawing.Point(142, 419)
        Me.txtNombreCentroLog.Name = "txtNombreCentroLog"
        Me.txtNombreCentroLog.Size = New System.Drawing.Size(199, 20)
        Me.txtNombreCentroLog.TabIndex = 221
        '
        'txtCodCentroLog
        '
        Me.txtCodCentroLog.Location = New System.Drawing.Point(89, 419)
        Me.txtCodCentroLog.Name = "txtCodCentroLog"
        Me.txtCodCentroLog.Size = New System.Drawing.Size(52, 20)
        Me.txtCodCentroLog.TabIndex = 220
        '
        'txtFechaHastaLogCentros
        '
        Me.txtFechaHastaLogCentros.Location = New System.Drawing.Point(8, 445)
        Me.txtFechaHastaLogCentros.Name = "txtFechaHastaLogCentros"
        Me.txtFechaHastaLogCentros.Size = New System.Drawing.Size(62, 20)
        Me.txtFechaHastaLogCentros.TabIndex = 219
        '
        'txtFechaDesdeLogCentros
        '
        Me.txtFechaDesdeLogCentros.Location = New System.Drawing.Point(8, 419)
        Me.txtFechaDesdeLogCentros.Name = "txtFechaDesdeLogCentros"
        Me.txtFechaDesdeLogCentros.Size = New System.Drawing.Size(62, 20)
        Me.txtFechaDesdeLogCentros.TabIndex = 218
        '
        'gridCentrosLog
        '
        Me.gridCentrosLog.AllowColMove = False
        Me.gridCentrosLog.AllowColSelect = False
        Me.gridCentrosLog.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridCentrosLog.AllowSort = False
        Me.gridCentrosLog.AllowUpdate = False
        Me.gridCentrosLog.AllowUpdateOnBlur = False
        Me.gridCentrosLog.AlternatingRows = True
        Me.gridCentrosLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridCentrosLog.EmptyRows = True
        Me.gridCentrosLog.ExtendRightColumn = True
        Me.gridCentrosLog.FetchRowStyles = True
        Me.gridCentrosLog.Images.Add(CType(resources.GetObject("gridCentrosLog.Images"), System.Drawing.Image))
        Me.gridCentrosLog.Location = New System.Drawing.Point(8, 9)
        Me.gridCentrosLog.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRowRaiseCell
        Me.gridCentrosLog.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.Simple
        Me.gridCentrosLog.Name = "gridCentrosLog"
        Me.gridCentrosLog.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridCentrosLog.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridCentrosLog.PreviewInfo.ZoomFactor = 75.0R
        Me.gridCentrosLog.PrintInfo.PageSettings = CType(resources.GetObject("gridCentrosLog.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridCentrosLog.PropBag = resources.GetString("gridCentrosLog.PropBag")
        Me.gridCentrosLog.RecordSelectors = False
        Me.gridCentrosLog.Size = New System.Drawing.Size(981, 397)
        Me.gridCentrosLog.TabIndex = 219
        Me.gridCentrosLog.Text = "C1TrueDBGrid1"
        '
        'dtpFechaHastaLogCentros
        '
        Me.dtpFechaHastaLogCentros.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaHastaLogCentros.Location = New System.Drawing.Point(8, 445)
        Me.dtpFechaHastaLogCentros.Name = "dtpFechaHastaLogCentros"
        Me.dtpFechaHastaLogCentros.Size = New System.Drawing.Size(80, 20)
        Me.dtpFechaHastaLogCentros.TabIndex = 188
        '
        'dtpFechaDesdeLogCentros
        '
        Me.dtpFechaDesdeLogCentros.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFechaDesdeLogCentros.Location = New System.Drawing.Point(8, 419)
        Me.dtpFechaDesdeLogCentros.Name = "dtpFechaDesdeLogCentros"
        Me.dtpFechaDesdeLogCentros.Size = New System.Drawing.Size(80, 20)
        Me.dtpFechaDesdeLogCentros.TabIndex = 187
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Location = New System.Drawing.Point(31, 310)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(96, 67)
        Me.GroupBox3.TabIndex = 227
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Operación"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 19)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(79, 18)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Actualizar"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(8, 43)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(69, 18)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Insertar"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'frmSincronizacionGIS_SIGE
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1029, 594)
        Me.Controls.Add(Me.tabControl1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "frmSincronizacionGIS_SIGE"
        Me.Text = "Sincronización GIS - SIGE"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.tabControl1.ResumeLayout(False)
        Me.tabAbonados.ResumeLayout(False)
        Me.tabAbonados.PerformLayout()
        CType(Me.gridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlMarcados.ResumeLayout(False)
        Me.pnlMarcados.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.gridMarcados, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAbonadosLog.ResumeLayout(False)
        Me.tabAbonadosLog.PerformLayout()
        CType(Me.gridAbonadosLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCentros.ResumeLayout(False)
        Me.tabCentros.PerformLayout()
        CType(Me.gridBuscarCentros, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridDatosCentros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMarcadosCentros.ResumeLayout(False)
        Me.pnlMarcadosCentros.PerformLayout()
        CType(Me.gridMarcadosCentros, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCentrosLog.ResumeLayout(False)
        Me.tabCentrosLog.PerformLayout()
        CType(Me.gridCentrosLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
