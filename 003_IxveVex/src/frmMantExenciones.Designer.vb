<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMantExenciones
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMantExenciones))
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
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
        Me.Imprimir = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Generar = New System.Windows.Forms.ToolStripButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlEdicion = New System.Windows.Forms.Panel()
        Me.txtAplc = New System.Windows.Forms.TextBox()
        Me.btnClientes = New System.Windows.Forms.Button()
        Me.btnEx = New System.Windows.Forms.Button()
        Me.txtNomEx = New System.Windows.Forms.TextBox()
        Me.txtPerc = New System.Windows.Forms.TextBox()
        Me.txtCodEx = New System.Windows.Forms.TextBox()
        Me.txtNombre = New System.Windows.Forms.TextBox()
        Me.txtCodigo = New System.Windows.Forms.TextBox()
        Me.GridBuscarCli = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GridBuscarEx = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.pnlGenerarTC = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.lbTC = New System.Windows.Forms.Label()
        Me.lbGenerar = New System.Windows.Forms.Label()
        Me.GridTC = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.crv = New CrystalDecisions.Windows.Forms.CrystalReportViewer()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBar.SuspendLayout()
        Me.pnlEdicion.SuspendLayout()
        CType(Me.GridBuscarCli, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridBuscarEx, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlGenerarTC.SuspendLayout()
        CType(Me.GridTC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gridDatos
        '
        Me.gridDatos.AllowColMove = False
        Me.gridDatos.AllowColSelect = False
        Me.gridDatos.AllowFilter = False
        Me.gridDatos.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridDatos.AllowSort = False
        Me.gridDatos.AllowUpdate = False
        Me.gridDatos.AllowUpdateOnBlur = False
        Me.gridDatos.AlternatingRows = True
        Me.gridDatos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridDatos.EmptyRows = True
        Me.gridDatos.Images.Add(CType(resources.GetObject("gridDatos.Images"), System.Drawing.Image))
        Me.gridDatos.Location = New System.Drawing.Point(14, 110)
        Me.gridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatos.PrintInfo.PageSettings = CType(resources.GetObject("gridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatos.PropBag = resources.GetString("gridDatos.PropBag")
        Me.gridDatos.RecordSelectors = False
        Me.gridDatos.Size = New System.Drawing.Size(1136, 394)
        Me.gridDatos.TabIndex = 24
        Me.gridDatos.Text = "C1TrueDBGrid1"
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator1, Me.Nuevo, Me.Modificar, Me.Eliminar, Me.ToolStripSeparator2, Me.Guardar, Me.Cancelar, Me.ToolStripSeparator3, Me.Imprimir, Me.ToolStripSeparator4, Me.Salir, Me.Generar})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1171, 39)
        Me.ToolBar.TabIndex = 25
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        Me.ToolStripSeparator1.Visible = False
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
        Me.Guardar.Image = CType(resources.GetObject("Guardar.Image"), System.Drawing.Image)
        Me.Guardar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Guardar.Name = "Guardar"
        Me.Guardar.Size = New System.Drawing.Size(36, 36)
        Me.Guardar.Text = "Guardar"
        '
        'Cancelar
        '
        Me.Cancelar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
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
        Me.ToolStripSeparator3.Visible = False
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
        Me.ToolStripSeparator4.Visible = False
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
        'Generar
        '
        Me.Generar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Generar.Image = CType(resources.GetObject("Generar.Image"), System.Drawing.Image)
        Me.Generar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Generar.Name = "Generar"
        Me.Generar.Size = New System.Drawing.Size(36, 36)
        Me.Generar.Text = "ToolStripButton1"
        Me.Generar.ToolTipText = "Generar Tipo Cualificado"
        Me.Generar.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.AliceBlue
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label9.Location = New System.Drawing.Point(14, 55)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(287, 26)
        Me.Label9.TabIndex = 172
        Me.Label9.Text = "Clientes con Exención del I.E."
        '
        'pnlEdicion
        '
        Me.pnlEdicion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlEdicion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlEdicion.Controls.Add(Me.txtAplc)
        Me.pnlEdicion.Controls.Add(Me.btnClientes)
        Me.pnlEdicion.Controls.Add(Me.btnEx)
        Me.pnlEdicion.Controls.Add(Me.txtNomEx)
        Me.pnlEdicion.Controls.Add(Me.txtPerc)
        Me.pnlEdicion.Controls.Add(Me.txtCodEx)
        Me.pnlEdicion.Controls.Add(Me.txtNombre)
        Me.pnlEdicion.Controls.Add(Me.txtCodigo)
        Me.pnlEdicion.ForeColor = System.Drawing.SystemColors.ButtonShadow
        Me.pnlEdicion.Location = New System.Drawing.Point(14, 510)
        Me.pnlEdicion.Name = "pnlEdicion"
        Me.pnlEdicion.Size = New System.Drawing.Size(1136, 49)
        Me.pnlEdicion.TabIndex = 173
        '
        'txtAplc
        '
        Me.txtAplc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtAplc.BackColor = System.Drawing.SystemColors.Window
        Me.txtAplc.Location = New System.Drawing.Point(1063, 13)
        Me.txtAplc.MaxLength = 50
        Me.txtAplc.Name = "txtAplc"
        Me.txtAplc.Size = New System.Drawing.Size(72, 20)
        Me.txtAplc.TabIndex = 183
        Me.txtAplc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnClientes
        '
        Me.btnClientes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClientes.Image = CType(resources.GetObject("btnClientes.Image"), System.Drawing.Image)
        Me.btnClientes.Location = New System.Drawing.Point(467, 11)
        Me.btnClientes.Name = "btnClientes"
        Me.btnClientes.Size = New System.Drawing.Size(26, 24)
        Me.btnClientes.TabIndex = 182
        Me.btnClientes.UseVisualStyleBackColor = True
        '
        'btnEx
        '
        Me.btnEx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEx.Image = CType(resources.GetObject("btnEx.Image"), System.Drawing.Image)
        Me.btnEx.Location = New System.Drawing.Point(966, 11)
        Me.btnEx.Name = "btnEx"
        Me.btnEx.Size = New System.Drawing.Size(26, 24)
        Me.btnEx.TabIndex = 181
        Me.btnEx.UseVisualStyleBackColor = True
        '
        'txtNomEx
        '
        Me.txtNomEx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtNomEx.Location = New System.Drawing.Point(558, 13)
        Me.txtNomEx.MaxLength = 50
        Me.txtNomEx.Name = "txtNomEx"
        Me.txtNomEx.Size = New System.Drawing.Size(410, 20)
        Me.txtNomEx.TabIndex = 22
        '
        'txtPerc
        '
        Me.txtPerc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtPerc.Location = New System.Drawing.Point(990, 13)
        Me.txtPerc.MaxLength = 50
        Me.txtPerc.Name = "txtPerc"
        Me.txtPerc.ReadOnly = True
        Me.txtPerc.Size = New System.Drawing.Size(72, 20)
        Me.txtPerc.TabIndex = 21
        Me.txtPerc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCodEx
        '
        Me.txtCodEx.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtCodEx.Location = New System.Drawing.Point(491, 13)
        Me.txtCodEx.MaxLength = 50
        Me.txtCodEx.Name = "txtCodEx"
        Me.txtCodEx.Size = New System.Drawing.Size(70, 20)
        Me.txtCodEx.TabIndex = 20
        '
        'txtNombre
        '
        Me.txtNombre.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtNombre.Location = New System.Drawing.Point(83, 13)
        Me.txtNombre.MaxLength = 50
        Me.txtNombre.Name = "txtNombre"
        Me.txtNombre.Size = New System.Drawing.Size(382, 20)
        Me.txtNombre.TabIndex = 19
        '
        'txtCodigo
        '
        Me.txtCodigo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtCodigo.Location = New System.Drawing.Point(2, 13)
        Me.txtCodigo.MaxLength = 0
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Size = New System.Drawing.Size(75, 20)
        Me.txtCodigo.TabIndex = 17
        Me.txtCodigo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GridBuscarCli
        '
        Me.GridBuscarCli.AllowColMove = False
        Me.GridBuscarCli.AllowColSelect = False
        Me.GridBuscarCli.AllowFilter = False
        Me.GridBuscarCli.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridBuscarCli.AllowSort = False
        Me.GridBuscarCli.AllowUpdate = False
        Me.GridBuscarCli.AllowUpdateOnBlur = False
        Me.GridBuscarCli.AlternatingRows = True
        Me.GridBuscarCli.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridBuscarCli.EmptyRows = True
        Me.GridBuscarCli.ExtendRightColumn = True
        Me.GridBuscarCli.Images.Add(CType(resources.GetObject("GridBuscarCli.Images"), System.Drawing.Image))
        Me.GridBuscarCli.Location = New System.Drawing.Point(14, 300)
        Me.GridBuscarCli.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.GridBuscarCli.Name = "GridBuscarCli"
        Me.GridBuscarCli.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscarCli.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscarCli.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscarCli.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscarCli.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscarCli.PropBag = resources.GetString("GridBuscarCli.PropBag")
        Me.GridBuscarCli.RecordSelectors = False
        Me.GridBuscarCli.Size = New System.Drawing.Size(493, 225)
        Me.GridBuscarCli.TabIndex = 178
        Me.GridBuscarCli.Text = "C1TrueDBGrid1"
        Me.GridBuscarCli.Visible = False
        '
        'GridBuscarEx
        '
        Me.GridBuscarEx.AllowColMove = False
        Me.GridBuscarEx.AllowColSelect = False
        Me.GridBuscarEx.AllowFilter = False
        Me.GridBuscarEx.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridBuscarEx.AllowSort = False
        Me.GridBuscarEx.AllowUpdate = False
        Me.GridBuscarEx.AllowUpdateOnBlur = False
        Me.GridBuscarEx.AlternatingRows = True
        Me.GridBuscarEx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridBuscarEx.EmptyRows = True
        Me.GridBuscarEx.ExtendRightColumn = True
        Me.GridBuscarEx.Images.Add(CType(resources.GetObject("GridBuscarEx.Images"), System.Drawing.Image))
        Me.GridBuscarEx.Location = New System.Drawing.Point(506, 300)
        Me.GridBuscarEx.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.GridBuscarEx.Name = "GridBuscarEx"
        Me.GridBuscarEx.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridBuscarEx.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridBuscarEx.PreviewInfo.ZoomFactor = 75.0R
        Me.GridBuscarEx.PrintInfo.PageSettings = CType(resources.GetObject("GridBuscarEx.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridBuscarEx.PropBag = resources.GetString("GridBuscarEx.PropBag")
        Me.GridBuscarEx.RecordSelectors = False
        Me.GridBuscarEx.Size = New System.Drawing.Size(572, 225)
        Me.GridBuscarEx.TabIndex = 179
        Me.GridBuscarEx.Text = "C1TrueDBGrid1"
        Me.GridBuscarEx.Visible = False
        '
        'pnlGenerarTC
        '
        Me.pnlGenerarTC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlGenerarTC.Controls.Add(Me.Button3)
        Me.pnlGenerarTC.Controls.Add(Me.Button2)
        Me.pnlGenerarTC.Controls.Add(Me.Button1)
        Me.pnlGenerarTC.Controls.Add(Me.TextBox2)
        Me.pnlGenerarTC.Controls.Add(Me.TextBox1)
        Me.pnlGenerarTC.Controls.Add(Me.lbTC)
        Me.pnlGenerarTC.Controls.Add(Me.lbGenerar)
        Me.pnlGenerarTC.Location = New System.Drawing.Point(184, 86)
        Me.pnlGenerarTC.Name = "pnlGenerarTC"
        Me.pnlGenerarTC.Size = New System.Drawing.Size(484, 152)
        Me.pnlGenerarTC.TabIndex = 180
        Me.pnlGenerarTC.Visible = False
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(443, 57)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(26, 24)
        Me.Button3.TabIndex = 182
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(216, 97)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 41)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Cancelar"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(78, 97)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 41)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(177, 57)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(260, 20)
        Me.TextBox2.TabIndex = 3
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(125, 57)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(46, 20)
        Me.TextBox1.TabIndex = 2
        '
        'lbTC
        '
        Me.lbTC.AutoSize = True
        Me.lbTC.Location = New System.Drawing.Point(25, 60)
        Me.lbTC.Name = "lbTC"
        Me.lbTC.Size = New System.Drawing.Size(94, 14)
        Me.lbTC.TabIndex = 1
        Me.lbTC.Text = "Tipo Cualificado"
        '
        'lbGenerar
        '
        Me.lbGenerar.AutoSize = True
        Me.lbGenerar.Location = New System.Drawing.Point(22, 20)
        Me.lbGenerar.Name = "lbGenerar"
        Me.lbGenerar.Size = New System.Drawing.Size(232, 14)
        Me.lbGenerar.TabIndex = 0
        Me.lbGenerar.Text = "Grabar Tipo Cualificado que corresponda" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'GridTC
        '
        Me.GridTC.AllowColMove = False
        Me.GridTC.AllowColSelect = False
        Me.GridTC.AllowFilter = False
        Me.GridTC.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.GridTC.AllowSort = False
        Me.GridTC.AllowUpdate = False
        Me.GridTC.AllowUpdateOnBlur = False
        Me.GridTC.AlternatingRows = True
        Me.GridTC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GridTC.EmptyRows = True
        Me.GridTC.ExtendRightColumn = True
        Me.GridTC.Images.Add(CType(resources.GetObject("GridTC.Images"), System.Drawing.Image))
        Me.GridTC.Location = New System.Drawing.Point(310, 170)
        Me.GridTC.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.FloatingEditor
        Me.GridTC.Name = "GridTC"
        Me.GridTC.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.GridTC.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.GridTC.PreviewInfo.ZoomFactor = 75.0R
        Me.GridTC.PrintInfo.PageSettings = CType(resources.GetObject("GridTC.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.GridTC.PropBag = resources.GetString("GridTC.PropBag")
        Me.GridTC.RecordSelectors = False
        Me.GridTC.Size = New System.Drawing.Size(312, 225)
        Me.GridTC.TabIndex = 179
        Me.GridTC.Text = "C1TrueDBGrid1"
        Me.GridTC.Visible = False
        '
        'crv
        '
        Me.crv.ActiveViewIndex = -1
        Me.crv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.crv.Cursor = System.Windows.Forms.Cursors.Default
        Me.crv.Location = New System.Drawing.Point(578, 62)
        Me.crv.Name = "crv"
        Me.crv.ShowGroupTreeButton = False
        Me.crv.Size = New System.Drawing.Size(14, 29)
        Me.crv.TabIndex = 198
        Me.crv.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
        Me.crv.Visible = False
        '
        'frmMantExenciones
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1171, 573)
        Me.Controls.Add(Me.crv)
        Me.Controls.Add(Me.GridTC)
        Me.Controls.Add(Me.pnlGenerarTC)
        Me.Controls.Add(Me.GridBuscarCli)
        Me.Controls.Add(Me.GridBuscarEx)
        Me.Controls.Add(Me.pnlEdicion)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.gridDatos)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1187, 611)
        Me.Name = "frmMantExenciones"
        Me.Text = "Clientes con Exención del I.E."
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.pnlEdicion.ResumeLayout(False)
        Me.pnlEdicion.PerformLayout()
        CType(Me.GridBuscarCli, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridBuscarEx, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlGenerarTC.ResumeLayout(False)
        Me.pnlGenerarTC.PerformLayout()
        CType(Me.GridTC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Nuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Modificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Eliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Guardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlEdicion As System.Windows.Forms.Panel
    Friend WithEvents txtCodEx As System.Windows.Forms.TextBox
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents txtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtPerc As System.Windows.Forms.TextBox
    Friend WithEvents txtNomEx As System.Windows.Forms.TextBox
    Friend WithEvents GridBuscarCli As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GridBuscarEx As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnClientes As System.Windows.Forms.Button
    Friend WithEvents btnEx As System.Windows.Forms.Button
    Friend WithEvents txtAplc As System.Windows.Forms.TextBox
    Friend WithEvents Generar As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlGenerarTC As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lbTC As System.Windows.Forms.Label
    Friend WithEvents lbGenerar As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GridTC As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents crv As CrystalDecisions.Windows.Forms.CrystalReportViewer
End Class
