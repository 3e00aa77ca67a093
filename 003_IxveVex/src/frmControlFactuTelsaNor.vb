' Declares part of a Windows Forms class: the toolbar, grid, text box, picker, check box and radio
' button controls it exposes as WithEvents fields, plus private fields for the form's state.
' WithEvents lets Handles clauses elsewhere in the class bind to these controls' events. The
' fields hold data tables, a selected row index, current invoice and client strings, an error
' flag, and a SQL command, adapter and command builder trio.
Imports C1.Win.C1TrueDBGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports WinSCP
Imports System.Data.OleDb
Imports Ionic.Zip
Imports System.Net.Mail
Imports System.IO.Path
Imports ClosedXML.Excel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmControlFactuTelsaNor
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtPuertoSMTP As System.Windows.Forms.TextBox
    Friend WithEvents chkSSL As System.Windows.Forms.CheckBox
    Friend WithEvents btnLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Each bound of the date range pairs a TextBox with a DateTimePicker, so a date can be held in
    ''' two controls at once.
    ''' </summary>
    Friend WithEvents gbFechas As System.Windows.Forms.GroupBox
    Friend WithEvents txtFechaHasta As System.Windows.Forms.TextBox
    Friend WithEvents dtpFechaHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtFechaDesde As System.Windows.Forms.TextBox
    Friend WithEvents dtpFechaDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Three search buttons per side, Desde and Hasta, sit beside the single client code and name
    ''' boxes for each side.
    ''' </summary>
    Friend WithEvents btnBuscarClienteHasta3 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarClienteHasta2 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarClienteHasta1 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarClienteDesde3 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarClienteDesde2 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarClienteDesde1 As System.Windows.Forms.Button
    Friend WithEvents txtNomHastaCliente As System.Windows.Forms.TextBox
    Friend WithEvents txtNomDesdeCliente As System.Windows.Forms.TextBox
    Friend WithEvents txtHastaCliente As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtDesdeCliente As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents gridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    ''' <summary>
    ''' WinForms radio buttons sharing a parent container are mutually exclusive, so these pairs
    ''' give one choice each.
    ''' </summary>
    Friend WithEvents rbFacturaEAuto As System.Windows.Forms.RadioButton
    Friend WithEvents rbFacturaEMan As System.Windows.Forms.RadioButton
    Friend WithEvents btnFacturaE As System.Windows.Forms.ToolStripButton
    Friend WithEvents gbXML As GroupBox
    Friend WithEvents rbASCII As RadioButton
    Friend WithEvents rbUTF8 As RadioButton
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents btnExcel As ToolStripButton

#Region "Variables locales"

    Private Idioma As String
    ''' <summary>
    ''' At class level Dim declares Private fields, the same access as Idioma above.
    ''' </summary>
    Dim dtDatos As DataTable
    Dim dtAux As DataTable
    Dim FilaSeleccionada As Integer
    Dim FactuActual As String
    Dim ClienteActual As String
    Dim ErrorActual As Boolean

    ''' <summary>
    ''' A SqlCommandBuilder only generates insert, update and delete commands for the SqlDataAdapter
    ''' it is attached to.
    ''' </summary>
    Dim cmdDatosEmail As SqlCommand
    Dim dtDatosEmail As DataTable
    Dim daDatosEmail As SqlDataAdapter
    Dim cbDatosEmail As SqlCommandBuilder

    Dim dtBusqueda As DataTable

#End Region

End Class
