Partial Class SIPS
    Inherits System.Windows.Forms.Form

    'Final de InitializeComponent: resto de los filtros de Búsqueda LOPD, diálogos, barra, menú, procesos en segundo plano y el formulario.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Me.cmbFiltroDistribuidoraV1.Items.AddRange(New Object() {"Distribuidora..."})
        Me.cmbFiltroDistribuidoraV1.Location = New System.Drawing.Point(171, 5)
        Me.cmbFiltroDistribuidoraV1.Name = "cmbFiltroDistribuidoraV1"
        Me.cmbFiltroDistribuidoraV1.Size = New System.Drawing.Size(185, 22)
        Me.cmbFiltroDistribuidoraV1.TabIndex = 296
        Me.cmbFiltroDistribuidoraV1.Text = "Distribuidora..."
        '
        'cmbFiltroTarifaV1
        '
        Me.cmbFiltroTarifaV1.ForeColor = System.Drawing.Color.Gray
        Me.cmbFiltroTarifaV1.FormattingEnabled = True
        Me.cmbFiltroTarifaV1.Location = New System.Drawing.Point(919, 5)
        Me.cmbFiltroTarifaV1.Name = "cmbFiltroTarifaV1"
        Me.cmbFiltroTarifaV1.Size = New System.Drawing.Size(127, 22)
        Me.cmbFiltroTarifaV1.TabIndex = 317
        Me.cmbFiltroTarifaV1.Text = "Tarifa..."
        '
        'TextBox18
        '
        Me.TextBox18.Location = New System.Drawing.Point(171, 33)
        Me.TextBox18.Name = "TextBox18"
        Me.TextBox18.Size = New System.Drawing.Size(100, 20)
        Me.TextBox18.TabIndex = 318
        Me.TextBox18.Visible = False
        '
        'lblTotalV1
        '
        Me.lblTotalV1.AutoSize = True
        Me.lblTotalV1.Location = New System.Drawing.Point(115, 36)
        Me.lblTotalV1.Name = "lblTotalV1"
        Me.lblTotalV1.Size = New System.Drawing.Size(96, 14)
        Me.lblTotalV1.TabIndex = 319
        Me.lblTotalV1.Text = "0 coincidencias"
        Me.lblTotalV1.Visible = False
        '
        'TextBox19
        '
        Me.TextBox19.Location = New System.Drawing.Point(280, 33)
        Me.TextBox19.Name = "TextBox19"
        Me.TextBox19.Size = New System.Drawing.Size(100, 20)
        Me.TextBox19.TabIndex = 320
        Me.TextBox19.Visible = False
        '
        'txtTarifaV1
        '
        Me.txtTarifaV1.Location = New System.Drawing.Point(919, 33)
        Me.txtTarifaV1.Name = "txtTarifaV1"
        Me.txtTarifaV1.Size = New System.Drawing.Size(100, 20)
        Me.txtTarifaV1.TabIndex = 321
        Me.txtTarifaV1.Visible = False
        '
        'txtDisV1
        '
        Me.txtDisV1.Location = New System.Drawing.Point(390, 33)
        Me.txtDisV1.Name = "txtDisV1"
        Me.txtDisV1.Size = New System.Drawing.Size(100, 20)
        Me.txtDisV1.TabIndex = 322
        Me.txtDisV1.Visible = False
        '
        'txtFiltroProvinciaV1
        '
        Me.txtFiltroProvinciaV1.Location = New System.Drawing.Point(710, 33)
        Me.txtFiltroProvinciaV1.Name = "txtFiltroProvinciaV1"
        Me.txtFiltroProvinciaV1.Size = New System.Drawing.Size(100, 20)
        Me.txtFiltroProvinciaV1.TabIndex = 323
        Me.txtFiltroProvinciaV1.Text = "Provincia..."
        Me.txtFiltroProvinciaV1.Visible = False
        '
        'BuscarV1
        '
        Me.BuscarV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BuscarV1.Location = New System.Drawing.Point(18, 31)
        Me.BuscarV1.Name = "BuscarV1"
        Me.BuscarV1.Size = New System.Drawing.Size(88, 24)
        Me.BuscarV1.TabIndex = 324
        Me.BuscarV1.Text = "Buscar"
        Me.BuscarV1.UseVisualStyleBackColor = True
        '
        'OpenFile
        '
        Me.OpenFile.Filter = "Excel|*.xls;*.xlsx|Todos los ficheros|*.*"
        '
        'Reloj
        '
        Me.Reloj.Interval = 1000
        '
        'ToolBar
        '
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1117, 25)
        Me.ToolBar.TabIndex = 1
        Me.ToolBar.Visible = False
        '
        'Salir
        '
        Me.Salir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Salir.Name = "Salir"
        Me.Salir.Size = New System.Drawing.Size(33, 22)
        Me.Salir.Text = "Salir"
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblTitulo.Location = New System.Drawing.Point(12, 45)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(560, 24)
        Me.lblTitulo.TabIndex = 2
        Me.lblTitulo.Text = "SIPS - Sistema de Información de Puntos de Suministro"
        '
        'save
        '
        Me.save.Filter = "Excel|*.xlsx|HTML|*.html|PDF|*.pdf"
        '
        'ContextMenu1
        '
        Me.ContextMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdVerDetalle, Me.cmdVerCurvas})
        Me.ContextMenu1.Name = "ContextMenu1"
        Me.ContextMenu1.Size = New System.Drawing.Size(153, 48)
        '
        'cmdVerDetalle
        '
        Me.cmdVerDetalle.Name = "cmdVerDetalle"
        Me.cmdVerDetalle.Size = New System.Drawing.Size(152, 22)
        Me.cmdVerDetalle.Text = "Ver detalle"
        '
        'cmdVerCurvas
        '
        Me.cmdVerCurvas.Name = "cmdVerCurvas"
        Me.cmdVerCurvas.Size = New System.Drawing.Size(152, 22)
        Me.cmdVerCurvas.Text = "Ver curvas"
        Me.cmdVerCurvas.Visible = False
        '
        'Procesos en segundo plano
        '
        Me.TraspasarBG = New System.ComponentModel.BackgroundWorker()
        Me.TraspasarBGV1 = New System.ComponentModel.BackgroundWorker()
        Me.ImportarExcelBG = New System.ComponentModel.BackgroundWorker()
        Me.ImportarExcelBGV1 = New System.ComponentModel.BackgroundWorker()
        Me.BuscarExcelBG = New System.ComponentModel.BackgroundWorker()
        Me.BuscarExcelBGV1 = New System.ComponentModel.BackgroundWorker()
        Me.CargarGridBG = New System.ComponentModel.BackgroundWorker()
        Me.CargarGridBG.WorkerReportsProgress = True
        Me.CargarGridBG.WorkerSupportsCancellation = True
        Me.CargarGridBGV1 = New System.ComponentModel.BackgroundWorker()
        Me.CargarGridBGV1.WorkerReportsProgress = True
        Me.CargarGridBGV1.WorkerSupportsCancellation = True
        Me.ListaProvinciasBG = New System.ComponentModel.BackgroundWorker()
        Me.ListaMunicipiosBG = New System.ComponentModel.BackgroundWorker()
        Me.CargarRevisionBG = New System.ComponentModel.BackgroundWorker()
        Me.ExportarInfoBG = New System.ComponentModel.BackgroundWorker()
        Me.ExportarInfoBG.WorkerReportsProgress = True
        Me.ExportarInfoBG.WorkerSupportsCancellation = True
        Me.ExportarInfoBGV1 = New System.ComponentModel.BackgroundWorker()
        Me.ExportarInfoBGV1.WorkerReportsProgress = True
        Me.ExportarInfoBGV1.WorkerSupportsCancellation = True
        '
        'SIPS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1117, 624)
        Me.Controls.Add(Me.pnlDetalleGeneral)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.ToolBar)
        Me.Name = "SIPS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SIPS"
        Me.pnlDetalleGeneral.ResumeLayout(False)
        Me.tabBuscar.ResumeLayout(False)
        Me.tabBuscar.PerformLayout()
        Me.pnlNoEncontrados.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.pnlImportarExcel.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.pnlDetalle1.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        CType(Me.gridConsumos1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.pnlCargando.ResumeLayout(False)
        Me.pnlCargando.PerformLayout()
        CType(Me.Cargando, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProgresoImportacion.ResumeLayout(False)
        Me.pnlProgresoImportacion.PerformLayout()
        CType(Me.CargandoImportacion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportar.ResumeLayout(False)
        Me.pnlExportar2.ResumeLayout(False)
        Me.pnlExportar2.PerformLayout()
        Me.pnlTraspasoBusqueda.ResumeLayout(False)
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFiltrar.ResumeLayout(False)
        Me.pnlFiltrar.PerformLayout()
        Me.pnlConfigurar.ResumeLayout(False)
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.TraspasoClientes.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.tabRevision.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.pnlExportarRev.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.pnlDuplicados.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.gridRevision, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabUtilidades.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.tabBuscarV1.ResumeLayout(False)
        Me.tabBuscarV1.PerformLayout()
        Me.pnlCargandoListado.ResumeLayout(False)
        Me.pnlCargandoListado.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCargandoV1.ResumeLayout(False)
        Me.pnlCargandoV1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlImportarExcelV1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlDetalle1V1.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.gridConsumos1V1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pnlConfigurarV1.ResumeLayout(False)
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.pnlProgresoImportacionV1.ResumeLayout(False)
        Me.pnlProgresoImportacionV1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExportarV1.ResumeLayout(False)
        Me.pnlExportar2V1.ResumeLayout(False)
        Me.pnlExportar2V1.PerformLayout()
        Me.pnlNoEncontradosV1.ResumeLayout(False)
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.pnlTraspasoBusquedaV1.ResumeLayout(False)
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        CType(Me.gridDatosV1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.ContextMenu1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
