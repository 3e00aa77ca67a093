Imports C1.Win.C1TrueDBGrid
Imports MySql.Data.MySqlClient
Imports CrystalDecisions.ReportSource
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Newtonsoft.Json

Imports System.Security.Cryptography
Imports System.Text


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConsutalFacturasMLPerfiladasNuevo
    Inherits System.Windows.Forms.Form


    Dim sSqlImp As String
    Dim sSqlImp2 As String

    ''' <summary>
    ''' Created at declaration, so it is never Nothing; dv stays Nothing until assigned.
    ''' </summary>
    Dim dtDatos As New DataTable
    Dim dv As DataView


    Dim CodigoDistribuidoraREE As String


    ''' <summary>
    ''' InitializeComponent must run first, because every control declared below stays Nothing until
    ''' it creates it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form release its window even if disposing the components throws.
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer, and
            ' only if the container was created.
            If disposing AndAlso components IsNot Nothing Then
                ' ToolTip1 is the only component created into this container, so this call is what
                ' releases it.
                components.Dispose()
            End If
        Finally
            ' The base form disposes its child controls, so the grids, labels and buttons are
            ' released here rather than through components.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConsutalFacturasMLPerfiladasNuevo))
        Me.ToolBar = New System.Windows.Forms.ToolStrip()
        Me.Exportar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.Salir = New System.Windows.Forms.ToolStripButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnCargarDesdeBD = New System.Windows.Forms.Button()
        Me.btnGuardarBaseDatos = New System.Windows.Forms.Button()
        Me.chkSobreescribir = New System.Windows.Forms.CheckBox()
        Me.chkTraspasarBD = New System.Windows.Forms.CheckBox()
        Me.cmbModoVisualizacion = New System.Windows.Forms.ComboBox()
        Me.lblCalendario = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnGenerarDatos = New System.Windows.Forms.Button()
        Me.cmbCalendario = New System.Windows.Forms.ComboBox()
        Me.txtAño = New System.Windows.Forms.TextBox()
        Me.cmbMes = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblHoras = New System.Windows.Forms.Label()
        Me.grid = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.gridTarifa = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.gridClientes = New C1.Win.C1TrueDBGrid.C1TrueDBGrid()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Barra = New System.Windows.Forms.ProgressBar()
        Me.ToolBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridTarifa, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridClientes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Exportar, Me.ToolStripSeparator4, Me.Salir})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(1008, 39)
        Me.ToolBar.TabIndex = 44
        Me.ToolBar.Text = "ToolStrip1"
        '
        'Exportar
        '
        Me.Exportar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Exportar.Image = CType(resources.GetObject("Exportar.Image"), System.Drawing.Image)
        Me.Exportar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Exportar.Name = "Exportar"
        Me.Exportar.Size = New System.Drawing.Size(36, 36)
        Me.Exportar.Text = "Exportar"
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
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.AliceBlue
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label3.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label3.Location = New System.Drawing.Point(12, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(312, 26)
        Me.Label3.TabIndex = 203
        Me.Label3.Text = "Consulta de Facturas Perfiladas"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCargarDesdeBD)
        Me.GroupBox1.Controls.Add(Me.btnGuardarBaseDatos)
        Me.GroupBox1.Controls.Add(Me.chkSobreescribir)
        Me.GroupBox1.Controls.Add(Me.chkTraspasarBD)
        Me.GroupBox1.Controls.Add(Me.cmbModoVisualizacion)
        Me.GroupBox1.Controls.Add(Me.lblCalendario)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.btnGenerarDatos)
        Me.GroupBox1.Controls.Add(Me.cmbCalendario)
        Me.GroupBox1.Controls.Add(Me.txtAño)
        Me.GroupBox1.Controls.Add(Me.cmbMes)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 86)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(964, 80)
        Me.GroupBox1.TabIndex = 200
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parámetros de Visualización y Grabado"
        '
        'btnCargarDesdeBD
        '
        Me.btnCargarDesdeBD.Image = CType(resources.GetObject("btnCargarDesdeBD.Image"), System.Drawing.Image)
        Me.btnCargarDesdeBD.Location = New System.Drawing.Point(803, 22)
        Me.btnCargarDesdeBD.Name = "btnCargarDesdeBD"
        Me.btnCargarDesdeBD.Size = New System.Drawing.Size(48, 47)
        Me.btnCargarDesdeBD.TabIndex = 212
        Me.ToolTip1.SetToolTip(Me.btnCargarDesdeBD, "Cargar Información Almacenada en BD")
        Me.btnCargarDesdeBD.UseVisualStyleBackColor = True
        '
        'btnGuardarBaseDatos
        '
        Me.btnGuardarBaseDatos.Image = CType(resources.GetObject("btnGuardarBaseDatos.Image"), System.Drawing.Image)
        Me.btnGuardarBaseDatos.Location = New System.Drawing.Point(899, 22)
        Me.btnGuardarBaseDatos.Name = "btnGuardarBaseDatos"
        Me.btnGuardarBaseDatos.Size = New System.Drawing.Size(48, 47)
        Me.btnGuardarBaseDatos.TabIndex = 211
        Me.ToolTip1.SetToolTip(Me.btnGuardarBaseDatos, "Guardar Información de la tabla visualizada en BD")
        Me.btnGuardarBaseDatos.UseVisualStyleBackColor = True
        '
        'chkSobreescribir
        '
        Me.chkSobreescribir.AutoSize = True
        Me.chkSobreescribir.Location = New System.Drawing.Point(568, 51)
        Me.chkSobreescribir.Name = "chkSobreescribir"
        Me.chkSobreescribir.Size = New System.Drawing.Size(214, 18)
        Me.chkSobreescribir.TabIndex = 210
        Me.chkSobreescribir.Text = "Reemplazar Información Existente"
        Me.chkSobreescribir.UseVisualStyleBackColor = True
        '
        'chkTraspasarBD
        '
        Me.chkTraspasarBD.AutoSize = True
        Me.chkTraspasarBD.Checked = True
        Me.chkTraspasarBD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTraspasarBD.Location = New System.Drawing.Point(322, 51)
        Me.chkTraspasarBD.Name = "chkTraspasarBD"
        Me.chkTraspasarBD.Size = New System.Drawing.Size(237, 18)
        Me.chkTraspasarBD.TabIndex = 209
        Me.chkTraspasarBD.Text = "Guardar Información en Base de Datos"
        Me.chkTraspasarBD.UseVisualStyleBackColor = True
        '
        'cmbModoVisualizacion
        '
        Me.cmbModoVisualizacion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModoVisualizacion.FormattingEnabled = True
        Me.cmbModoVisualizacion.Items.AddRange(New Object() {"Periodos por Tarifas", "Periodos por Clientes", "Agregaciones"})
        Me.cmbModoVisualizacion.Location = New System.Drawing.Point(322, 23)
        Me.cmbModoVisualizacion.Name = "cmbModoVisualizacion"
        Me.cmbModoVisualizacion.Size = New System.Drawing.Size(220, 22)
        Me.cmbModoVisualizacion.TabIndex = 16
        '
        'lblCalendario
        '
        Me.lblCalendario.AutoSize = True
        Me.lblCalendario.Location = New System.Drawing.Point(548, 27)
        Me.lblCalendario.Name = "lblCalendario"
        Me.lblCalendario.Size = New System.Drawing.Size(66, 14)
        Me.lblCalendario.TabIndex = 208
        Me.lblCalendario.Text = "Calendario"
        Me.lblCalendario.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(186, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(130, 14)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Modo de Visualización"
        '
        'btnGenerarDatos
        '
        Me.btnGenerarDatos.Image = CType(resources.GetObject("btnGenerarDatos.Image"), System.Drawing.Image)
        Me.btnGenerarDatos.Location = New System.Drawing.Point(851, 22)
        Me.btnGenerarDatos.Name = "btnGenerarDatos"
        Me.btnGenerarDatos.Size = New System.Drawing.Size(48, 47)
        Me.btnGenerarDatos.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.btnGenerarDatos, "Realizar Consulta en Memoria")
        Me.btnGenerarDatos.UseVisualStyleBackColor = True
        '
        'cmbCalendario
        '
        Me.cmbCalendario.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCalendario.FormattingEnabled = True
        Me.cmbCalendario.Location = New System.Drawing.Point(620, 23)
        Me.cmbCalendario.Name = "cmbCalendario"
        Me.cmbCalendario.Size = New System.Drawing.Size(177, 22)
        Me.cmbCalendario.TabIndex = 18
        Me.cmbCalendario.Visible = False
        '
        'txtAño
        '
        Me.txtAño.Location = New System.Drawing.Point(52, 24)
        Me.txtAño.MaxLength = 4
        Me.txtAño.Name = "txtAño"
        Me.txtAño.Size = New System.Drawing.Size(40, 20)
        Me.txtAño.TabIndex = 0
        Me.txtAño.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbMes
        '
        Me.cmbMes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMes.FormattingEnabled = True
        Me.cmbMes.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.cmbMes.Location = New System.Drawing.Point(135, 23)
        Me.cmbMes.Name = "cmbMes"
        Me.cmbMes.Size = New System.Drawing.Size(45, 22)
        Me.cmbMes.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(98, 27)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(31, 14)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "Mes"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(17, 27)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 14)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Año"
        '
        'lblHoras
        '
        Me.lblHoras.BackColor = System.Drawing.Color.LightSkyBlue
        Me.lblHoras.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHoras.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHoras.ForeColor = System.Drawing.Color.Black
        Me.lblHoras.Location = New System.Drawing.Point(196, 169)
        Me.lblHoras.Name = "lblHoras"
        Me.lblHoras.Size = New System.Drawing.Size(726, 26)
        Me.lblHoras.TabIndex = 206
        Me.lblHoras.Text = "HORAS"
        Me.lblHoras.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grid
        '
        Me.grid.AlternatingRows = True
        Me.grid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grid.EmptyRows = True
        Me.grid.ExtendRightColumn = True
        Me.grid.Images.Add(CType(resources.GetObject("grid.Images"), System.Drawing.Image))
        Me.grid.Location = New System.Drawing.Point(10, 194)
        Me.grid.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.grid.Name = "grid"
        Me.grid.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.grid.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.grid.PreviewInfo.ZoomFactor = 75.0R
        Me.grid.PrintInfo.PageSettings = CType(resources.GetObject("grid.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.grid.PropBag = resources.GetString("grid.PropBag")
        Me.grid.RecordSelectors = False
        Me.grid.Size = New System.Drawing.Size(986, 523)
        Me.grid.TabIndex = 205
        Me.grid.Text = "C1TrueDBGrid1"
        '
        'gridTarifa
        '
        Me.gridTarifa.AlternatingRows = True
        Me.gridTarifa.EmptyRows = True
        Me.gridTarifa.ExtendRightColumn = True
        Me.gridTarifa.Images.Add(CType(resources.GetObject("gridTarifa.Images"), System.Drawing.Image))
        Me.gridTarifa.Location = New System.Drawing.Point(10, 194)
        Me.gridTarifa.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridTarifa.Name = "gridTarifa"
        Me.gridTarifa.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridTarifa.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridTarifa.PreviewInfo.ZoomFactor = 75.0R
        Me.gridTarifa.PrintInfo.PageSettings = CType(resources.GetObject("gridTarifa.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridTarifa.PropBag = resources.GetString("gridTarifa.PropBag")
        Me.gridTarifa.RecordSelectors = False
        Me.gridTarifa.Size = New System.Drawing.Size(986, 203)
        Me.gridTarifa.TabIndex = 209
        Me.gridTarifa.Text = "C1TrueDBGrid1"
        Me.gridTarifa.Visible = False
        '
        'lblEstado
        '
        Me.lblEstado.Location = New System.Drawing.Point(476, 51)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(502, 32)
        Me.lblEstado.TabIndex = 210
        Me.lblEstado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gridClientes
        '
        Me.gridClientes.AllowColMove = False
        Me.gridClientes.AllowRowSizing = C1.Win.C1TrueDBGrid.RowSizingEnum.None
        Me.gridClientes.AllowUpdate = False
        Me.gridClientes.AllowUpdateOnBlur = False
        Me.gridClientes.AlternatingRows = True
        Me.gridClientes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridClientes.EmptyRows = True
        Me.gridClientes.ExtendRightColumn = True
        Me.gridClientes.Images.Add(CType(resources.GetObject("gridClientes.Images"), System.Drawing.Image))
        Me.gridClientes.Location = New System.Drawing.Point(10, 194)
        Me.gridClientes.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.HighlightRow
        Me.gridClientes.Name = "gridClientes"
        Me.gridClientes.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.gridClientes.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.gridClientes.PreviewInfo.ZoomFactor = 75.0R
        Me.gridClientes.PrintInfo.PageSettings = CType(resources.GetObject("gridClientes.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.gridClientes.PropBag = resources.GetString("gridClientes.PropBag")
        Me.gridClientes.RecordSelectors = False
        Me.gridClientes.Size = New System.Drawing.Size(986, 523)
        Me.gridClientes.TabIndex = 211
        Me.gridClientes.Text = "C1TrueDBGrid1"
        Me.gridClientes.Visible = False
        '
        'Barra
        '
        Me.Barra.Location = New System.Drawing.Point(330, 60)
        Me.Barra.Name = "Barra"
        Me.Barra.Size = New System.Drawing.Size(648, 23)
        Me.Barra.TabIndex = 212
        '
        'frmConsutalFacturasMLPerfiladasNuevo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(1008, 729)
        Me.Controls.Add(Me.Barra)
        Me.Controls.Add(Me.lblEstado)
        Me.Controls.Add(Me.lblHoras)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.gridClientes)
        Me.Controls.Add(Me.gridTarifa)
        Me.Controls.Add(Me.grid)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "frmConsutalFacturasMLPerfiladasNuevo"
        Me.Text = "Consulta de Facturas Perfiladas"
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridTarifa, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridClientes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Holds Exportar, a separator and Salir, in that order.
    ''' </summary>
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Exportar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Right alignment keeps this button at the far end of the toolbar, away from Exportar.
    ''' </summary>
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Placed between btnCargarDesdeBD and btnGuardarBaseDatos, at x 851 between 803 and 899.
    ''' </summary>
    Friend WithEvents btnGenerarDatos As System.Windows.Forms.Button
    ''' <summary>
    ''' MaxLength 4 stops typed text after four characters, enough for a year such as 2024.
    ''' </summary>
    Friend WithEvents txtAño As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Items are the strings "1" to "12", so the selected value is text.
    ''' </summary>
    Friend WithEvents cmbMes As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    ''' <summary>
    ''' Sits at y 169, directly above the three grids, which all start at y 194.
    ''' </summary>
    Friend WithEvents lblHoras As System.Windows.Forms.Label
    ''' <summary>
    ''' Anchored on all four sides, so it grows with the form; it is the only grid visible when the
    ''' form opens.
    ''' </summary>
    Friend WithEvents grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' No item is selected at design time, so SelectedIndex is -1 until something sets it.
    ''' </summary>
    Friend WithEvents cmbModoVisualizacion As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbCalendario As System.Windows.Forms.ComboBox
    Friend WithEvents lblCalendario As System.Windows.Forms.Label
    ''' <summary>
    ''' Sits at the same location as grid and starts hidden, as gridClientes does.
    ''' </summary>
    Friend WithEvents gridTarifa As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' Starts unchecked, while chkTraspasarBD starts checked.
    ''' </summary>
    Friend WithEvents chkSobreescribir As System.Windows.Forms.CheckBox
    Friend WithEvents chkTraspasarBD As System.Windows.Forms.CheckBox
    Friend WithEvents lblEstado As System.Windows.Forms.Label
    ''' <summary>
    ''' AllowUpdate, column moves and row sizing are all off, so users can only view and select rows
    ''' here.
    ''' </summary>
    Friend WithEvents gridClientes As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents btnGuardarBaseDatos As System.Windows.Forms.Button
    Friend WithEvents btnCargarDesdeBD As System.Windows.Forms.Button
    ''' <summary>
    ''' Created with the components container, so Dispose releases it along with its three button
    ''' tooltips.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Overlaps lblEstado and is drawn above it, being added to Controls first.
    ''' </summary>
    Friend WithEvents Barra As System.Windows.Forms.ProgressBar
End Class
