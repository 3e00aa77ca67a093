' Small progress window that shows a "Generating file" label and an image while OCSUM files are
' built on a background thread. Loading the form makes sure the FicherosOCSUM folder exists, then
' starts the worker. The worker reads the company row for CodigoEmpresa and stores Entidad and the
' province SQL expression in fields. Only then does it call CrearFicherosolicitudes, so those
' fields are set before file creation starts.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ClosedXML.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFormulariosOCSUM
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if disposing the components
            ' throws.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFormulariosOCSUM))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(42, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(163, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Generando fichero..."
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(157, 86)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(35, 35)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'frmFormulariosOCSUM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(353, 139)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFormulariosOCSUM"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestor Eléctrico"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents bg As System.ComponentModel.BackgroundWorker

    Public errorValidacion As Boolean
    Private Entidad As String
    Private dvPendientes As DataView
    Private dvAceptadas As DataView
    Private dvRechazadas As DataView
    Private dvPendientesActivacion As DataView
    Private dvActivadas As DataView
    Private CampoProvincia As String
    Private Sub cnmc_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The output folder lives under AppPath(True) and must exist before any file is written.
        If Not (Directory.Exists(AppPath(True) & "FicherosOCSUM")) Then
            Directory.CreateDirectory(AppPath(True) & "FicherosOCSUM")
        End If

        ' Assigning the WithEvents field is what attaches bg_DoWork through its Handles clause.
        bg = New BackgroundWorker
        ' Required, otherwise the ReportProgress call in bg_DoWork throws
        ' InvalidOperationException.
        bg.WorkerReportsProgress = True
        bg.RunWorkerAsync()
    End Sub
    Private Sub bg_DoWork(sender As Object, e As DoWorkEventArgs) Handles bg.DoWork
        'Recuperamos los datos de la empresa

        Dim cm As New SqlCommand("Select Oficio,CodigoIneOCSUM from Empresa where codigoempresa=@CodigoEmpresa", db)
        cm.Parameters.AddWithValue("@CodigoEmpresa", CodigoEmpresa)
        Dim da As New SqlDataAdapter(cm)
        Dim dt As New DataTable

        da.Fill(dt)
        ' With no company row, or a null or non-1 CodigoIneOCSUM, the province falls back to
        ' Abonados.ProvinciaSum. Entidad stays Nothing when the row or Oficio is missing.
        If dt.Rows.Count <> 0 Then
            If Not IsDBNull(dt.Rows(0)("Oficio")) Then
                Entidad = dt.Rows(0)("Oficio").ToString
            End If
            If Not IsDBNull(dt.Rows(0)("CodigoIneOCSUM")) Then
                ' Example: CodigoIneOCSUM = 1 selects the INE code from TablaProvincias, giving
                ' '0' when it is null.
                If dt.Rows(0)("CodigoIneOCSUM") = 1 Then
                    CampoProvincia = "isnull(TablaProvincias.CodigoIne,'0')"
                Else
                    CampoProvincia = "isnull(Abonados.ProvinciaSum,0)"
                End If
            Else
                CampoProvincia = "isnull(Abonados.ProvinciaSum,0)"
            End If
        Else
            CampoProvincia = "isnull(Abonados.ProvinciaSum,0)"
        End If


        ' Percentage 1 and the message travel to the worker's ProgressChanged event, with the
        ' message as UserState.
        bg.ReportProgress(1, "Creando fichero Solicitudes")
        CrearFicherosolicitudes()

    End Sub

End Class
