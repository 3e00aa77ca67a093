' Declares a Windows Forms window: its controls, a set of per-instance string fields and several
' BackgroundWorker components, plus construction and disposal. The constructor calls
' InitializeComponent before anything else. The Dispose override releases the components
' container, then always passes control to the base Form disposal. Fields marked WithEvents let
' methods with Handles clauses receive their events.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGenerar42015
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from code in the same assembly. WithEvents keeps
    ''' Handles-bound handlers attached to whatever object the field currently holds, so reassigning
    ''' a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Explorer As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnGenerar As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlZonaCalidad As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbRD As System.Windows.Forms.RadioButton
    Friend WithEvents rbRC As System.Windows.Forms.RadioButton
    Friend WithEvents rbSU As System.Windows.Forms.RadioButton
    Friend WithEvents rbU As System.Windows.Forms.RadioButton
    Friend WithEvents btnContinuarZonaCalidad As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkF26D As System.Windows.Forms.CheckBox
    Friend WithEvents chkF11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkF1bis As System.Windows.Forms.CheckBox
    Friend WithEvents cargando26D As System.Windows.Forms.PictureBox
    Friend WithEvents cargando11 As System.Windows.Forms.PictureBox
    Friend WithEvents cargando1bis As System.Windows.Forms.PictureBox
    Friend WithEvents btnImportarMunicipios As System.Windows.Forms.Button
    Friend WithEvents rbResumen As System.Windows.Forms.RadioButton
    Friend WithEvents rbDiferenciado As System.Windows.Forms.RadioButton
    Friend WithEvents cargando1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkF1 As System.Windows.Forms.CheckBox
    Friend WithEvents cargando0 As System.Windows.Forms.PictureBox
    Friend WithEvents chkF0 As System.Windows.Forms.CheckBox
    Friend WithEvents cargando20 As System.Windows.Forms.PictureBox
    Friend WithEvents chkF20 As System.Windows.Forms.CheckBox
    Friend WithEvents cargando12 As System.Windows.Forms.PictureBox
    Friend WithEvents chkF12 As System.Windows.Forms.CheckBox
    Friend WithEvents cargando2B As System.Windows.Forms.PictureBox
    Friend WithEvents chkF2B As System.Windows.Forms.CheckBox
    Friend WithEvents pnlFechaAlta As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents btnContinuarFechaAlta As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RBFechaAlta As System.Windows.Forms.RadioButton
    Friend WithEvents RBFechaAltaComer As System.Windows.Forms.RadioButton
    Friend WithEvents cargando1_1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkF1_1 As System.Windows.Forms.CheckBox
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents Label3 As Label

    ''' <summary>
    ''' Plain string state held per form instance. Each field is Nothing until assigned, so calling
    ''' a String method on one before it is set raises NullReferenceException.
    ''' </summary>
    Private nombretabla1 As String
    Private nombretabla1_1 As String
    Private nombretabla1bis As String
    Private nombretabla2B As String
    Private nombretabla11 As String
    Private nombretabla12 As String
    Private nombretabla20 As String
    Private nombretabla26D As String
    Private zonaCalidad As String
    Private fechaAlta As String
    Private Formulario As String
    Private txtAyuda As String

    ''' <summary>
    ''' DoWork runs off the UI thread, so touching controls there is not allowed. ProgressChanged
    ''' and RunWorkerCompleted are raised back on the thread that called RunWorkerAsync, so control
    ''' updates belong in those handlers. Calling RunWorkerAsync on a worker that is still busy
    ''' throws InvalidOperationException.
    ''' </summary>
    Friend WithEvents bgf0 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf1_1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf1bis As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf2B As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf11 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf12 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf20 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf26D As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' InitializeComponent must run first; any setup added here belongs after that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures the base Form disposal runs even if disposing the container throws.
        Try
            ' The container is released only when disposing is True, meaning an explicit Dispose
            ' call. During finalization, managed objects may already have been collected, so they
            ' are left alone. The Nothing check covers a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing disposing through lets the base Form release its own window handle and
            ' controls in the same mode.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
