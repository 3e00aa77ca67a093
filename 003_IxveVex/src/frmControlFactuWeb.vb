' Declares the fields of a Windows Forms form that the designer marks as generated: its controls
' and the state its code shares. The controls include a colour legend panel made of labels, a
' filter radio button, and a panel of inputs for a mail account whose names end in Indiv. The
' state fields hold data tables, current row and record values, and SQL command, adapter and
' builder sets for several mail-data variants, each with matching flags. All of them are members
' of one class, so any part of that class can read or change them.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Security.Cryptography.X509Certificates
Imports WinSCP
Imports System.Runtime.InteropServices
Imports Ionic.Zip
Imports System.Net.Mail
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports Newtonsoft
Imports ClosedXML
Imports ClosedXML.Excel
Imports SybeVio
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets handlers anywhere in this class attach through Handles clauses, and
    ''' assigning a new control to one of these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents FiltroError As System.Windows.Forms.RadioButton
    Friend WithEvents PanelInfoColores As System.Windows.Forms.Panel
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents btnConfigMailIndiv As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' These inputs cover SMTP server, port, SSL, user, password, display name, address, subject, a
    ''' copy field and a rich-text signature, with OK and cancel buttons, and they share the Indiv
    ''' suffix of the dtDatosEmailIndiv group below.
    ''' </summary>
    Friend WithEvents PanelCuentaCorreoIndiv As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents chkSSLIndiv As System.Windows.Forms.CheckBox
    Friend WithEvents txtFirmaIndiv As System.Windows.Forms.RichTextBox
    Friend WithEvents txtPuertoSMTPIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents btnCancelMAilIndiv As System.Windows.Forms.Button
    Friend WithEvents txtCCOIndiv As System.Windows.Forms.TextBox
    Friend WithEvents btnOKMailIndiv As System.Windows.Forms.Button
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents txtAsuntoIndiv As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTPIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents txtPasswordIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents txtUsuarioIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents txtNombreMostrarIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents txtDireccionIndiv As System.Windows.Forms.TextBox
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents cbTipo As System.Windows.Forms.ComboBox
    Friend WithEvents Label77 As System.Windows.Forms.Label

    ''' <summary>
    ''' Dim at class level makes a field Private, so a Boolean starts as False and a String as
    ''' Nothing until code assigns it.
    ''' </summary>
    Dim NombreNIF As Boolean
    Dim Idioma As String

    '-----------------BUSQUEDA-----------
    Dim dtDatos As DataTable
    Dim dtAux As DataTable

    ''' <summary>
    ''' An Integer field starts at 0, which is also a valid row index, so a value of zero alone does
    ''' not show that no row is selected.
    ''' </summary>
    Dim FilaSeleccionada As Integer
    Dim FactuActual As String
    Dim ClienteActual As String
    Dim ErrorActual As Boolean

    'DATOS EMPRESA PARA ENVIO EMAIL -------

    'Variables para recoger los parametros de la empresa
    Dim cmdDatosEmail As SqlClient.SqlCommand
    ''' <summary>
    ''' In each set, the command builder derives insert, update and delete commands from the
    ''' adapter's select command, so edits to the table can be written back with the adapter's
    ''' Update; this needs a select that returns a primary key or unique column.
    ''' </summary>
    Dim dtDatosEmail As DataTable
    Dim daDatosEmail As SqlClient.SqlDataAdapter
    Dim cbDatosEmail As SqlClient.SqlCommandBuilder

    ''' <summary>
    ''' The B, C, Mas and Indiv sets repeat the same four-part shape as separate fields, so each can
    ''' hold its own query and table without overwriting another set.
    ''' </summary>
    Dim cmdDatosEmailB As SqlClient.SqlCommand
    Dim dtDatosEmailB As DataTable
    Dim daDatosEmailB As SqlClient.SqlDataAdapter
    Dim cbDatosEmailB As SqlClient.SqlCommandBuilder

    'Variables para EnvioEmailC
    Dim cmdDatosEmailC As SqlClient.SqlCommand
    Dim dtDatosEmailC As DataTable
    Dim daDatosEmailC As SqlClient.SqlDataAdapter
    Dim cbDatosEmailC As SqlClient.SqlCommandBuilder

    'Variables para EnvioEmailMas
    Dim cmdDatosEmailMas As SqlClient.SqlCommand
    Dim dtDatosEmailMas As DataTable
    Dim daDatosEmailMas As SqlClient.SqlDataAdapter
    Dim cbDatosEmailMas As SqlClient.SqlCommandBuilder

    'Variables para EnvioEmailIndiv
    Dim cmdDatosEmailIndiv As SqlClient.SqlCommand
    Dim dtDatosEmailIndiv As DataTable
    Dim daDatosEmailIndiv As SqlClient.SqlDataAdapter
    Dim cbDatosEmailIndiv As SqlClient.SqlCommandBuilder

    ''' <summary>
    ''' There is one flag for each set suffix above, and each starts False until set.
    ''' </summary>
    Dim parametroReportB As Boolean
    Dim parametroReportC As Boolean
    Dim parametroReportMas As Boolean
    Dim parametroReportIndiv As Boolean

    Dim dtBusqueda As DataTable

    ''' <summary>
    ''' Both flags start False.
    ''' </summary>
    Dim AdjuntoExtra As Boolean
    Dim parametro3modelos As Boolean
End Class
