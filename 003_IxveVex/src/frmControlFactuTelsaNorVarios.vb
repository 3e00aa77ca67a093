' Designer half of a partial Windows Forms form: it declares the controls of a panel for one mail
' account's settings (SMTP host and port, SSL, user, password, display name, address, subject,
' BCC, signature, OK and Cancel) and the private state the form's methods share, which is five
' parallel groups of SQL command, adapter, command builder and DataTable, plus Boolean report
' flags.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmControlFactuTelsaNorVarios
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to these controls' events with Handles clauses,
    ''' and each field stays Nothing until a control is assigned to it.
    ''' </summary>
    Friend WithEvents PanelCuentaCorreoIndiv As Panel
    Friend WithEvents Panel9 As Panel
    Friend WithEvents Label77 As Label
    Friend WithEvents cbTipo As ComboBox
    Friend WithEvents chkSSLIndiv As CheckBox
    Friend WithEvents txtFirmaIndiv As RichTextBox
    Friend WithEvents txtPuertoSMTPIndiv As TextBox
    Friend WithEvents Label68 As Label
    Friend WithEvents Label69 As Label
    Friend WithEvents btnCancelMAilIndiv As Button
    Friend WithEvents txtCCOIndiv As TextBox
    Friend WithEvents btnOKMailIndiv As Button
    Friend WithEvents Label71 As Label
    Friend WithEvents txtAsuntoIndiv As TextBox
    Friend WithEvents txtSMTPIndiv As TextBox
    Friend WithEvents Label72 As Label
    Friend WithEvents Label73 As Label
    Friend WithEvents txtPasswordIndiv As TextBox
    Friend WithEvents Label74 As Label
    Friend WithEvents txtUsuarioIndiv As TextBox
    Friend WithEvents Label75 As Label
    Friend WithEvents txtNombreMostrarIndiv As TextBox
    Friend WithEvents Label76 As Label
    Friend WithEvents txtDireccionIndiv As TextBox
    Friend WithEvents Label78 As Label

    Private Idioma As String
    Private dtAux As DataTable
    Private FilaSeleccionada As Integer
    Private FactuActual As String
    Private ClienteActual As String
    Private ErrorActual As Boolean
    ''' <summary>
    ''' In each group, the SqlCommandBuilder generates insert, update and delete commands for its
    ''' adapter from the select command, so edits to the DataTable can be written back with the
    ''' adapter's Update; this needs the query to return a key column.
    ''' </summary>
    Private cmdDatosEmail As SqlClient.SqlCommand
    Private dtDatosEmail As DataTable
    Private daDatosEmail As SqlClient.SqlDataAdapter
    Private cbDatosEmail As SqlClient.SqlCommandBuilder

    Private cmdDatosEmailB As SqlClient.SqlCommand
    Private dtDatosEmailB As DataTable
    Private daDatosEmailB As SqlClient.SqlDataAdapter
    Private cbDatosEmailB As SqlClient.SqlCommandBuilder

    Private cmdDatosEmailC As SqlClient.SqlCommand
    Private dtDatosEmailC As DataTable
    Private daDatosEmailC As SqlClient.SqlDataAdapter
    Private cbDatosEmailC As SqlClient.SqlCommandBuilder

    Private cmdDatosEmailMas As SqlClient.SqlCommand
    Private dtDatosEmailMas As DataTable
    Private daDatosEmailMas As SqlClient.SqlDataAdapter
    Private cbDatosEmailMas As SqlClient.SqlCommandBuilder

    Private cmdDatosEmailIndiv As SqlClient.SqlCommand
    Private dtDatosEmailIndiv As DataTable
    Private daDatosEmailIndiv As SqlClient.SqlDataAdapter
    Private cbDatosEmailIndiv As SqlClient.SqlCommandBuilder

    ''' <summary>
    ''' This group has no command builder field, unlike the five groups above.
    ''' </summary>
    Private cmddatos As SqlClient.SqlCommand
    Private dtdatos As DataTable
    Private dadatos As SqlClient.SqlDataAdapter
    Private dtBusqueda As DataTable
    ''' <summary>
    ''' These flags use the same suffixes as the data groups, and as Boolean fields they start
    ''' False.
    ''' </summary>
    Private parametroReportB As Boolean
    Private parametroReportC As Boolean
    Private parametroReportMas As Boolean
    Private parametroReportIndiv As Boolean
    Private parametro3modelos As Boolean
End Class
