' Declares a Windows Forms form with a CSV panel, filter check boxes, radio buttons and summary
' text boxes, plus SQL Server commands, data adapters and data tables kept as fields so query
' state lasts for the form's lifetime. The constructor builds the controls, and disposal releases
' the component container before the base form cleans up.
Imports System.Data.SqlClient
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these controls.
    ''' </summary>
    Friend WithEvents PanelCsv As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ChkReducido05Csv As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TbTodos As System.Windows.Forms.RadioButton
    Friend WithEvents RbEx As System.Windows.Forms.RadioButton
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtSumaImporteRD2021Min As System.Windows.Forms.TextBox
    Friend WithEvents ChkMinimo As System.Windows.Forms.CheckBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TxtSumakWhMin5 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TxtSumakWhMin1 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtSumaImporteRD2021Min1 As System.Windows.Forms.TextBox
    Friend WithEvents ChkExcluir As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' In Visual Basic, Date and DateTime are the same type, so both fields hold System.DateTime.
    ''' </summary>
    Dim Fecha1 As DateTime
    Dim Fecha2 As Date
    Dim cmd As SqlCommand
    Dim cmdResumen As SqlCommand
    Dim dtBuscar As DataTable
    Dim da As SqlDataAdapter
    Dim daResumen As SqlDataAdapter
    Dim dtDatos As DataTable
    Dim dtDatosResumen As DataTable
    Dim FilaSeleccionada As Integer
    Dim sql As String
    Dim CodCom As Integer
    Dim limpieza As Boolean = False

    ''' <summary>
    ''' Control fields stay Nothing until InitializeComponent runs, so it must come first.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' AndAlso skips the call when components is Nothing, and disposing is False during
            ' finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, the base Dispose still runs if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
