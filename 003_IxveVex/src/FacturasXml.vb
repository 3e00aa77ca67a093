' Holds the form-level state of this partial Windows Forms class: four background workers, filter
' and status strings, a file list, counters, folder paths, error flags, and SQL command, adapter
' and table fields. The constructor builds the designer controls, and Dispose frees the component
' container before disposing the base form.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports WinSCP
Imports System.ComponentModel
Imports Ionic.Zip
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography.X509Certificates
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FacturasXml
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in the class attach to these workers' events.
    ''' </summary>
    Friend WithEvents CargarGridbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaDefectobg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImportaSeleccionbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProcesaFicherobg As System.ComponentModel.BackgroundWorker

    Dim cbTipoFacturaText As String = "Todos"
    ''' <summary>
    ''' The list starts as Nothing, so it must be assigned before anything adds to it.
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

    ''' <summary>
    ''' InitializeComponent must run first, because it creates the controls that the rest of the
    ''' form uses.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if freeing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
