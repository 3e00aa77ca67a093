' Declares the controls and state of a Windows Forms window that filters records by state, date
' range, type and incident, shows them in a C1TrueDBGrid, and offers toolbar actions to import,
' delete, process and export to Excel. Four BackgroundWorker fields let the loading, importing and
' processing run off the UI thread. The plain fields below hold state that these actions share.
' The constructor builds the controls, and Dispose releases the component container.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ClosedXML.Excel
Imports WinSCP

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FacturasXml_2017_GAS
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses. All of
    ''' these fields stay Nothing until InitializeComponent assigns them.
    ''' </summary>
    Friend WithEvents rbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents rbCerrado As System.Windows.Forms.RadioButton
    Friend WithEvents rbAbierto As System.Windows.Forms.RadioButton
    Friend WithEvents lbHasta As System.Windows.Forms.Label
    Friend WithEvents tpHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbDesde As System.Windows.Forms.Label
    Friend WithEvents tpDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents rbTipoTodos As System.Windows.Forms.RadioButton
    Friend WithEvents rbVarios As System.Windows.Forms.RadioButton
    Friend WithEvents rbEnergia As System.Windows.Forms.RadioButton
    Friend WithEvents cbIncidencias As System.Windows.Forms.CheckBox
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents cbTipoFactura As System.Windows.Forms.ComboBox
    Friend WithEvents btnFiltrar As System.Windows.Forms.Button
    Friend WithEvents gridDatos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents rbRechazado As System.Windows.Forms.RadioButton
    Friend WithEvents cbTipoIncidencia As System.Windows.Forms.ComboBox
    Friend WithEvents lbCargando As System.Windows.Forms.Label
    Friend WithEvents gbEstado As System.Windows.Forms.GroupBox
    Friend WithEvents gbFecha As System.Windows.Forms.GroupBox
    Friend WithEvents gbTipo As System.Windows.Forms.GroupBox
    Friend WithEvents gbTipoFactura As System.Windows.Forms.GroupBox
    Friend WithEvents gbIncidencias As System.Windows.Forms.GroupBox
    Friend WithEvents gbTipoIncidencia As System.Windows.Forms.GroupBox
    Friend WithEvents lbTitulo As System.Windows.Forms.Label
    Friend WithEvents ToolBar As ToolStrip
    Friend WithEvents btnImportaDefecto As ToolStripButton
    Friend WithEvents btnImportaSeleccion As ToolStripButton
    Friend WithEvents btnSalir As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents btnBorrar As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents btnProcesar As ToolStripButton
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label1 As Label
    Friend WithEvents lbConta As Label
    Friend WithEvents gbff As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents dtHasta As DateTimePicker
    Friend WithEvents dtDesde As DateTimePicker
    Friend WithEvents tbCups As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents tbCodigo As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents tbNombre As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents btnNombre As Button
    Friend WithEvents btnCodigo As Button
    Friend WithEvents txtFechaHasta As TextBox
    Friend WithEvents txtFechaDesde As TextBox
    Friend WithEvents tbHasta As TextBox
    Friend WithEvents tbDesde As TextBox
    Friend WithEvents ExcelExport As ToolStripButton
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so code there must not touch the controls.
    ''' ProgressChanged and RunWorkerCompleted are raised on the UI thread when the worker is
    ''' started from it.
    ''' </summary>
    Friend WithEvents CargarGridbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaDefectobg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaSeleccionbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProcesaFicherobg As System.ComponentModel.BackgroundWorker

    Dim cbTipoFacturaText As String = "Todos"

    ''' <summary>
    ''' This list is declared but never instantiated here. It stays Nothing until a list is
    ''' assigned, and calling Add before that throws a NullReferenceException.
    ''' </summary>
    Dim lbFicheros As List(Of String)
    ''' <summary>
    ''' The incident code is kept as text, starting at "0", not as a number.
    ''' </summary>
    Dim codIncidencia As String = "0"
    Dim numImportados As Integer = 0
    Dim accion As String = "Cargando..."
    Dim carpetaXML As String
    Dim carpetaTemporal As String
    Dim conta As Integer
    Dim textoIncidencias As String = ""
    Dim facturaInspeccion As Boolean = False
    Dim erroresImportacion As Boolean = False
    ''' <summary>
    ''' The DataTable is created together with the form, so it is never Nothing. It starts with no
    ''' columns or rows.
    ''' </summary>
    Dim dttexportar As New DataTable

    ''' <summary>
    ''' InitializeComponent must run before anything uses a control, because each control field is
    ''' Nothing until then.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form cleanup runs even if disposing the container
        ' throws.
        Try
            ' The container is disposed only when disposing is True, meaning a call from Dispose()
            ' and not from the finalizer. It may also be Nothing, which the check allows for.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
