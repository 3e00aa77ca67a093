' Declares the controls and working state of a Windows Forms window whose tab pages cover client
' transfer, utilities and a review grid. It also holds Excel import and export panels, paged
' search results and consumption grids. Every control field is declared WithEvents, so handlers in
' the class can attach to it through Handles clauses, and assigning a new object to such a field
' moves those handlers onto the new object. The remaining fields keep state that lives as long as
' the form: DataTables and a DataView for grid data, Hypertable table and client handles, a
' StreamWriter log, an Excel interop application, and counters and flags.
Imports C1.C1Excel
Imports C1.Win.C1TrueDBGrid
Imports System.IO
Imports System.Data.SqlClient
Imports Hypertable
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Despite its panel-style prefix this is a TabControl; the TabPage fields TraspasoClientes,
    ''' TabUtilidades and tabRevision are the pages it can host.
    ''' </summary>
    Friend WithEvents pnlDetalleGeneral As System.Windows.Forms.TabControl
    Friend WithEvents OpenFile As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can touch these controls
    ''' directly but blocks the window while it runs.
    ''' </summary>
    Friend WithEvents Reloj As System.Windows.Forms.Timer
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents TraspasoClientes As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnTraspasoALTAS As System.Windows.Forms.Button
    ''' <summary>
    ''' Several progress bars follow; they are distinct controls, and each is updated only through
    ''' its own field.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents pbr As System.Windows.Forms.ProgressBar
    Friend WithEvents pbr2 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnRepaso As System.Windows.Forms.Button
    Friend WithEvents btnExportarConsumos As System.Windows.Forms.Button
    Friend WithEvents pnlExportar2 As System.Windows.Forms.Panel
    Friend WithEvents btnExportarInfo As System.Windows.Forms.Button
    Friend WithEvents pnlExportar As System.Windows.Forms.Panel
    Friend WithEvents btnCerrarExportar As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents pnlImportarExcel As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents btnCerrarImportar As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents btnImportarCups As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtHojaImportar As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtFicheroImportar As System.Windows.Forms.TextBox
    Friend WithEvents btnFicheroImportar As System.Windows.Forms.Button
    Friend WithEvents pbr3 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnActualizarConsumos As System.Windows.Forms.Button
    Friend WithEvents TabUtilidades As System.Windows.Forms.TabPage
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar5 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnBuscarCups As System.Windows.Forms.Button
    Friend WithEvents pnlNoEncontrados As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents lblNoEncontrados As System.Windows.Forms.Label
    Friend WithEvents txtNoEncontrados As System.Windows.Forms.TextBox
    Friend WithEvents btnCerrarNoEncontrados As System.Windows.Forms.Button
    Friend WithEvents tabRevision As System.Windows.Forms.TabPage
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnActRevision As System.Windows.Forms.Button
    Friend WithEvents lblContadorRev As System.Windows.Forms.Label
    ''' <summary>
    ''' The review grid is a ComponentOne TrueDBGrid; the three radio buttons and the filter boxes
    ''' after it are plain controls whose values are read separately from the grid.
    ''' </summary>
    Friend WithEvents gridRevision As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents rbSinCambios As System.Windows.Forms.RadioButton
    Friend WithEvents rbConCambios As System.Windows.Forms.RadioButton
    Friend WithEvents rbTodosRev As System.Windows.Forms.RadioButton
    Friend WithEvents btnDuplicados As System.Windows.Forms.Button
    Friend WithEvents pnlDuplicados As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents lblDuplicados As System.Windows.Forms.Label
    Friend WithEvents txtDuplicados As System.Windows.Forms.TextBox
    Friend WithEvents btnCerrarDuplicados As System.Windows.Forms.Button
    Friend WithEvents pbRev As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgresoRev As System.Windows.Forms.Label
    Friend WithEvents cmbRevTarifa As System.Windows.Forms.ComboBox
    Friend WithEvents cmbRevDis As System.Windows.Forms.ComboBox
    Friend WithEvents txtRevCups As System.Windows.Forms.TextBox
    Friend WithEvents txtRevDis As System.Windows.Forms.TextBox
    Friend WithEvents txtRevNombre As System.Windows.Forms.TextBox
    Friend WithEvents txtRevCiudad As System.Windows.Forms.TextBox
    Friend WithEvents btnExportarBusV1 As System.Windows.Forms.Button
    Friend WithEvents btnImportarExcelBusV1 As System.Windows.Forms.Button
    Friend WithEvents btnTraspasarSeleccionadosBusV1 As System.Windows.Forms.Button
    Friend WithEvents btnTraspasarMostradosBusV1 As System.Windows.Forms.Button
    Friend WithEvents pnlTraspasoBusquedaV1 As System.Windows.Forms.Panel
    Friend WithEvents Panel22 As System.Windows.Forms.Panel
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    ''' <summary>
    ''' The page label and the previous and next buttons sit beside gridDatosV1 for paging through
    ''' its results.
    ''' </summary>
    Friend WithEvents lblPaginaV1 As System.Windows.Forms.Label
    Friend WithEvents btnAnteriorV1 As System.Windows.Forms.Button
    Friend WithEvents btnSiguienteV1 As System.Windows.Forms.Button
    Friend WithEvents gridDatosV1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents Panel23 As System.Windows.Forms.Panel
    Friend WithEvents txtFiltroCPV1 As System.Windows.Forms.TextBox
    Friend WithEvents cmbFiltroProvinciaV1 As System.Windows.Forms.ComboBox
    Friend WithEvents btnLimpiarBusV1 As System.Windows.Forms.Button
    Friend WithEvents txtFiltroCiudadV1 As System.Windows.Forms.TextBox
    Friend WithEvents txtFiltroCUPSV1 As System.Windows.Forms.TextBox
    Friend WithEvents cmbFiltroDistribuidoraV1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFiltroTarifaV1 As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents BuscarV1 As System.Windows.Forms.Button
    Friend WithEvents lblTotalV1 As System.Windows.Forms.Label
    Friend WithEvents TextBox19 As System.Windows.Forms.TextBox
    Friend WithEvents pnlConfigurarV1 As System.Windows.Forms.Panel
    Friend WithEvents Panel25 As System.Windows.Forms.Panel
    Friend WithEvents chkExportarConsumosV1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnGuardarConfigurarV1 As System.Windows.Forms.Button
    Friend WithEvents Label28 As System.Windows.Forms.Label
    ''' <summary>
    ''' The result-count setting is held as free text, so any numeric use has to parse Text and cope
    ''' with empty or non-numeric input.
    ''' </summary>
    Friend WithEvents txtNResultadosV1 As System.Windows.Forms.TextBox
    Friend WithEvents btnCerrarConfigurarV1 As System.Windows.Forms.Button
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents btnTraspasarConsumosDetalleBusV1 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtUltLecV1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAltaContratoV1 As System.Windows.Forms.TextBox
    Friend WithEvents gridConsumos1V1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtDireccionSumV1 As System.Windows.Forms.TextBox
    Friend WithEvents txtPoblacionSumV1 As System.Windows.Forms.TextBox
    Friend WithEvents txtProvinciaSumV1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDNI As System.Windows.Forms.TextBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents txtNombre As System.Windows.Forms.TextBox
    Friend WithEvents txtDireccion As System.Windows.Forms.TextBox
    Friend WithEvents txtPoblacion As System.Windows.Forms.TextBox
    Friend WithEvents txtProvincia As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Fields declared with Dim at class level are Private to the form, while the Public ones below
    ''' can be read and replaced by other classes of the program.
    ''' </summary>
    Dim pass As String
    Dim intentos As Integer
    ''' <summary>
    ''' Holding this COM reference keeps the Excel application object alive; an Excel instance it
    ''' refers to keeps running until Quit is called on it.
    ''' </summary>
    Dim m_Excel As Microsoft.Office.Interop.Excel.Application
    Dim traspasadoEste As Boolean
    Public dvDatos As DataView
    ''' <summary>
    ''' The Hypertable table, LOPD table and client handles start as Nothing and are Public, so any
    ''' class holding the form can use or replace them.
    ''' </summary>
    Public table As ITable
    Public tableLOPD As ITable
    Public Client As IClient
    Dim dt As DataTable
    Dim dt2 As DataTable
    ''' <summary>
    ''' A StreamWriter buffers its output, so log lines reach the file only after Flush, Close or
    ''' Dispose.
    ''' </summary>
    Public log As StreamWriter

    Dim dtTraspaso As DataTable

    Dim dtFiltros As DataTable

    ''' <summary>
    ''' These counters start at 0 and the flag at False, and they keep their values between calls
    ''' unless code resets them.
    ''' </summary>
    Dim traspasados As Integer
    Dim nCoincidencias As Integer
    Dim muchosResultados As Boolean
    ''' <summary>
    ''' dtLog and iLogTraspaso are Public, so other classes can read or change them as well as the
    ''' form.
    ''' </summary>
    Public dtLog As DataTable
    Public iLogTraspaso As Integer
    ''' <summary>
    ''' Being an Integer, AbonadoAnterior starts at 0 rather than Nothing, so 0 cannot be told apart
    ''' from an unset value.
    ''' </summary>
    Public AbonadoAnterior As Integer
    Dim dtConsumos As DataTable
    Dim cupDetalle As String
    Dim dtDet As DataTable
    Dim dtConsumosExcel As DataTable

    ''' <summary>
    ''' These DataTables are Nothing until assigned, so code reading them before that point would
    ''' raise a NullReferenceException.
    ''' </summary>
    Dim dtCupsExcel As DataTable
    Dim tablaRev As DataTable
    Dim tablaRevTodo As DataTable
    Dim fechaAlta As String
    Dim tarifaRev As String
    ''' <summary>
    ''' Like every Boolean field here, these flags start as False.
    ''' </summary>
    Dim traspasarSeleccionados As Boolean

    Dim potenciales As Boolean
    Dim potencialesV1 As Boolean

    Dim mantenerInformacionClientes As Boolean
    ''' <summary>
    ''' maximo starts at 0 and provincia starts as Nothing until they are set.
    ''' </summary>
    Dim maximo As Integer
    Dim provincia As String

    Public dt1 As DataTable

    ''' <summary>
    ''' curvasOrdenadas is Nothing until a list is assigned; if indexCurvas is used to index that
    ''' list it must stay between 0 and Count minus 1, or the List throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public curvasOrdenadas As List(Of Curva)
    Public indexCurvas As Integer

    ''' <summary>
    ''' A Public Boolean that starts as False; other classes holding the form can set it.
    ''' </summary>
    Public Independiente As Boolean

End Class
