Partial Class SIPS
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SIPS))
        Me.pnlDetalleGeneral = New System.Windows.Forms.TabControl()
        Me.tabBuscar = New System.Windows.Forms.TabPage()
        Me.pnlNoEncontrados = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.lblNoEncontrados = New System.Windows.Forms.Label()
        Me.txtNoEncontrados = New System.Windows.Forms.TextBox()
        Me.btnCerrarNoEncontrados = New System.Windows.Forms.Button()
        Me.pnlImportarExcel = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnBuscarCups = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtHojaImportar = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtFicheroImportar = New System.Windows.Forms.TextBox()
        Me.btnFicheroImportar = New System.Windows.Forms.Button()
        Me.btnCerrarImportar = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btnImportarCups = New System.Windows.Forms.Button()
        Me.pnlDetalle1 = New System.Windows.Forms.Panel()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.btnTraspasarConsumosDetalleBus = New System.Windows.Forms.Button()
        Me.gridConsumos1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.txtDireccionSum = New System.Windows.Forms.TextBox()
        Me.txtPoblacionSum = New System.Windows.Forms.TextBox()
        Me.txtProvinciaSum = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.txtCUPSDet = New System.Windows.Forms.TextBox()
        Me.txtUltLec = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.txtDistribuidora = New System.Windows.Forms.TextBox()
        Me.txtTension = New System.Windows.Forms.TextBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.txtTarifa = New System.Windows.Forms.TextBox()
        Me.txtAltaContrato = New System.Windows.Forms.TextBox()
        Me.txtAltaInst = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.btnCerrarDetalle1 = New System.Windows.Forms.Button()
        Me.btnConfigurar = New System.Windows.Forms.Button()
        Me.pnlCargando = New System.Windows.Forms.Panel()
        Me.btnCancelarBusqueda = New System.Windows.Forms.Button()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.Cargando = New System.Windows.Forms.PictureBox()
        Me.pnlProgresoImportacion = New System.Windows.Forms.Panel()
        Me.lblProgresoImportacion = New System.Windows.Forms.Label()
        Me.CargandoImportacion = New System.Windows.Forms.PictureBox()
        Me.pnlExportar = New System.Windows.Forms.Panel()
        Me.pnlExportar2 = New System.Windows.Forms.Panel()
        Me.btnCerrarExportar = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.btnExportarInfo = New System.Windows.Forms.Button()
        Me.btnExportarConsumos = New System.Windows.Forms.Button()
        Me.btnExportarBus = New System.Windows.Forms.Button()
        Me.btnImportarExcelBus = New System.Windows.Forms.Button()
        Me.btnTraspasarSeleccionadosBus = New System.Windows.Forms.Button()
        Me.btnTraspasarMostradosBus = New System.Windows.Forms.Button()
        Me.pnlTraspasoBusqueda = New System.Windows.Forms.Panel()
        Me.Panel14 = New System.Windows.Forms.Panel()
        Me.btnCerrarPnlTraspasoBus = New System.Windows.Forms.Button()
        Me.btnTraspasarALTABus = New System.Windows.Forms.Button()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.btnTraspasarPotencialesBus = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.lblPagina = New System.Windows.Forms.Label()
        Me.btnAnterior = New System.Windows.Forms.Button()
        Me.btnSiguiente = New System.Windows.Forms.Button()
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.pnlFiltrar = New System.Windows.Forms.Panel()
        Me.txtFiltroCP = New System.Windows.Forms.TextBox()
        Me.cmbFiltroProvincia = New System.Windows.Forms.ComboBox()
        Me.btnLimpiarBus = New System.Windows.Forms.Button()
        Me.txtFiltroCiudad = New System.Windows.Forms.TextBox()
        Me.txtFiltroCUPS = New System.Windows.Forms.TextBox()
        Me.cmbFiltroDistribuidora = New System.Windows.Forms.ComboBox()
        Me.cmbFiltroTarifa = New System.Windows.Forms.ComboBox()
        Me.txtDis = New System.Windows.Forms.TextBox()
        Me.txtTar = New System.Windows.Forms.TextBox()
        Me.Buscar = New System.Windows.Forms.Button()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.txtFiltroProvincia = New System.Windows.Forms.TextBox()
        Me.pnlConfigurar = New System.Windows.Forms.Panel()
        Me.Panel15 = New System.Windows.Forms.Panel()
        Me.chkExportarConsumos = New System.Windows.Forms.CheckBox()
        Me.btnGuardarConfigurar = New System.Windows.Forms.Button()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.txtNResultados = New System.Windows.Forms.TextBox()
        Me.btnCerrarConfigurar = New System.Windows.Forms.Button()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.TraspasoClientes = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.pbr3 = New System.Windows.Forms.ProgressBar()
        Me.btnActualizarConsumos = New System.Windows.Forms.Button()
        Me.pbr2 = New System.Windows.Forms.ProgressBar()
        Me.btnRepaso = New System.Windows.Forms.Button()
        Me.pbr = New System.Windows.Forms.ProgressBar()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnTraspasoALTAS = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.tabRevision = New System.Windows.Forms.TabPage()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.chkContrato = New System.Windows.Forms.CheckBox()
        Me.btnExportarRev = New System.Windows.Forms.Button()
        Me.pnlExportarRev = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.btnExportarPDF = New System.Windows.Forms.Button()
        Me.btnExportarRevHTML = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnExportarRevExcel = New System.Windows.Forms.Button()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.chkAlta = New System.Windows.Forms.CheckBox()
        Me.dtpAlta = New System.Windows.Forms.DateTimePicker()
        Me.btnLimpiarFiltrosRev = New System.Windows.Forms.Button()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.cmbRevTarifa = New System.Windows.Forms.ComboBox()
        Me.cmbRevDis = New System.Windows.Forms.ComboBox()
        Me.txtRevCups = New System.Windows.Forms.TextBox()
        Me.txtRevDis = New System.Windows.Forms.TextBox()
        Me.txtRevNombre = New System.Windows.Forms.TextBox()
        Me.txtRevCiudad = New System.Windows.Forms.TextBox()
        Me.txtRevProvincia = New System.Windows.Forms.TextBox()
        Me.lblProgresoRev = New System.Windows.Forms.Label()
        Me.pbRev = New System.Windows.Forms.ProgressBar()
        Me.pnlDuplicados = New System.Windows.Forms.Panel()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.lblDuplicados = New System.Windows.Forms.Label()
        Me.txtDuplicados = New System.Windows.Forms.TextBox()
        Me.btnCerrarDuplicados = New System.Windows.Forms.Button()
        Me.btnDuplicados = New System.Windows.Forms.Button()
        Me.rbSinCambios = New System.Windows.Forms.RadioButton()
        Me.rbConCambios = New System.Windows.Forms.RadioButton()
        Me.rbTodosRev = New System.Windows.Forms.RadioButton()
        Me.gridRevision = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblContadorRev = New System.Windows.Forms.Label()
        Me.btnActRevision = New System.Windows.Forms.Button()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.TabUtilidades = New System.Windows.Forms.TabPage()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.ProgressBar5 = New System.Windows.Forms.ProgressBar()
        Me.tabBuscarV1 = New System.Windows.Forms.TabPage()
        Me.pnlCargandoListado = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblEstadoListado = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.pnlCargandoV1 = New System.Windows.Forms.Panel()
        Me.btnCancelarBusquedaV1 = New System.Windows.Forms.Button()
        Me.lblEstadoV1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pnlImportarExcelV1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnBuscarCupsV1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtHojaImportarV1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFicheroImportarV1 = New System.Windows.Forms.TextBox()
        Me.btnFicheroImportarV1 = New System.Windows.Forms.Button()
        Me.btnCerrarImportarV1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.pnlDetalle1V1 = New System.Windows.Forms.Panel()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.btnTraspasarConsumosDetalleBusV1 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtUltLecV1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtAltaContratoV1 = New System.Windows.Forms.TextBox()
        Me.gridConsumos1V1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDireccionSumV1 = New System.Windows.Forms.TextBox()
        Me.txtPoblacionSumV1 = New System.Windows.Forms.TextBox()
        Me.txtProvinciaSumV1 = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtDNI = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.txtDireccion = New System.Windows.Forms.TextBox()
        Me.txtPoblacion = New System.Windows.Forms.TextBox()
        Me.txtProvincia = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtTensionV1 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtTarV1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtAltaInstV1 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtDistribuidoraV1 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtCUPSDetV1 = New System.Windows.Forms.TextBox()
        Me.btnCerrarDetalle1V1 = New System.Windows.Forms.Button()
        Me.pnlConfigurarV1 = New System.Windows.Forms.Panel()
        Me.Panel25 = New System.Windows.Forms.Panel()
        Me.chkExportarConsumosV1 = New System.Windows.Forms.CheckBox()
        Me.btnGuardarConfigurarV1 = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtNResultadosV1 = New System.Windows.Forms.TextBox()
        Me.btnCerrarConfigurarV1 = New System.Windows.Forms.Button()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.btnConfigurarV1 = New System.Windows.Forms.Button()
        Me.pnlProgresoImportacionV1 = New System.Windows.Forms.Panel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.pnlExportarV1 = New System.Windows.Forms.Panel()
        Me.pnlExportar2V1 = New System.Windows.Forms.Panel()
        Me.btnCerrarExportarV1 = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.btnExportarInfoV1 = New System.Windows.Forms.Button()
        Me.btnExportarConsumosV1 = New System.Windows.Forms.Button()
        Me.pnlNoEncontradosV1 = New System.Windows.Forms.Panel()
        Me.Panel20 = New System.Windows.Forms.Panel()
        Me.lblNoEncontradosV1 = New System.Windows.Forms.Label()
        Me.txtNoEncontradosV1 = New System.Windows.Forms.TextBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.btnExportarBusV1 = New System.Windows.Forms.Button()
        Me.btnImportarExcelBusV1 = New System.Windows.Forms.Button()
        Me.btnTraspasarSeleccionadosBusV1 = New System.Windows.Forms.Button()
        Me.btnTraspasarMostradosBusV1 = New System.Windows.Forms.Button()
        Me.pnlTraspasoBusquedaV1 = New System.Windows.Forms.Panel()
        Me.Panel22 = New System.Windows.Forms.Panel()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.lblPaginaV1 = New System.Windows.Forms.Label()
        Me.btnAnteriorV1 = New System.Windows.Forms.Button()
        Me.btnSiguienteV1 = New System.Windows.Forms.Button()
        Me.gridDatosV1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Panel23 = New System.Windows.Forms.Panel()
        Me.btnListadoMun = New System.Windows.Forms.Button()
        Me.btnListadoProv = New System.Windows.Forms.Button()
        Me.txtFiltroNombreV1 = New System.Windows.Forms.TextBox()
        Me.txtFiltroCPV1 = New System.Windows.Forms.TextBox()
        Me.cmbFiltroProvinciaV1 = New System.Windows.Forms.ComboBox()
        Me.btnLimpiarBusV1 = New System.Windows.Forms.Button()
        Me.txtFiltroCiudadV1 = New System.Windows.Forms.TextBox()
        Me.txtFiltroCUPSV1 = New System.Windows.Forms.TextBox()
        Me.cmbFiltroDistribuidoraV1 = New System.Windows.Forms.ComboBox()
        Me.cmbFiltroTarifaV1 = New System.Windows.Forms.ComboBox()
        Me.TextBox18 = New System.Windows.Forms.TextBox()
        Me.lblTotalV1 = New System.Windows.Forms.Label()
        Me.TextBox19 = New System.Windows.Forms.TextBox()
        Me.txtTarifaV1 = New System.Windows.Forms.TextBox()
        Me.txtDisV1 = New System.Windows.Forms.TextBox()
        Me.txtFiltroProvinciaV1 = New System.Windows.Forms.TextBox()
        Me.BuscarV1 = New System.Windows.Forms.Button()
        Me.OpenFile = New System.Windows.Forms.OpenFileDialog()
        Me.Reloj = New System.Windows.Forms.Timer(Me.components)
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.save = New System.Windows.Forms.SaveFileDialog()
        Me.C1XLBook1 = New C1.C1Excel.C1XLBook()
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmdVerDetalle = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdVerCurvas = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlDetalleGeneral.SuspendLayout()
        Me.tabBuscar.SuspendLayout()
        Me.pnlNoEncontrados.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.pnlImportarExcel.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.pnlDetalle1.SuspendLayout()
        Me.Panel13.SuspendLayout()
        CType(Me.gridConsumos1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.pnlCargando.SuspendLayout()
        CType(Me.Cargando, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProgresoImportacion.SuspendLayout()
        CType(Me.CargandoImportacion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportar.SuspendLayout()
        Me.pnlExportar2.SuspendLayout()
        Me.pnlTraspasoBusqueda.SuspendLayout()
        Me.Panel14.SuspendLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFiltrar.SuspendLayout()
        Me.pnlConfigurar.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.TraspasoClientes.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tabRevision.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.pnlExportarRev.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.pnlDuplicados.SuspendLayout()
        Me.Panel10.SuspendLayout()
        CType(Me.gridRevision, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabUtilidades.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.tabBuscarV1.SuspendLayout()
        Me.pnlCargandoListado.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCargandoV1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlImportarExcelV1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlDetalle1V1.SuspendLayout()
        Me.Panel9.SuspendLayout()
        CType(Me.gridConsumos1V1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnlConfigurarV1.SuspendLayout()
        Me.Panel25.SuspendLayout()
        Me.pnlProgresoImportacionV1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExportarV1.SuspendLayout()
        Me.pnlExportar2V1.SuspendLayout()
        Me.pnlNoEncontradosV1.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.pnlTraspasoBusquedaV1.SuspendLayout()
        Me.Panel22.SuspendLayout()
        CType(Me.gridDatosV1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel23.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.ContextMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDetalleGeneral
        '
        Me.pnlDetalleGeneral.Controls.Add(Me.tabBuscar)
        Me.pnlDetalleGeneral.Controls.Add(Me.TraspasoClientes)
        Me.pnlDetalleGeneral.Controls.Add(Me.tabRevision)
        Me.pnlDetalleGeneral.Controls.Add(Me.TabUtilidades)
        Me.pnlDetalleGeneral.Controls.Add(Me.tabBuscarV1)
        Me.pnlDetalleGeneral.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlDetalleGeneral.Location = New System.Drawing.Point(3, 89)
        Me.pnlDetalleGeneral.Name = "pnlDetalleGeneral"
        Me.pnlDetalleGeneral.SelectedIndex = 0
        Me.pnlDetalleGeneral.Size = New System.Drawing.Size(1111, 532)
        Me.pnlDetalleGeneral.TabIndex = 0
        '
        'tabBuscar
        '
        Me.tabBuscar.Controls.Add(Me.pnlNoEncontrados)
        Me.tabBuscar.Controls.Add(Me.pnlImportarExcel)
        Me.tabBuscar.Controls.Add(Me.pnlDetalle1)
        Me.tabBuscar.Controls.Add(Me.btnConfigurar)
        Me.tabBuscar.Controls.Add(Me.pnlCargando)
        Me.tabBuscar.Controls.Add(Me.pnlProgresoImportacion)
        Me.tabBuscar.Controls.Add(Me.pnlExportar)
        Me.tabBuscar.Controls.Add(Me.btnExportarBus)
        Me.tabBuscar.Controls.Add(Me.btnImportarExcelBus)
        Me.tabBuscar.Controls.Add(Me.btnTraspasarSeleccionadosBus)
        Me.tabBuscar.Controls.Add(Me.btnTraspasarMostradosBus)
        Me.tabBuscar.Controls.Add(Me.pnlTraspasoBusqueda)
        Me.tabBuscar.Controls.Add(Me.Label43)
        Me.tabBuscar.Controls.Add(Me.lblPagina)
        Me.tabBuscar.Controls.Add(Me.btnAnterior)
        Me.tabBuscar.Controls.Add(Me.btnSiguiente)
        Me.tabBuscar.Controls.Add(Me.gridDatos)
        Me.tabBuscar.Controls.Add(Me.pnlFiltrar)
        Me.tabBuscar.Controls.Add(Me.pnlConfigurar)
        Me.tabBuscar.Location = New System.Drawing.Point(4, 23)
        Me.tabBuscar.Name = "tabBuscar"
        Me.tabBuscar.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBuscar.Size = New System.Drawing.Size(1103, 505)
        Me.tabBuscar.TabIndex = 5
        Me.tabBuscar.Text = "Búsqueda"
        Me.tabBuscar.UseVisualStyleBackColor = True
        '
        'pnlNoEncontrados
        '
        Me.pnlNoEncontrados.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlNoEncontrados.Controls.Add(Me.Panel8)
        Me.pnlNoEncontrados.Location = New System.Drawing.Point(574, 9)
        Me.pnlNoEncontrados.Name = "pnlNoEncontrados"
        Me.pnlNoEncontrados.Size = New System.Drawing.Size(516, 142)
        Me.pnlNoEncontrados.TabIndex = 293
        Me.pnlNoEncontrados.Visible = False
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.White
        Me.Panel8.Controls.Add(Me.lblNoEncontrados)
        Me.Panel8.Controls.Add(Me.txtNoEncontrados)
        Me.Panel8.Controls.Add(Me.btnCerrarNoEncontrados)
        Me.Panel8.Location = New System.Drawing.Point(3, 3)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(510, 136)
        Me.Panel8.TabIndex = 290
        '
        'lblNoEncontrados
        '
        Me.lblNoEncontrados.AutoSize = True
        Me.lblNoEncontrados.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoEncontrados.Location = New System.Drawing.Point(19, 20)
        Me.lblNoEncontrados.Name = "lblNoEncontrados"
        Me.lblNoEncontrados.Size = New System.Drawing.Size(245, 14)
        Me.lblNoEncontrados.TabIndex = 293
        Me.lblNoEncontrados.Text = "Los siguientes CUPS no se han encontrado"
        '
        'txtNoEncontrados
        '
        Me.txtNoEncontrados.BackColor = System.Drawing.Color.White
        Me.txtNoEncontrados.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNoEncontrados.Location = New System.Drawing.Point(22, 37)
        Me.txtNoEncontrados.Multiline = True
        Me.txtNoEncontrados.Name = "txtNoEncontrados"
        Me.txtNoEncontrados.ReadOnly = True
        Me.txtNoEncontrados.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNoEncontrados.Size = New System.Drawing.Size(466, 83)
        Me.txtNoEncontrados.TabIndex = 294
        '
        'btnCerrarNoEncontrados
        '
        Me.btnCerrarNoEncontrados.Image = My.Resources.Resources.cancel16
        Me.btnCerrarNoEncontrados.Location = New System.Drawing.Point(485, 3)
        Me.btnCerrarNoEncontrados.Name = "btnCerrarNoEncontrados"
        Me.btnCerrarNoEncontrados.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarNoEncontrados.TabIndex = 292
        Me.btnCerrarNoEncontrados.UseVisualStyleBackColor = True
        '
        'pnlImportarExcel
        '
        Me.pnlImportarExcel.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlImportarExcel.Controls.Add(Me.Panel6)
        Me.pnlImportarExcel.Location = New System.Drawing.Point(325, 18)
        Me.pnlImportarExcel.Name = "pnlImportarExcel"
        Me.pnlImportarExcel.Size = New System.Drawing.Size(516, 162)
        Me.pnlImportarExcel.TabIndex = 292
        Me.pnlImportarExcel.Visible = False
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.Controls.Add(Me.btnBuscarCups)
        Me.Panel6.Controls.Add(Me.Label24)
        Me.Panel6.Controls.Add(Me.txtHojaImportar)
        Me.Panel6.Controls.Add(Me.Label23)
        Me.Panel6.Controls.Add(Me.txtFicheroImportar)
        Me.Panel6.Controls.Add(Me.btnFicheroImportar)
        Me.Panel6.Controls.Add(Me.btnCerrarImportar)
        Me.Panel6.Controls.Add(Me.Label22)
        Me.Panel6.Controls.Add(Me.btnImportarCups)
        Me.Panel6.Location = New System.Drawing.Point(3, 3)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(510, 156)
        Me.Panel6.TabIndex = 290
        '
        'btnBuscarCups
        '
        Me.btnBuscarCups.AutoSize = True
        Me.btnBuscarCups.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarCups.Image = My.Resources.Resources.data_find
        Me.btnBuscarCups.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBuscarCups.Location = New System.Drawing.Point(157, 109)
        Me.btnBuscarCups.Name = "btnBuscarCups"
        Me.btnBuscarCups.Size = New System.Drawing.Size(157, 38)
        Me.btnBuscarCups.TabIndex = 298
        Me.btnBuscarCups.Text = "Mostrar por pantalla"
        Me.btnBuscarCups.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBuscarCups.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(19, 80)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(83, 14)
        Me.Label24.TabIndex = 297
        Me.Label24.Text = "Nombre HOJA"
        '
        'txtHojaImportar
        '
        Me.txtHojaImportar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHojaImportar.Location = New System.Drawing.Point(122, 77)
        Me.txtHojaImportar.Name = "txtHojaImportar"
        Me.txtHojaImportar.Size = New System.Drawing.Size(89, 20)
        Me.txtHojaImportar.TabIndex = 296
        Me.txtHojaImportar.Text = "HOJA1"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(19, 53)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(48, 14)
        Me.Label23.TabIndex = 293
        Me.Label23.Text = "Fichero"
        '
        'txtFicheroImportar
        '
        Me.txtFicheroImportar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFicheroImportar.Location = New System.Drawing.Point(122, 50)
        Me.txtFicheroImportar.Name = "txtFicheroImportar"
        Me.txtFicheroImportar.Size = New System.Drawing.Size(333, 20)
        Me.txtFicheroImportar.TabIndex = 294
        '
        'btnFicheroImportar
        '
        Me.btnFicheroImportar.Image = CType(resources.GetObject("btnFicheroImportar.Image"), System.Drawing.Image)
        Me.btnFicheroImportar.Location = New System.Drawing.Point(461, 48)
        Me.btnFicheroImportar.Name = "btnFicheroImportar"
        Me.btnFicheroImportar.Size = New System.Drawing.Size(24, 24)
        Me.btnFicheroImportar.TabIndex = 295
        Me.btnFicheroImportar.UseVisualStyleBackColor = True
        '
        'btnCerrarImportar
        '
        Me.btnCerrarImportar.Image = My.Resources.Resources.cancel16
        Me.btnCerrarImportar.Location = New System.Drawing.Point(485, 3)
        Me.btnCerrarImportar.Name = "btnCerrarImportar"
        Me.btnCerrarImportar.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarImportar.TabIndex = 292
        Me.btnCerrarImportar.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label22.Location = New System.Drawing.Point(178, 10)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(143, 16)
        Me.Label22.TabIndex = 291
        Me.Label22.Text = "Importar desde Excel"
        '
        'btnImportarCups
        '
        Me.btnImportarCups.AutoSize = True
        Me.btnImportarCups.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImportarCups.Image = My.Resources.Resources.Run
        Me.btnImportarCups.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarCups.Location = New System.Drawing.Point(320, 109)
        Me.btnImportarCups.Name = "btnImportarCups"
        Me.btnImportarCups.Size = New System.Drawing.Size(171, 38)
        Me.btnImportarCups.TabIndex = 290
        Me.btnImportarCups.Text = "Traspasar a potenciales"
        Me.btnImportarCups.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarCups.UseVisualStyleBackColor = True
        '
        'pnlDetalle1
        '
        Me.pnlDetalle1.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlDetalle1.Controls.Add(Me.Panel13)
        Me.pnlDetalle1.Location = New System.Drawing.Point(35, 21)
        Me.pnlDetalle1.Name = "pnlDetalle1"
        Me.pnlDetalle1.Size = New System.Drawing.Size(985, 378)
        Me.pnlDetalle1.TabIndex = 320
        Me.pnlDetalle1.Visible = False
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.White
        Me.Panel13.Controls.Add(Me.btnTraspasarConsumosDetalleBus)
        Me.Panel13.Controls.Add(Me.gridConsumos1)
        Me.Panel13.Controls.Add(Me.GroupBox3)
        Me.Panel13.Controls.Add(Me.GroupBox4)
        Me.Panel13.Controls.Add(Me.btnCerrarDetalle1)
        Me.Panel13.Location = New System.Drawing.Point(3, 3)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(979, 372)
        Me.Panel13.TabIndex = 0
        '
        'btnTraspasarConsumosDetalleBus
        '
        Me.btnTraspasarConsumosDetalleBus.Image = My.Resources.Resources.traspasar
        Me.btnTraspasarConsumosDetalleBus.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasarConsumosDetalleBus.Location = New System.Drawing.Point(525, 116)
        Me.btnTraspasarConsumosDetalleBus.Name = "btnTraspasarConsumosDetalleBus"
        Me.btnTraspasarConsumosDetalleBus.Size = New System.Drawing.Size(152, 26)
        Me.btnTraspasarConsumosDetalleBus.TabIndex = 243
        Me.btnTraspasarConsumosDetalleBus.Text = "Traspasar consumos"
        Me.btnTraspasarConsumosDetalleBus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTraspasarConsumosDetalleBus.UseVisualStyleBackColor = True
        '
        'gridConsumos1
        '
        Me.gridConsumos1.AllowColMove = False
        Me.gridConsumos1.AllowColSelect = False
        Me.gridConsumos1.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridConsumos1.AllowSort = False
        Me.gridConsumos1.AllowUpdate = False
        Me.gridConsumos1.AllowUpdateOnBlur = False
        Me.gridConsumos1.AlternatingRows = True
        Me.gridConsumos1.EmptyRows = True
        Me.gridConsumos1.ExtendRightColumn = True
        Me.gridConsumos1.FetchRowStyles = True
        Me.gridConsumos1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridConsumos1.Images.Add(CType(resources.GetObject("gridConsumos1.Images"), System.Drawing.Image))
        Me.gridConsumos1.Location = New System.Drawing.Point(19, 149)
        Me.gridConsumos1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridConsumos1.Name = "gridConsumos1"
        Me.gridConsumos1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridConsumos1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridConsumos1.PreviewInfo.ZoomFactor = 75.0R
        Me.gridConsumos1.PrintInfo.PageSettings = CType(resources.GetObject("gridConsumos1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridConsumos1.PropBag = resources.GetString("gridConsumos1.PropBag")
        Me.gridConsumos1.RecordSelectors = False
        Me.gridConsumos1.RecordSelectorWidth = 20
        Me.gridConsumos1.Size = New System.Drawing.Size(941, 213)
        Me.gridConsumos1.TabIndex = 238
        Me.gridConsumos1.Text = "C1TrueDBGrid1"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label47)
        Me.GroupBox3.Controls.Add(Me.txtDireccionSum)
        Me.GroupBox3.Controls.Add(Me.txtPoblacionSum)
        Me.GroupBox3.Controls.Add(Me.txtProvinciaSum)
        Me.GroupBox3.Controls.Add(Me.Label48)
        Me.GroupBox3.Controls.Add(Me.Label50)
        Me.GroupBox3.Location = New System.Drawing.Point(524, 9)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(416, 102)
        Me.GroupBox3.TabIndex = 28
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Punto de suministro"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(19, 22)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(58, 14)
        Me.Label47.TabIndex = 18
        Me.Label47.Text = "Dirección"
        '
        'txtDireccionSum
        '
        Me.txtDireccionSum.Enabled = False
        Me.txtDireccionSum.Location = New System.Drawing.Point(102, 19)
        Me.txtDireccionSum.Name = "txtDireccionSum"
        Me.txtDireccionSum.ReadOnly = True
        Me.txtDireccionSum.Size = New System.Drawing.Size(300, 20)
        Me.txtDireccionSum.TabIndex = 15
        '
        'txtPoblacionSum
        '
        Me.txtPoblacionSum.Location = New System.Drawing.Point(102, 45)
        Me.txtPoblacionSum.Name = "txtPoblacionSum"
        Me.txtPoblacionSum.ReadOnly = True
        Me.txtPoblacionSum.Size = New System.Drawing.Size(162, 20)
        Me.txtPoblacionSum.TabIndex = 16
        '
        'txtProvinciaSum
        '
        Me.txtProvinciaSum.Location = New System.Drawing.Point(102, 71)
        Me.txtProvinciaSum.Name = "txtProvinciaSum"
        Me.txtProvinciaSum.ReadOnly = True
        Me.txtProvinciaSum.Size = New System.Drawing.Size(162, 20)
        Me.txtProvinciaSum.TabIndex = 17
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(19, 48)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(60, 14)
        Me.Label48.TabIndex = 19
        Me.Label48.Text = "Poblacion"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(19, 74)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(57, 14)
        Me.Label50.TabIndex = 20
        Me.Label50.Text = "Provincia"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label59)
        Me.GroupBox4.Controls.Add(Me.Label45)
        Me.GroupBox4.Controls.Add(Me.txtCUPSDet)
        Me.GroupBox4.Controls.Add(Me.txtUltLec)
        Me.GroupBox4.Controls.Add(Me.Label55)
        Me.GroupBox4.Controls.Add(Me.txtDistribuidora)
        Me.GroupBox4.Controls.Add(Me.txtTension)
        Me.GroupBox4.Controls.Add(Me.Label46)
        Me.GroupBox4.Controls.Add(Me.Label56)
        Me.GroupBox4.Controls.Add(Me.Label58)
        Me.GroupBox4.Controls.Add(Me.txtTarifa)
        Me.GroupBox4.Controls.Add(Me.txtAltaContrato)
        Me.GroupBox4.Controls.Add(Me.txtAltaInst)
        Me.GroupBox4.Controls.Add(Me.Label57)
        Me.GroupBox4.Location = New System.Drawing.Point(19, 9)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(492, 131)
        Me.GroupBox4.TabIndex = 27
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Titular"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(17, 19)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(36, 14)
        Me.Label59.TabIndex = 8
        Me.Label59.Text = "CUPS"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(201, 99)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(82, 14)
        Me.Label45.TabIndex = 242
        Me.Label45.Text = "Última lectura"
        '
        'txtCUPSDet
        '
        Me.txtCUPSDet.Location = New System.Drawing.Point(107, 16)
        Me.txtCUPSDet.Name = "txtCUPSDet"
        Me.txtCUPSDet.ReadOnly = True
        Me.txtCUPSDet.Size = New System.Drawing.Size(163, 20)
        Me.txtCUPSDet.TabIndex = 1
        '
        'txtUltLec
        '
        Me.txtUltLec.Location = New System.Drawing.Point(291, 96)
        Me.txtUltLec.Name = "txtUltLec"
        Me.txtUltLec.ReadOnly = True
        Me.txtUltLec.Size = New System.Drawing.Size(82, 20)
        Me.txtUltLec.TabIndex = 241
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(17, 99)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(51, 14)
        Me.Label55.TabIndex = 26
        Me.Label55.Text = "Tensión"
        '
        'txtDistribuidora
        '
        Me.txtDistribuidora.Location = New System.Drawing.Point(107, 42)
        Me.txtDistribuidora.Name = "txtDistribuidora"
        Me.txtDistribuidora.ReadOnly = True
        Me.txtDistribuidora.Size = New System.Drawing.Size(353, 20)
        Me.txtDistribuidora.TabIndex = 13
        '
        'txtTension
        '
        Me.txtTension.Location = New System.Drawing.Point(107, 96)
        Me.txtTension.Name = "txtTension"
        Me.txtTension.ReadOnly = True
        Me.txtTension.Size = New System.Drawing.Size(82, 20)
        Me.txtTension.TabIndex = 25
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(17, 72)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(77, 14)
        Me.Label46.TabIndex = 240
        Me.Label46.Text = "Alta contrato"
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(201, 73)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(37, 14)
        Me.Label56.TabIndex = 24
        Me.Label56.Text = "Tarifa"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(17, 45)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(78, 14)
        Me.Label58.TabIndex = 14
        Me.Label58.Text = "Distribuidora"
        '
        'txtTarifa
        '
        Me.txtTarifa.Location = New System.Drawing.Point(291, 70)
        Me.txtTarifa.Name = "txtTarifa"
        Me.txtTarifa.ReadOnly = True
        Me.txtTarifa.Size = New System.Drawing.Size(82, 20)
        Me.txtTarifa.TabIndex = 23
        '
        'txtAltaContrato
        '
        Me.txtAltaContrato.Location = New System.Drawing.Point(107, 69)
        Me.txtAltaContrato.Name = "txtAltaContrato"
        Me.txtAltaContrato.ReadOnly = True
        Me.txtAltaContrato.Size = New System.Drawing.Size(82, 20)
        Me.txtAltaContrato.TabIndex = 239
        '
        'txtAltaInst
        '
        Me.txtAltaInst.Location = New System.Drawing.Point(378, 17)
        Me.txtAltaInst.Name = "txtAltaInst"
        Me.txtAltaInst.ReadOnly = True
        Me.txtAltaInst.Size = New System.Drawing.Size(82, 20)
        Me.txtAltaInst.TabIndex = 21
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(288, 20)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(90, 14)
        Me.Label57.TabIndex = 22
        Me.Label57.Text = "Alta instalación"
        '
        'btnCerrarDetalle1
        '
        Me.btnCerrarDetalle1.Image = My.Resources.Resources.cancel16
        Me.btnCerrarDetalle1.Location = New System.Drawing.Point(954, 3)
        Me.btnCerrarDetalle1.Name = "btnCerrarDetalle1"
        Me.btnCerrarDetalle1.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarDetalle1.TabIndex = 0
        Me.btnCerrarDetalle1.UseVisualStyleBackColor = True
        '
        'btnConfigurar
        '
        Me.btnConfigurar.Image = My.Resources.Resources.Run
        Me.btnConfigurar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnConfigurar.Location = New System.Drawing.Point(261, 461)
        Me.btnConfigurar.Margin = New System.Windows.Forms.Padding(0)
        Me.btnConfigurar.Name = "btnConfigurar"
        Me.btnConfigurar.Size = New System.Drawing.Size(114, 38)
        Me.btnConfigurar.TabIndex = 329
        Me.btnConfigurar.Text = "Configuración"
        Me.btnConfigurar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnConfigurar.UseVisualStyleBackColor = True
        '
        'pnlCargando
        '
        Me.pnlCargando.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCargando.Controls.Add(Me.btnCancelarBusqueda)
        Me.pnlCargando.Controls.Add(Me.lblEstado)
        Me.pnlCargando.Controls.Add(Me.Cargando)
        Me.pnlCargando.Location = New System.Drawing.Point(453, 178)
        Me.pnlCargando.Name = "pnlCargando"
        Me.pnlCargando.Size = New System.Drawing.Size(233, 93)
        Me.pnlCargando.TabIndex = 325
        Me.pnlCargando.Visible = False
        '
        'btnCancelarBusqueda
        '
        Me.btnCancelarBusqueda.Image = My.Resources.Resources.cancel16
        Me.btnCancelarBusqueda.Location = New System.Drawing.Point(208, 1)
        Me.btnCancelarBusqueda.Name = "btnCancelarBusqueda"
        Me.btnCancelarBusqueda.Size = New System.Drawing.Size(22, 22)
        Me.btnCancelarBusqueda.TabIndex = 327
        Me.btnCancelarBusqueda.UseVisualStyleBackColor = True
        '
        'lblEstado
        '
        Me.lblEstado.AutoSize = True
        Me.lblEstado.Location = New System.Drawing.Point(24, 18)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(184, 14)
        Me.lblEstado.TabIndex = 326
        Me.lblEstado.Text = "Conectando a la base de datos..."
        '
        'Cargando
        '
        Me.Cargando.Image = CType(resources.GetObject("Cargando.Image"), System.Drawing.Image)
        Me.Cargando.Location = New System.Drawing.Point(32, 42)
        Me.Cargando.Name = "Cargando"
        Me.Cargando.Size = New System.Drawing.Size(174, 42)
        Me.Cargando.TabIndex = 0
        Me.Cargando.TabStop = False
        '
        'pnlProgresoImportacion
        '
        Me.pnlProgresoImportacion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProgresoImportacion.Controls.Add(Me.lblProgresoImportacion)
        Me.pnlProgresoImportacion.Controls.Add(Me.CargandoImportacion)
        Me.pnlProgresoImportacion.Location = New System.Drawing.Point(449, 186)
        Me.pnlProgresoImportacion.Name = "pnlProgresoImportacion"
        Me.pnlProgresoImportacion.Size = New System.Drawing.Size(228, 85)
        Me.pnlProgresoImportacion.TabIndex = 327
        Me.pnlProgresoImportacion.Visible = False
        '
        'lblProgresoImportacion
        '
        Me.lblProgresoImportacion.AutoSize = True
        Me.lblProgresoImportacion.Location = New System.Drawing.Point(22, 15)
        Me.lblProgresoImportacion.Name = "lblProgresoImportacion"
        Me.lblProgresoImportacion.Size = New System.Drawing.Size(0, 14)
        Me.lblProgresoImportacion.TabIndex = 326
        '
        'CargandoImportacion
        '
        Me.CargandoImportacion.Image = CType(resources.GetObject("CargandoImportacion.Image"), System.Drawing.Image)
        Me.CargandoImportacion.Location = New System.Drawing.Point(30, 39)
        Me.CargandoImportacion.Name = "CargandoImportacion"
        Me.CargandoImportacion.Size = New System.Drawing.Size(174, 42)
        Me.CargandoImportacion.TabIndex = 0
        Me.CargandoImportacion.TabStop = False
        '
        'pnlExportar
        '
        Me.pnlExportar.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlExportar.Controls.Add(Me.pnlExportar2)
        Me.pnlExportar.Location = New System.Drawing.Point(986, 3)
        Me.pnlExportar.Name = "pnlExportar"
        Me.pnlExportar.Size = New System.Drawing.Size(266, 167)
        Me.pnlExportar.TabIndex = 291
        Me.pnlExportar.Visible = False
        '
        'pnlExportar2
        '
        Me.pnlExportar2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlExportar2.BackColor = System.Drawing.Color.White
        Me.pnlExportar2.Controls.Add(Me.btnCerrarExportar)
        Me.pnlExportar2.Controls.Add(Me.Label21)
        Me.pnlExportar2.Controls.Add(Me.btnExportarInfo)
        Me.pnlExportar2.Controls.Add(Me.btnExportarConsumos)
        Me.pnlExportar2.Location = New System.Drawing.Point(3, 3)
        Me.pnlExportar2.Name = "pnlExportar2"
        Me.pnlExportar2.Size = New System.Drawing.Size(260, 161)
        Me.pnlExportar2.TabIndex = 290
        '
        'btnCerrarExportar
        '
        Me.btnCerrarExportar.Image = My.Resources.Resources.cancel16
        Me.btnCerrarExportar.Location = New System.Drawing.Point(235, 3)
        Me.btnCerrarExportar.Name = "btnCerrarExportar"
        Me.btnCerrarExportar.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarExportar.TabIndex = 292
        Me.btnCerrarExportar.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label21.Location = New System.Drawing.Point(68, 19)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(113, 16)
        Me.Label21.TabIndex = 291
        Me.Label21.Text = "Exportar a Excel"
        '
        'btnExportarInfo
        '
        Me.btnExportarInfo.AutoSize = True
        Me.btnExportarInfo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarInfo.Image = My.Resources.Resources.Information
        Me.btnExportarInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarInfo.Location = New System.Drawing.Point(37, 54)
        Me.btnExportarInfo.Name = "btnExportarInfo"
        Me.btnExportarInfo.Size = New System.Drawing.Size(180, 38)
        Me.btnExportarInfo.TabIndex = 290
        Me.btnExportarInfo.Text = "Información General"
        Me.btnExportarInfo.UseVisualStyleBackColor = True
        '
        'btnExportarConsumos
        '
        Me.btnExportarConsumos.AutoSize = True
        Me.btnExportarConsumos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarConsumos.Image = My.Resources.Resources.Rayo
        Me.btnExportarConsumos.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarConsumos.Location = New System.Drawing.Point(37, 98)
        Me.btnExportarConsumos.Name = "btnExportarConsumos"
        Me.btnExportarConsumos.Size = New System.Drawing.Size(179, 38)
        Me.btnExportarConsumos.TabIndex = 289
        Me.btnExportarConsumos.Text = "Consumos"
        Me.btnExportarConsumos.UseVisualStyleBackColor = True
        '
        'btnExportarBus
        '
        Me.btnExportarBus.AutoSize = True
        Me.btnExportarBus.Enabled = False
        Me.btnExportarBus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarBus.Image = CType(resources.GetObject("btnExportarBus.Image"), System.Drawing.Image)
        Me.btnExportarBus.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarBus.Location = New System.Drawing.Point(18, 461)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

End Class
