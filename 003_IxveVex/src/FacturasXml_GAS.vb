' Holds the designer-side part of a Windows Forms class: the component container, two background
' worker fields, working state such as a file list, an incident code, an import count and folder
' paths, plus the constructor and disposal. The other fields start with defaults.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports C1.Win.C1TrueDBGrid
Imports Ionic.Zip
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Microsoft.VisualBasic
Imports ClosedXML.Excel
Imports System.ComponentModel
Imports System.Net.Mail
Imports Jalrezo.Core
Imports Jalrezo.Core.DataBase
Imports Jalrezo.Core.DataBase.Update
Imports Jalrezo.Core.MasterDatos.Productos.Ofertas

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FacturasXml_GAS
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these workers' events; neither worker is created
    ''' here.
    ''' </summary>
    Friend WithEvents ImportaSeleccionbg As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProcesaFicherobg As System.ComponentModel.BackgroundWorker

    Private cbTipoFacturaText As String = "Todos"
    ''' <summary>
    ''' No initializer, so this list is Nothing until it is assigned.
    ''' </summary>
    Dim lbFicheros As List(Of String)
    Dim codIncidencia As String = "0"
    Dim numImportados As Integer = 0
    Dim accion As String = "Cargando..."
    Dim carpetaXML As String, carpetaTemporal As String
    Private Conta As Integer
    Private textoIncidencias As String = ""

    Private facturaInspeccion As Boolean = False

    ''' <summary>
    ''' InitializeComponent has to run before any control on the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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
