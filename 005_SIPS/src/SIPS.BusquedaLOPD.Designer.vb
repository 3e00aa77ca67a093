Partial Class SIPS
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SIPS))
        '
        'txtTensionV1
        '
        Me.txtTensionV1.Location = New System.Drawing.Point(755, 301)
        Me.txtTensionV1.Name = "txtTensionV1"
        Me.txtTensionV1.ReadOnly = True
        Me.txtTensionV1.Size = New System.Drawing.Size(82, 20)
        Me.txtTensionV1.TabIndex = 253
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(665, 278)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(37, 14)
        Me.Label11.TabIndex = 252
        Me.Label11.Text = "Tarifa"
        '
        'txtTarV1
        '
        Me.txtTarV1.Location = New System.Drawing.Point(755, 275)
        Me.txtTarV1.Name = "txtTarV1"
        Me.txtTarV1.ReadOnly = True
        Me.txtTarV1.Size = New System.Drawing.Size(82, 20)
        Me.txtTarV1.TabIndex = 251
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(665, 200)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(90, 14)
        Me.Label12.TabIndex = 250
        Me.Label12.Text = "Alta instalación"
        '
        'txtAltaInstV1
        '
        Me.txtAltaInstV1.Location = New System.Drawing.Point(755, 197)
        Me.txtAltaInstV1.Name = "txtAltaInstV1"
        Me.txtAltaInstV1.ReadOnly = True
        Me.txtAltaInstV1.Size = New System.Drawing.Size(82, 20)
        Me.txtAltaInstV1.TabIndex = 249
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(665, 174)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(78, 14)
        Me.Label13.TabIndex = 248
        Me.Label13.Text = "Distribuidora"
        '
        'txtDistribuidoraV1
        '
        Me.txtDistribuidoraV1.Location = New System.Drawing.Point(755, 171)
        Me.txtDistribuidoraV1.Name = "txtDistribuidoraV1"
        Me.txtDistribuidoraV1.ReadOnly = True
        Me.txtDistribuidoraV1.Size = New System.Drawing.Size(213, 20)
        Me.txtDistribuidoraV1.TabIndex = 247
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(665, 148)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(36, 14)
        Me.Label14.TabIndex = 246
        Me.Label14.Text = "CUPS"
        '
        'txtCUPSDetV1
        '
        Me.txtCUPSDetV1.Location = New System.Drawing.Point(755, 145)
        Me.txtCUPSDetV1.Name = "txtCUPSDetV1"
        Me.txtCUPSDetV1.ReadOnly = True
        Me.txtCUPSDetV1.Size = New System.Drawing.Size(163, 20)
        Me.txtCUPSDetV1.TabIndex = 245
        '
        'btnCerrarDetalle1V1
        '
        Me.btnCerrarDetalle1V1.Image = Global.SIPS.My.Resources.Resources.cancel16
        Me.btnCerrarDetalle1V1.Location = New System.Drawing.Point(954, 2)
        Me.btnCerrarDetalle1V1.Name = "btnCerrarDetalle1V1"
        Me.btnCerrarDetalle1V1.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarDetalle1V1.TabIndex = 244
        Me.btnCerrarDetalle1V1.UseVisualStyleBackColor = True
        '
        'pnlConfigurarV1
        '
        Me.pnlConfigurarV1.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlConfigurarV1.Controls.Add(Me.Panel25)
        Me.pnlConfigurarV1.Location = New System.Drawing.Point(357, 7)
        Me.pnlConfigurarV1.Name = "pnlConfigurarV1"
        Me.pnlConfigurarV1.Size = New System.Drawing.Size(329, 167)
        Me.pnlConfigurarV1.TabIndex = 336
        Me.pnlConfigurarV1.Visible = False
        '
        'Panel25
        '
        Me.Panel25.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel25.BackColor = System.Drawing.Color.White
        Me.Panel25.Controls.Add(Me.chkExportarConsumosV1)
        Me.Panel25.Controls.Add(Me.btnGuardarConfigurarV1)
        Me.Panel25.Controls.Add(Me.Label28)
        Me.Panel25.Controls.Add(Me.txtNResultadosV1)
        Me.Panel25.Controls.Add(Me.btnCerrarConfigurarV1)
        Me.Panel25.Controls.Add(Me.Label29)
        Me.Panel25.Location = New System.Drawing.Point(3, 3)
        Me.Panel25.Name = "Panel25"
        Me.Panel25.Size = New System.Drawing.Size(323, 161)
        Me.Panel25.TabIndex = 290
        '
        'chkExportarConsumosV1
        '
        Me.chkExportarConsumosV1.AutoSize = True
        Me.chkExportarConsumosV1.Checked = True
        Me.chkExportarConsumosV1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExportarConsumosV1.Location = New System.Drawing.Point(23, 84)
        Me.chkExportarConsumosV1.Name = "chkExportarConsumosV1"
        Me.chkExportarConsumosV1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkExportarConsumosV1.Size = New System.Drawing.Size(265, 18)
        Me.chkExportarConsumosV1.TabIndex = 299
        Me.chkExportarConsumosV1.Text = "Exportar consumos en información general"
        Me.chkExportarConsumosV1.UseVisualStyleBackColor = True
        '
        'btnGuardarConfigurarV1
        '
        Me.btnGuardarConfigurarV1.AutoSize = True
        Me.btnGuardarConfigurarV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGuardarConfigurarV1.Image = Global.SIPS.My.Resources.Resources.ok
        Me.btnGuardarConfigurarV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnGuardarConfigurarV1.Location = New System.Drawing.Point(223, 114)
        Me.btnGuardarConfigurarV1.Name = "btnGuardarConfigurarV1"
        Me.btnGuardarConfigurarV1.Size = New System.Drawing.Size(91, 38)
        Me.btnGuardarConfigurarV1.TabIndex = 298
        Me.btnGuardarConfigurarV1.Text = "Guardar"
        Me.btnGuardarConfigurarV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGuardarConfigurarV1.UseVisualStyleBackColor = True
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(24, 54)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(178, 14)
        Me.Label28.TabIndex = 293
        Me.Label28.Text = "Número máximo de resultados"
        '
        'txtNResultadosV1
        '
        Me.txtNResultadosV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNResultadosV1.Location = New System.Drawing.Point(223, 51)
        Me.txtNResultadosV1.MaxLength = 6
        Me.txtNResultadosV1.Name = "txtNResultadosV1"
        Me.txtNResultadosV1.Size = New System.Drawing.Size(65, 20)
        Me.txtNResultadosV1.TabIndex = 294
        Me.txtNResultadosV1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnCerrarConfigurarV1
        '
        Me.btnCerrarConfigurarV1.Image = Global.SIPS.My.Resources.Resources.cancel16
        Me.btnCerrarConfigurarV1.Location = New System.Drawing.Point(298, 3)
        Me.btnCerrarConfigurarV1.Name = "btnCerrarConfigurarV1"
        Me.btnCerrarConfigurarV1.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarConfigurarV1.TabIndex = 292
        Me.btnCerrarConfigurarV1.UseVisualStyleBackColor = True
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label29.Location = New System.Drawing.Point(74, 14)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(199, 16)
        Me.Label29.TabIndex = 291
        Me.Label29.Text = "Configuración de la búsqueda"
        '
        'btnConfigurarV1
        '
        Me.btnConfigurarV1.Image = Global.SIPS.My.Resources.Resources.Run
        Me.btnConfigurarV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnConfigurarV1.Location = New System.Drawing.Point(261, 461)
        Me.btnConfigurarV1.Margin = New System.Windows.Forms.Padding(0)
        Me.btnConfigurarV1.Name = "btnConfigurarV1"
        Me.btnConfigurarV1.Size = New System.Drawing.Size(114, 38)
        Me.btnConfigurarV1.TabIndex = 347
        Me.btnConfigurarV1.Text = "Configuración"
        Me.btnConfigurarV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnConfigurarV1.UseVisualStyleBackColor = True
        '
        'pnlProgresoImportacionV1
        '
        Me.pnlProgresoImportacionV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlProgresoImportacionV1.Controls.Add(Me.Label16)
        Me.pnlProgresoImportacionV1.Controls.Add(Me.PictureBox2)
        Me.pnlProgresoImportacionV1.Location = New System.Drawing.Point(449, 186)
        Me.pnlProgresoImportacionV1.Name = "pnlProgresoImportacionV1"
        Me.pnlProgresoImportacionV1.Size = New System.Drawing.Size(228, 85)
        Me.pnlProgresoImportacionV1.TabIndex = 345
        Me.pnlProgresoImportacionV1.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(22, 15)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(0, 14)
        Me.Label16.TabIndex = 326
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(30, 39)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(174, 42)
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'pnlExportarV1
        '
        Me.pnlExportarV1.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlExportarV1.Controls.Add(Me.pnlExportar2V1)
        Me.pnlExportarV1.Location = New System.Drawing.Point(986, 3)
        Me.pnlExportarV1.Name = "pnlExportarV1"
        Me.pnlExportarV1.Size = New System.Drawing.Size(266, 165)
        Me.pnlExportarV1.TabIndex = 333
        Me.pnlExportarV1.Visible = False
        '
        'pnlExportar2V1
        '
        Me.pnlExportar2V1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlExportar2V1.BackColor = System.Drawing.Color.White
        Me.pnlExportar2V1.Controls.Add(Me.btnCerrarExportarV1)
        Me.pnlExportar2V1.Controls.Add(Me.Label17)
        Me.pnlExportar2V1.Controls.Add(Me.btnExportarInfoV1)
        Me.pnlExportar2V1.Controls.Add(Me.btnExportarConsumosV1)
        Me.pnlExportar2V1.Location = New System.Drawing.Point(3, 3)
        Me.pnlExportar2V1.Name = "pnlExportar2V1"
        Me.pnlExportar2V1.Size = New System.Drawing.Size(260, 159)
        Me.pnlExportar2V1.TabIndex = 290
        '
        'btnCerrarExportarV1
        '
        Me.btnCerrarExportarV1.Image = Global.SIPS.My.Resources.Resources.cancel16
        Me.btnCerrarExportarV1.Location = New System.Drawing.Point(235, 3)
        Me.btnCerrarExportarV1.Name = "btnCerrarExportarV1"
        Me.btnCerrarExportarV1.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarExportarV1.TabIndex = 292
        Me.btnCerrarExportarV1.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label17.Location = New System.Drawing.Point(68, 19)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(113, 16)
        Me.Label17.TabIndex = 291
        Me.Label17.Text = "Exportar a Excel"
        '
        'btnExportarInfoV1
        '
        Me.btnExportarInfoV1.AutoSize = True
        Me.btnExportarInfoV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarInfoV1.Image = Global.SIPS.My.Resources.Resources.Information
        Me.btnExportarInfoV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarInfoV1.Location = New System.Drawing.Point(37, 54)
        Me.btnExportarInfoV1.Name = "btnExportarInfoV1"
        Me.btnExportarInfoV1.Size = New System.Drawing.Size(180, 38)
        Me.btnExportarInfoV1.TabIndex = 290
        Me.btnExportarInfoV1.Text = "Información General"
        Me.btnExportarInfoV1.UseVisualStyleBackColor = True
        '
        'btnExportarConsumosV1
        '
        Me.btnExportarConsumosV1.AutoSize = True
        Me.btnExportarConsumosV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarConsumosV1.Image = Global.SIPS.My.Resources.Resources.Rayo
        Me.btnExportarConsumosV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarConsumosV1.Location = New System.Drawing.Point(37, 98)
        Me.btnExportarConsumosV1.Name = "btnExportarConsumosV1"
        Me.btnExportarConsumosV1.Size = New System.Drawing.Size(179, 38)
        Me.btnExportarConsumosV1.TabIndex = 289
        Me.btnExportarConsumosV1.Text = "Consumos"
        Me.btnExportarConsumosV1.UseVisualStyleBackColor = True
        '
        'pnlNoEncontradosV1
        '
        Me.pnlNoEncontradosV1.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlNoEncontradosV1.Controls.Add(Me.Panel20)
        Me.pnlNoEncontradosV1.Location = New System.Drawing.Point(574, 9)
        Me.pnlNoEncontradosV1.Name = "pnlNoEncontradosV1"
        Me.pnlNoEncontradosV1.Size = New System.Drawing.Size(516, 142)
        Me.pnlNoEncontradosV1.TabIndex = 335
        Me.pnlNoEncontradosV1.Visible = False
        '
        'Panel20
        '
        Me.Panel20.BackColor = System.Drawing.Color.White
        Me.Panel20.Controls.Add(Me.lblNoEncontradosV1)
        Me.Panel20.Controls.Add(Me.txtNoEncontradosV1)
        Me.Panel20.Controls.Add(Me.Button15)
        Me.Panel20.Location = New System.Drawing.Point(3, 3)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(510, 136)
        Me.Panel20.TabIndex = 290
        '
        'lblNoEncontradosV1
        '
        Me.lblNoEncontradosV1.AutoSize = True
        Me.lblNoEncontradosV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoEncontradosV1.Location = New System.Drawing.Point(19, 20)
        Me.lblNoEncontradosV1.Name = "lblNoEncontradosV1"
        Me.lblNoEncontradosV1.Size = New System.Drawing.Size(245, 14)
        Me.lblNoEncontradosV1.TabIndex = 293
        Me.lblNoEncontradosV1.Text = "Los siguientes CUPS no se han encontrado"
        '
        'txtNoEncontradosV1
        '
        Me.txtNoEncontradosV1.BackColor = System.Drawing.Color.White
        Me.txtNoEncontradosV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNoEncontradosV1.Location = New System.Drawing.Point(22, 37)
        Me.txtNoEncontradosV1.Multiline = True
        Me.txtNoEncontradosV1.Name = "txtNoEncontradosV1"
        Me.txtNoEncontradosV1.ReadOnly = True
        Me.txtNoEncontradosV1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNoEncontradosV1.Size = New System.Drawing.Size(466, 83)
        Me.txtNoEncontradosV1.TabIndex = 294
        '
        'Button15
        '
        Me.Button15.Image = Global.SIPS.My.Resources.Resources.cancel16
        Me.Button15.Location = New System.Drawing.Point(485, 3)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(22, 22)
        Me.Button15.TabIndex = 292
        Me.Button15.UseVisualStyleBackColor = True
        '
        'btnExportarBusV1
        '
        Me.btnExportarBusV1.AutoSize = True
        Me.btnExportarBusV1.Enabled = False
        Me.btnExportarBusV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarBusV1.Image = CType(resources.GetObject("btnExportarBusV1.Image"), System.Drawing.Image)
        Me.btnExportarBusV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarBusV1.Location = New System.Drawing.Point(18, 461)
        Me.btnExportarBusV1.Name = "btnExportarBusV1"
        Me.btnExportarBusV1.Size = New System.Drawing.Size(84, 38)
        Me.btnExportarBusV1.TabIndex = 350
        Me.btnExportarBusV1.Text = "Exportar"
        Me.btnExportarBusV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExportarBusV1.UseVisualStyleBackColor = True
        '
        'btnImportarExcelBusV1
        '
        Me.btnImportarExcelBusV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImportarExcelBusV1.Image = CType(resources.GetObject("btnImportarExcelBusV1.Image"), System.Drawing.Image)
        Me.btnImportarExcelBusV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportarExcelBusV1.Location = New System.Drawing.Point(108, 461)
        Me.btnImportarExcelBusV1.Name = "btnImportarExcelBusV1"
        Me.btnImportarExcelBusV1.Size = New System.Drawing.Size(84, 38)
        Me.btnImportarExcelBusV1.TabIndex = 349
        Me.btnImportarExcelBusV1.Text = "Importar"
        Me.btnImportarExcelBusV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportarExcelBusV1.UseVisualStyleBackColor = True
        '
        'btnTraspasarSeleccionadosBusV1
        '
        Me.btnTraspasarSeleccionadosBusV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTraspasarSeleccionadosBusV1.Image = CType(resources.GetObject("btnTraspasarSeleccionadosBusV1.Image"), System.Drawing.Image)
        Me.btnTraspasarSeleccionadosBusV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasarSeleccionadosBusV1.Location = New System.Drawing.Point(670, 461)
        Me.btnTraspasarSeleccionadosBusV1.Name = "btnTraspasarSeleccionadosBusV1"
        Me.btnTraspasarSeleccionadosBusV1.Size = New System.Drawing.Size(192, 38)
        Me.btnTraspasarSeleccionadosBusV1.TabIndex = 348
        Me.btnTraspasarSeleccionadosBusV1.Text = "Traspasar seleccionados"
        Me.btnTraspasarSeleccionadosBusV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTraspasarSeleccionadosBusV1.UseVisualStyleBackColor = True
        Me.btnTraspasarSeleccionadosBusV1.Visible = False
        '
        'btnTraspasarMostradosBusV1
        '
        Me.btnTraspasarMostradosBusV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTraspasarMostradosBusV1.Image = CType(resources.GetObject("btnTraspasarMostradosBusV1.Image"), System.Drawing.Image)
        Me.btnTraspasarMostradosBusV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasarMostradosBusV1.Location = New System.Drawing.Point(869, 461)
        Me.btnTraspasarMostradosBusV1.Name = "btnTraspasarMostradosBusV1"
        Me.btnTraspasarMostradosBusV1.Size = New System.Drawing.Size(173, 38)
        Me.btnTraspasarMostradosBusV1.TabIndex = 346
        Me.btnTraspasarMostradosBusV1.Text = "Traspasar mostrados"
        Me.btnTraspasarMostradosBusV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTraspasarMostradosBusV1.UseVisualStyleBackColor = True
        Me.btnTraspasarMostradosBusV1.Visible = False
        '
        'pnlTraspasoBusquedaV1
        '
        Me.pnlTraspasoBusquedaV1.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlTraspasoBusquedaV1.Controls.Add(Me.Panel22)
        Me.pnlTraspasoBusquedaV1.Location = New System.Drawing.Point(1096, 329)
        Me.pnlTraspasoBusquedaV1.Name = "pnlTraspasoBusquedaV1"
        Me.pnlTraspasoBusquedaV1.Size = New System.Drawing.Size(340, 116)
        Me.pnlTraspasoBusquedaV1.TabIndex = 344
        Me.pnlTraspasoBusquedaV1.Visible = False
        '
        'Panel22
        '
        Me.Panel22.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Panel22.BackColor = System.Drawing.Color.White
        Me.Panel22.Controls.Add(Me.Button20)
        Me.Panel22.Controls.Add(Me.Button21)
        Me.Panel22.Controls.Add(Me.Label19)
        Me.Panel22.Controls.Add(Me.Button22)
        Me.Panel22.Controls.Add(Me.Button23)
        Me.Panel22.Location = New System.Drawing.Point(3, 3)
        Me.Panel22.Name = "Panel22"
        Me.Panel22.Size = New System.Drawing.Size(334, 110)
        Me.Panel22.TabIndex = 290
        '
        'Button20
        '
        Me.Button20.Image = Global.SIPS.My.Resources.Resources.cancel16
        Me.Button20.Location = New System.Drawing.Point(309, 3)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(22, 22)
        Me.Button20.TabIndex = 295
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button21
        '
        Me.Button21.AutoSize = True
        Me.Button21.Enabled = False
        Me.Button21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button21.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button21.Location = New System.Drawing.Point(172, 52)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(144, 38)
        Me.Button21.TabIndex = 294
        Me.Button21.Text = "Clientes en ALTA"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(93, 11)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(136, 16)
        Me.Label19.TabIndex = 293
        Me.Label19.Text = "Destino del traspaso"
        '
        'Button22
        '
        Me.Button22.Image = Global.SIPS.My.Resources.Resources.cancel16
        Me.Button22.Location = New System.Drawing.Point(394, 3)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(22, 22)
        Me.Button22.TabIndex = 292
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.AutoSize = True
        Me.Button23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button23.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button23.Location = New System.Drawing.Point(20, 52)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(144, 38)
        Me.Button23.TabIndex = 289
        Me.Button23.Text = "Abonados potenciales"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(24, 19)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(171, 16)
        Me.Label20.TabIndex = 343
        Me.Label20.Text = "Búsqueda de información"
        '
        'lblPaginaV1
        '
        Me.lblPaginaV1.AutoSize = True
        Me.lblPaginaV1.Location = New System.Drawing.Point(496, 480)
        Me.lblPaginaV1.Name = "lblPaginaV1"
        Me.lblPaginaV1.Size = New System.Drawing.Size(78, 14)
        Me.lblPaginaV1.TabIndex = 341
        Me.lblPaginaV1.Text = "Página 0 de 0"
        '
        'btnAnteriorV1
        '
        Me.btnAnteriorV1.Location = New System.Drawing.Point(457, 476)
        Me.btnAnteriorV1.Name = "btnAnteriorV1"
        Me.btnAnteriorV1.Size = New System.Drawing.Size(28, 23)
        Me.btnAnteriorV1.TabIndex = 340
        Me.btnAnteriorV1.Text = "<<"
        Me.btnAnteriorV1.UseVisualStyleBackColor = True
        '
        'btnSiguienteV1
        '
        Me.btnSiguienteV1.Location = New System.Drawing.Point(592, 476)
        Me.btnSiguienteV1.Name = "btnSiguienteV1"
        Me.btnSiguienteV1.Size = New System.Drawing.Size(28, 23)
        Me.btnSiguienteV1.TabIndex = 339
        Me.btnSiguienteV1.Text = ">>"
        Me.btnSiguienteV1.UseVisualStyleBackColor = True
        '
        'gridDatosV1
        '
        Me.gridDatosV1.AllowColMove = False
        Me.gridDatosV1.AllowColSelect = False
        Me.gridDatosV1.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridDatosV1.AllowSort = False
        Me.gridDatosV1.AllowUpdate = False
        Me.gridDatosV1.AllowUpdateOnBlur = False
        Me.gridDatosV1.AlternatingRows = True
        Me.gridDatosV1.EmptyRows = True
        Me.gridDatosV1.ExtendRightColumn = True
        Me.gridDatosV1.FetchRowStyles = True
        Me.gridDatosV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridDatosV1.Images.Add(CType(resources.GetObject("gridDatosV1.Images"), System.Drawing.Image))
        Me.gridDatosV1.Location = New System.Drawing.Point(18, 54)
        Me.gridDatosV1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridDatosV1.Name = "gridDatosV1"
        Me.gridDatosV1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatosV1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatosV1.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatosV1.PrintInfo.PageSettings = CType(resources.GetObject("gridDatosV1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatosV1.PropBag = resources.GetString("gridDatosV1.PropBag")
        Me.gridDatosV1.RecordSelectorWidth = 20
        Me.gridDatosV1.Size = New System.Drawing.Size(1069, 350)
        Me.gridDatosV1.TabIndex = 332
        Me.gridDatosV1.Text = "C1TrueDBGrid1"
        '
        'Panel23
        '
        Me.Panel23.Controls.Add(Me.btnListadoMun)
        Me.Panel23.Controls.Add(Me.btnListadoProv)
        Me.Panel23.Controls.Add(Me.txtFiltroNombreV1)
        Me.Panel23.Controls.Add(Me.txtFiltroCPV1)
        Me.Panel23.Controls.Add(Me.cmbFiltroProvinciaV1)
        Me.Panel23.Controls.Add(Me.btnLimpiarBusV1)
        Me.Panel23.Controls.Add(Me.txtFiltroCiudadV1)
        Me.Panel23.Controls.Add(Me.txtFiltroCUPSV1)
        Me.Panel23.Controls.Add(Me.cmbFiltroDistribuidoraV1)
        Me.Panel23.Controls.Add(Me.cmbFiltroTarifaV1)
        Me.Panel23.Controls.Add(Me.TextBox18)
        Me.Panel23.Controls.Add(Me.lblTotalV1)
        Me.Panel23.Controls.Add(Me.TextBox19)
        Me.Panel23.Controls.Add(Me.txtTarifaV1)
        Me.Panel23.Controls.Add(Me.txtDisV1)
        Me.Panel23.Controls.Add(Me.txtFiltroProvinciaV1)
        Me.Panel23.Controls.Add(Me.BuscarV1)
        Me.Panel23.Location = New System.Drawing.Point(18, 396)
        Me.Panel23.Name = "Panel23"
        Me.Panel23.Size = New System.Drawing.Size(1069, 59)
        Me.Panel23.TabIndex = 337
        '
        'btnListadoMun
        '
        Me.btnListadoMun.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnListadoMun.Location = New System.Drawing.Point(901, 31)
        Me.btnListadoMun.Name = "btnListadoMun"
        Me.btnListadoMun.Size = New System.Drawing.Size(79, 23)
        Me.btnListadoMun.TabIndex = 336
        Me.btnListadoMun.Text = "Municipios"
        Me.btnListadoMun.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnListadoMun.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnListadoMun.UseVisualStyleBackColor = True
        Me.btnListadoMun.Visible = False
        '
        'btnListadoProv
        '
        Me.btnListadoProv.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnListadoProv.Location = New System.Drawing.Point(986, 31)
        Me.btnListadoProv.Name = "btnListadoProv"
        Me.btnListadoProv.Size = New System.Drawing.Size(58, 23)
        Me.btnListadoProv.TabIndex = 335
        Me.btnListadoProv.Text = "Listado"
        Me.btnListadoProv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnListadoProv.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnListadoProv.UseVisualStyleBackColor = True
        Me.btnListadoProv.Visible = False
        '
        'txtFiltroNombreV1
        '
        Me.txtFiltroNombreV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiltroNombreV1.ForeColor = System.Drawing.Color.Gray
        Me.txtFiltroNombreV1.Location = New System.Drawing.Point(356, 7)
        Me.txtFiltroNombreV1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiltroNombreV1.Name = "txtFiltroNombreV1"
        Me.txtFiltroNombreV1.Size = New System.Drawing.Size(202, 20)
        Me.txtFiltroNombreV1.TabIndex = 331
        Me.txtFiltroNombreV1.Text = "Nombre..."
        '
        'txtFiltroCPV1
        '
        Me.txtFiltroCPV1.BackColor = System.Drawing.SystemColors.Window
        Me.txtFiltroCPV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiltroCPV1.ForeColor = System.Drawing.Color.Gray
        Me.txtFiltroCPV1.Location = New System.Drawing.Point(850, 7)
        Me.txtFiltroCPV1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiltroCPV1.Name = "txtFiltroCPV1"
        Me.txtFiltroCPV1.Size = New System.Drawing.Size(69, 20)
        Me.txtFiltroCPV1.TabIndex = 316
        Me.txtFiltroCPV1.Text = "CP..."
        '
        'cmbFiltroProvinciaV1
        '
        Me.cmbFiltroProvinciaV1.ForeColor = System.Drawing.Color.Gray
        Me.cmbFiltroProvinciaV1.FormattingEnabled = True
        Me.cmbFiltroProvinciaV1.Location = New System.Drawing.Point(710, 5)
        Me.cmbFiltroProvinciaV1.Name = "cmbFiltroProvinciaV1"
        Me.cmbFiltroProvinciaV1.Size = New System.Drawing.Size(140, 22)
        Me.cmbFiltroProvinciaV1.TabIndex = 329
        Me.cmbFiltroProvinciaV1.Text = "Provincia..."
        '
        'btnLimpiarBusV1
        '
        Me.btnLimpiarBusV1.Image = CType(resources.GetObject("btnLimpiarBusV1.Image"), System.Drawing.Image)
        Me.btnLimpiarBusV1.Location = New System.Drawing.Point(1046, 7)
        Me.btnLimpiarBusV1.Margin = New System.Windows.Forms.Padding(0)
        Me.btnLimpiarBusV1.Name = "btnLimpiarBusV1"
        Me.btnLimpiarBusV1.Size = New System.Drawing.Size(23, 23)
        Me.btnLimpiarBusV1.TabIndex = 328
        Me.btnLimpiarBusV1.UseVisualStyleBackColor = True
        '
        'txtFiltroCiudadV1
        '
        Me.txtFiltroCiudadV1.BackColor = System.Drawing.SystemColors.Window
        Me.txtFiltroCiudadV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiltroCiudadV1.ForeColor = System.Drawing.Color.Gray
        Me.txtFiltroCiudadV1.Location = New System.Drawing.Point(557, 7)
        Me.txtFiltroCiudadV1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiltroCiudadV1.Name = "txtFiltroCiudadV1"
        Me.txtFiltroCiudadV1.Size = New System.Drawing.Size(154, 20)
        Me.txtFiltroCiudadV1.TabIndex = 297
        Me.txtFiltroCiudadV1.Text = "Ciudad..."
        '
        'txtFiltroCUPSV1
        '
        Me.txtFiltroCUPSV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFiltroCUPSV1.ForeColor = System.Drawing.Color.Gray
        Me.txtFiltroCUPSV1.Location = New System.Drawing.Point(18, 7)
        Me.txtFiltroCUPSV1.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFiltroCUPSV1.MaxLength = 22
        Me.txtFiltroCUPSV1.Name = "txtFiltroCUPSV1"
        Me.txtFiltroCUPSV1.Size = New System.Drawing.Size(153, 20)
        Me.txtFiltroCUPSV1.TabIndex = 295
        Me.txtFiltroCUPSV1.Text = "CUPS..."
        '
        'cmbFiltroDistribuidoraV1
        '
        Me.cmbFiltroDistribuidoraV1.DropDownHeight = 186
        Me.cmbFiltroDistribuidoraV1.DropDownWidth = 283
        Me.cmbFiltroDistribuidoraV1.ForeColor = System.Drawing.Color.Gray
        Me.cmbFiltroDistribuidoraV1.FormattingEnabled = True
        Me.cmbFiltroDistribuidoraV1.IntegralHeight = False

    End Sub

End Class
