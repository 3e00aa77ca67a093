' Holds form-level state for a Windows Forms form: designer controls for a panel of per-account
' mail settings (server, port, SSL, credentials, display name, address, subject, blind copy,
' signature), plus data-access and report-option fields. Five groups each pair a SqlCommand,
' DataTable, SqlDataAdapter and SqlCommandBuilder. Once a builder is tied to its adapter, a table
' the adapter filled can be written back through commands the builder derives from the select
' command. No logic is declared here, only fields.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.IO.File
Imports C1.Win.C1TrueDBGrid
Imports ClosedXML
Imports ClosedXML.Excel
Imports System.Xml.XPath
Imports System.Drawing.Imaging
Imports Newtonsoft.Json
Imports System.Security

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmControlFactuWebVarios
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods handle these controls' events through Handles clauses, and Friend
    ''' makes each control reachable from anywhere in the same assembly.
    ''' </summary>
    Friend WithEvents PanelCuentaCorreoIndiv As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents cbTipo As System.Windows.Forms.ComboBox
    Friend WithEvents chkSSLIndiv As System.Windows.Forms.CheckBox
    Friend WithEvents txtFirmaIndiv As System.Windows.Forms.RichTextBox
    Friend WithEvents txtPuertoSMTPIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents btnCancelMAilIndiv As System.Windows.Forms.Button
    Friend WithEvents txtCCOIndiv As System.Windows.Forms.TextBox
    Friend WithEvents btnOKMailIndiv As System.Windows.Forms.Button
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents txtAsuntoIndiv As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTPIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents txtPasswordIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents txtUsuarioIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents txtNombreMostrarIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents txtDireccionIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label78 As System.Windows.Forms.Label

#Region "Declaraciones Variables"
    ''' <summary>
    ''' Reference fields such as this string start as Nothing until assigned.
    ''' </summary>
    Dim Idioma As String

    Dim dtAux As DataTable
    Dim FilaSeleccionada As Integer
    Dim FactuActual As String
    Dim ClienteActual As String
    Dim ErrorActual As Boolean

    ''' <summary>
    ''' The builder derives insert, update and delete commands from the adapter's select command, so
    ''' that query must return a primary key or unique column for updates and deletes to be
    ''' generated.
    ''' </summary>
    Dim cmdDatosEmail As SqlCommand
    Dim dtDatosEmail As DataTable
    Dim daDatosEmail As SqlDataAdapter
    Dim cbDatosEmail As SqlCommandBuilder

    Dim cmdDatosEmailB As SqlCommand
    Dim dtDatosEmailB As DataTable
    Dim daDatosEmailB As SqlDataAdapter
    Dim cbDatosEmailB As SqlCommandBuilder

    Dim cmdDatosEmailC As SqlCommand
    Dim dtDatosEmailC As DataTable
    Dim daDatosEmailC As SqlDataAdapter
    Dim cbDatosEmailC As SqlCommandBuilder

    Dim cmdDatosEmailMas As SqlCommand
    Dim dtDatosEmailMas As DataTable
    Dim daDatosEmailMas As SqlDataAdapter
    Dim cbDatosEmailMas As SqlCommandBuilder

    Dim cmdDatosEmailIndiv As SqlCommand
    Dim dtDatosEmailIndiv As DataTable
    Dim daDatosEmailIndiv As SqlDataAdapter
    Dim cbDatosEmailIndiv As SqlCommandBuilder

    ''' <summary>
    ''' This group has no SqlCommandBuilder, so it gets no generated insert, update or delete
    ''' commands.
    ''' </summary>
    Dim cmddatos As SqlCommand
    Dim dtdatos As DataTable
    Dim dadatos As SqlDataAdapter

    Dim dtBusqueda As DataTable

    ''' <summary>
    ''' These Boolean flags start as False until code sets them.
    ''' </summary>
    Private parametroReportB As Boolean
    Private parametroReportC As Boolean
    Private parametroReportMas As Boolean
    Private parametroReportIndiv As Boolean
    Private parametro3modelos As Boolean
#End Region

End Class
