' Declares the controls and form-level state of a Windows Forms form, plus a native Windows memory
' call. The controls cover period entry (month, year, quarter), option check boxes and radio
' buttons, a progress bar, status labels and toolbar buttons, and a BackgroundWorker lets work run
' off the UI thread. Private fields hold state shared by the form's handlers: date and row-index
' cursors, flags, SQL Server data objects, and four matching sets of CSV paths, lines and stream
' writers.
Imports ClosedXML.Excel
Imports Ionic.Zip
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each WithEvents field lets the form's handlers attach through Handles clauses; assigning
    ''' another control to the field moves those handlers to the new instance and detaches them from
    ''' the old one.
    ''' </summary>
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtMesComprobar As System.Windows.Forms.TextBox
    Friend WithEvents txtAñoComprobar As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents PanelComprobacionExt As System.Windows.Forms.Panel
    Friend WithEvents Comprobar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents pbrComprobar As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblPeriodoComprobado As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblAñoComprobado As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlFicherosCNMC As System.Windows.Forms.Panel
    Friend WithEvents lbFicherosCNMC As System.Windows.Forms.Label
    Friend WithEvents rbInformeCurvas As System.Windows.Forms.RadioButton
    Friend WithEvents rbInventarioCNMC As System.Windows.Forms.RadioButton
    Friend WithEvents btnGenerarFicheroCNMC As System.Windows.Forms.Button
    Friend WithEvents lbTrimestre As System.Windows.Forms.Label
    Friend WithEvents lbAnio As System.Windows.Forms.Label
    Friend WithEvents txtAnio As System.Windows.Forms.TextBox
    Friend WithEvents cbTrimestre As System.Windows.Forms.ComboBox
    Friend WithEvents pnlGeneraFicheros As System.Windows.Forms.Panel
    Friend WithEvents lbGeneraFichero As System.Windows.Forms.Label
    Friend WithEvents lbRegistro As System.Windows.Forms.Label
    Friend WithEvents ChkBaja3 As System.Windows.Forms.CheckBox
    Friend WithEvents ChkOmitir As System.Windows.Forms.CheckBox
    Friend WithEvents lblNumReg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExcelExportacion As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkPrimeraFacturaMantener As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerarXML_D1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblFechaAlta As System.Windows.Forms.Label
    Friend WithEvents cmbFechaAlta As System.Windows.Forms.ComboBox
    Friend WithEvents chkMantenerEstadoContador As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportarLecturasEndesa As System.Windows.Forms.ToolStripButton
    Friend WithEvents chkSobreescribir As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmbTipoPeriodo As System.Windows.Forms.ComboBox
    Friend WithEvents chkControlar As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents dtPFechaCambio As System.Windows.Forms.DateTimePicker

    Private bControlar As Boolean
    Private bProgresoActualFicheroTrimestral As String
    Private fecha1 As Date
    Private fecha2 As Date
    ''' <summary>
    ''' Integer fields start at zero, so each index points at the first row until code assigns it.
    ''' </summary>
    Private filaRL, filaCT, filaDesde, filaHasta, index As Integer    ' var que contiene el indice de la fila de cada tabla donde esta situado el registro que 
    ' mostramos en este instante. Sirve como inidice para desplazarnos por el datatable de los registros
    Dim limpieza As Boolean
    ''' <summary>
    ''' Dim at class level declares a private field, the same access as the Private fields around
    ''' it.
    ''' </summary>
    Dim falloFiltrarClientes As Boolean
    Dim falloLecturaExiste As Boolean
    Dim sobreescribirLecturaExiste As Boolean
    Private alfab As Boolean
    Private selCliDesde As Boolean
    Private selCliHasta As Boolean
    Private FechaULec As Date
    Private anio, trimestre As Integer
    Private RutaFtp As String
    Private campoFechaAlta As String
    Private dvClientes As System.Data.DataView
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so controls should be touched only from ProgressChanged
    ''' and RunWorkerCompleted, which return to the UI thread when the worker was started from it.
    ''' </summary>
    Friend WithEvents bgGeneraInformeTrimestralCNMC As System.ComponentModel.BackgroundWorker

    Private CargandoClientes, GenerandoFichero As Boolean
    Private ServidorFtp As String
    Private cmdFtp, cmdSubirFtp As SqlClient.SqlCommand
    Private daSubirFtp As SqlClient.SqlDataAdapter
    Private dtSubirFtp As DataTable
    ''' <summary>
    ''' SqlCommandBuilder generates insert, update and delete commands from the adapter's select
    ''' command, so Update on the adapter can write table changes back; the selected columns must
    ''' include a primary key or unique column.
    ''' </summary>
    Private cbSubirFtp As SqlClient.SqlCommandBuilder
    Private RutaCSVStep, RutaCSV, RutaCSVStepModif, RutaCSVModif As String
    Private LineaCSVStep, LineaCSV, LineaCSVStepModif, LineaCSVModif As Object
    ''' <summary>
    ''' Each writer matches the path and line fields with the same suffix; buffered text reaches the
    ''' file only after Flush, Close or Dispose, and the file stays locked while the writer is open.
    ''' </summary>
    Private oSWCSVStep, oSWCSVStepModif, oSWCSV, oSWCSVModif As System.IO.StreamWriter
    Private CodigoSolicitud, REEEmisora, REEEDestino, CodigoProceso, CodigoPaso, SecuenciaSolicitud As String

    ''' <summary>
    ''' Binds to the Win32 SetProcessWorkingSetSize; SetLastError lets Marshal.GetLastWin32Error
    ''' read the failure code after a False return, and passing -1 for both sizes asks Windows to
    ''' trim the process working set.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="SetProcessWorkingSetSize", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SetProcessWorkingSetSize(ByVal procHandle As IntPtr, ByVal min As Integer, ByVal max As Integer) As Boolean
    End Function

End Class
