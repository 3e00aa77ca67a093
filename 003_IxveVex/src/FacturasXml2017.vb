Imports System.Xml.Serialization
Imports APIVerifactu
Imports Newtonsoft.Json
Imports System.Security.Cryptography.X509Certificates

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FacturasXml2017
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnRecargarSuplementosTerritoriales As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' These workers run DoWork on a pool thread, so controls on this form may only be changed from
    ''' ProgressChanged or RunWorkerCompleted, or through Invoke. RunWorkerAsync throws while a
    ''' worker is still busy, so IsBusy must be checked before starting one again.
    ''' </summary>
    Friend WithEvents CargarGridbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaDefectobg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaSeleccionbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProcesaFicherobg As System.ComponentModel.BackgroundWorker

    ' Filtros
    Dim cbTipoFacturaText As String = "Todos"
    ' Variable para guardar los ficheros a importar ( numero de ficheros seleccionados)
    Dim lbFicheros As List(Of String)
    ' Variable para guardar los codigos de incidencia
    Dim codIncidencia As String = "0"
    ' Variable para contar registros en las transacciones.
    Dim numImportados As Integer = 0
    Dim accion As String = "Cargando..."
    Dim carpetaXML As String
    Dim carpetaTemporal As String



    ' Variable para mostrar el resultado de las transaciones y su descripcion
    Dim conta As Integer

    Dim textoIncidencias As String = ""

    Dim facturaInspeccion As Boolean = False

    ' Variable para guarfar el periodo en el que estamos seleccionando facturas
    Dim PeriodoFacturacion As String
    ' Variable para comprobar que no hay errores al importar
    Dim erroresImportacion As Boolean = False

    ' Variables para los periodos de facturacion
    Dim CmdPeriodos As SqlClient.SqlCommand
    Dim daPeriodos As SqlClient.SqlDataAdapter
    Dim dtPeriodos As DataTable

    ' Variable para importar/procesara las facturas de elctricidad
    Dim IE As Boolean
    ' Variable para Importar/Procesar las facturas de gas
    Dim II As Boolean
    ' Variable para importar/procesara  las facturas de Inspeccion
    Dim EI As Boolean
    ' Variable para contabilizar el numero de facturas F1 que no van a estar bloqueadas
    Dim NumeroFacturasF1Existente As Long

    Dim FicheroActual As String

    ''' <summary>
    ''' InitializeComponent creates every control declared above. Until it returns they are all
    ''' Nothing, so any setup that touches them must come after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is still disposed even if disposing the designer
        ' components throws.
        Try
            ' components stays Nothing when the designer added no non-visual components. When
            ' disposing is False the call comes from the finalizer, where other managed objects
            ' must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
