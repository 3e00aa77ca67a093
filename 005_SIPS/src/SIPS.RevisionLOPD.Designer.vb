Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports C1.C1Excel
Imports ht4n

Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SIPS))
        '
        'Panel12
        '
        Me.Panel12.Location = New System.Drawing.Point(3, 3)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(210, 111)
        Me.Panel12.TabIndex = 290
        '
        'btnExportarPDF
        '
        Me.btnExportarPDF.AutoSize = True
        Me.btnExportarPDF.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarPDF.Image = CType(resources.GetObject("btnExportarPDF.Image"), System.Drawing.Image)
        Me.btnExportarPDF.Location = New System.Drawing.Point(132, 49)
        Me.btnExportarPDF.Name = "btnExportarPDF"
        Me.btnExportarPDF.Size = New System.Drawing.Size(38, 38)
        Me.btnExportarPDF.TabIndex = 316
        Me.btnExportarPDF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarPDF.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExportarPDF.UseVisualStyleBackColor = True
        '
        'btnExportarRevHTML
        '
        Me.btnExportarRevHTML.AutoSize = True
        Me.btnExportarRevHTML.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarRevHTML.Image = CType(resources.GetObject("btnExportarRevHTML.Image"), System.Drawing.Image)
        Me.btnExportarRevHTML.Location = New System.Drawing.Point(88, 49)
        Me.btnExportarRevHTML.Name = "btnExportarRevHTML"
        Me.btnExportarRevHTML.Size = New System.Drawing.Size(38, 38)
        Me.btnExportarRevHTML.TabIndex = 315
        Me.btnExportarRevHTML.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarRevHTML.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExportarRevHTML.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Image = My.Resources.Resources.cancel16
        Me.Button2.Location = New System.Drawing.Point(183, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(22, 22)
        Me.Button2.TabIndex = 292
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnExportarRevExcel
        '
        Me.btnExportarRevExcel.AutoSize = True
        Me.btnExportarRevExcel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExportarRevExcel.Image = CType(resources.GetObject("btnExportarRevExcel.Image"), System.Drawing.Image)
        Me.btnExportarRevExcel.Location = New System.Drawing.Point(44, 49)
        Me.btnExportarRevExcel.Name = "btnExportarRevExcel"
        Me.btnExportarRevExcel.Size = New System.Drawing.Size(38, 38)
        Me.btnExportarRevExcel.TabIndex = 314
        Me.btnExportarRevExcel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExportarRevExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnExportarRevExcel.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label42.Location = New System.Drawing.Point(73, 19)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(62, 16)
        Me.Label42.TabIndex = 291
        Me.Label42.Text = "Exportar"
        '
        'chkAlta
        '
        Me.chkAlta.AutoSize = True
        Me.chkAlta.Location = New System.Drawing.Point(873, 25)
        Me.chkAlta.Name = "chkAlta"
        Me.chkAlta.Size = New System.Drawing.Size(111, 18)
        Me.chkAlta.TabIndex = 313
        Me.chkAlta.Text = "Alta posterior a"
        Me.chkAlta.UseVisualStyleBackColor = True
        '
        'dtpAlta
        '
        Me.dtpAlta.Enabled = False
        Me.dtpAlta.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAlta.Location = New System.Drawing.Point(985, 23)
        Me.dtpAlta.Name = "dtpAlta"
        Me.dtpAlta.Size = New System.Drawing.Size(91, 20)
        Me.dtpAlta.TabIndex = 311
        '
        'btnLimpiarFiltrosRev
        '
        Me.btnLimpiarFiltrosRev.Image = CType(resources.GetObject("btnLimpiarFiltrosRev.Image"), System.Drawing.Image)
        Me.btnLimpiarFiltrosRev.Location = New System.Drawing.Point(1055, 368)
        Me.btnLimpiarFiltrosRev.Margin = New System.Windows.Forms.Padding(0)
        Me.btnLimpiarFiltrosRev.Name = "btnLimpiarFiltrosRev"
        Me.btnLimpiarFiltrosRev.Size = New System.Drawing.Size(23, 23)
        Me.btnLimpiarFiltrosRev.TabIndex = 310
        Me.btnLimpiarFiltrosRev.UseVisualStyleBackColor = True
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label32.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label32.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(978, 349)
        Me.Label32.Margin = New System.Windows.Forms.Padding(0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(78, 21)
        Me.Label32.TabIndex = 307
        Me.Label32.Text = "Tarifa"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label34.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label34.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(860, 349)
        Me.Label34.Margin = New System.Windows.Forms.Padding(0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(119, 21)
        Me.Label34.TabIndex = 308
        Me.Label34.Text = "Provincia"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label35.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label35.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(742, 349)
        Me.Label35.Margin = New System.Windows.Forms.Padding(0)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(119, 21)
        Me.Label35.TabIndex = 309
        Me.Label35.Text = "Ciudad"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label36.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label36.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(507, 349)
        Me.Label36.Margin = New System.Windows.Forms.Padding(0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(235, 21)
        Me.Label36.TabIndex = 304
        Me.Label36.Text = "Nombre"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label37.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label37.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(215, 349)
        Me.Label37.Margin = New System.Windows.Forms.Padding(0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(294, 21)
        Me.Label37.TabIndex = 305
        Me.Label37.Text = "Distribuidora"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label38.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label38.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(15, 349)
        Me.Label38.Margin = New System.Windows.Forms.Padding(0)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(200, 21)
        Me.Label38.TabIndex = 306
        Me.Label38.Text = "CUPS"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbRevTarifa
        '
        Me.cmbRevTarifa.FormattingEnabled = True
        Me.cmbRevTarifa.Items.AddRange(New Object() {"", "2.0A", "3.0A", "2.0DHA", "2.1A", "2.1DHA", "2.0DHS", "2.1DHS", "3.1A", "6.1", "6.2", "6.3", "6.4"})
        Me.cmbRevTarifa.Location = New System.Drawing.Point(978, 369)
        Me.cmbRevTarifa.Name = "cmbRevTarifa"
        Me.cmbRevTarifa.Size = New System.Drawing.Size(78, 22)
        Me.cmbRevTarifa.TabIndex = 303
        '
        'cmbRevDis
        '
        Me.cmbRevDis.FormattingEnabled = True
        Me.cmbRevDis.Location = New System.Drawing.Point(215, 370)
        Me.cmbRevDis.Name = "cmbRevDis"
        Me.cmbRevDis.Size = New System.Drawing.Size(293, 22)
        Me.cmbRevDis.TabIndex = 302
        '
        'txtRevCups
        '
        Me.txtRevCups.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRevCups.Location = New System.Drawing.Point(15, 369)
        Me.txtRevCups.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRevCups.MaxLength = 22
        Me.txtRevCups.Multiline = True
        Me.txtRevCups.Name = "txtRevCups"
        Me.txtRevCups.Size = New System.Drawing.Size(200, 23)
        Me.txtRevCups.TabIndex = 297
        '
        'txtRevDis
        '
        Me.txtRevDis.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRevDis.Location = New System.Drawing.Point(214, 371)
        Me.txtRevDis.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRevDis.Name = "txtRevDis"
        Me.txtRevDis.Size = New System.Drawing.Size(294, 20)
        Me.txtRevDis.TabIndex = 298
        '
        'txtRevNombre
        '
        Me.txtRevNombre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRevNombre.Location = New System.Drawing.Point(507, 369)
        Me.txtRevNombre.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRevNombre.Multiline = True
        Me.txtRevNombre.Name = "txtRevNombre"
        Me.txtRevNombre.Size = New System.Drawing.Size(235, 23)
        Me.txtRevNombre.TabIndex = 299
        '
        'txtRevCiudad
        '
        Me.txtRevCiudad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRevCiudad.Location = New System.Drawing.Point(742, 369)
        Me.txtRevCiudad.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRevCiudad.Multiline = True
        Me.txtRevCiudad.Name = "txtRevCiudad"
        Me.txtRevCiudad.Size = New System.Drawing.Size(119, 23)
        Me.txtRevCiudad.TabIndex = 300
        '
        'txtRevProvincia
        '
        Me.txtRevProvincia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRevProvincia.Location = New System.Drawing.Point(859, 369)
        Me.txtRevProvincia.Margin = New System.Windows.Forms.Padding(0)
        Me.txtRevProvincia.Multiline = True
        Me.txtRevProvincia.Name = "txtRevProvincia"
        Me.txtRevProvincia.Size = New System.Drawing.Size(120, 23)
        Me.txtRevProvincia.TabIndex = 301
        '
        'lblProgresoRev
        '
        Me.lblProgresoRev.AutoSize = True
        Me.lblProgresoRev.Location = New System.Drawing.Point(430, 458)
        Me.lblProgresoRev.Name = "lblProgresoRev"
        Me.lblProgresoRev.Size = New System.Drawing.Size(0, 14)
        Me.lblProgresoRev.TabIndex = 296
        '
        'pbRev
        '
        Me.pbRev.Location = New System.Drawing.Point(14, 478)
        Me.pbRev.Name = "pbRev"
        Me.pbRev.Size = New System.Drawing.Size(1062, 11)
        Me.pbRev.TabIndex = 295
        Me.pbRev.Visible = False
        '
        'pnlDuplicados
        '
        Me.pnlDuplicados.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlDuplicados.Controls.Add(Me.Panel10)
        Me.pnlDuplicados.Location = New System.Drawing.Point(1081, 173)
        Me.pnlDuplicados.Name = "pnlDuplicados"
        Me.pnlDuplicados.Size = New System.Drawing.Size(516, 142)
        Me.pnlDuplicados.TabIndex = 294
        Me.pnlDuplicados.Visible = False
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.White
        Me.Panel10.Controls.Add(Me.lblDuplicados)
        Me.Panel10.Controls.Add(Me.txtDuplicados)
        Me.Panel10.Controls.Add(Me.btnCerrarDuplicados)
        Me.Panel10.Location = New System.Drawing.Point(3, 3)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(510, 136)
        Me.Panel10.TabIndex = 290
        '
        'lblDuplicados
        '
        Me.lblDuplicados.AutoSize = True
        Me.lblDuplicados.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDuplicados.Location = New System.Drawing.Point(19, 20)
        Me.lblDuplicados.Name = "lblDuplicados"
        Me.lblDuplicados.Size = New System.Drawing.Size(270, 14)
        Me.lblDuplicados.TabIndex = 293
        Me.lblDuplicados.Text = "CUPS duplicados en la base de datos de Energía"
        '
        'txtDuplicados
        '
        Me.txtDuplicados.BackColor = System.Drawing.Color.White
        Me.txtDuplicados.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDuplicados.Location = New System.Drawing.Point(22, 37)
        Me.txtDuplicados.Multiline = True
        Me.txtDuplicados.Name = "txtDuplicados"
        Me.txtDuplicados.ReadOnly = True
        Me.txtDuplicados.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDuplicados.Size = New System.Drawing.Size(466, 83)
        Me.txtDuplicados.TabIndex = 294
        '
        'btnCerrarDuplicados
        '
        Me.btnCerrarDuplicados.Image = My.Resources.Resources.cancel16
        Me.btnCerrarDuplicados.Location = New System.Drawing.Point(485, 3)
        Me.btnCerrarDuplicados.Name = "btnCerrarDuplicados"
        Me.btnCerrarDuplicados.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarDuplicados.TabIndex = 292
        Me.btnCerrarDuplicados.UseVisualStyleBackColor = True
        '
        'btnDuplicados
        '
        Me.btnDuplicados.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDuplicados.Image = My.Resources.Resources.data_find
        Me.btnDuplicados.Location = New System.Drawing.Point(14, 436)
        Me.btnDuplicados.Name = "btnDuplicados"
        Me.btnDuplicados.Size = New System.Drawing.Size(159, 36)
        Me.btnDuplicados.TabIndex = 293
        Me.btnDuplicados.Text = "CUPS duplicados"
        Me.btnDuplicados.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDuplicados.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDuplicados.UseVisualStyleBackColor = True
        '
        'rbSinCambios
        '
        Me.rbSinCambios.AutoSize = True
        Me.rbSinCambios.Location = New System.Drawing.Point(184, 393)
        Me.rbSinCambios.Name = "rbSinCambios"
        Me.rbSinCambios.Size = New System.Drawing.Size(92, 18)
        Me.rbSinCambios.TabIndex = 291
        Me.rbSinCambios.Text = "Sin cambios"
        Me.rbSinCambios.UseVisualStyleBackColor = True
        '
        'rbConCambios
        '
        Me.rbConCambios.AutoSize = True
        Me.rbConCambios.Location = New System.Drawing.Point(80, 393)
        Me.rbConCambios.Name = "rbConCambios"
        Me.rbConCambios.Size = New System.Drawing.Size(97, 18)
        Me.rbConCambios.TabIndex = 290
        Me.rbConCambios.Text = "Con cambios"
        Me.rbConCambios.UseVisualStyleBackColor = True
        '
        'rbTodosRev
        '
        Me.rbTodosRev.AutoSize = True
        Me.rbTodosRev.Checked = True
        Me.rbTodosRev.Location = New System.Drawing.Point(15, 393)
        Me.rbTodosRev.Name = "rbTodosRev"
        Me.rbTodosRev.Size = New System.Drawing.Size(59, 18)
        Me.rbTodosRev.TabIndex = 289
        Me.rbTodosRev.TabStop = True
        Me.rbTodosRev.Text = "Todos"
        Me.rbTodosRev.UseVisualStyleBackColor = True
        '
        'gridRevision
        '
        Me.gridRevision.AllowColMove = False
        Me.gridRevision.AllowColSelect = False
        Me.gridRevision.AllowDrag = True
        Me.gridRevision.AllowFilter = False
        Me.gridRevision.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridRevision.AllowSort = False
        Me.gridRevision.AllowUpdate = False
        Me.gridRevision.AllowUpdateOnBlur = False
        Me.gridRevision.AlternatingRows = True
        Me.gridRevision.DataView = C1.Win.C1TrueDBGrid.DataViewEnum.GroupBy
        Me.gridRevision.EmptyRows = True
        Me.gridRevision.ExtendRightColumn = True
        Me.gridRevision.FetchRowStyles = True
        Me.gridRevision.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridRevision.GroupByAreaVisible = False
        Me.gridRevision.Images.Add(CType(resources.GetObject("gridRevision.Images"), System.Drawing.Image))
        Me.gridRevision.Images.Add(CType(resources.GetObject("gridRevision.Images1"), System.Drawing.Image))
        Me.gridRevision.Location = New System.Drawing.Point(15, 46)
        Me.gridRevision.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridRevision.Name = "gridRevision"
        Me.gridRevision.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridRevision.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridRevision.PreviewInfo.ZoomFactor = 75.0R
        Me.gridRevision.PrintInfo.PageSettings = CType(resources.GetObject("gridRevision.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridRevision.PropBag = resources.GetString("gridRevision.PropBag")
        Me.gridRevision.RecordSelectorWidth = 20
        Me.gridRevision.Size = New System.Drawing.Size(1061, 304)
        Me.gridRevision.TabIndex = 288
        Me.gridRevision.Text = "C1TrueDBGrid1"
        '
        'lblContadorRev
        '
        Me.lblContadorRev.AutoSize = True
        Me.lblContadorRev.Location = New System.Drawing.Point(479, 400)
        Me.lblContadorRev.Name = "lblContadorRev"
        Me.lblContadorRev.Size = New System.Drawing.Size(0, 14)
        Me.lblContadorRev.TabIndex = 286
        '
        'btnActRevision
        '
        Me.btnActRevision.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActRevision.Image = CType(resources.GetObject("btnActRevision.Image"), System.Drawing.Image)
        Me.btnActRevision.Location = New System.Drawing.Point(916, 400)
        Me.btnActRevision.Name = "btnActRevision"
        Me.btnActRevision.Size = New System.Drawing.Size(162, 41)
        Me.btnActRevision.TabIndex = 285
        Me.btnActRevision.Text = "  Actualizar Vista"
        Me.btnActRevision.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnActRevision.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnActRevision.UseVisualStyleBackColor = True
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(17, 13)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(212, 16)
        Me.Label33.TabIndex = 2
        Me.Label33.Text = "Revisión de cambios en clientes"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(14, 502)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(1063, 13)
        Me.ProgressBar2.TabIndex = 272
        Me.ProgressBar2.Visible = False
        '
        'TabUtilidades
        '
        Me.TabUtilidades.Controls.Add(Me.Panel4)
        Me.TabUtilidades.Location = New System.Drawing.Point(4, 23)
        Me.TabUtilidades.Name = "TabUtilidades"
        Me.TabUtilidades.Padding = New System.Windows.Forms.Padding(3)
        Me.TabUtilidades.Size = New System.Drawing.Size(1103, 505)
        Me.TabUtilidades.TabIndex = 3
        Me.TabUtilidades.Text = "Utilidades"
        Me.TabUtilidades.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.Label25)
        Me.Panel4.Controls.Add(Me.ProgressBar5)
        Me.Panel4.Location = New System.Drawing.Point(7, 6)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1093, 494)
        Me.Panel4.TabIndex = 218
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(14, 11)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(206, 16)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "Actualización de base de datos"
        '
        'ProgressBar5
        '
        Me.ProgressBar5.Location = New System.Drawing.Point(14, 502)
        Me.ProgressBar5.Name = "ProgressBar5"
        Me.ProgressBar5.Size = New System.Drawing.Size(1063, 13)
        Me.ProgressBar5.TabIndex = 272
        Me.ProgressBar5.Visible = False
        '
        'tabBuscarV1
        '
        Me.tabBuscarV1.Controls.Add(Me.pnlNoEncontradosV1)
        Me.tabBuscarV1.Controls.Add(Me.pnlCargandoListado)
        Me.tabBuscarV1.Controls.Add(Me.pnlCargandoV1)
        Me.tabBuscarV1.Controls.Add(Me.pnlImportarExcelV1)
        Me.tabBuscarV1.Controls.Add(Me.pnlDetalle1V1)
        Me.tabBuscarV1.Controls.Add(Me.pnlConfigurarV1)
        Me.tabBuscarV1.Controls.Add(Me.btnConfigurarV1)
        Me.tabBuscarV1.Controls.Add(Me.pnlProgresoImportacionV1)
        Me.tabBuscarV1.Controls.Add(Me.pnlExportarV1)
        Me.tabBuscarV1.Controls.Add(Me.btnExportarBusV1)
        Me.tabBuscarV1.Controls.Add(Me.btnImportarExcelBusV1)
        Me.tabBuscarV1.Controls.Add(Me.btnTraspasarSeleccionadosBusV1)
        Me.tabBuscarV1.Controls.Add(Me.btnTraspasarMostradosBusV1)
        Me.tabBuscarV1.Controls.Add(Me.pnlTraspasoBusquedaV1)
        Me.tabBuscarV1.Controls.Add(Me.Label20)
        Me.tabBuscarV1.Controls.Add(Me.lblPaginaV1)
        Me.tabBuscarV1.Controls.Add(Me.btnAnteriorV1)
        Me.tabBuscarV1.Controls.Add(Me.btnSiguienteV1)
        Me.tabBuscarV1.Controls.Add(Me.gridDatosV1)
        Me.tabBuscarV1.Controls.Add(Me.Panel23)
        Me.tabBuscarV1.Location = New System.Drawing.Point(4, 23)
        Me.tabBuscarV1.Name = "tabBuscarV1"
        Me.tabBuscarV1.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBuscarV1.Size = New System.Drawing.Size(1103, 505)
        Me.tabBuscarV1.TabIndex = 6
        Me.tabBuscarV1.Text = "Búsqueda LOPD"
        Me.tabBuscarV1.UseVisualStyleBackColor = True
        '
        'pnlCargandoListado
        '
        Me.pnlCargandoListado.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCargandoListado.Controls.Add(Me.Button1)
        Me.pnlCargandoListado.Controls.Add(Me.lblEstadoListado)
        Me.pnlCargandoListado.Controls.Add(Me.PictureBox3)
        Me.pnlCargandoListado.Location = New System.Drawing.Point(431, 178)
        Me.pnlCargandoListado.Name = "pnlCargandoListado"
        Me.pnlCargandoListado.Size = New System.Drawing.Size(233, 93)
        Me.pnlCargandoListado.TabIndex = 343
        Me.pnlCargandoListado.Visible = False
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.cancel16
        Me.Button1.Location = New System.Drawing.Point(208, 1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(22, 22)
        Me.Button1.TabIndex = 327
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lblEstadoListado
        '
        Me.lblEstadoListado.AutoSize = True
        Me.lblEstadoListado.Location = New System.Drawing.Point(24, 18)
        Me.lblEstadoListado.Name = "lblEstadoListado"
        Me.lblEstadoListado.Size = New System.Drawing.Size(184, 14)
        Me.lblEstadoListado.TabIndex = 326
        Me.lblEstadoListado.Text = "Conectando a la base de datos..."
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(32, 42)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(174, 42)
        Me.PictureBox3.TabIndex = 0
        Me.PictureBox3.TabStop = False
        '
        'pnlCargandoV1
        '
        Me.pnlCargandoV1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCargandoV1.Controls.Add(Me.btnCancelarBusquedaV1)
        Me.pnlCargandoV1.Controls.Add(Me.lblEstadoV1)
        Me.pnlCargandoV1.Controls.Add(Me.PictureBox1)
        Me.pnlCargandoV1.Location = New System.Drawing.Point(453, 178)
        Me.pnlCargandoV1.Name = "pnlCargandoV1"
        Me.pnlCargandoV1.Size = New System.Drawing.Size(233, 93)
        Me.pnlCargandoV1.TabIndex = 342
        Me.pnlCargandoV1.Visible = False
        '
        'btnCancelarBusquedaV1
        '
        Me.btnCancelarBusquedaV1.Image = My.Resources.Resources.cancel16
        Me.btnCancelarBusquedaV1.Location = New System.Drawing.Point(208, 1)
        Me.btnCancelarBusquedaV1.Name = "btnCancelarBusquedaV1"
        Me.btnCancelarBusquedaV1.Size = New System.Drawing.Size(22, 22)
        Me.btnCancelarBusquedaV1.TabIndex = 327
        Me.btnCancelarBusquedaV1.UseVisualStyleBackColor = True
        '
        'lblEstadoV1
        '
        Me.lblEstadoV1.AutoSize = True
        Me.lblEstadoV1.Location = New System.Drawing.Point(24, 18)
        Me.lblEstadoV1.Name = "lblEstadoV1"
        Me.lblEstadoV1.Size = New System.Drawing.Size(184, 14)
        Me.lblEstadoV1.TabIndex = 326
        Me.lblEstadoV1.Text = "Conectando a la base de datos..."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(32, 42)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(174, 42)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'pnlImportarExcelV1
        '
        Me.pnlImportarExcelV1.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlImportarExcelV1.Controls.Add(Me.Panel2)
        Me.pnlImportarExcelV1.Location = New System.Drawing.Point(325, 18)
        Me.pnlImportarExcelV1.Name = "pnlImportarExcelV1"
        Me.pnlImportarExcelV1.Size = New System.Drawing.Size(516, 162)
        Me.pnlImportarExcelV1.TabIndex = 334
        Me.pnlImportarExcelV1.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.btnBuscarCupsV1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.txtHojaImportarV1)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.txtFicheroImportarV1)
        Me.Panel2.Controls.Add(Me.btnFicheroImportarV1)
        Me.Panel2.Controls.Add(Me.btnCerrarImportarV1)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Button5)
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(510, 156)
        Me.Panel2.TabIndex = 290
        '
        'btnBuscarCupsV1
        '
        Me.btnBuscarCupsV1.AutoSize = True
        Me.btnBuscarCupsV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBuscarCupsV1.Image = My.Resources.Resources.data_find
        Me.btnBuscarCupsV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnBuscarCupsV1.Location = New System.Drawing.Point(157, 109)
        Me.btnBuscarCupsV1.Name = "btnBuscarCupsV1"
        Me.btnBuscarCupsV1.Size = New System.Drawing.Size(157, 38)
        Me.btnBuscarCupsV1.TabIndex = 298
        Me.btnBuscarCupsV1.Text = "Mostrar por pantalla"
        Me.btnBuscarCupsV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBuscarCupsV1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(19, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 14)
        Me.Label1.TabIndex = 297
        Me.Label1.Text = "Nombre HOJA"
        '
        'txtHojaImportarV1
        '
        Me.txtHojaImportarV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHojaImportarV1.Location = New System.Drawing.Point(122, 77)
        Me.txtHojaImportarV1.Name = "txtHojaImportarV1"
        Me.txtHojaImportarV1.Size = New System.Drawing.Size(89, 20)
        Me.txtHojaImportarV1.TabIndex = 296
        Me.txtHojaImportarV1.Text = "HOJA1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(19, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(48, 14)
        Me.Label2.TabIndex = 293
        Me.Label2.Text = "Fichero"
        '
        'txtFicheroImportarV1
        '
        Me.txtFicheroImportarV1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFicheroImportarV1.Location = New System.Drawing.Point(122, 50)
        Me.txtFicheroImportarV1.Name = "txtFicheroImportarV1"
        Me.txtFicheroImportarV1.Size = New System.Drawing.Size(333, 20)
        Me.txtFicheroImportarV1.TabIndex = 294
        '
        'btnFicheroImportarV1
        '
        Me.btnFicheroImportarV1.Image = CType(resources.GetObject("btnFicheroImportarV1.Image"), System.Drawing.Image)
        Me.btnFicheroImportarV1.Location = New System.Drawing.Point(461, 48)
        Me.btnFicheroImportarV1.Name = "btnFicheroImportarV1"
        Me.btnFicheroImportarV1.Size = New System.Drawing.Size(24, 24)
        Me.btnFicheroImportarV1.TabIndex = 295
        Me.btnFicheroImportarV1.UseVisualStyleBackColor = True
        '
        'btnCerrarImportarV1
        '
        Me.btnCerrarImportarV1.Image = My.Resources.Resources.cancel16
        Me.btnCerrarImportarV1.Location = New System.Drawing.Point(485, 3)
        Me.btnCerrarImportarV1.Name = "btnCerrarImportarV1"
        Me.btnCerrarImportarV1.Size = New System.Drawing.Size(22, 22)
        Me.btnCerrarImportarV1.TabIndex = 292
        Me.btnCerrarImportarV1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.Label3.Location = New System.Drawing.Point(178, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(143, 16)
        Me.Label3.TabIndex = 291
        Me.Label3.Text = "Importar desde Excel"
        '
        'Button5
        '
        Me.Button5.AutoSize = True
        Me.Button5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Image = My.Resources.Resources.Run
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button5.Location = New System.Drawing.Point(320, 109)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(171, 38)
        Me.Button5.TabIndex = 290
        Me.Button5.Text = "Traspasar a potenciales"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'pnlDetalle1V1
        '
        Me.pnlDetalle1V1.BackColor = System.Drawing.Color.SteelBlue
        Me.pnlDetalle1V1.Controls.Add(Me.Panel9)
        Me.pnlDetalle1V1.Location = New System.Drawing.Point(35, 21)
        Me.pnlDetalle1V1.Name = "pnlDetalle1V1"
        Me.pnlDetalle1V1.Size = New System.Drawing.Size(985, 378)
        Me.pnlDetalle1V1.TabIndex = 338
        Me.pnlDetalle1V1.Visible = False
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.White
        Me.Panel9.Controls.Add(Me.btnTraspasarConsumosDetalleBusV1)
        Me.Panel9.Controls.Add(Me.Label4)
        Me.Panel9.Controls.Add(Me.txtUltLecV1)
        Me.Panel9.Controls.Add(Me.Label5)
        Me.Panel9.Controls.Add(Me.txtAltaContratoV1)
        Me.Panel9.Controls.Add(Me.gridConsumos1V1)
        Me.Panel9.Controls.Add(Me.GroupBox1)
        Me.Panel9.Controls.Add(Me.GroupBox2)
        Me.Panel9.Controls.Add(Me.Label10)
        Me.Panel9.Controls.Add(Me.txtTensionV1)
        Me.Panel9.Controls.Add(Me.Label11)
        Me.Panel9.Controls.Add(Me.txtTarV1)
        Me.Panel9.Controls.Add(Me.Label12)
        Me.Panel9.Controls.Add(Me.txtAltaInstV1)
        Me.Panel9.Controls.Add(Me.Label13)
        Me.Panel9.Controls.Add(Me.txtDistribuidoraV1)
        Me.Panel9.Controls.Add(Me.Label14)
        Me.Panel9.Controls.Add(Me.txtCUPSDetV1)
        Me.Panel9.Controls.Add(Me.btnCerrarDetalle1V1)
        Me.Panel9.Location = New System.Drawing.Point(3, 3)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(979, 372)
        Me.Panel9.TabIndex = 0
        '
        'btnTraspasarConsumosDetalleBusV1
        '
        Me.btnTraspasarConsumosDetalleBusV1.Image = My.Resources.Resources.traspasar
        Me.btnTraspasarConsumosDetalleBusV1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnTraspasarConsumosDetalleBusV1.Location = New System.Drawing.Point(671, 334)
        Me.btnTraspasarConsumosDetalleBusV1.Name = "btnTraspasarConsumosDetalleBusV1"
        Me.btnTraspasarConsumosDetalleBusV1.Size = New System.Drawing.Size(152, 26)
        Me.btnTraspasarConsumosDetalleBusV1.TabIndex = 262
        Me.btnTraspasarConsumosDetalleBusV1.Text = "Traspasar consumos"
        Me.btnTraspasarConsumosDetalleBusV1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTraspasarConsumosDetalleBusV1.UseVisualStyleBackColor = True
        Me.btnTraspasarConsumosDetalleBusV1.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(665, 252)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 14)
        Me.Label4.TabIndex = 261
        Me.Label4.Text = "Última lectura"
        '
        'txtUltLecV1
        '
        Me.txtUltLecV1.Location = New System.Drawing.Point(755, 249)
        Me.txtUltLecV1.Name = "txtUltLecV1"
        Me.txtUltLecV1.ReadOnly = True
        Me.txtUltLecV1.Size = New System.Drawing.Size(82, 20)
        Me.txtUltLecV1.TabIndex = 260
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(665, 226)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 14)
        Me.Label5.TabIndex = 259
        Me.Label5.Text = "Alta contrato"
        '
        'txtAltaContratoV1
        '
        Me.txtAltaContratoV1.Location = New System.Drawing.Point(755, 223)
        Me.txtAltaContratoV1.Name = "txtAltaContratoV1"
        Me.txtAltaContratoV1.ReadOnly = True
        Me.txtAltaContratoV1.Size = New System.Drawing.Size(82, 20)
        Me.txtAltaContratoV1.TabIndex = 258
        '
        'gridConsumos1V1
        '
        Me.gridConsumos1V1.AllowColMove = False
        Me.gridConsumos1V1.AllowColSelect = False
        Me.gridConsumos1V1.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridConsumos1V1.AllowSort = False
        Me.gridConsumos1V1.AllowUpdate = False
        Me.gridConsumos1V1.AllowUpdateOnBlur = False
        Me.gridConsumos1V1.AlternatingRows = True
        Me.gridConsumos1V1.EmptyRows = True
        Me.gridConsumos1V1.ExtendRightColumn = True
        Me.gridConsumos1V1.FetchRowStyles = True
        Me.gridConsumos1V1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gridConsumos1V1.Images.Add(CType(resources.GetObject("gridConsumos1V1.Images"), System.Drawing.Image))
        Me.gridConsumos1V1.Location = New System.Drawing.Point(19, 148)
        Me.gridConsumos1V1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridConsumos1V1.Name = "gridConsumos1V1"
        Me.gridConsumos1V1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridConsumos1V1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridConsumos1V1.PreviewInfo.ZoomFactor = 75.0R
        Me.gridConsumos1V1.PrintInfo.PageSettings = CType(resources.GetObject("gridConsumos1V1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridConsumos1V1.PropBag = resources.GetString("gridConsumos1V1.PropBag")
        Me.gridConsumos1V1.RecordSelectors = False
        Me.gridConsumos1V1.RecordSelectorWidth = 20
        Me.gridConsumos1V1.Size = New System.Drawing.Size(628, 213)
        Me.gridConsumos1V1.TabIndex = 257
        Me.gridConsumos1V1.Text = "gridConsumos1V1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtDireccionSumV1)
        Me.GroupBox1.Controls.Add(Me.txtPoblacionSumV1)
        Me.GroupBox1.Controls.Add(Me.txtProvinciaSumV1)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(524, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 102)
        Me.GroupBox1.TabIndex = 256
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Punto de suministro"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 14)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Dirección"
        '
        'txtDireccionSumV1
        '
        Me.txtDireccionSumV1.Location = New System.Drawing.Point(102, 19)
        Me.txtDireccionSumV1.Name = "txtDireccionSumV1"
        Me.txtDireccionSumV1.ReadOnly = True
        Me.txtDireccionSumV1.Size = New System.Drawing.Size(300, 20)
        Me.txtDireccionSumV1.TabIndex = 15
        '
        'txtPoblacionSumV1
        '
        Me.txtPoblacionSumV1.Location = New System.Drawing.Point(102, 45)
        Me.txtPoblacionSumV1.Name = "txtPoblacionSumV1"
        Me.txtPoblacionSumV1.ReadOnly = True
        Me.txtPoblacionSumV1.Size = New System.Drawing.Size(162, 20)
        Me.txtPoblacionSumV1.TabIndex = 16
        '
        'txtProvinciaSumV1
        '
        Me.txtProvinciaSumV1.Location = New System.Drawing.Point(102, 71)
        Me.txtProvinciaSumV1.Name = "txtProvinciaSumV1"
        Me.txtProvinciaSumV1.ReadOnly = True
        Me.txtProvinciaSumV1.Size = New System.Drawing.Size(162, 20)
        Me.txtProvinciaSumV1.TabIndex = 17
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(19, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 14)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Poblacion"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(19, 74)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 14)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Provincia"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtDNI)
        Me.GroupBox2.Controls.Add(Me.Label64)
        Me.GroupBox2.Controls.Add(Me.Label51)
        Me.GroupBox2.Controls.Add(Me.txtNombre)
        Me.GroupBox2.Controls.Add(Me.txtDireccion)
        Me.GroupBox2.Controls.Add(Me.txtPoblacion)
        Me.GroupBox2.Controls.Add(Me.txtProvincia)
        Me.GroupBox2.Controls.Add(Me.Label52)
        Me.GroupBox2.Controls.Add(Me.Label53)
        Me.GroupBox2.Controls.Add(Me.Label54)
        Me.GroupBox2.Location = New System.Drawing.Point(19, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(492, 131)
        Me.GroupBox2.TabIndex = 255
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Titular"
        '
        'txtDNI
        '
        Me.txtDNI.Location = New System.Drawing.Point(417, 22)
        Me.txtDNI.Name = "txtDNI"
        Me.txtDNI.ReadOnly = True
        Me.txtDNI.Size = New System.Drawing.Size(63, 20)
        Me.txtDNI.TabIndex = 13
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(391, 25)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(23, 14)
        Me.Label64.TabIndex = 14
        Me.Label64.Text = "NIF"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(17, 25)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(51, 14)
        Me.Label51.TabIndex = 9
        Me.Label51.Text = "Nombre"
        '
        'txtNombre
        '
        Me.txtNombre.Location = New System.Drawing.Point(100, 22)
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.ReadOnly = True
        Me.txtNombre.Size = New System.Drawing.Size(281, 20)
        Me.txtNombre.TabIndex = 2
        '
        'txtDireccion
        '
        Me.txtDireccion.Location = New System.Drawing.Point(100, 48)
        Me.txtDireccion.Name = "txtDireccion"
        Me.txtDireccion.ReadOnly = True
        Me.txtDireccion.Size = New System.Drawing.Size(380, 20)
        Me.txtDireccion.TabIndex = 3
        '
        'txtPoblacion
        '
        Me.txtPoblacion.Location = New System.Drawing.Point(100, 74)
        Me.txtPoblacion.Name = "txtPoblacion"
        Me.txtPoblacion.ReadOnly = True
        Me.txtPoblacion.Size = New System.Drawing.Size(162, 20)
        Me.txtPoblacion.TabIndex = 4
        '
        'txtProvincia
        '
        Me.txtProvincia.Location = New System.Drawing.Point(100, 100)
        Me.txtProvincia.Name = "txtProvincia"
        Me.txtProvincia.ReadOnly = True
        Me.txtProvincia.Size = New System.Drawing.Size(162, 20)
        Me.txtProvincia.TabIndex = 5
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(17, 51)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(58, 14)
        Me.Label52.TabIndex = 10
        Me.Label52.Text = "Dirección"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(17, 77)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(60, 14)
        Me.Label53.TabIndex = 11
        Me.Label53.Text = "Poblacion"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(17, 103)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(57, 14)
        Me.Label54.TabIndex = 12
        Me.Label54.Text = "Provincia"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(665, 304)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(51, 14)
        Me.Label10.TabIndex = 254
        Me.Label10.Text = "Tensión"
    End Sub

End Class
