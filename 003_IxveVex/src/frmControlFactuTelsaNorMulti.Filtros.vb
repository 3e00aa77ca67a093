' Refreshes the displayed data through MostrarDatos whenever a sort-order or filter option is
' clicked, so the view follows the current choices; any error is shown in a message box.
Partial Public Class frmControlFactuTelsaNorMulti
    Inherits Form

    Private Sub ordenCliente_CheckedChanged(sender As Object, e As EventArgs) Handles ordenCliente.Click, ordenFechaFactura.Click, ordenFactura.Click
        On Error GoTo ErrorHandler
        MostrarDatos()
        Exit Sub
ErrorHandler:
        MessageBox.Show(Err.Description, "Contoso")
        ' Resume Next continues at Exit Sub, so a failed refresh ends the handler after the
        ' message.
        Resume Next
    End Sub

    Private Sub filtroEmail_CheckedChanged(sender As Object, e As EventArgs) Handles rbTodosTension.Click, rbBT.Click, rbAT.Click, filtroWeb.Click, filtroTodas.Click, filtroPendientes.Click, filtroEnviadas.Click, filtroEmail.Click
        On Error GoTo ErrorHandler
        MostrarDatos()
        Exit Sub
ErrorHandler:
        MessageBox.Show(Err.Description, "Contoso")
        Resume Next
    End Sub

End Class
