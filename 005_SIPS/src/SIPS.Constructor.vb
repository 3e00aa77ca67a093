' Holds the form's constructor, its Dispose override and the form-wide fields that the other parts
' of the partial class SIPS share. The constructor only builds the designer controls. The fields
' keep SQL command and adapter objects, names of files and sheets to import, running counters,
' page indexes and status flags, with paired "V1" fields kept apart from their plain counterparts.
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports c1.C1Excel
Imports c1.Win.C1TrueDBGrid
Imports System.ComponentModel


Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before any other code in
    ''' the form touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' Components are released only when disposing is True and the components container has
            ' been created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms

    Private dtBusquedas As New System.Data.DataTable

    Dim cmdTraspaso As New SqlClient.SqlCommand
    Dim daTraspaso As New SqlClient.SqlDataAdapter
    Dim cbTraspaso As New SqlClient.SqlCommandBuilder
    Dim traspasando As Boolean = False
    Dim traspasadosV1 As Integer = 0

    Dim cmdFiltros As New SqlClient.SqlCommand
    Dim daFiltros As New SqlClient.SqlDataAdapter

    Dim FicheroManual As String = ""
    Dim nFicherosProcesados = 0

    Dim reemplazarExistentes As Integer = 0

    Dim existe As Boolean = False
    Dim existe2 As Boolean = False

    Dim arrancando = True
    Dim bloqueado = False

    Dim ficheroImportar = ""
    Dim ficheroImportarV1 = ""
    Dim hojaImportar = ""
    Dim hojaImportarV1 = ""

    Dim cupsDesdeExcel As Boolean = False

    Dim NoEncontrados As String = ""
    Dim logListadoExportacion As String = ""
    Dim tarifa As String = ""
    Dim Duplicados As String = ""
    Dim conTotal = 0
    Dim conTotalV1 = 0
    Public todoRev As New TodoRev
    Public toddo As New Todo
    Public toddoV1 As New Todo
    Public paginaMostrada = 0
    Public paginaMostradaV1 = 0
    Public toddoConsumos As New TodoConsumos
    Public toddoConsumosV1 As New TodoConsumos
    Public cargandoTodo As Boolean = False

    Public dtcodigoEmpresaDistribuidoras As New DataTable
    Public dtcodigoEmpresaProvincias As New DataTable
    Public dtcodigoEmpresaMunicipios As New DataTable

    Public NResultados As Integer = 10000

    Public hayConsumos As Boolean = False
    Public hayConsumosV1 As Boolean = False

    Dim CP_desde As Integer = 0
    Dim CP_hasta As Integer = 0


End Class
