' Declares the fields of a Windows Forms dialog: panels, group boxes, radio buttons, check boxes,
' picture boxes, a context menu and a text box, plus private string fields and several
' BackgroundWorker fields. Every control and worker field is declared WithEvents, so event
' handlers elsewhere in the class can attach with Handles clauses. The constructor only calls
' InitializeComponent, and Dispose releases the designer component container before handing off to
' the base form.
Imports System.ComponentModel
Imports C1.Win.C1TrueDBGrid
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGenerar82022
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's Dispose still runs when disposing the
        ' container throws.
        Try
            ' When disposing is False, the call comes from finalization, and managed components
            ' are left alone. The Nothing check covers a form that never created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new object to a WithEvents field moves its Handles-bound handlers to that
    ''' object. Setting it to Nothing detaches them.
    ''' </summary>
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
    Friend WithEvents chkFC2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkB2 As System.Windows.Forms.CheckBox
    Friend WithEvents cargandoC2 As System.Windows.Forms.PictureBox
    Friend WithEvents cargandoB2 As System.Windows.Forms.PictureBox
    Friend WithEvents btnImportarMunicipios As System.Windows.Forms.Button
    Friend WithEvents rbResumen As System.Windows.Forms.RadioButton
    Friend WithEvents rbDiferenciado As System.Windows.Forms.RadioButton
    Friend WithEvents cargando1 As System.Windows.Forms.PictureBox
    Friend WithEvents chkA1 As System.Windows.Forms.CheckBox
    Friend WithEvents cargando4 As System.Windows.Forms.PictureBox
    Friend WithEvents chkA4 As System.Windows.Forms.CheckBox
    Friend WithEvents cargandob21 As System.Windows.Forms.PictureBox
    Friend WithEvents chkB21 As System.Windows.Forms.CheckBox
    Friend WithEvents pnlFechaAlta As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents btnContinuarFechaAlta As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RBFechaAlta As System.Windows.Forms.RadioButton
    Friend WithEvents RBFechaAltaComer As System.Windows.Forms.RadioButton
    Friend WithEvents cargando2 As System.Windows.Forms.PictureBox
    Friend WithEvents ChkA2 As System.Windows.Forms.CheckBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtCCAA As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label

#Region "Declaraciones"
    ''' <summary>
    ''' These private strings hold Nothing until the class assigns them, so code reading them must
    ''' allow for that.
    ''' </summary>
    Private nombretabla1 As String
    Private nombretabla2 As String
    Private nombretabla4 As String
    Private nombretabla1_1 As String
    Private nombretabla1bis As String
    Private nombretabla2B As String
    Private nombretablaB2 As String
    Private nombretablaB21 As String
    Private nombretablaB3 As String
    Private nombretablaC2 As String
    Private zonaCalidad As String
    Private fechaAlta As String
    Private txtAyuda As String
    ''' <summary>
    ''' A BackgroundWorker throws if RunWorkerAsync is called while it is still busy. Its DoWork
    ''' handler runs off the UI thread, so controls should be updated from ProgressChanged or
    ''' RunWorkerCompleted.
    ''' </summary>
    Friend WithEvents bgf0 As BackgroundWorker
    Friend WithEvents bgf1 As BackgroundWorker
    Friend WithEvents bgf2 As BackgroundWorker
    Friend WithEvents bgf1_1 As BackgroundWorker
    Friend WithEvents bgf2B As BackgroundWorker
    Friend WithEvents bgfb2 As BackgroundWorker
    Friend WithEvents bgfB21 As BackgroundWorker
    Friend WithEvents bgfB3 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgf4 As BackgroundWorker
    Friend WithEvents bgfC2 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Starts as False, the Boolean default, until assigned.
    ''' </summary>
    Private VersionV3 As Boolean

#End Region

    ''' <summary>
    ''' Setup that touches the control fields belongs after InitializeComponent; before it they hold
    ''' Nothing unless set elsewhere.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
