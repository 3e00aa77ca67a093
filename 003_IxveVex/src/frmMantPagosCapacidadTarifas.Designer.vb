<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMantPagosCapacidadTarifas
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMantPagosCapacidadTarifas))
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
        Me.gridDatos = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtNomTarifa = New System.Windows.Forms.TextBox()
        Me.btnTarifa3 = New System.Windows.Forms.Button()
        Me.btnTarifa2 = New System.Windows.Forms.Button()
        Me.btnTarifa1 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCodTarifa = New System.Windows.Forms.TextBox()
        Me.gbEditar = New System.Windows.Forms.GroupBox()
        Me.txtHasta = New System.Windows.Forms.TextBox()
        Me.dtpHasta = New System.Windows.Forms.DateTimePicker()
        Me.txtDesde = New System.Windows.Forms.TextBox()
        Me.dtpDesde = New System.Windows.Forms.DateTimePicker()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNomTarifa2 = New System.Windows.Forms.TextBox()
        Me.btnBuscarTarifa6 = New System.Windows.Forms.Button()
        Me.btnBuscarTarifa5 = New System.Windows.Forms.Button()
        Me.btnBuscarTarifa4 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtCodTarifa2 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtValor = New System.Windows.Forms.TextBox()
        Me.cmbPeriodos = New System.Windows.Forms.ComboBox()
        Me.gridBusquedas = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ToolBar.SuspendLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.gbEditar.SuspendLayout()
        CType(Me.gridBusquedas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Primero, Me.Anterior, Me.Siguiente, Me.Ultimo, Me.ToolStripSeparator1, Me.Nuevo, Me.Modificar, Me.Eliminar, Me.ToolStripSeparator2, Me.Guardar, Me.Cancelar, Me.ToolStripSeparator3, Me.Imprimir, Me.ToolStripSeparator4, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(532, 39)
        Me.ToolBar.TabIndex = 22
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
        '
        'Imprimir
        '
        Me.Imprimir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Imprimir.Image = CType(resources.GetObject("Imprimir.Image"), System.Drawing.Image)
        Me.Imprimir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Imprimir.Name = "Imprimir"
        Me.Imprimir.Size = New System.Drawing.Size(36, 36)
        Me.Imprimir.Text = "Imprimir"
        Me.Imprimir.Visible = False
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
        Me.gridDatos.ExtendRightColumn = True
        Me.gridDatos.Images.Add(CType(resources.GetObject("gridDatos.Images"), System.Drawing.Image))
        Me.gridDatos.Location = New System.Drawing.Point(43, 149)
        Me.gridDatos.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridDatos.Name = "gridDatos"
        Me.gridDatos.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridDatos.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridDatos.PreviewInfo.ZoomFactor = 75.0R
        Me.gridDatos.PrintInfo.PageSettings = CType(resources.GetObject("gridDatos.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridDatos.PropBag = resources.GetString("gridDatos.PropBag")
        Me.gridDatos.RecordSelectors = False
        Me.gridDatos.Size = New System.Drawing.Size(447, 283)
        Me.gridDatos.TabIndex = 23
        Me.gridDatos.Text = "C1TrueDBGrid1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtNomTarifa)
        Me.GroupBox1.Controls.Add(Me.btnTarifa3)
        Me.GroupBox1.Controls.Add(Me.btnTarifa2)
        Me.GroupBox1.Controls.Add(Me.btnTarifa1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtCodTarifa)
        Me.GroupBox1.Location = New System.Drawing.Point(43, 93)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(447, 50)
        Me.GroupBox1.TabIndex = 38
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tarifa"
        '
        'txtNomTarifa
        '
        Me.txtNomTarifa.Location = New System.Drawing.Point(155, 19)
        Me.txtNomTarifa.Name = "txtNomTarifa"
        Me.txtNomTarifa.Size = New System.Drawing.Size(264, 20)
        Me.txtNomTarifa.TabIndex = 108
        '
        'btnTarifa3
        '
        Me.btnTarifa3.Image = CType(resources.GetObject("btnTarifa3.Image"), System.Drawing.Image)
        Me.btnTarifa3.Location = New System.Drawing.Point(419, 18)
        Me.btnTarifa3.Name = "btnTarifa3"
        Me.btnTarifa3.Size = New System.Drawing.Size(22, 22)
        Me.btnTarifa3.TabIndex = 107
        Me.btnTarifa3.UseVisualStyleBackColor = True
        '
        'btnTarifa2
        '
        Me.btnTarifa2.Image = CType(resources.GetObject("btnTarifa2.Image"), System.Drawing.Image)
        Me.btnTarifa2.Location = New System.Drawing.Point(133, 18)
        Me.btnTarifa2.Name = "btnTarifa2"
        Me.btnTarifa2.Size = New System.Drawing.Size(22, 22)
        Me.btnTarifa2.TabIndex = 106
        Me.btnTarifa2.UseVisualStyleBackColor = True
        '
        'btnTarifa1
        '
        Me.btnTarifa1.Image = CType(resources.GetObject("btnTarifa1.Image"), System.Drawing.Image)
        Me.btnTarifa1.Location = New System.Drawing.Point(112, 18)
        Me.btnTarifa1.Name = "btnTarifa1"
        Me.btnTarifa1.Size = New System.Drawing.Size(22, 22)
        Me.btnTarifa1.TabIndex = 105
        Me.btnTarifa1.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 14)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Tarifa"
        '
        'txtCodTarifa
        '
        Me.txtCodTarifa.Location = New System.Drawing.Point(66, 19)
        Me.txtCodTarifa.MaxLength = 4
        Me.txtCodTarifa.Name = "txtCodTarifa"
        Me.txtCodTarifa.Size = New System.Drawing.Size(46, 20)
        Me.txtCodTarifa.TabIndex = 4
        Me.txtCodTarifa.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'gbEditar
        '
        Me.gbEditar.Controls.Add(Me.txtHasta)
        Me.gbEditar.Controls.Add(Me.dtpHasta)
        Me.gbEditar.Controls.Add(Me.txtDesde)
        Me.gbEditar.Controls.Add(Me.dtpDesde)
        Me.gbEditar.Controls.Add(Me.Label6)
        Me.gbEditar.Controls.Add(Me.Label5)
        Me.gbEditar.Controls.Add(Me.txtNomTarifa2)
        Me.gbEditar.Controls.Add(Me.btnBuscarTarifa6)
        Me.gbEditar.Controls.Add(Me.btnBuscarTarifa5)
        Me.gbEditar.Controls.Add(Me.btnBuscarTarifa4)
        Me.gbEditar.Controls.Add(Me.Label4)
        Me.gbEditar.Controls.Add(Me.txtCodTarifa2)
        Me.gbEditar.Controls.Add(Me.Label2)
        Me.gbEditar.Controls.Add(Me.Label1)
        Me.gbEditar.Controls.Add(Me.txtValor)
        Me.gbEditar.Controls.Add(Me.cmbPeriodos)
        Me.gbEditar.Location = New System.Drawing.Point(43, 438)
        Me.gbEditar.Name = "gbEditar"
        Me.gbEditar.Size = New System.Drawing.Size(447, 97)
        Me.gbEditar.TabIndex = 39
        Me.gbEditar.TabStop = False
        Me.gbEditar.Text = "Datos"
        '
        'txtHasta
        '
        Me.txtHasta.Location = New System.Drawing.Point(308, 17)
        Me.txtHasta.MaxLength = 10
        Me.txtHasta.Name = "txtHasta"
        Me.txtHasta.Size = New System.Drawing.Size(63, 20)
        Me.txtHasta.TabIndex = 186
        Me.txtHasta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dtpHasta
        '
        Me.dtpHasta.Location = New System.Drawing.Point(308, 17)
        Me.dtpHasta.Name = "dtpHasta"
        Me.dtpHasta.Size = New System.Drawing.Size(81, 20)
        Me.dtpHasta.TabIndex = 187
        '
        'txtDesde
        '
        Me.txtDesde.Location = New System.Drawing.Point(112, 16)
        Me.txtDesde.MaxLength = 10
        Me.txtDesde.Name = "txtDesde"
        Me.txtDesde.Size = New System.Drawing.Size(63, 20)
        Me.txtDesde.TabIndex = 184
        Me.txtDesde.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dtpDesde
        '
        Me.dtpDesde.Location = New System.Drawing.Point(112, 16)
        Me.dtpDesde.Name = "dtpDesde"
        Me.dtpDesde.Size = New System.Drawing.Size(81, 20)
        Me.dtpDesde.TabIndex = 185
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(232, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 14)
        Me.Label6.TabIndex = 117
        Me.Label6.Text = "Hasta fecha"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 14)
        Me.Label5.TabIndex = 116
        Me.Label5.Text = "Desde fecha"
        '
        'txtNomTarifa2
        '
        Me.txtNomTarifa2.Location = New System.Drawing.Point(155, 43)
        Me.txtNomTarifa2.Name = "txtNomTarifa2"
        Me.txtNomTarifa2.Size = New System.Drawing.Size(252, 20)
        Me.txtNomTarifa2.TabIndex = 114
        '
        'btnBuscarTarifa6
        '
        Me.btnBuscarTarifa6.Image = CType(resources.GetObject("btnBuscarTarifa6.Image"), System.Drawing.Image)
        Me.btnBuscarTarifa6.Location = New System.Drawing.Point(407, 42)
        Me.btnBuscarTarifa6.Name = "btnBuscarTarifa6"
        Me.btnBuscarTarifa6.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTarifa6.TabIndex = 113
        Me.btnBuscarTarifa6.UseVisualStyleBackColor = True
        '
        'btnBuscarTarifa5
        '
        Me.btnBuscarTarifa5.Image = CType(resources.GetObject("btnBuscarTarifa5.Image"), System.Drawing.Image)
        Me.btnBuscarTarifa5.Location = New System.Drawing.Point(133, 42)
        Me.btnBuscarTarifa5.Name = "btnBuscarTarifa5"
        Me.btnBuscarTarifa5.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTarifa5.TabIndex = 112
        Me.btnBuscarTarifa5.UseVisualStyleBackColor = True
        '
        'btnBuscarTarifa4
        '
        Me.btnBuscarTarifa4.Image = CType(resources.GetObject("btnBuscarTarifa4.Image"), System.Drawing.Image)
        Me.btnBuscarTarifa4.Location = New System.Drawing.Point(112, 42)
        Me.btnBuscarTarifa4.Name = "btnBuscarTarifa4"
        Me.btnBuscarTarifa4.Size = New System.Drawing.Size(22, 22)
        Me.btnBuscarTarifa4.TabIndex = 111
        Me.btnBuscarTarifa4.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 14)
        Me.Label4.TabIndex = 110
        Me.Label4.Text = "Tarifa"
        '
        'txtCodTarifa2
        '
        Me.txtCodTarifa2.Location = New System.Drawing.Point(66, 43)
        Me.txtCodTarifa2.MaxLength = 4
        Me.txtCodTarifa2.Name = "txtCodTarifa2"
        Me.txtCodTarifa2.Size = New System.Drawing.Size(46, 20)
        Me.txtCodTarifa2.TabIndex = 109
        Me.txtCodTarifa2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(259, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 14)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Valor"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 14)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Período"
        '
        'txtValor
        '
        Me.txtValor.Location = New System.Drawing.Point(301, 66)
        Me.txtValor.Name = "txtValor"
        Me.txtValor.Size = New System.Drawing.Size(106, 20)
        Me.txtValor.TabIndex = 1
        Me.txtValor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbPeriodos
        '
        Me.cmbPeriodos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriodos.FormattingEnabled = True
        Me.cmbPeriodos.Items.AddRange(New Object() {"", "P1 Punta", "P2 Llano", "P3 Valle", "P4", "P5", "P6"})
        Me.cmbPeriodos.Location = New System.Drawing.Point(66, 66)
        Me.cmbPeriodos.Name = "cmbPeriodos"
        Me.cmbPeriodos.Size = New System.Drawing.Size(187, 22)
        Me.cmbPeriodos.TabIndex = 0
        '
        'gridBusquedas
        '
        Me.gridBusquedas.AllowColMove = False
        Me.gridBusquedas.AllowColSelect = False
        Me.gridBusquedas.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridBusquedas.AllowSort = False
        Me.gridBusquedas.AllowUpdate = False
        Me.gridBusquedas.AlternatingRows = True
        Me.gridBusquedas.ColumnHeaders = False
        Me.gridBusquedas.EmptyRows = True
        Me.gridBusquedas.ExtendRightColumn = True
        Me.gridBusquedas.Images.Add(CType(resources.GetObject("gridBusquedas.Images"), System.Drawing.Image))
        Me.gridBusquedas.Location = New System.Drawing.Point(496, 149)
        Me.gridBusquedas.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridBusquedas.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        Me.gridBusquedas.Name = "gridBusquedas"
        Me.gridBusquedas.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridBusquedas.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridBusquedas.PreviewInfo.ZoomFactor = 75.0R
        Me.gridBusquedas.PrintInfo.PageSettings = CType(resources.GetObject("gridBusquedas.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridBusquedas.PropBag = resources.GetString("gridBusquedas.PropBag")
        Me.gridBusquedas.RecordSelectors = False
        Me.gridBusquedas.Size = New System.Drawing.Size(375, 114)
        Me.gridBusquedas.TabIndex = 169
        Me.gridBusquedas.Text = "C1TrueDBGrid1"
        Me.gridBusquedas.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.AliceBlue
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label9.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label9.Location = New System.Drawing.Point(20, 53)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(283, 26)
        Me.Label9.TabIndex = 170
        Me.Label9.Text = "Pagos por Capacidad Tarifas"
        '
        'frmMantPagosCapacidadTarifas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(532, 546)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.gridBusquedas)
        Me.Controls.Add(Me.gbEditar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gridDatos)
        Me.Controls.Add(Me.ToolBar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(540, 584)
        Me.Name = "frmMantPagosCapacidadTarifas"
        Me.Text = "Pagos por Capacidad Tarifas"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        CType(Me.gridDatos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbEditar.ResumeLayout(False)
        Me.gbEditar.PerformLayout()
        CType(Me.gridBusquedas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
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
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCodTarifa As System.Windows.Forms.TextBox
    Friend WithEvents gbEditar As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtValor As System.Windows.Forms.TextBox
    Friend WithEvents cmbPeriodos As System.Windows.Forms.ComboBox
    Friend WithEvents txtNomTarifa As TextBox
    Friend WithEvents btnTarifa3 As Button
    Friend WithEvents btnTarifa2 As Button
    Friend WithEvents btnTarifa1 As Button
    Friend WithEvents gridBusquedas As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents txtNomTarifa2 As TextBox
    Friend WithEvents btnBuscarTarifa6 As Button
    Friend WithEvents btnBuscarTarifa5 As Button
    Friend WithEvents btnBuscarTarifa4 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents txtCodTarifa2 As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtDesde As TextBox
    Friend WithEvents dtpDesde As DateTimePicker
    Friend WithEvents txtHasta As TextBox
    Friend WithEvents dtpHasta As DateTimePicker
End Class
