Partial Class SIPS
    Inherits System.Windows.Forms.Form

    'Continuación de InitializeComponent: resto de la pestaña Búsqueda, Traspaso clientes y la cabecera de Revisión.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SIPS))
        Me.btnExportarBus.Name = "btnExportarBus"
        Me.btnExportarBus.Size = New System.Drawing.Size(84, 38)
        Me.btnExportarBus.TabIndex = 330
        Me.btnExportarBus.Text = "Exportar"
        Me.btnExportarBus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExportarBus.UseVisualStyleBackColor = True
        '
        'btnImportarExcelBus
        '
        Me.btnImportarExcelBus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImportarExcelBus.Image = CType(resources.GetObject("btnImportarExcelBus.Image"), System.Drawing.Image)
        Me.btnImportarExcelBus.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarExcelBus.Location = New System.Drawing.Point(108, 461)
        Me.btnImportarExcelBus.Name = "btnImportarExcelBus"
        Me.btnImportarExcelBus.Size = New System.Drawing.Size(84, 38)
        Me.btnImportarExcelBus.TabIndex = 331
        Me.btnImportarExcelBus.Text = "Importar"
        Me.btnImportarExcelBus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarExcelBus.UseVisualStyleBackColor = True
        '
        'btnTraspasarSeleccionadosBus
        '
        Me.btnTraspasarSeleccionadosBus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTraspasarSeleccionadosBus.Image = CType(resources.GetObject("btnTraspasarSeleccionadosBus.Image"), System.Drawing.Image)
        Me.btnTraspasarSeleccionadosBus.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasarSeleccionadosBus.Location = New System.Drawing.Point(670, 461)
        Me.btnTraspasarSeleccionadosBus.Name = "btnTraspasarSeleccionadosBus"
        Me.btnTraspasarSeleccionadosBus.Size = New System.Drawing.Size(192, 38)
        Me.btnTraspasarSeleccionadosBus.TabIndex = 332
        Me.btnTraspasarSeleccionadosBus.Text = "Traspasar seleccionados"
        Me.btnTraspasarSeleccionadosBus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTraspasarSeleccionadosBus.UseVisualStyleBackColor = True
        '
        'btnTraspasarMostradosBus
        '
        Me.btnTraspasarMostradosBus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTraspasarMostradosBus.Image = CType(resources.GetObject("btnTraspasarMostradosBus.Image"), System.Drawing.Image)
        Me.btnTraspasarMostradosBus.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasarMostradosBus.Location = New System.Drawing.Point(869, 461)
        Me.btnTraspasarMostradosBus.Name = "btnTraspasarMostradosBus"
        Me.btnTraspasarMostradosBus.Size = New System.Drawing.Size(173, 38)
        Me.btnTraspasarMostradosBus.TabIndex = 333
        Me.btnTraspasarMostradosBus.Text = "Traspasar mostrados"
        Me.btnTraspasarMostradosBus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTraspasarMostradosBus.UseVisualStyleBackColor = True
        '
        'pnlTraspasoBusqueda
        '
        Me.pnlTraspasoBusqueda.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlTraspasoBusqueda.Controls.Add(Me.Panel14)
        Me.pnlTraspasoBusqueda.Location = New System.Drawing.Point(1096, 329)
        Me.pnlTraspasoBusqueda.Name = "pnlTraspasoBusqueda"
        Me.pnlTraspasoBusqueda.Size = New System.Drawing.Size(340, 116)
        Me.pnlTraspasoBusqueda.TabIndex = 334
        Me.pnlTraspasoBusqueda.Visible = False
        '
        'Panel14
        '
        Me.Panel14.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel14.BackColor = System.Drawing.Color.White
        Me.Panel14.Controls.Add(Me.btnCerrarPnlTraspasoBus)
        Me.Panel14.Controls.Add(Me.btnTraspasarALTABus)
        Me.Panel14.Controls.Add(Me.Label44)
        Me.Panel14.Controls.Add(Me.Button6)
        Me.Panel14.Controls.Add(Me.btnTraspasarPotencialesBus)
        Me.Panel14.Location = New System.Drawing.Point(3, 3)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(334, 110)
        Me.Panel14.TabIndex = 290
        '
        'btnCerrarPnlTraspasoBus
        '
        Me.btnCerrarPnlTraspasoBus.Image = My.Resources.Resources.cancel16
        Me.btnCerrarPnlTraspasoBus.Location = New System.Drawing.Point(309, 3)
        Me.btnCerrarPnlTraspasoBus.Name = "btnCerrarPnlTraspasoBus"
        Me.btnCerrarPnlTraspasoBus.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarPnlTraspasoBus.TabIndex = 295
        Me.btnCerrarPnlTraspasoBus.UseVisualStyleBackColor = True
        '
        'btnTraspasarALTABus
        '
        Me.btnTraspasarALTABus.AutoSize = True
        Me.btnTraspasarALTABus.Enabled = False
        Me.btnTraspasarALTABus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTraspasarALTABus.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasarALTABus.Location = New System.Drawing.Point(172, 52)
        Me.btnTraspasarALTABus.Name = "btnTraspasarALTABus"
        Me.btnTraspasarALTABus.Size = New System.Drawing.Size(144, 38)
        Me.btnTraspasarALTABus.TabIndex = 294
        Me.btnTraspasarALTABus.Text = "Clientes en ALTA"
        Me.btnTraspasarALTABus.UseVisualStyleBackColor = True
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(93, 11)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(136, 16)
        Me.Label44.TabIndex = 293
        Me.Label44.Text = "Destino del traspaso"
        '
        'Button6
        '
        Me.Button6.Image = My.Resources.Resources.cancel16
        Me.Button6.Location = New System.Drawing.Point(394, 3)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(22, 22)
        Me.Button6.TabIndex = 292
        Me.Button6.UseVisualStyleBackColor = True
        '
        'btnTraspasarPotencialesBus
        '
        Me.btnTraspasarPotencialesBus.AutoSize = True
        Me.btnTraspasarPotencialesBus.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTraspasarPotencialesBus.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasarPotencialesBus.Location = New System.Drawing.Point(20, 52)
        Me.btnTraspasarPotencialesBus.Name = "btnTraspasarPotencialesBus"
        Me.btnTraspasarPotencialesBus.Size = New System.Drawing.Size(144, 38)
        Me.btnTraspasarPotencialesBus.TabIndex = 289
        Me.btnTraspasarPotencialesBus.Text = "Abonados potenciales"
        Me.btnTraspasarPotencialesBus.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(24, 19)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(171, 16)
        Me.Label43.TabIndex = 335
        Me.Label43.Text = "Búsqueda de información"
        '
        'lblPagina
        '
        Me.lblPagina.AutoSize = True
        Me.lblPagina.Location = New System.Drawing.Point(496, 480)
        Me.lblPagina.Name = "lblPagina"
        Me.lblPagina.Size = New System.Drawing.Size(78, 14)
        Me.lblPagina.TabIndex = 336
        Me.lblPagina.Text = "Página 0 de 0"
        '
        'btnAnterior
        '
        Me.btnAnterior.Location = New System.Drawing.Point(457, 476)
        Me.btnAnterior.Name = "btnAnterior"
        Me.btnAnterior.Size = New System.Drawing.Size(28, 23)
        Me.btnAnterior.TabIndex = 337
        Me.btnAnterior.Text = "<<"
        Me.btnAnterior.UseVisualStyleBackColor = True
        '
        'btnSiguiente
        '
        Me.btnSiguiente.Location = New System.Drawing.Point(592, 476)
        Me.btnSiguiente.Name = "btnSiguiente"
        Me.btnSiguiente.Size = New System.Drawing.Size(28, 23)
        Me.btnSiguiente.TabIndex = 338
        Me.btnSiguiente.Text = ">>"
        Me.btnSiguiente.UseVisualStyleBackColor = True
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
        Me.gridDatos.EmptyRows = True
        Me.gridDatos.ExtendRightColumn = True
        Me.gridDatos.FetchRowStyles = True
        Me.gridDatos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridDatos.Images.Add(CType(resources.GetObject("gridDatos.Images"), System.Drawing.Image))
        Me.gridDatos.Location = New System.Drawing.Point(18, 54)
        Me.gridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatos.PrintInfo.PageSettings = CType(resources.GetObject("gridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatos.PropBag = resources.GetString("gridDatos.PropBag")
        Me.gridDatos.RecordSelectorWidth = 20
        Me.gridDatos.Size = New System.Drawing.Size(1069, 336)
        Me.gridDatos.TabIndex = 339
        Me.gridDatos.Text = "C1TrueDBGrid1"
        '
        'pnlFiltrar
        '
        Me.pnlFiltrar.Controls.Add(Me.txtFiltroCP)
        Me.pnlFiltrar.Controls.Add(Me.cmbFiltroProvincia)
        Me.pnlFiltrar.Controls.Add(Me.btnLimpiarBus)
        Me.pnlFiltrar.Controls.Add(Me.txtFiltroCiudad)
        Me.pnlFiltrar.Controls.Add(Me.txtFiltroCUPS)
        Me.pnlFiltrar.Controls.Add(Me.cmbFiltroDistribuidora)
        Me.pnlFiltrar.Controls.Add(Me.cmbFiltroTarifa)
        Me.pnlFiltrar.Controls.Add(Me.txtDis)
        Me.pnlFiltrar.Controls.Add(Me.txtTar)
        Me.pnlFiltrar.Controls.Add(Me.Buscar)
        Me.pnlFiltrar.Controls.Add(Me.lblTotal)
        Me.pnlFiltrar.Controls.Add(Me.txtFiltroProvincia)
        Me.pnlFiltrar.Location = New System.Drawing.Point(18, 396)
        Me.pnlFiltrar.Name = "pnlFiltrar"
        Me.pnlFiltrar.Size = New System.Drawing.Size(1069, 59)
        Me.pnlFiltrar.TabIndex = 340
        '
        'txtFiltroCP
        '
        Me.txtFiltroCP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiltroCP.ForeColor = System.Drawing.Color.Gray
        Me.txtFiltroCP.Location = New System.Drawing.Point(850, 7)
        Me.txtFiltroCP.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiltroCP.Name = "txtFiltroCP"
        Me.txtFiltroCP.Size = New System.Drawing.Size(69, 20)
        Me.txtFiltroCP.TabIndex = 5
        Me.txtFiltroCP.Text = "CP..."
        '
        'cmbFiltroProvincia
        '
        Me.cmbFiltroProvincia.ForeColor = System.Drawing.Color.Gray
        Me.cmbFiltroProvincia.FormattingEnabled = True
        Me.cmbFiltroProvincia.Location = New System.Drawing.Point(710, 5)
        Me.cmbFiltroProvincia.Name = "cmbFiltroProvincia"
        Me.cmbFiltroProvincia.Size = New System.Drawing.Size(140, 22)
        Me.cmbFiltroProvincia.TabIndex = 4
        Me.cmbFiltroProvincia.Text = "Provincia..."
        '
        'btnLimpiarBus
        '
        Me.btnLimpiarBus.Image = CType(resources.GetObject("btnLimpiarBus.Image"), System.Drawing.Image)
        Me.btnLimpiarBus.Location = New System.Drawing.Point(1046, 7)
        Me.btnLimpiarBus.Margin = New System.Windows.Forms.Padding(0)
        Me.btnLimpiarBus.Name = "btnLimpiarBus"
        Me.btnLimpiarBus.Size = New System.Drawing.Size(23, 23)
        Me.btnLimpiarBus.TabIndex = 7
        Me.btnLimpiarBus.UseVisualStyleBackColor = True
        '
        'txtFiltroCiudad
        '
        Me.txtFiltroCiudad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiltroCiudad.ForeColor = System.Drawing.Color.Gray
        Me.txtFiltroCiudad.Location = New System.Drawing.Point(425, 7)
        Me.txtFiltroCiudad.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiltroCiudad.Name = "txtFiltroCiudad"
        Me.txtFiltroCiudad.Size = New System.Drawing.Size(285, 20)
        Me.txtFiltroCiudad.TabIndex = 3
        Me.txtFiltroCiudad.Text = "Ciudad..."
        '
        'txtFiltroCUPS
        '
        Me.txtFiltroCUPS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiltroCUPS.ForeColor = System.Drawing.Color.Gray
        Me.txtFiltroCUPS.Location = New System.Drawing.Point(18, 7)
        Me.txtFiltroCUPS.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiltroCUPS.MaxLength = 22
        Me.txtFiltroCUPS.Name = "txtFiltroCUPS"
        Me.txtFiltroCUPS.Size = New System.Drawing.Size(153, 20)
        Me.txtFiltroCUPS.TabIndex = 1
        Me.txtFiltroCUPS.Text = "CUPS..."
        '
        'cmbFiltroDistribuidora
        '
        Me.cmbFiltroDistribuidora.DropDownHeight = 186
        Me.cmbFiltroDistribuidora.DropDownWidth = 283
        Me.cmbFiltroDistribuidora.ForeColor = System.Drawing.Color.Gray
        Me.cmbFiltroDistribuidora.FormattingEnabled = True
        Me.cmbFiltroDistribuidora.IntegralHeight = False
        Me.cmbFiltroDistribuidora.Items.AddRange(New Object() {"Distribuidora..."})
        Me.cmbFiltroDistribuidora.Location = New System.Drawing.Point(171, 5)
        Me.cmbFiltroDistribuidora.Name = "cmbFiltroDistribuidora"
        Me.cmbFiltroDistribuidora.Size = New System.Drawing.Size(254, 22)
        Me.cmbFiltroDistribuidora.TabIndex = 2
        Me.cmbFiltroDistribuidora.Text = "Distribuidora..."
        '
        'cmbFiltroTarifa
        '
        Me.cmbFiltroTarifa.ForeColor = System.Drawing.Color.Gray
        Me.cmbFiltroTarifa.FormattingEnabled = True
        Me.cmbFiltroTarifa.Location = New System.Drawing.Point(919, 5)
        Me.cmbFiltroTarifa.Name = "cmbFiltroTarifa"
        Me.cmbFiltroTarifa.Size = New System.Drawing.Size(127, 22)
        Me.cmbFiltroTarifa.TabIndex = 6
        Me.cmbFiltroTarifa.Text = "Tarifa..."
        '
        'txtDis
        '
        Me.txtDis.Location = New System.Drawing.Point(171, 33)
        Me.txtDis.Name = "txtDis"
        Me.txtDis.Size = New System.Drawing.Size(100, 20)
        Me.txtDis.TabIndex = 10
        Me.txtDis.Visible = False
        '
        'txtTar
        '
        Me.txtTar.Location = New System.Drawing.Point(919, 33)
        Me.txtTar.Name = "txtTar"
        Me.txtTar.Size = New System.Drawing.Size(100, 20)
        Me.txtTar.TabIndex = 11
        Me.txtTar.Visible = False
        '
        'Buscar
        '
        Me.Buscar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Buscar.Location = New System.Drawing.Point(18, 31)
        Me.Buscar.Name = "Buscar"
        Me.Buscar.Size = New System.Drawing.Size(88, 24)
        Me.Buscar.TabIndex = 8
        Me.Buscar.Text = "Buscar"
        Me.Buscar.UseVisualStyleBackColor = True
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Location = New System.Drawing.Point(115, 36)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(96, 14)
        Me.lblTotal.TabIndex = 9
        Me.lblTotal.Text = "0 coincidencias"
        Me.lblTotal.Visible = False
        '
        'txtFiltroProvincia
        '
        Me.txtFiltroProvincia.Location = New System.Drawing.Point(710, 33)
        Me.txtFiltroProvincia.Name = "txtFiltroProvincia"
        Me.txtFiltroProvincia.Size = New System.Drawing.Size(100, 20)
        Me.txtFiltroProvincia.TabIndex = 12
        Me.txtFiltroProvincia.Text = "Provincia..."
        Me.txtFiltroProvincia.Visible = False
        '
        'pnlConfigurar
        '
        Me.pnlConfigurar.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlConfigurar.Controls.Add(Me.Panel15)
        Me.pnlConfigurar.Location = New System.Drawing.Point(357, 7)
        Me.pnlConfigurar.Name = "pnlConfigurar"
        Me.pnlConfigurar.Size = New System.Drawing.Size(329, 167)
        Me.pnlConfigurar.TabIndex = 341
        Me.pnlConfigurar.Visible = False
        '
        'Panel15
        '
        Me.Panel15.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel15.BackColor = System.Drawing.Color.White
        Me.Panel15.Controls.Add(Me.chkExportarConsumos)
        Me.Panel15.Controls.Add(Me.btnGuardarConfigurar)
        Me.Panel15.Controls.Add(Me.Label62)
        Me.Panel15.Controls.Add(Me.txtNResultados)
        Me.Panel15.Controls.Add(Me.btnCerrarConfigurar)
        Me.Panel15.Controls.Add(Me.Label63)
        Me.Panel15.Location = New System.Drawing.Point(3, 3)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(323, 161)
        Me.Panel15.TabIndex = 290
        '
        'chkExportarConsumos
        '
        Me.chkExportarConsumos.AutoSize = True
        Me.chkExportarConsumos.Checked = True
        Me.chkExportarConsumos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportarConsumos.Location = New System.Drawing.Point(23, 84)
        Me.chkExportarConsumos.Name = "chkExportarConsumos"
        Me.chkExportarConsumos.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkExportarConsumos.Size = New System.Drawing.Size(265, 18)
        Me.chkExportarConsumos.TabIndex = 299
        Me.chkExportarConsumos.Text = "Exportar consumos en información general"
        Me.chkExportarConsumos.UseVisualStyleBackColor = True
        '
        'btnGuardarConfigurar
        '
        Me.btnGuardarConfigurar.AutoSize = True
        Me.btnGuardarConfigurar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGuardarConfigurar.Image = My.Resources.Resources.ok
        Me.btnGuardarConfigurar.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGuardarConfigurar.Location = New System.Drawing.Point(223, 114)
        Me.btnGuardarConfigurar.Name = "btnGuardarConfigurar"
        Me.btnGuardarConfigurar.Size = New System.Drawing.Size(91, 38)
        Me.btnGuardarConfigurar.TabIndex = 298
        Me.btnGuardarConfigurar.Text = "Guardar"
        Me.btnGuardarConfigurar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGuardarConfigurar.UseVisualStyleBackColor = True
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.Location = New System.Drawing.Point(24, 54)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(178, 14)
        Me.Label62.TabIndex = 293
        Me.Label62.Text = "Número máximo de resultados"
        '
        'txtNResultados
        '
        Me.txtNResultados.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNResultados.Location = New System.Drawing.Point(223, 51)
        Me.txtNResultados.MaxLength = 6
        Me.txtNResultados.Name = "txtNResultados"
        Me.txtNResultados.Size = New System.Drawing.Size(65, 20)
        Me.txtNResultados.TabIndex = 294
        Me.txtNResultados.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnCerrarConfigurar
        '
        Me.btnCerrarConfigurar.Image = My.Resources.Resources.cancel16
        Me.btnCerrarConfigurar.Location = New System.Drawing.Point(298, 3)
        Me.btnCerrarConfigurar.Name = "btnCerrarConfigurar"
        Me.btnCerrarConfigurar.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarConfigurar.TabIndex = 292
        Me.btnCerrarConfigurar.UseVisualStyleBackColor = True
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label63.Location = New System.Drawing.Point(74, 14)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(199, 16)
        Me.Label63.TabIndex = 291
        Me.Label63.Text = "Configuración de la búsqueda"
        '
        'TraspasoClientes
        '
        Me.TraspasoClientes.Controls.Add(Me.Panel3)
        Me.TraspasoClientes.Location = New System.Drawing.Point(4, 23)
        Me.TraspasoClientes.Name = "TraspasoClientes"
        Me.TraspasoClientes.Padding = New System.Windows.Forms.Padding(3)
        Me.TraspasoClientes.Size = New System.Drawing.Size(1103, 505)
        Me.TraspasoClientes.TabIndex = 1
        Me.TraspasoClientes.Text = "Traspaso clientes"
        Me.TraspasoClientes.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.pbr3)
        Me.Panel3.Controls.Add(Me.btnActualizarConsumos)
        Me.Panel3.Controls.Add(Me.pbr2)
        Me.Panel3.Controls.Add(Me.btnRepaso)
        Me.Panel3.Controls.Add(Me.pbr)
        Me.Panel3.Controls.Add(Me.Label7)
        Me.Panel3.Controls.Add(Me.btnTraspasoALTAS)
        Me.Panel3.Controls.Add(Me.ProgressBar1)
        Me.Panel3.Location = New System.Drawing.Point(7, 6)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1093, 494)
        Me.Panel3.TabIndex = 218
        '
        'pbr3
        '
        Me.pbr3.Location = New System.Drawing.Point(17, 234)
        Me.pbr3.Name = "pbr3"
        Me.pbr3.Size = New System.Drawing.Size(420, 11)
        Me.pbr3.TabIndex = 7
        '
        'btnActualizarConsumos
        '
        Me.btnActualizarConsumos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActualizarConsumos.Image = My.Resources.Resources.Run
        Me.btnActualizarConsumos.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnActualizarConsumos.Location = New System.Drawing.Point(17, 190)
        Me.btnActualizarConsumos.Name = "btnActualizarConsumos"
        Me.btnActualizarConsumos.Size = New System.Drawing.Size(420, 38)
        Me.btnActualizarConsumos.TabIndex = 6
        Me.btnActualizarConsumos.Text = "Actualizar los consumos del SIPS de los abonados en alta"
        Me.btnActualizarConsumos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnActualizarConsumos.UseVisualStyleBackColor = True
        '
        'pbr2
        '
        Me.pbr2.Location = New System.Drawing.Point(17, 164)
        Me.pbr2.Name = "pbr2"
        Me.pbr2.Size = New System.Drawing.Size(420, 11)
        Me.pbr2.TabIndex = 5
        '
        'btnRepaso
        '
        Me.btnRepaso.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRepaso.Image = My.Resources.Resources.Run
        Me.btnRepaso.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRepaso.Location = New System.Drawing.Point(17, 120)
        Me.btnRepaso.Name = "btnRepaso"
        Me.btnRepaso.Size = New System.Drawing.Size(420, 38)
        Me.btnRepaso.TabIndex = 4
        Me.btnRepaso.Text = "Repasar las fechas de los consumos de los abonados en alta"
        Me.btnRepaso.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRepaso.UseVisualStyleBackColor = True
        '
        'pbr
        '
        Me.pbr.Location = New System.Drawing.Point(17, 94)
        Me.pbr.Name = "pbr"
        Me.pbr.Size = New System.Drawing.Size(420, 11)
        Me.pbr.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(14, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(236, 16)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Traspaso de consumos a los clientes"
        '
        'btnTraspasoALTAS
        '
        Me.btnTraspasoALTAS.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTraspasoALTAS.Image = My.Resources.Resources.traspasar
        Me.btnTraspasoALTAS.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasoALTAS.Location = New System.Drawing.Point(17, 50)
        Me.btnTraspasoALTAS.Name = "btnTraspasoALTAS"
        Me.btnTraspasoALTAS.Size = New System.Drawing.Size(420, 38)
        Me.btnTraspasoALTAS.TabIndex = 1
        Me.btnTraspasoALTAS.Text = "Traspasar los consumos del SIPS a los abonados en alta sin consumos"
        Me.btnTraspasoALTAS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTraspasoALTAS.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(14, 502)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1063, 13)
        Me.ProgressBar1.TabIndex = 272
        Me.ProgressBar1.Visible = False
        '
        'tabRevision
        '
        Me.tabRevision.Controls.Add(Me.Panel7)
        Me.tabRevision.Location = New System.Drawing.Point(4, 23)
        Me.tabRevision.Name = "tabRevision"
        Me.tabRevision.Padding = New System.Windows.Forms.Padding(3)
        Me.tabRevision.Size = New System.Drawing.Size(1103, 505)
        Me.tabRevision.TabIndex = 2
        Me.tabRevision.Text = "Revisión"
        Me.tabRevision.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.chkContrato)
        Me.Panel7.Controls.Add(Me.btnExportarRev)
        Me.Panel7.Controls.Add(Me.pnlExportarRev)
        Me.Panel7.Controls.Add(Me.chkAlta)
        Me.Panel7.Controls.Add(Me.dtpAlta)
        Me.Panel7.Controls.Add(Me.btnLimpiarFiltrosRev)
        Me.Panel7.Controls.Add(Me.Label32)
        Me.Panel7.Controls.Add(Me.Label34)
        Me.Panel7.Controls.Add(Me.Label35)
        Me.Panel7.Controls.Add(Me.Label36)
        Me.Panel7.Controls.Add(Me.Label37)
        Me.Panel7.Controls.Add(Me.Label38)
        Me.Panel7.Controls.Add(Me.cmbRevTarifa)
        Me.Panel7.Controls.Add(Me.cmbRevDis)
        Me.Panel7.Controls.Add(Me.txtRevCups)
        Me.Panel7.Controls.Add(Me.txtRevDis)
        Me.Panel7.Controls.Add(Me.txtRevNombre)
        Me.Panel7.Controls.Add(Me.txtRevCiudad)
        Me.Panel7.Controls.Add(Me.txtRevProvincia)
        Me.Panel7.Controls.Add(Me.lblProgresoRev)
        Me.Panel7.Controls.Add(Me.pbRev)
        Me.Panel7.Controls.Add(Me.pnlDuplicados)
        Me.Panel7.Controls.Add(Me.btnDuplicados)
        Me.Panel7.Controls.Add(Me.rbSinCambios)
        Me.Panel7.Controls.Add(Me.rbConCambios)
        Me.Panel7.Controls.Add(Me.rbTodosRev)
        Me.Panel7.Controls.Add(Me.gridRevision)
        Me.Panel7.Controls.Add(Me.lblContadorRev)
        Me.Panel7.Controls.Add(Me.btnActRevision)
        Me.Panel7.Controls.Add(Me.Label33)
        Me.Panel7.Controls.Add(Me.ProgressBar2)
        Me.Panel7.Location = New System.Drawing.Point(3, 3)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1097, 499)
        Me.Panel7.TabIndex = 219
        '
        'chkContrato
        '
        Me.chkContrato.AutoSize = True
        Me.chkContrato.Location = New System.Drawing.Point(700, 25)
        Me.chkContrato.Name = "chkContrato"
        Me.chkContrato.Size = New System.Drawing.Size(160, 18)
        Me.chkContrato.TabIndex = 312
        Me.chkContrato.Text = "Máximo según contrato"
        Me.chkContrato.UseVisualStyleBackColor = True
        '
        'btnExportarRev
        '
        Me.btnExportarRev.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarRev.Image = CType(resources.GetObject("btnExportarRev.Image"), System.Drawing.Image)
        Me.btnExportarRev.Location = New System.Drawing.Point(180, 436)
        Me.btnExportarRev.Name = "btnExportarRev"
        Me.btnExportarRev.Size = New System.Drawing.Size(120, 36)
        Me.btnExportarRev.TabIndex = 317
        Me.btnExportarRev.Text = "Exportar"
        Me.btnExportarRev.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarRev.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExportarRev.UseVisualStyleBackColor = True
        '
        'pnlExportarRev
        '
        Me.pnlExportarRev.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlExportarRev.Controls.Add(Me.Panel12)
        Me.pnlExportarRev.Location = New System.Drawing.Point(180, 315)
        Me.pnlExportarRev.Name = "pnlExportarRev"
        Me.pnlExportarRev.Size = New System.Drawing.Size(216, 117)
        Me.pnlExportarRev.TabIndex = 318
        Me.pnlExportarRev.Visible = False
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.White
        Me.Panel12.Controls.Add(Me.btnExportarPDF)
        Me.Panel12.Controls.Add(Me.btnExportarRevHTML)
        Me.Panel12.Controls.Add(Me.Button2)
        Me.Panel12.Controls.Add(Me.btnExportarRevExcel)
        Me.Panel12.Controls.Add(Me.Label42)
    End Sub

End Class
