' Declares the shared state of a partial Windows Forms form class: five BackgroundWorker
' components, several DataTables, a DataView, a list of dates, and string, integer and double
' fields that the class's other parts read and write.
Imports C1.Win.C1TrueDBGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGrafica
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in this class handle these workers' events through Handles clauses.
    ''' </summary>
    Friend WithEvents BGCargarHuecosAbonado As System.ComponentModel.BackgroundWorker
    Friend WithEvents BGPedirCurvas As System.ComponentModel.BackgroundWorker
    Friend WithEvents BGImportarManual As System.ComponentModel.BackgroundWorker
    Friend WithEvents BGImportarCurvas As System.ComponentModel.BackgroundWorker
    Friend WithEvents BGValidarCurvas As System.ComponentModel.BackgroundWorker

    Private dtHuecosAbonado As DataTable
    Private idsPedidos As String

    Private dtH As DataTable
    Private dtIncidenciasHoras As DataTable
    Private dtIncidenciasFacturable As DataTable
    Private listaNoValidas As List(Of Date)
    Private escala, escalaAnt As Double

    Private rutaImportarManual As String
    Private ficherosImportados As String

#Region "Declaraciones"

    Private regActual As Integer
    Private dvDatos As DataView
    ''' <summary>
    ''' Typed as Object, so member calls on it bind late, at run time.
    ''' </summary>
    Private objLibroExcelLog As Object
    Private dtRutas As DataTable
    Private dtTarifas As DataTable

    '3.07 Campos para los resultados de Activas y Reactivas - ActivaMax, etc

#End Region
#Region "Cargas"

    ''' <summary>
    ''' Both strings start as Nothing until they are assigned.
    ''' </summary>
    Private curva, curvaAnt As String


#End Region
End Class
