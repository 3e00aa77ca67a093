' Part of a Windows Forms form class. It declares the designer controls (panels, a loading label
' and picture, a file dialog, a tooltip and four background workers) and the form's private state
' fields. It also supplies the constructor and a Dispose override that releases the designer's
' component container.
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports WinSCP
Imports System.Data.OleDb
Imports Ionic.Zip
Imports System.Data.SqlClient.SqlException
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Web

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FacturasXmlV3
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents lbCargando As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Declared WithEvents, so each background worker's events can be bound to form methods with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents CargarGridbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaDefectobg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaSeleccionbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProcesaFicherobg As System.ComponentModel.BackgroundWorker

    Dim cbTipoFacturaText As String = "Todos"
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
    Dim CmdPeriodos As SqlClient.SqlCommand
    Dim daPeriodos As SqlClient.SqlDataAdapter
    Dim dtPeriodos As DataTable
    Dim IE, II, EI As Boolean
    Dim DiasLectura1 As Long
    Dim DiasLectura2 As Long
    Dim FechaInicioLectura2 As DateTime
    Dim NumeroFacturasF1Existente As Long
    Dim FicheroActual As String

    ''' <summary>
    ''' InitializeComponent runs first so the controls exist before anything else on the form
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is disposed only on an explicit Dispose call (disposing True) and only
            ' if it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base form is still disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
