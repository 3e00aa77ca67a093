Imports System.Data.Sql
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports C1.C1Excel
Imports System.Math
Partial Public Class frmGenerarD1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    'VARIABLES DATASET PARA USAR EN MAS DE UNA FUNCION
    Dim dtRutaLec As New DataTable
    Dim dtRutaLec2 As New DataTable
    Dim dtCT As New DataTable
    Dim dtCT2 As New DataTable
    Dim dtCli As New DataTable
    Dim dtCliDesde As New DataTable
    Dim dtCliHasta As New DataTable
    Dim dtDatos As New DataTable
    Dim dtImport As New DataTable
    Dim dtWord As New DataTable
    Dim dtPeriodosCUPS As New DataTable
    Dim dtLecturas As New DataTable
    Dim dtFilasLecturas As New DataTable
    Dim dtInventario As New DataTable

    'control de que el evento cellenter (esta pensado para el click sobre la celda) no funcione cuando modificamos el datagrid por programacion
    Dim navegarPor As Integer = 0

    'string para query
    Dim sSql As String = ""
    ''' <summary>
    ''' Query objects are kept as fields so one instance serves every search in the form.
    ''' </summary>
    Dim cmdBuscar As New SqlCommand
    Dim daBuscar As New SqlDataAdapter
    Dim daLecturas As New SqlDataAdapter
    Dim cbLecturas As New SqlCommandBuilder


    'listados exportar
    Dim porCUPS As Boolean = False  'variable azul marino que se activa con el check, para saber si se grabar por cups
    Dim ini As Boolean = False
    ''' <summary>
    ''' The spreadsheet application starts as soon as the form is constructed, before any export
    ''' runs, and this one instance is shared by the form's other parts.
    ''' </summary>
    Dim objExcel As New Microsoft.Office.Interop.Excel.Application

    Dim nombreExcel As String = ""  'se usa para mandar el nombre del libro en la importacion de excels de iberdrola
    Dim nombreHoja As String = ""   ' se usa para mandar a que hoja iremos en la importacion de excels de iberdrola

    Dim filtropotencia As String = ""   'variable para montar la sql segun los filtros de potencia

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form release its own resources even if disposing the designer
        ' components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
