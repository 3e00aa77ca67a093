<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form

    Dim rutaImportarManual As String
    Friend WithEvents BGImportarManualCierres As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Created with New but never added to any Controls collection, so it can hold items without
    ''' ever being shown on the form.
    ''' </summary>
    Dim lbFicherosLocales As New ListBox
    ''' <summary>
    ''' Public and starts False, so code outside the form can read or set it.
    ''' </summary>
    Public Tratando As Boolean = False
    Dim AplicarNuevasTarifas As Boolean = False
    Dim restarCierre As Boolean = False
    ''' <summary>
    ''' Has no initializer, so it holds 0 until something assigns it.
    ''' </summary>
    Dim reemplazar As Integer
    Dim tipoReactiva As Boolean = False

    ''' <summary>
    ''' Every control field stays Nothing until InitializeComponent has run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal, not from the finalizer, and
            ' components may be Nothing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally so the base form is disposed even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'Nota: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportarCierres))
        Me.pnlCargandoAbonados = New System.Windows.Forms.Panel()
        Me.pnlCargaInt = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblCargando = New System.Windows.Forms.Label()
        Me.lblFichero = New System.Windows.Forms.Label()
        Me.btnImportar = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnSalir = New System.Windows.Forms.ToolStripButton()
        Me.btnImportacionS04 = New System.Windows.Forms.ToolStripButton()
        Me.txtRuta = New System.Windows.Forms.TextBox()
        Me.btnExaminar = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtanio = New System.Windows.Forms.TextBox()
        Me.lblanio = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.cmbOverwrite = New System.Windows.Forms.ComboBox()
        Me.chkReac = New System.Windows.Forms.CheckBox()
        Me.cmbMes = New System.Windows.Forms.ComboBox()
        Me.cmbBim = New System.Windows.Forms.ComboBox()
        Me.chkFechaCierreMenos1 = New System.Windows.Forms.CheckBox()
        Me.Examinador = New System.Windows.Forms.FolderBrowserDialog()
        Me.pnlCargandoAbonados.SuspendLayout()
        Me.pnlCargaInt.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCargandoAbonados
        '
        Me.pnlCargandoAbonados.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlCargandoAbonados.Controls.Add(Me.pnlCargaInt)
        Me.pnlCargandoAbonados.Location = New System.Drawing.Point(78, 59)
        Me.pnlCargandoAbonados.Name = "pnlCargandoAbonados"
        Me.pnlCargandoAbonados.Size = New System.Drawing.Size(274, 103)
        Me.pnlCargandoAbonados.TabIndex = 293
        Me.pnlCargandoAbonados.Visible = False
        '
        'pnlCargaInt
        '
        Me.pnlCargaInt.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCargaInt.BackColor = System.Drawing.Color.White
        Me.pnlCargaInt.Controls.Add(Me.PictureBox2)
        Me.pnlCargaInt.Controls.Add(Me.lblCargando)
        Me.pnlCargaInt.Location = New System.Drawing.Point(3, 3)
        Me.pnlCargaInt.Name = "pnlCargaInt"
        Me.pnlCargaInt.Size = New System.Drawing.Size(267, 97)
        Me.pnlCargaInt.TabIndex = 237
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(35, 17)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(168, 40)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'lblCargando
        '
        Me.lblCargando.AutoSize = True
        Me.lblCargando.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCargando.Location = New System.Drawing.Point(20, 62)
        Me.lblCargando.Name = "lblCargando"
        Me.lblCargando.Size = New System.Drawing.Size(25, 14)
        Me.lblCargando.TabIndex = 233
        Me.lblCargando.Text = "......"
        '
        'lblFichero
        '
        Me.lblFichero.AutoSize = True
        Me.lblFichero.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFichero.Location = New System.Drawing.Point(33, 214)
        Me.lblFichero.Name = "lblFichero"
        Me.lblFichero.Size = New System.Drawing.Size(116, 14)
        Me.lblFichero.TabIndex = 287
        Me.lblFichero.Text = "Importando fichero "
        Me.lblFichero.Visible = False
        '
        'btnImportar
        '
        Me.btnImportar.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImportar.Image = My.Resources.Resources.Actualizar
        Me.btnImportar.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnImportar.Location = New System.Drawing.Point(170, 147)
        Me.btnImportar.Name = "btnImportar"
        Me.btnImportar.Size = New System.Drawing.Size(104, 62)
        Me.btnImportar.TabIndex = 286
        Me.btnImportar.Text = "Importar"
        Me.btnImportar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnImportar.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSalir, Me.btnImportacionS04})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(472, 39)
        Me.ToolStrip1.TabIndex = 344
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnSalir
        '
        Me.btnSalir.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnSalir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSalir.Image = CType(resources.GetObject("btnSalir.Image"), System.Drawing.Image)
        Me.btnSalir.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSalir.Name = "btnSalir"
        Me.btnSalir.Size = New System.Drawing.Size(36, 36)
        Me.btnSalir.Text = "Salir"
        '
        'btnImportacionS04
        '
        Me.btnImportacionS04.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnImportacionS04.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnImportacionS04.Name = "btnImportacionS04"
        Me.btnImportacionS04.Size = New System.Drawing.Size(23, 36)
        Me.btnImportacionS04.Text = "Importación S04"
        '
        'txtRuta
        '
        Me.txtRuta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtRuta.Location = New System.Drawing.Point(62, 33)
        Me.txtRuta.Name = "txtRuta"
        Me.txtRuta.Size = New System.Drawing.Size(312, 20)
        Me.txtRuta.TabIndex = 295
        '
        'btnExaminar
        '
        Me.btnExaminar.Image = CType(resources.GetObject("btnExaminar.Image"), System.Drawing.Image)
        Me.btnExaminar.Location = New System.Drawing.Point(378, 30)
        Me.btnExaminar.Name = "btnExaminar"
        Me.btnExaminar.Size = New System.Drawing.Size(28, 26)
        Me.btnExaminar.TabIndex = 296
        Me.btnExaminar.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(19, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 14)
        Me.Label2.TabIndex = 297
        Me.Label2.Text = "Ruta"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.AliceBlue
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Berlin Sans FB Demi", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label1.Location = New System.Drawing.Point(12, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(229, 26)
        Me.Label1.TabIndex = 345
        Me.Label1.Text = "Importación de Cierres"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pnlCargandoAbonados)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtanio)
        Me.Panel1.Controls.Add(Me.lblanio)
        Me.Panel1.Controls.Add(Me.Label39)
        Me.Panel1.Controls.Add(Me.cmbOverwrite)
        Me.Panel1.Controls.Add(Me.chkReac)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lblFichero)
        Me.Panel1.Controls.Add(Me.btnExaminar)
        Me.Panel1.Controls.Add(Me.btnImportar)
        Me.Panel1.Controls.Add(Me.txtRuta)
        Me.Panel1.Controls.Add(Me.cmbMes)
        Me.Panel1.Controls.Add(Me.cmbBim)
        Me.Panel1.Controls.Add(Me.chkFechaCierreMenos1)
        Me.Panel1.Location = New System.Drawing.Point(12, 92)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(448, 237)
        Me.Panel1.TabIndex = 346
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 14)
        Me.Label3.TabIndex = 359
        Me.Label3.Text = "Periodo:"
        '
        'txtanio
        '
        Me.txtanio.Location = New System.Drawing.Point(254, 70)
        Me.txtanio.Name = "txtanio"
        Me.txtanio.Size = New System.Drawing.Size(54, 20)
        Me.txtanio.TabIndex = 356
        '
        'lblanio
        '
        Me.lblanio.AutoSize = True
        Me.lblanio.Location = New System.Drawing.Point(211, 73)
        Me.lblanio.Name = "lblanio"
        Me.lblanio.Size = New System.Drawing.Size(32, 14)
        Me.lblanio.TabIndex = 355
        Me.lblanio.Text = "Año:"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(19, 112)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(68, 14)
        Me.Label39.TabIndex = 353
        Me.Label39.Text = "Existentes:"
        '
        'cmbOverwrite
        '
        Me.cmbOverwrite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOverwrite.FormattingEnabled = True
        Me.cmbOverwrite.Items.AddRange(New Object() {"Sobreescribir", "No sobreescribir"})
        Me.cmbOverwrite.Location = New System.Drawing.Point(87, 107)
        Me.cmbOverwrite.Name = "cmbOverwrite"
        Me.cmbOverwrite.Size = New System.Drawing.Size(105, 22)
        Me.cmbOverwrite.TabIndex = 352
        '
        'chkReac
        '
        Me.chkReac.AutoSize = True
        Me.chkReac.Location = New System.Drawing.Point(342, 72)
        Me.chkReac.Name = "chkReac"
        Me.chkReac.Size = New System.Drawing.Size(64, 18)
        Me.chkReac.TabIndex = 351
        Me.chkReac.Text = "R1 + R4"
        Me.chkReac.UseVisualStyleBackColor = True
        '
        'cmbMes
        '
        Me.cmbMes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMes.FormattingEnabled = True
        Me.cmbMes.Items.AddRange(New Object() {"Mes", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.cmbMes.Location = New System.Drawing.Point(78, 68)
        Me.cmbMes.Name = "cmbMes"
        Me.cmbMes.Size = New System.Drawing.Size(54, 22)
        Me.cmbMes.TabIndex = 357
        '
        'cmbBim
        '
        Me.cmbBim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBim.FormattingEnabled = True
        Me.cmbBim.Items.AddRange(New Object() {"Bim", "1", "2", "3", "4", "5", "6"})
        Me.cmbBim.Location = New System.Drawing.Point(138, 68)
        Me.cmbBim.Name = "cmbBim"
        Me.cmbBim.Size = New System.Drawing.Size(54, 22)
        Me.cmbBim.TabIndex = 358
        '
        'chkFechaCierreMenos1
        '
        Me.chkFechaCierreMenos1.AutoSize = True
        Me.chkFechaCierreMenos1.Checked = True
        Me.chkFechaCierreMenos1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFechaCierreMenos1.Location = New System.Drawing.Point(207, 109)
        Me.chkFechaCierreMenos1.Name = "chkFechaCierreMenos1"
        Me.chkFechaCierreMenos1.Size = New System.Drawing.Size(237, 18)
        Me.chkFechaCierreMenos1.TabIndex = 360
        Me.chkFechaCierreMenos1.Text = "Fecha de Lectura = Fecha Cierre - 1 día"
        Me.chkFechaCierreMenos1.UseVisualStyleBackColor = True
        '
        'frmImportarCierres
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(472, 342)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmImportarCierres"
        Me.Text = "Importación de Cierres"
        Me.pnlCargandoAbonados.ResumeLayout(False)
        Me.pnlCargaInt.ResumeLayout(False)
        Me.pnlCargaInt.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Starts hidden. It is added first to Panel1.Controls, which puts it at the front of the
    ''' z-order, so when shown it covers the path, period and overwrite controls beneath it.
    ''' </summary>
    Friend WithEvents pnlCargandoAbonados As System.Windows.Forms.Panel
    Friend WithEvents pnlCargaInt As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Starts out showing a row of dots, placed below PictureBox2 inside the white inner panel
    ''' pnlCargaInt.
    ''' </summary>
    Friend WithEvents lblCargando As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts hidden, and its text ends in a space, so anything appended to it reads as a separate
    ''' word.
    ''' </summary>
    Friend WithEvents lblFichero As System.Windows.Forms.Label
    Friend WithEvents btnImportar As System.Windows.Forms.Button
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Right-aligned, so it stays at the far end of ToolStrip1 while btnImportacionS04 keeps the
    ''' default left position.
    ''' </summary>
    Friend WithEvents btnSalir As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnImportacionS04 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Sets no length or format limit, so any text, including an empty path, can reach the code
    ''' that reads it.
    ''' </summary>
    Friend WithEvents txtRuta As System.Windows.Forms.TextBox
    Friend WithEvents btnExaminar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents txtBimestralesPeriodo As System.Windows.Forms.TextBox
    Friend WithEvents txtMensualesAño As System.Windows.Forms.TextBox
    Friend WithEvents txtMensualesPeriodo As System.Windows.Forms.TextBox
    Friend WithEvents txtBimestralesAño As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    ''' <summary>
    ''' InitializeComponent creates it but sets none of its properties, so it opens with the
    ''' dialog's defaults.
    ''' </summary>
    Friend WithEvents Examinador As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' Starts unchecked, while chkFechaCierreMenos1 starts checked.
    ''' </summary>
    Friend WithEvents chkReac As System.Windows.Forms.CheckBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    ''' <summary>
    ''' Item order carries meaning: index 0 is "Sobreescribir" and index 1 is "No sobreescribir".
    ''' Nothing is preselected, so SelectedIndex starts at -1.
    ''' </summary>
    Friend WithEvents cmbOverwrite As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Starts checked, so dating readings one day before the closing date is the default.
    ''' </summary>
    Friend WithEvents chkFechaCierreMenos1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' A plain TextBox with no input restriction, so the year arrives as free text and may be empty
    ''' or non-numeric.
    ''' </summary>
    Friend WithEvents txtanio As System.Windows.Forms.TextBox
    Friend WithEvents lblanio As System.Windows.Forms.Label
    ''' <summary>
    ''' Index 0 holds the placeholder "Mes", so SelectedIndex equals the month, e.g. index 3 is
    ''' month 3. cmbBim works the same way with "Bim" and bimesters 1 to 6.
    ''' </summary>
    Friend WithEvents cmbMes As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBim As System.Windows.Forms.ComboBox
End Class
