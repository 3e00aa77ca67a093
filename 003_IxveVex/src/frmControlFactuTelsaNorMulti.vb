' Holds the field declarations for a Windows Forms invoice-control form. It declares designer
' controls for an Indiv mail-account panel, and private state: data tables, the current selection,
' and several SQL command, adapter and command-builder sets for mail configuration. The matching
' Boolean flags sit beside those sets. Each field starts at its type's default until other code
' assigns it.
Imports System.Data.SqlClient
Imports IxveVex.Funciones
Imports Ionic.Zip  ' Ionic.Zip.dll como referencia
Imports System.IO ' Para comprobar que los ficheros existen

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmControlFactuTelsaNorMulti
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets these controls be used across the assembly and lets methods handle
    ''' their events through Handles clauses.
    ''' </summary>
    Friend WithEvents Label70 As Label
    Friend WithEvents Label65 As Label
    Friend WithEvents Label66 As Label
    Friend WithEvents Label67 As Label
    Friend WithEvents Label62 As Label
    Friend WithEvents Label63 As Label
    Friend WithEvents Label64 As Label
    Friend WithEvents Label59 As Label
    Friend WithEvents Label60 As Label
    Friend WithEvents Label61 As Label
    Friend WithEvents Label57 As Label
    Friend WithEvents Label56 As Label
    Friend WithEvents Label55 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents Label51 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents Label58 As Label
    ''' <summary>
    ''' These controls make up the Indiv mail-account panel: server, port, SSL, user, password,
    ''' display name, address, subject, signature and OK/Cancel buttons.
    ''' </summary>
    Friend WithEvents btnConfigMailIndiv As ToolStripButton
    Friend WithEvents PanelCuentaCorreoIndiv As Panel
    Friend WithEvents Panel9 As Panel
    Friend WithEvents Label77 As Label
    Friend WithEvents cbTipo As ComboBox
    Friend WithEvents chkSSLIndiv As CheckBox
    Friend WithEvents txtFirmaIndiv As RichTextBox
    Friend WithEvents txtPuertoSMTPIndiv As TextBox
    Friend WithEvents Label54 As Label
    Friend WithEvents Label68 As Label
    Friend WithEvents btnCancelMAilIndiv As Button
    Friend WithEvents txtCCOIndiv As TextBox
    Friend WithEvents btnOKMailIndiv As Button
    Friend WithEvents Label69 As Label
    Friend WithEvents txtAsuntoIndiv As TextBox
    Friend WithEvents txtSMTPIndiv As TextBox
    Friend WithEvents Label71 As Label
    Friend WithEvents Label72 As Label
    Friend WithEvents txtPasswordIndiv As TextBox
    Friend WithEvents Label73 As Label
    Friend WithEvents txtUsuarioIndiv As TextBox
    Friend WithEvents Label74 As Label
    Friend WithEvents txtNombreMostrarIndiv As TextBox
    Friend WithEvents Label75 As Label
    Friend WithEvents txtDireccionIndiv As TextBox
    Friend WithEvents Label76 As Label

    ' Esta variable la utilizamos para determinar si el idioma esta en nombre/NIF
    Private NombreNIF As Boolean
    ' catalan/Español
    Private Idioma As String
    ''' <summary>
    ''' Dim at class level declares a private field, and it stays Nothing until a table is assigned.
    ''' </summary>
    Dim dtDatos As DataTable
    ' Añadido nov 2018
    Dim dtAux As DataTable
    ''' <summary>
    ''' FilaSeleccionada defaults to 0, which is also a valid first-row index, so an unset selection
    ''' looks the same as row 0.
    ''' </summary>
    Private FilaSeleccionada As Integer
    Private FactuActual As String
    Private ClienteActual As String
    ''' <summary>
    ''' ErrorActual starts False, and the two strings above start as Nothing rather than empty.
    ''' </summary>
    Private ErrorActual As Boolean

    ' Recopilamos la información de configuración de los emails
    Dim cmdDatosEmail As SqlCommand
    ''' <summary>
    ''' SqlCommandBuilder builds the adapter's insert, update and delete commands from its select
    ''' command, and it can do this only if the select returns a key column.
    ''' </summary>
    Dim dtDatosEmail As DataTable
    Dim daDatosEmail As SqlDataAdapter
    Dim cbDatosEmail As SqlCommandBuilder

    ' 18/07/2019: Recopilamos la información de configuración de los emails datos añadidos
    Dim cmdDatosEmailB As SqlCommand
    Dim dtDatosEmailB As DataTable
    Dim daDatosEmailB As SqlDataAdapter
    Dim cbDatosEmailB As SqlCommandBuilder
    Dim cmdDatosEmailC As SqlCommand
    Dim dtDatosEmailC As DataTable
    Dim daDatosEmailC As SqlDataAdapter
    Dim cbDatosEmailC As SqlCommandBuilder
    Dim cmdDatosEmailD As SqlCommand
    Dim dtDatosEmailD As DataTable
    Dim daDatosEmailD As SqlDataAdapter
    Dim cbDatosEmailD As SqlCommandBuilder
    Dim cmdDatosEmailIndiv As SqlCommand
    Dim dtDatosEmailIndiv As DataTable
    Dim daDatosEmailIndiv As SqlDataAdapter
    Dim cbDatosEmailIndiv As SqlCommandBuilder

    ''' <summary>
    ''' Each flag pairs by letter with one of the sets above, and all of them start False.
    ''' </summary>
    Dim parametroReportB As Boolean
    Dim parametroReportC As Boolean
    Dim parametroReportD As Boolean
    Dim parametroReportIndiv As Boolean


    ' 19/05/2021 Listado facturas (para hacer busquedas)
    Dim dtBusqueda As DataTable

    ''' <summary>
    ''' AdjuntoExtra is False until something sets it.
    ''' </summary>
    Dim AdjuntoExtra As Boolean

    'Parametro para ver si hay que generar 3 modelos en los PDF y que saldran por email. 20/04/2022
    Dim parametro3modelos As Boolean


End Class
