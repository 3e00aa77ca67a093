' Declares the designer-generated half of a Windows form: its toolbar close button, a group of
' three Cierre radio buttons, a Retardo checkbox and four background workers, plus the fields that
' the form's loading and import work share. The constructor builds the controls, and Dispose
' releases the component container before the base form cleans up.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Ionic.Zip
Imports System.Xml.XPath
Imports C1.Win.C1TrueDBGrid


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FacturasXmlTD
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnCerrar As System.Windows.Forms.ToolStripButton
    Friend WithEvents gbCierre As System.Windows.Forms.GroupBox
    Friend WithEvents rbCierreTodos As System.Windows.Forms.RadioButton
    Friend WithEvents rbCierreCerrados As System.Windows.Forms.RadioButton
    Friend WithEvents rbCierreAbiertos As System.Windows.Forms.RadioButton
    Friend WithEvents cbRetardo As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Each BackgroundWorker raises its events on the form, so any handlers for them are wired
    ''' through WithEvents rather than by AddHandler.
    ''' </summary>
    Friend WithEvents CargarGridbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaDefectobg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaSeleccionbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProcesaFicherobg As System.ComponentModel.BackgroundWorker

    Dim cbTipoFacturaText As String = "Todos"
    ''' <summary>
    ''' This list has no initializer, so it stays Nothing until it is assigned.
    ''' </summary>
    Dim lbFicheros As List(Of String)
    Dim codIncidencia As String = "0"
    Dim numImportados As Integer = 0
    Dim accion As String = "Cargando..."
    Dim carpetaXML As String
    Dim carpetaTemporal As String
    Dim conta As Integer
    Dim textoIncidencias As String = ""
    Dim facturaInspeccion As Boolean = False
    Dim PeriodoFacturacion As String
    Dim erroresImportacion As Boolean = False

    Dim CmdPeriodos As SqlCommand
    Dim daPeriodos As SqlDataAdapter
    Dim dtPeriodos As DataTable

    Dim IE, II, EI As Boolean

    Dim DiasLectura1 As Long
    Dim DiasLectura2 As Long
    Dim FechaInicioLectura2 As Date
    Dim NumeroFacturasF1Existente As Long
    Dim FicheroActual As String

    ''' <summary>
    ''' InitializeComponent must run first so every WithEvents control exists before other code
    ''' touches it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
