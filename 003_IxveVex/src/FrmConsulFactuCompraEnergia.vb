' Declares the controls and private fields for one Windows Forms form, with a Dispose override
' that releases the designer's component container before the base form cleans up. The controls
' include a ToolStrip with buttons and separators, text boxes, buttons, date pickers, radio
' buttons, a tab control, panels, a progress bar and several C1TrueDBGrid grids. None of them are
' created or wired here. Data-access fields come in sets of SqlCommand, SqlDataAdapter and
' DataTable that share a suffix, and dvGen adds a DataView to the Gen set. Date, integer and color
' fields hold state that other members of the class can share.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmConsulFactuCompraEnergia
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs if releasing the components
        ' throws, so the form's own resources are not left behind.
        Try
            ' Components are released only when disposing is True, meaning an explicit Dispose
            ' call. On the finalizer path, other managed objects must not be touched. The Nothing
            ' check covers a form whose designer never created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form Dispose releases the window handle and the child controls the form
            ' owns.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets the class attach handlers with Handles clauses. Assigning a new object to
    ''' one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents Primero As System.Windows.Forms.ToolStripButton
    Friend WithEvents Anterior As System.Windows.Forms.ToolStripButton
    Friend WithEvents Siguiente As System.Windows.Forms.ToolStripButton
    Friend WithEvents Ultimo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Salir As System.Windows.Forms.ToolStripButton
    Friend WithEvents Imprimir As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnNomProv2 As System.Windows.Forms.Button
    Friend WithEvents BtnNomProv1 As System.Windows.Forms.Button
    Friend WithEvents BtnCodProv As System.Windows.Forms.Button
    Friend WithEvents TxtNomProv As System.Windows.Forms.TextBox
    Friend WithEvents TxtCodProv As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtHasta As System.Windows.Forms.TextBox
    Friend WithEvents TxtDesde As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DTPDesde As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPHasta As System.Windows.Forms.DateTimePicker
    Friend WithEvents Tab1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents RBFecha As System.Windows.Forms.RadioButton
    Friend WithEvents RBFactura As System.Windows.Forms.RadioButton
    Friend WithEvents RBProveedor As System.Windows.Forms.RadioButton
    Friend WithEvents ComboTipo As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' C1TrueDBGrid comes from the imported C1.Win library. Six grid fields in this file use it.
    ''' </summary>
    Friend WithEvents GridBuscar As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents GridLineas As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents TxtSuma2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtSuma1 As System.Windows.Forms.TextBox
    Friend WithEvents lblTitulo As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnTraspaso As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PanelTraspaso As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtCodPago As System.Windows.Forms.TextBox
    Friend WithEvents txtNomPago As System.Windows.Forms.TextBox
    Friend WithEvents btnBuscarTipoPago1 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarTipoPago2 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarTipoPago3 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCodDoc As System.Windows.Forms.TextBox
    Friend WithEvents txtNomDoc As System.Windows.Forms.TextBox
    Friend WithEvents btnBuscarTipoDoc1 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarTipoDoc2 As System.Windows.Forms.Button
    Friend WithEvents btnBuscarTipoDoc3 As System.Windows.Forms.Button
    Friend WithEvents btnCancelarTraspaso As System.Windows.Forms.Button
    Friend WithEvents btnOkTraspaso As System.Windows.Forms.Button
    Friend WithEvents PanelInformacion As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LabelProgreso As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Pb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents gridBuscarExpor As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents gridGen As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents txtSumaTotales As System.Windows.Forms.TextBox
    Friend WithEvents GridGen1 As C1.Win.C1TrueDBGrid.C1TrueDBGrid
    Friend WithEvents txtTotalFactura As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalIVA As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseExenta As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseISP As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseIVA As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalIMP As System.Windows.Forms.TextBox
    Friend WithEvents txtIvaIMP As System.Windows.Forms.TextBox
    Friend WithEvents txtBaseIMP As System.Windows.Forms.TextBox
    Friend WithEvents ExcelExportacion As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' ChkVentasPagos is the last designer control. The fields below it are plain private state,
    ''' not controls.
    ''' </summary>
    Friend WithEvents ChkVentasPagos As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Each set of command, adapter and table has its own suffix (Gen, IVA, Tur, Lineas, Buscar,
    ''' Aux). Keeping them separate lets one query refill its table without disturbing another set's
    ''' results.
    ''' </summary>
    Private cmdGen As SqlCommand
    Private daGen As SqlDataAdapter
    Private dtGen As DataTable
    ''' <summary>
    ''' A DataView gives a sorted or filtered view over a DataTable without changing the table's
    ''' rows. It is the only view declared here.
    ''' </summary>
    Private dvGen As DataView

    Private cmdIVA As SqlCommand
    Private daIVA As SqlDataAdapter
    Private dtIVA As DataTable

    Private cmdTur As SqlCommand
    Private daTur As SqlDataAdapter
    Private dtTur As DataTable

    Private cmdLineas As SqlCommand
    Private daLineas As SqlDataAdapter
    Private dtLineas As DataTable

    Private cmdBuscar As SqlCommand
    Private daBuscar As SqlDataAdapter
    Private dtBuscar As DataTable

    Private cmdAux As SqlCommand
    Private daAux As SqlDataAdapter
    Private dtAux As DataTable

    ''' <summary>
    ''' Until assigned, Date fields hold Date.MinValue (1 January 0001) and the Integer fields Tipo
    ''' and Proveedor hold 0. Code that reads them first should treat those values as unset.
    ''' </summary>
    Private Desde As Date
    Private Hasta As Date
    Private Tipo As Integer
    Private Proveedor As Integer

    ''' <summary>
    ''' Color is a structure, so both fields start as Color.Empty. Painting with them before
    ''' assignment uses that empty color.
    ''' </summary>
    Private ColorPar As System.Drawing.Color
    Private ColorImpar As System.Drawing.Color

End Class
