<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTPConsulTarifaPlanaResumidaControl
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTPConsulTarifaPlanaResumidaControl))
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.TxtHasta = New System.Windows.Forms.TextBox
    Me.TxtDesde = New System.Windows.Forms.TextBox
    Me.Label7 = New System.Windows.Forms.Label
    Me.Label6 = New System.Windows.Forms.Label
    Me.DTPDesde = New System.Windows.Forms.DateTimePicker
    Me.DTPHasta = New System.Windows.Forms.DateTimePicker
    Me.ToolBar = New System.Windows.Forms.ToolStrip
    Me.Primero = New System.Windows.Forms.ToolStripButton
    Me.Anterior = New System.Windows.Forms.ToolStripButton
    Me.Siguiente = New System.Windows.Forms.ToolStripButton
    Me.Ultimo = New System.Windows.Forms.ToolStripButton
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
    Me.Visualizar = New System.Windows.Forms.ToolStripButton
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
    Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
    Me.Imprimir = New System.Windows.Forms.ToolStripButton
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
    Me.Salir = New System.Windows.Forms.ToolStripButton
    Me.Guardar = New System.Windows.Forms.ToolStripButton
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
    Me.Label5 = New System.Windows.Forms.Label
    Me.crv = New CrystalDecisions.Windows.Forms.CrystalReportViewer
    Me.txtContFac = New System.Windows.Forms.TextBox
    Me.Label3 = New System.Windows.Forms.Label
    Me.Label2 = New System.Windows.Forms.Label
    Me.GridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Me.txtSumaDesvioTP = New System.Windows.Forms.TextBox
    Me.txtTotalTP = New System.Windows.Forms.TextBox
    Me.txtSumaIVATP = New System.Windows.Forms.TextBox
    Me.txtSumaBaseTP = New System.Windows.Forms.TextBox
    Me.txtTotalO = New System.Windows.Forms.TextBox
    Me.txtSumaIVAO = New System.Windows.Forms.TextBox
    Me.txtSumaBaseO = New System.Windows.Forms.TextBox
    Me.pnlporcentaje = New System.Windows.Forms.Panel
    Me.TxtPorHasta = New System.Windows.Forms.TextBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.TxtPorDesde = New System.Windows.Forms.TextBox
    Me.btnAceptar = New System.Windows.Forms.Button
    Me.lblConcepto = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.Label8 = New System.Windows.Forms.Label
    Me.GroupBox1.SuspendLayout()
    Me.ToolBar.SuspendLayout()
    CType(Me.GridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlporcentaje.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox1
    '
    Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBox1.Controls.Add(Me.TxtHasta)
    Me.GroupBox1.Controls.Add(Me.TxtDesde)
    Me.GroupBox1.Controls.Add(Me.Label7)
    Me.GroupBox1.Controls.Add(Me.Label6)
    Me.GroupBox1.Controls.Add(Me.DTPDesde)
    Me.GroupBox1.Controls.Add(Me.DTPHasta)
    Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
    Me.GroupBox1.Location = New System.Drawing.Point(834, 42)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(267, 78)
    Me.GroupBox1.TabIndex = 117
    Me.GroupBox1.TabStop = False
    '
    'TxtHasta
    '
    Me.TxtHasta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TxtHasta.Location = New System.Drawing.Point(155, 44)
    Me.TxtHasta.MaxLength = 10
    Me.TxtHasta.Name = "TxtHasta"
    Me.TxtHasta.Size = New System.Drawing.Size(75, 23)
    Me.TxtHasta.TabIndex = 1
    Me.TxtHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'TxtDesde
    '
    Me.TxtDesde.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TxtDesde.Location = New System.Drawing.Point(155, 18)
    Me.TxtDesde.MaxLength = 10
    Me.TxtDesde.Name = "TxtDesde"
    Me.TxtDesde.Size = New System.Drawing.Size(75, 23)
    Me.TxtDesde.TabIndex = 0
    Me.TxtDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.ForeColor = System.Drawing.Color.Black
    Me.Label7.Location = New System.Drawing.Point(13, 45)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(94, 16)
    Me.Label7.TabIndex = 31
    Me.Label7.Text = "Hasta Fecha"
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.ForeColor = System.Drawing.Color.Black
    Me.Label6.Location = New System.Drawing.Point(13, 19)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(100, 16)
    Me.Label6.TabIndex = 30
    Me.Label6.Text = "Desde Fecha"
    '
    'DTPDesde
    '
    Me.DTPDesde.Location = New System.Drawing.Point(154, 18)
    Me.DTPDesde.Name = "DTPDesde"
    Me.DTPDesde.Size = New System.Drawing.Size(93, 23)
    Me.DTPDesde.TabIndex = 45
    '
    'DTPHasta
    '
    Me.DTPHasta.Location = New System.Drawing.Point(154, 44)
    Me.DTPHasta.Name = "DTPHasta"
    Me.DTPHasta.Size = New System.Drawing.Size(93, 23)
    Me.DTPHasta.TabIndex = 46
    '
    'ToolBar
    '
    Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
    Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator2, Me.Visualizar, Me.ToolStripSeparator1, Me.ToolStripButton1, Me.Imprimir, Me.ToolStripSeparator4, Me.Salir, Me.Guardar, Me.ToolStripSeparator3})
    Me.ToolBar.Location = New System.Drawing.Point(0, 0)
    Me.ToolBar.Name = "ToolBar"
    Me.ToolBar.Size = New System.Drawing.Size(1262, 39)
    Me.ToolBar.TabIndex = 118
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
    Me.Primero.Visible = False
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
    Me.Anterior.Visible = False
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
    Me.Siguiente.Visible = False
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
    Me.Ultimo.Visible = False
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
    Me.ToolStripSeparator2.Visible = False
    '
    'Visualizar
    '
    Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.Visualizar.Image = CType(resources.GetObject("Visualizar.Image"), System.Drawing.Image)
    Me.Visualizar.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.Visualizar.Name = "Visualizar"
    Me.Visualizar.Size = New System.Drawing.Size(36, 36)
    Me.Visualizar.Text = "Mostrar Datos"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
    '
    'ToolStripButton1
    '
    Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
    Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.ToolStripButton1.Name = "ToolStripButton1"
    Me.ToolStripButton1.Size = New System.Drawing.Size(36, 36)
    Me.ToolStripButton1.Text = "ToolStripButton1"
    '
    'Imprimir
    '
    Me.Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.Imprimir.Image = CType(resources.GetObject("Imprimir.Image"), System.Drawing.Image)
    Me.Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.Imprimir.Name = "Imprimir"
    Me.Imprimir.Size = New System.Drawing.Size(36, 36)
    Me.Imprimir.Text = "Imprimir"
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 39)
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
    'Guardar
    '
    Me.Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.Guardar.Image = CType(resources.GetObject("Guardar.Image"), System.Drawing.Image)
    Me.Guardar.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.Guardar.Name = "Guardar"
    Me.Guardar.Size = New System.Drawing.Size(36, 36)
    Me.Guardar.Text = "Guardar"
    Me.Guardar.ToolTipText = "Grabar Liquidación"
    Me.Guardar.Visible = False
    '
    'ToolStripSeparator3
    '
    Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
    Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 39)
    Me.ToolStripSeparator3.Visible = False
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.BackColor = System.Drawing.Color.AliceBlue
    Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Label5.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.ForeColor = System.Drawing.Color.MidnightBlue
    Me.Label5.Location = New System.Drawing.Point(24, 55)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(711, 33)
    Me.Label5.TabIndex = 121
    Me.Label5.Text = "Consulta Facturas Tarifa Plana Resumida Control de kWh"
    '
    'crv
    '
    Me.crv.ActiveViewIndex = -1
    Me.crv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.crv.Cursor = System.Windows.Forms.Cursors.Default
    Me.crv.Dock = System.Windows.Forms.DockStyle.Fill
    Me.crv.Location = New System.Drawing.Point(0, 0)
    Me.crv.MinimumSize = New System.Drawing.Size(1376, 670)
    Me.crv.Name = "crv"
    Me.crv.Size = New System.Drawing.Size(1376, 670)
    Me.crv.TabIndex = 128
    Me.crv.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
    Me.crv.Visible = False
    '
    'txtContFac
    '
    Me.txtContFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtContFac.Location = New System.Drawing.Point(1185, 619)
    Me.txtContFac.Name = "txtContFac"
    Me.txtContFac.Size = New System.Drawing.Size(49, 23)
    Me.txtContFac.TabIndex = 135
    Me.txtContFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label3
    '
    Me.Label3.BackColor = System.Drawing.Color.Silver
    Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Label3.Location = New System.Drawing.Point(587, 125)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(239, 23)
    Me.Label3.TabIndex = 196
    Me.Label3.Text = "Tarifa Plana"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label2
    '
    Me.Label2.BackColor = System.Drawing.Color.Silver
    Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Label2.Location = New System.Drawing.Point(367, 125)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(221, 23)
    Me.Label2.TabIndex = 195
    Me.Label2.Text = "Original"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'GridDatos
    '
    Me.GridDatos.AllowColMove = False
    Me.GridDatos.AllowColSelect = False
    Me.GridDatos.AllowUpdate = False
    Me.GridDatos.AllowUpdateOnBlur = False
    Me.GridDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.GridDatos.CaptionHeight = 19
    Me.GridDatos.EmptyRows = True
    Me.GridDatos.Images.Add(CType(resources.GetObject("GridDatos.Images"), System.Drawing.Image))
    Me.GridDatos.Location = New System.Drawing.Point(12, 147)
    Me.GridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
    Me.GridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
    Me.GridDatos.Name = "GridDatos"
    Me.GridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
    Me.GridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
    Me.GridDatos.PreviewInfo.ZoomFactor = 75
    Me.GridDatos.PrintInfo.PageSettings = CType(resources.GetObject("GridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
    Me.GridDatos.PropBag = resources.GetString("GridDatos.PropBag")
    Me.GridDatos.RecordSelectors = False
    Me.GridDatos.RowHeight = 17
    Me.GridDatos.Size = New System.Drawing.Size(1235, 466)
    Me.GridDatos.TabIndex = 194
    Me.GridDatos.TabStop = False
    Me.GridDatos.Text = "C1TrueDBGrid1"
    '
    'txtSumaDesvioTP
    '
    Me.txtSumaDesvioTP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtSumaDesvioTP.Location = New System.Drawing.Point(787, 645)
    Me.txtSumaDesvioTP.Name = "txtSumaDesvioTP"
    Me.txtSumaDesvioTP.Size = New System.Drawing.Size(130, 23)
    Me.txtSumaDesvioTP.TabIndex = 201
    Me.txtSumaDesvioTP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtTotalTP
    '
    Me.txtTotalTP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtTotalTP.Location = New System.Drawing.Point(712, 619)
    Me.txtTotalTP.Name = "txtTotalTP"
    Me.txtTotalTP.Size = New System.Drawing.Size(104, 23)
    Me.txtTotalTP.TabIndex = 202
    Me.txtTotalTP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtSumaIVATP
    '
    Me.txtSumaIVATP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtSumaIVATP.Location = New System.Drawing.Point(636, 645)
    Me.txtSumaIVATP.Name = "txtSumaIVATP"
    Me.txtSumaIVATP.Size = New System.Drawing.Size(93, 23)
    Me.txtSumaIVATP.TabIndex = 203
    Me.txtSumaIVATP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtSumaBaseTP
    '
    Me.txtSumaBaseTP.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtSumaBaseTP.Location = New System.Drawing.Point(550, 619)
    Me.txtSumaBaseTP.Name = "txtSumaBaseTP"
    Me.txtSumaBaseTP.Size = New System.Drawing.Size(130, 23)
    Me.txtSumaBaseTP.TabIndex = 204
    Me.txtSumaBaseTP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtTotalO
    '
    Me.txtTotalO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtTotalO.Location = New System.Drawing.Point(478, 645)
    Me.txtTotalO.Name = "txtTotalO"
    Me.txtTotalO.Size = New System.Drawing.Size(108, 23)
    Me.txtTotalO.TabIndex = 205
    Me.txtTotalO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtSumaIVAO
    '
    Me.txtSumaIVAO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtSumaIVAO.Location = New System.Drawing.Point(412, 619)
    Me.txtSumaIVAO.Name = "txtSumaIVAO"
    Me.txtSumaIVAO.Size = New System.Drawing.Size(85, 23)
    Me.txtSumaIVAO.TabIndex = 206
    Me.txtSumaIVAO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'txtSumaBaseO
    '
    Me.txtSumaBaseO.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.txtSumaBaseO.Location = New System.Drawing.Point(320, 645)
    Me.txtSumaBaseO.Name = "txtSumaBaseO"
    Me.txtSumaBaseO.Size = New System.Drawing.Size(130, 23)
    Me.txtSumaBaseO.TabIndex = 207
    Me.txtSumaBaseO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'pnlporcentaje
    '
    Me.pnlporcentaje.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.pnlporcentaje.Controls.Add(Me.TxtPorHasta)
    Me.pnlporcentaje.Controls.Add(Me.Label1)
    Me.pnlporcentaje.Controls.Add(Me.TxtPorDesde)
    Me.pnlporcentaje.Controls.Add(Me.btnAceptar)
    Me.pnlporcentaje.Controls.Add(Me.lblConcepto)
    Me.pnlporcentaje.Controls.Add(Me.Label4)
    Me.pnlporcentaje.Controls.Add(Me.Label8)
    Me.pnlporcentaje.Location = New System.Drawing.Point(367, 192)
    Me.pnlporcentaje.Name = "pnlporcentaje"
    Me.pnlporcentaje.Size = New System.Drawing.Size(423, 247)
    Me.pnlporcentaje.TabIndex = 212
    Me.pnlporcentaje.Visible = False
    '
    'TxtPorHasta
    '
    Me.TxtPorHasta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TxtPorHasta.Location = New System.Drawing.Point(98, 87)
    Me.TxtPorHasta.MaxLength = 10
    Me.TxtPorHasta.Name = "TxtPorHasta"
    Me.TxtPorHasta.Size = New System.Drawing.Size(58, 23)
    Me.TxtPorHasta.TabIndex = 50
    Me.TxtPorHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(25, 58)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(53, 16)
    Me.Label1.TabIndex = 49
    Me.Label1.Text = "Desde"
    '
    'TxtPorDesde
    '
    Me.TxtPorDesde.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TxtPorDesde.Location = New System.Drawing.Point(98, 55)
    Me.TxtPorDesde.MaxLength = 10
    Me.TxtPorDesde.Name = "TxtPorDesde"
    Me.TxtPorDesde.Size = New System.Drawing.Size(58, 23)
    Me.TxtPorDesde.TabIndex = 47
    Me.TxtPorDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'btnAceptar
    '
    Me.btnAceptar.Location = New System.Drawing.Point(164, 203)
    Me.btnAceptar.Name = "btnAceptar"
    Me.btnAceptar.Size = New System.Drawing.Size(75, 23)
    Me.btnAceptar.TabIndex = 3
    Me.btnAceptar.Text = "Aceptar"
    Me.btnAceptar.UseVisualStyleBackColor = True
    '
    'lblConcepto
    '
    Me.lblConcepto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblConcepto.Location = New System.Drawing.Point(40, 119)
    Me.lblConcepto.Name = "lblConcepto"
    Me.lblConcepto.Size = New System.Drawing.Size(330, 67)
    Me.lblConcepto.TabIndex = 2
    Me.lblConcepto.Text = "Se visualizarán los clientes que el porcentaje de consumo esté entre las 2 cifras " & _
        "introducidas"
    Me.lblConcepto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(27, 90)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(47, 16)
    Me.Label4.TabIndex = 1
    Me.Label4.Text = "Hasta"
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label8.Location = New System.Drawing.Point(23, 21)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(84, 16)
    Me.Label8.TabIndex = 0
    Me.Label8.Text = "Porcentaje"
    '
    'frmTPConsulTarifaPlanaResumidaControl
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1262, 670)
    Me.Controls.Add(Me.pnlporcentaje)
    Me.Controls.Add(Me.txtSumaBaseO)
    Me.Controls.Add(Me.txtSumaIVAO)
    Me.Controls.Add(Me.txtTotalO)
    Me.Controls.Add(Me.txtSumaBaseTP)
    Me.Controls.Add(Me.txtSumaIVATP)
    Me.Controls.Add(Me.txtTotalTP)
    Me.Controls.Add(Me.txtSumaDesvioTP)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.GridDatos)
    Me.Controls.Add(Me.txtContFac)
    Me.Controls.Add(Me.ToolBar)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.crv)
    Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(1278, 708)
    Me.Name = "frmTPConsulTarifaPlanaResumidaControl"
    Me.Text = "Consulta Facturas Tarifa Plana Resumida Control de kWh"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.ToolBar.ResumeLayout(False)
    Me.ToolBar.PerformLayout()
    CType(Me.GridDatos, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlporcentaje.ResumeLayout(False)
    Me.pnlporcentaje.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents TxtHasta As System.Windows.Forms.TextBox
  Friend WithEvents TxtDesde As System.Windows.Forms.TextBox
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents DTPDesde As System.Windows.Forms.DateTimePicker
  Friend WithEvents DTPHasta As System.Windows.Forms.DateTimePicker
  Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
  Friend WithEvents Primero As System.Windows.Forms.ToolStripButton
  Friend WithEvents Anterior As System.Windows.Forms.ToolStripButton
  Friend WithEvents Siguiente As System.Windows.Forms.ToolStripButton
  Friend WithEvents Ultimo As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents Imprimir As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents Guardar As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents txtContFac As System.Windows.Forms.TextBox
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents GridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
  Friend WithEvents txtSumaDesvioTP As System.Windows.Forms.TextBox
  Friend WithEvents txtTotalTP As System.Windows.Forms.TextBox
  Friend WithEvents txtSumaIVATP As System.Windows.Forms.TextBox
  Friend WithEvents txtSumaBaseTP As System.Windows.Forms.TextBox
  Friend WithEvents txtTotalO As System.Windows.Forms.TextBox
  Friend WithEvents txtSumaIVAO As System.Windows.Forms.TextBox
  Friend WithEvents txtSumaBaseO As System.Windows.Forms.TextBox
  Private WithEvents crv As CrystalDecisions.Windows.Forms.CrystalReportViewer
  Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
  Friend WithEvents pnlporcentaje As System.Windows.Forms.Panel
  Friend WithEvents TxtPorHasta As System.Windows.Forms.TextBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents TxtPorDesde As System.Windows.Forms.TextBox
  Friend WithEvents btnAceptar As System.Windows.Forms.Button
  Friend WithEvents lblConcepto As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label8 As System.Windows.Forms.Label
End Class
