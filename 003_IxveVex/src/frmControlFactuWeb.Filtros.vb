' Refreshes the displayed data through MostrarDatos whenever an ordering or filter control is
' clicked, and shows any error in a message box.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb
Imports ClosedXML.Excel
Imports MySql.Data.MySqlClient
Imports WinSCP
Imports System.Security.Cryptography


Partial Public Class frmControlFactuWeb
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles Click for the three ordering controls without looking at the sender, so each one
    ''' triggers the same refresh.
    ''' </summary>
    Private Sub ordenCliente_CheckedChanged(sender As Object, e As EventArgs) Handles ordenFactura.Click, ordenFechaFactura.Click, ordenCliente.Click
        On Error GoTo ErrorHandler
        MostrarDatos()
        Exit Sub
ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        ' Resuming after the failed MostrarDatos call lands on Exit Sub, so the handler ends once
        ' the message is shown.
        Resume Next
    End Sub

    ''' <summary>
    ''' Handles Click for the send-status, channel and tension filter controls, with the same
    ''' refresh and error handling as the ordering handler.
    ''' </summary>
    Private Sub filtroEmail_CheckedChanged(sender As Object, e As EventArgs) Handles filtroEnviadas.Click, filtroPendientes.Click, filtroTodas.Click, filtroWeb.Click, filtroEmail.Click, rbBT.Click, rbAT.Click, rbTodosTension.Click
        On Error GoTo ErrorHandler
        MostrarDatos()
        Exit Sub

ErrorHandler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class
