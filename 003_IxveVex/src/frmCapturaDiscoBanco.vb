' Designer half of a Windows Forms form that declares its controls and holds the shared state for
' working with bank-file data, including a public error flag and row, a record table and its SQL
' Server adapter, command and command builder. The constructor only builds the controls, and
' Dispose frees the container that owns them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCapturaDiscoBanco
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets this form's methods attach to these controls' events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents Generar As System.Windows.Forms.ToolStripButton
    Friend WithEvents pbr As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCapturar As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFichero As System.Windows.Forms.TextBox
    Friend WithEvents chkIncluirImporte As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtGastos As System.Windows.Forms.TextBox
    Friend WithEvents txtSucursal As System.Windows.Forms.TextBox
    Friend WithEvents txtBanco As System.Windows.Forms.TextBox
    Friend WithEvents btnBuscarCodBanco As System.Windows.Forms.Button
    Friend WithEvents btnBuscarCodSucursal As System.Windows.Forms.Button
    Friend WithEvents btnBuscarBanco As System.Windows.Forms.Button
    Friend WithEvents btnBuscarSucursal As System.Windows.Forms.Button
    Friend WithEvents btnBuscarFichero As System.Windows.Forms.Button
    Friend WithEvents dtpFecha As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpFechaImpagado As System.Windows.Forms.DateTimePicker
    Friend WithEvents bimestre As System.Windows.Forms.TextBox
    Friend WithEvents año As System.Windows.Forms.TextBox
    Friend WithEvents cmbPeriodo As System.Windows.Forms.ComboBox
    Friend WithEvents gridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents crv As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents crvv As CrystalDecisions.Windows.Forms.CrystalReportViewer
    Friend WithEvents ChkNoComprobar As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Public, so code outside the form can read whether validation failed and at which row.
    ''' </summary>
    Public errorValidacion As Boolean
    Public filaError As Integer
    Dim ConceptoAdicional As Long


    'comprobación del error
    Dim Escalado As Boolean = False
    Dim dtRemesas As DataTable
    Dim dtAux As DataTable
    Dim Idioma As String


    ''' <summary>
    ''' Created at declaration, so dtRec is never Nothing, unlike daRec and cbRec, which stay
    ''' Nothing until assigned.
    ''' </summary>
    Public dtRec As New DataTable
    Public daRec As SqlClient.SqlDataAdapter  'DataAdapter de la consulta de partes de consumo
    Public cmdRec As New SqlClient.SqlCommand   'Comando utilizado desde el dataAdapter del listado
    ''' <summary>
    ''' A SqlCommandBuilder generates insert, update and delete commands from its adapter's select
    ''' command, so it only works once daRec exists with a single-table select.
    ''' </summary>
    Public cbRec As SqlClient.SqlCommandBuilder
    Public drImp As DataRow

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base Dispose still runs if releasing the components
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed components are
            ' not touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
