<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmControlReciboSinFactu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmControlReciboSinFactu))
        Me.lblTitulo = New System.Windows.Forms.Label()
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Primero = New System.Windows.Forms.ToolStripButton()
        Me.Anterior = New System.Windows.Forms.ToolStripButton()
        Me.Siguiente = New System.Windows.Forms.ToolStripButton()
        Me.Ultimo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Visualizar = New System.Windows.Forms.ToolStripButton()
        Me.GuardarRecibo = New System.Windows.Forms.ToolStripButton()
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtCodCli = New System.Windows.Forms.TextBox()
        Me.TxtNomCli = New System.Windows.Forms.TextBox()
        Me.BtnCodProv = New System.Windows.Forms.Button()
        Me.BtnNomProv1 = New System.Windows.Forms.Button()
        Me.BtnNomProv2 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TxtHasta = New System.Windows.Forms.TextBox()
        Me.TxtDesde = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DTPDesde = New System.Windows.Forms.DateTimePicker()
        Me.DTPHasta = New System.Windows.Forms.DateTimePicker()
        Me.GridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GridBuscar = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtFechaRemesar = New System.Windows.Forms.TextBox()
        Me.DTPFechaRemesar = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtFechaRecibo = New System.Windows.Forms.TextBox()
        Me.DTPFechaRecibo = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtImporteFactu = New System.Windows.Forms.TextBox()
        Me.TxtImporteR = New System.Windows.Forms.TextBox()
        Me.PanelRecibo = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCancelarImportacion = New System.Windows.Forms.Button()
        Me.btnOkImportacion = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GridResumen = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GridResumen1 = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelRecibo.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.GridResumen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.GridResumen1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.AutoSize = True
        Me.lblTitulo.Font = New System.Drawing.Font("Arial", 14.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.Location = New System.Drawing.Point(12, 52)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(427, 22)
        Me.lblTitulo.TabIndex = 41
        Me.lblTitulo.Text = "Control de Clientes con Recibos sin Facturas"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator1, Me.Salir, Me.Visualizar, Me.GuardarRecibo, Me.Imprimir, Me.ToolStripSeparator4})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1045, 39)
        Me.ToolBar.TabIndex = 124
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
        'Visualizar
        '
        Me.Visualizar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Visualizar.Image = CType(resources.GetObject("Visualizar.Image"), System.Drawing.Image)
        Me.Visualizar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Visualizar.Name = "Visualizar"
        Me.Visualizar.Size = New System.Drawing.Size(36, 36)
        Me.Visualizar.Text = "Visualizar Datos"
        '
        'GuardarRecibo
        '
        Me.GuardarRecibo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.GuardarRecibo.Image = CType(resources.GetObject("GuardarRecibo.Image"), System.Drawing.Image)
        Me.GuardarRecibo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GuardarRecibo.Name = "GuardarRecibo"
        Me.GuardarRecibo.Size = New System.Drawing.Size(36, 36)
        Me.GuardarRecibo.Text = "Generar Recibo"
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 14)
        Me.Label1.TabIndex = 128
        Me.Label1.Text = "Cliente"
        '
        'TxtCodCli
        '
        Me.TxtCodCli.Location = New System.Drawing.Point(84, 94)
        Me.TxtCodCli.MaxLength = 0
        Me.TxtCodCli.Name = "TxtCodCli"
        Me.TxtCodCli.Size = New System.Drawing.Size(67, 20)
        Me.TxtCodCli.TabIndex = 125
        Me.TxtCodCli.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtNomCli
        '
        Me.TxtNomCli.Location = New System.Drawing.Point(196, 94)
        Me.TxtNomCli.MaxLength = 0
        Me.TxtNomCli.Name = "TxtNomCli"
        Me.TxtNomCli.Size = New System.Drawing.Size(345, 20)
        Me.TxtNomCli.TabIndex = 126
        '
        'BtnCodProv
        '
        Me.BtnCodProv.Image = CType(resources.GetObject("BtnCodProv.Image"), System.Drawing.Image)
        Me.BtnCodProv.Location = New System.Drawing.Point(152, 93)
        Me.BtnCodProv.Name = "BtnCodProv"
        Me.BtnCodProv.Size = New System.Drawing.Size(22, 22)
        Me.BtnCodProv.TabIndex = 129
        Me.BtnCodProv.UseVisualStyleBackColor = True
        '
        'BtnNomProv1
        '
        Me.BtnNomProv1.Image = CType(resources.GetObject("BtnNomProv1.Image"), System.Drawing.Image)
        Me.BtnNomProv1.Location = New System.Drawing.Point(174, 93)
        Me.BtnNomProv1.Name = "BtnNomProv1"
        Me.BtnNomProv1.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomProv1.TabIndex = 130
        Me.BtnNomProv1.UseVisualStyleBackColor = True
        '
        'BtnNomProv2
        '
        Me.BtnNomProv2.Image = CType(resources.GetObject("BtnNomProv2.Image"), System.Drawing.Image)
        Me.BtnNomProv2.Location = New System.Drawing.Point(542, 93)
        Me.BtnNomProv2.Name = "BtnNomProv2"
        Me.BtnNomProv2.Size = New System.Drawing.Size(22, 22)
        Me.BtnNomProv2.TabIndex = 131
        Me.BtnNomProv2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TxtHasta)
        Me.GroupBox1.Controls.Add(Me.TxtDesde)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.DTPDesde)
        Me.GroupBox1.Controls.Add(Me.DTPHasta)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox1.Location = New System.Drawing.Point(613, 61)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(229, 72)
        Me.GroupBox1.TabIndex = 127
        Me.GroupBox1.TabStop = False
        '
        'TxtHasta
        '
        Me.TxtHasta.Location = New System.Drawing.Point(131, 41)
        Me.TxtHasta.MaxLength = 10
        Me.TxtHasta.Name = "TxtHasta"
        Me.TxtHasta.Size = New System.Drawing.Size(65, 20)
        Me.TxtHasta.TabIndex = 1
        Me.TxtHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtDesde
        '
        Me.TxtDesde.Location = New System.Drawing.Point(131, 17)
        Me.TxtDesde.MaxLength = 10
        Me.TxtDesde.Name = "TxtDesde"
        Me.TxtDesde.Size = New System.Drawing.Size(65, 20)
        Me.TxtDesde.TabIndex = 0
        Me.TxtDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(11, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 14)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Hasta Fecha"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(11, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 14)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Desde Fecha"
        '
        'DTPDesde
        '
        Me.DTPDesde.Location = New System.Drawing.Point(132, 17)
        Me.DTPDesde.Name = "DTPDesde"
        Me.DTPDesde.Size = New System.Drawing.Size(80, 20)
        Me.DTPDesde.TabIndex = 45
        '
        'DTPHasta
        '
        Me.DTPHasta.Location = New System.Drawing.Point(132, 41)
        Me.DTPHasta.Name = "DTPHasta"
        Me.DTPHasta.Size = New System.Drawing.Size(80, 20)
        Me.DTPHasta.TabIndex = 46
        '
        'GridDatos
        '
        Me.GridDatos.AllowColSelect = False
        Me.GridDatos.AllowUpdate = False
        Me.GridDatos.AllowUpdateOnBlur = False
        Me.GridDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridDatos.EmptyRows = True
        Me.GridDatos.ExtendRightColumn = True
        Me.GridDatos.Images.Add(CType(resources.GetObject("GridDatos.Images"), System.Drawing.Image))
        Me.GridDatos.Location = New System.Drawing.Point(111, 98)
        Me.GridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridDatos.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridDatos.Name = "GridDatos"
        Me.GridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.GridDatos.PrintInfo.PageSettings = CType(resources.GetObject("GridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridDatos.PropBag = resources.GetString("GridDatos.PropBag")
        Me.GridDatos.RecordSelectors = False
        Me.GridDatos.Size = New System.Drawing.Size(583, 331)
        Me.GridDatos.TabIndex = 132
        Me.GridDatos.Text = "C1TrueDBGrid1"
        '
        'GridBuscar
        '
        Me.GridBuscar.AllowColMove = False
        Me.GridBuscar.AllowColSelect = False
        Me.GridBuscar.AllowUpdate = False
        Me.GridBuscar.AllowUpdateOnBlur = False
        Me.GridBuscar.AlternatingRows = True
        Me.GridBuscar.EmptyRows = True
        Me.GridBuscar.ExtendRightColumn = True
        Me.GridBuscar.Images.Add(CType(resources.GetObject("GridBuscar.Images"), System.Drawing.Image))
        Me.GridBuscar.Location = New System.Drawing.Point(83, 117)
        Me.GridBuscar.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridBuscar.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridBuscar.Name = "GridBuscar"
        Me.GridBuscar.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscar.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscar.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscar.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscar.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscar.PropBag = resources.GetString("GridBuscar.PropBag")
        Me.GridBuscar.RecordSelectors = False
        Me.GridBuscar.Size = New System.Drawing.Size(485, 171)
        Me.GridBuscar.TabIndex = 133
        Me.GridBuscar.Text = "C1TrueDBGrid1"
        Me.GridBuscar.Visible = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.SteelBlue
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(111, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(249, 20)
        Me.Label2.TabIndex = 134
        Me.Label2.Text = "Facturas Emitidas"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.SteelBlue
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(363, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(329, 20)
        Me.Label3.TabIndex = 135
        Me.Label3.Text = "Recibos Emitidos"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TxtFechaRemesar
        '
        Me.TxtFechaRemesar.Location = New System.Drawing.Point(324, 451)
        Me.TxtFechaRemesar.MaxLength = 10
        Me.TxtFechaRemesar.Name = "TxtFechaRemesar"
        Me.TxtFechaRemesar.Size = New System.Drawing.Size(65, 20)
        Me.TxtFechaRemesar.TabIndex = 137
        Me.TxtFechaRemesar.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DTPFechaRemesar
        '
        Me.DTPFechaRemesar.Location = New System.Drawing.Point(323, 451)
        Me.DTPFechaRemesar.Name = "DTPFechaRemesar"
        Me.DTPFechaRemesar.Size = New System.Drawing.Size(80, 20)
        Me.DTPFechaRemesar.TabIndex = 141
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(219, 454)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 14)
        Me.Label4.TabIndex = 140
        Me.Label4.Text = "Fecha a Remesar"
        '
        'TxtFechaRecibo
        '
        Me.TxtFechaRecibo.Location = New System.Drawing.Point(105, 451)
        Me.TxtFechaRecibo.MaxLength = 10
        Me.TxtFechaRecibo.Name = "TxtFechaRecibo"
        Me.TxtFechaRecibo.Size = New System.Drawing.Size(65, 20)
        Me.TxtFechaRecibo.TabIndex = 136
        Me.TxtFechaRecibo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DTPFechaRecibo
        '
        Me.DTPFechaRecibo.Location = New System.Drawing.Point(104, 451)
        Me.DTPFechaRecibo.Name = "DTPFechaRecibo"
        Me.DTPFechaRecibo.Size = New System.Drawing.Size(80, 20)
        Me.DTPFechaRecibo.TabIndex = 139
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 454)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 14)
        Me.Label5.TabIndex = 138
        Me.Label5.Text = "Fecha Recibo"
        '
        'TxtImporteFactu
        '
        Me.TxtImporteFactu.BackColor = System.Drawing.SystemColors.Info
        Me.TxtImporteFactu.Location = New System.Drawing.Point(278, 456)
        Me.TxtImporteFactu.MaxLength = 10
        Me.TxtImporteFactu.Name = "TxtImporteFactu"
        Me.TxtImporteFactu.Size = New System.Drawing.Size(84, 20)
        Me.TxtImporteFactu.TabIndex = 142
        Me.TxtImporteFactu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TxtImporteR
        '
        Me.TxtImporteR.BackColor = System.Drawing.SystemColors.Info
        Me.TxtImporteR.Location = New System.Drawing.Point(610, 456)
        Me.TxtImporteR.MaxLength = 10
        Me.TxtImporteR.Name = "TxtImporteR"
        Me.TxtImporteR.Size = New System.Drawing.Size(84, 20)
        Me.TxtImporteR.TabIndex = 143
        Me.TxtImporteR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PanelRecibo
        '
        Me.PanelRecibo.BackColor = System.Drawing.SystemColors.Desktop
        Me.PanelRecibo.Controls.Add(Me.Panel1)
        Me.PanelRecibo.Location = New System.Drawing.Point(343, 214)
        Me.PanelRecibo.Name = "PanelRecibo"
        Me.PanelRecibo.Size = New System.Drawing.Size(353, 160)
        Me.PanelRecibo.TabIndex = 147
        Me.PanelRecibo.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.btnCancelarImportacion)
        Me.Panel1.Controls.Add(Me.btnOkImportacion)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(347, 154)
        Me.Panel1.TabIndex = 1
        '
        'btnCancelarImportacion
        '
        Me.btnCancelarImportacion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCancelarImportacion.Image = CType(resources.GetObject("btnCancelarImportacion.Image"), System.Drawing.Image)
        Me.btnCancelarImportacion.Location = New System.Drawing.Point(169, 96)
        Me.btnCancelarImportacion.Name = "btnCancelarImportacion"
        Me.btnCancelarImportacion.Size = New System.Drawing.Size(39, 38)
        Me.btnCancelarImportacion.TabIndex = 167
        Me.btnCancelarImportacion.UseVisualStyleBackColor = True
        '
        'btnOkImportacion
        '
        Me.btnOkImportacion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOkImportacion.Image = CType(resources.GetObject("btnOkImportacion.Image"), System.Drawing.Image)
        Me.btnOkImportacion.Location = New System.Drawing.Point(127, 96)
        Me.btnOkImportacion.Name = "btnOkImportacion"
        Me.btnOkImportacion.Size = New System.Drawing.Size(39, 38)
        Me.btnOkImportacion.TabIndex = 166
        Me.btnOkImportacion.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(9, 15)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(321, 56)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Este proceso va a grabar un Recibo en Cartera con los datos introducidos y el imp" & _
    "orte total existente en la casilla de Desvío."
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(16, 137)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(885, 516)
        Me.TabControl1.TabIndex = 148
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GridResumen)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.TxtFechaRecibo)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.TxtFechaRemesar)
        Me.TabPage1.Controls.Add(Me.DTPFechaRemesar)
        Me.TabPage1.Controls.Add(Me.DTPFechaRecibo)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(877, 489)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Resumido"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GridResumen
        '
        Me.GridResumen.AllowColSelect = False
        Me.GridResumen.AllowUpdate = False
        Me.GridResumen.AllowUpdateOnBlur = False
        Me.GridResumen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridResumen.EmptyRows = True
        Me.GridResumen.ExtendRightColumn = True
        Me.GridResumen.Images.Add(CType(resources.GetObject("GridResumen.Images"), System.Drawing.Image))
        Me.GridResumen.Location = New System.Drawing.Point(18, 23)
        Me.GridResumen.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.GridResumen.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridResumen.Name = "GridResumen"
        Me.GridResumen.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridResumen.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridResumen.PreviewInfo.ZoomFactor = 75.0R
        Me.GridResumen.PrintInfo.PageSettings = CType(resources.GetObject("GridResumen.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridResumen.PropBag = resources.GetString("GridResumen.PropBag")
        Me.GridResumen.RecordSelectors = False
        Me.GridResumen.Size = New System.Drawing.Size(787, 412)
        Me.GridResumen.TabIndex = 142
        Me.GridResumen.Text = "C1TrueDBGrid1"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GridResumen1)
        Me.TabPage2.Controls.Add(Me.GridDatos)
        Me.TabPage2.Controls.Add(Me.TxtImporteFactu)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.TxtImporteR)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(877, 489)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Detallado"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GridResumen1
        '
        Me.GridResumen1.AllowColSelect = False
        Me.GridResumen1.AllowUpdate = False
        Me.GridResumen1.AllowUpdateOnBlur = False
        Me.GridResumen1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridResumen1.EmptyRows = True
        Me.GridResumen1.ExtendRightColumn = True
        Me.GridResumen1.Images.Add(CType(resources.GetObject("GridResumen1.Images"), System.Drawing.Image))
        Me.GridResumen1.Location = New System.Drawing.Point(17, 17)
        Me.GridResumen1.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee
        Me.GridResumen1.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.GridResumen1.Name = "GridResumen1"
        Me.GridResumen1.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridResumen1.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridResumen1.PreviewInfo.ZoomFactor = 75.0R
        Me.GridResumen1.PrintInfo.PageSettings = CType(resources.GetObject("GridResumen1.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridResumen1.PropBag = resources.GetString("GridResumen1.PropBag")
        Me.GridResumen1.RecordSelectors = False
        Me.GridResumen1.Size = New System.Drawing.Size(787, 44)
        Me.GridResumen1.TabIndex = 144
        Me.GridResumen1.Text = "C1TrueDBGrid1"
        '
        'FrmControlReciboSinFactu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1045, 674)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelRecibo)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtCodCli)
        Me.Controls.Add(Me.TxtNomCli)
        Me.Controls.Add(Me.BtnCodProv)
        Me.Controls.Add(Me.BtnNomProv1)
        Me.Controls.Add(Me.BtnNomProv2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.lblTitulo)
        Me.Controls.Add(Me.GridBuscar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FrmControlReciboSinFactu"
        Me.Text = "Control de Clientes con Recibos sin Facturas"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.GridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridBuscar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelRecibo.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.GridResumen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.GridResumen1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Visualizar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TxtCodCli As System.Windows.Forms.TextBox
    Friend WithEvents TxtNomCli As System.Windows.Forms.TextBox
    Friend WithEvents BtnCodProv As System.Windows.Forms.Button
    Friend WithEvents BtnNomProv1 As System.Windows.Forms.Button
    Friend WithEvents BtnNomProv2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtHasta As System.Windows.Forms.TextBox
    Friend WithEvents TxtDesde As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DTPDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents GridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtFechaRemesar As System.Windows.Forms.TextBox
    Friend WithEvents DTPFechaRemesar As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtFechaRecibo As System.Windows.Forms.TextBox
    Friend WithEvents DTPFechaRecibo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtImporteFactu As System.Windows.Forms.TextBox
    Friend WithEvents TxtImporteR As System.Windows.Forms.TextBox
    Friend WithEvents GuardarRecibo As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelRecibo As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnCancelarImportacion As System.Windows.Forms.Button
    Friend WithEvents btnOkImportacion As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GridResumen As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GridResumen1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
End Class
