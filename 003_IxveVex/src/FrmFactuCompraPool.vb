' Declares the controls and private data-access state of a Windows Forms window: a toolbar with
' record-navigation and edit buttons, text boxes, date pickers, combo boxes, check boxes, radio
' buttons, two grids, and a panel with a folder browser, file list and progress bar. Partial lets
' this class be split across several declarations that compile into one type, and the
' DesignerGenerated attribute marks this declaration as maintained by the Windows Forms designer.
' The Imports line brings SqlCommand, SqlDataAdapter and SqlCommandBuilder into scope unqualified.
' Below the controls sit sets of SQL Server command, adapter and table fields, plus Boolean,
' Integer and String fields that any method of the class can share.
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmFactuCompraPool
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because each control is declared WithEvents, a method of this class can subscribe to its
    ''' events with a Handles clause; Friend access also lets other code in the same assembly reach
    ''' every control.
    ''' </summary>
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Nuevo As System.Windows.Forms.ToolStripButton
    Friend WithEvents Modificar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Eliminar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The toolbar buttons are split into groups by the separator fields, which only draw dividers
    ''' between the groups.
    ''' </summary>
    Friend WithEvents Guardar As System.Windows.Forms.ToolStripButton
    Friend WithEvents Cancelar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Text boxes hold their contents as strings, so numeric or date values typed into them must be
    ''' parsed and can fail to convert.
    ''' </summary>
    Friend WithEvents TxtProceso As System.Windows.Forms.TextBox
    Friend WithEvents TxtPerAño As System.Windows.Forms.TextBox
    Friend WithEvents TxtHasta As System.Windows.Forms.TextBox
    Friend WithEvents TxtDesde As System.Windows.Forms.TextBox
    Friend WithEvents TxtFechaFac As System.Windows.Forms.TextBox
    Friend WithEvents TxtFactura As System.Windows.Forms.TextBox
    Friend WithEvents TxtSerie As System.Windows.Forms.TextBox
    Friend WithEvents ComboTipo As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' DateTimePicker controls expose a typed DateTime through Value, unlike the text boxes above,
    ''' which hold free text.
    ''' </summary>
    Friend WithEvents DTPFechaFac As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents TxtPerMes As System.Windows.Forms.TextBox
    Friend WithEvents ComboTipoFac As System.Windows.Forms.ComboBox
    Friend WithEvents TxtRecibo As System.Windows.Forms.TextBox
    Friend WithEvents TxtNomPago As System.Windows.Forms.TextBox
    Friend WithEvents TxtCuenta1 As System.Windows.Forms.TextBox
    Friend WithEvents TxtCodPago As System.Windows.Forms.TextBox
    Friend WithEvents TxtVto As System.Windows.Forms.TextBox
    Friend WithEvents DTPVto As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnNomPago1 As System.Windows.Forms.Button
    Friend WithEvents BtnCodPago As System.Windows.Forms.Button
    Friend WithEvents BtnRecibo As System.Windows.Forms.Button
    Friend WithEvents BtnNomPago2 As System.Windows.Forms.Button
    ''' <summary>
    ''' GridConceptos and GridBuscar share this grid type, which comes from an external grid library
    ''' rather than from System.Windows.Forms.
    ''' </summary>
    Friend WithEvents GridConceptos As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TxtCodProv As System.Windows.Forms.TextBox
    Friend WithEvents TxtNomProv As System.Windows.Forms.TextBox
    Friend WithEvents BtnCodProv As System.Windows.Forms.Button
    Friend WithEvents Btn As System.Windows.Forms.Button
    Friend WithEvents BtnNomProv2 As System.Windows.Forms.Button
    Friend WithEvents BtnNumFac As System.Windows.Forms.Button
    Friend WithEvents BtnSerie As System.Windows.Forms.Button
    Friend WithEvents TxtCuenta4 As System.Windows.Forms.TextBox
    Friend WithEvents TxtCuenta3 As System.Windows.Forms.TextBox
    Friend WithEvents TxtCuenta2 As System.Windows.Forms.TextBox
    Friend WithEvents GridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    ''' <summary>
    ''' The suffixes 1, 2 and 3 form three parallel rows: txtBase, txtIVA, txtImporte,
    ''' txtImporteIVA, chkISP and chkIE each have one control per suffix.
    ''' </summary>
    Friend WithEvents txtImporteIVA3 As System.Windows.Forms.TextBox
    Friend WithEvents txtImporteIVA2 As System.Windows.Forms.TextBox
    Friend WithEvents txtImporteIVA1 As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalFactura As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtImporte3 As System.Windows.Forms.TextBox
    Friend WithEvents txtImporte2 As System.Windows.Forms.TextBox
    Friend WithEvents txtImporte1 As System.Windows.Forms.TextBox
    Friend WithEvents txtIVA3 As System.Windows.Forms.TextBox
    Friend WithEvents txtIVA2 As System.Windows.Forms.TextBox
    Friend WithEvents txtIVA1 As System.Windows.Forms.TextBox
    Friend WithEvents txtBase3 As System.Windows.Forms.TextBox
    Friend WithEvents txtBase2 As System.Windows.Forms.TextBox
    Friend WithEvents txtBase1 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Importar As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PanelImportacion As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Examinar As System.Windows.Forms.Button
    Friend WithEvents txtRuta As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    ''' <summary>
    ''' A FolderBrowserDialog returns a folder through SelectedPath, not a file, and reports
    ''' cancellation through the DialogResult that ShowDialog returns.
    ''' </summary>
    Friend WithEvents Examinador As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label16 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ProgressBar Value outside its Minimum to Maximum range throws ArgumentOutOfRangeException,
    ''' so any count shown here must be kept within the configured bounds.
    ''' </summary>
    Friend WithEvents pbrImportacion As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancelarImportacion As System.Windows.Forms.Button
    Friend WithEvents btnOkImportacion As System.Windows.Forms.Button
    Friend WithEvents lbFicherosLocales As System.Windows.Forms.ListBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents cmbProveedor As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Radio buttons that share a parent container are mutually exclusive, so checking one of these
    ''' clears any other checked radio button in the same container.
    ''' </summary>
    Friend WithEvents rbAbonos As System.Windows.Forms.RadioButton
    Friend WithEvents rbCargo As System.Windows.Forms.RadioButton
    Friend WithEvents rbFoto As System.Windows.Forms.RadioButton
    Friend WithEvents rbElectrica As System.Windows.Forms.RadioButton
    Friend WithEvents Label27 As System.Windows.Forms.Label
    ''' <summary>
    ''' Unlike the radio buttons, each check box toggles on its own, so any combination of the ISP
    ''' and IE boxes can be checked at once.
    ''' </summary>
    Friend WithEvents chkISP3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkISP2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkISP1 As System.Windows.Forms.CheckBox
    Friend WithEvents txtDcIBAN As System.Windows.Forms.TextBox
    Friend WithEvents txtPaisIBAN As System.Windows.Forms.TextBox
    Friend WithEvents chkIE3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkIE2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkIE1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtEV As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtEC As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtCuotaIE As System.Windows.Forms.TextBox
    Friend WithEvents txtPorcentajeIE As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseIE As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbAñoOMIE As System.Windows.Forms.ComboBox
    Friend WithEvents txtLiquidador As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label

    ''' <summary>
    ''' VB initializes Boolean fields to False, so both flags read False until a method of the class
    ''' assigns them.
    ''' </summary>
    Private iniciadoExaminador As Boolean
    Private Alta As Boolean

    ''' <summary>
    ''' A Dim at class level declares a Private field, and an Integer field starts at 0.
    ''' </summary>
    Dim iMover As Integer

    ''' <summary>
    ''' Each command, adapter and table group follows the ADO.NET pattern in which
    ''' SqlDataAdapter.Fill runs the adapter's SelectCommand and loads the resulting rows into the
    ''' DataTable, opening and closing the connection itself if it was closed.
    ''' </summary>
    Dim cmdMover As SqlCommand
    Dim daMover As SqlDataAdapter
    Dim dtMover As DataTable

    ''' <summary>
    ''' A SqlCommandBuilder bound to an adapter derives INSERT, UPDATE and DELETE statements from
    ''' that adapter's single-table SELECT, which lets Update write DataTable changes back; for this
    ''' to work, the SELECT must return a primary key or a unique column.
    ''' </summary>
    Dim cbdatos As SqlCommandBuilder
    Dim cmdDatos As SqlCommand
    Dim daDatos As SqlDataAdapter
    Dim dtDatos As DataTable

    ''' <summary>
    ''' Reference fields start as Nothing, so each command, adapter and table must be created before
    ''' any of its members are used, or a NullReferenceException is thrown.
    ''' </summary>
    Dim CmdAux As SqlCommand
    Dim daAux As SqlDataAdapter
    Dim dtAux As DataTable

    Dim cmdBuscar As SqlCommand
    Dim daBuscar As SqlDataAdapter
    Dim dtBuscar As DataTable

    ''' <summary>
    ''' The fields of this group, like those of the other groups, are independent of each other, so
    ''' a table filled through one adapter stays unaffected until Fill is called again on the same
    ''' adapter.
    ''' </summary>
    Dim cmdConceptos As SqlCommand
    Dim daConceptos As SqlDataAdapter
    Dim dtConceptos As DataTable

    ''' <summary>
    ''' Cmd stands alone, with no adapter or table declared beside it.
    ''' </summary>
    Dim Cmd As SqlCommand

    ''' <summary>
    ''' Both strings start as Nothing; VB's &amp; operator treats Nothing as an empty string when
    ''' concatenating, but calling a member such as Length on an unassigned field throws
    ''' NullReferenceException.
    ''' </summary>
    Dim SqlAux As String

    Dim TablaConceptos As String

End Class
