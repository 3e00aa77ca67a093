''' <summary>
''' Invoice-by-invoice twin of frmTPConsulTarifaPlanaResumidaControl (option 93): the flat-rate
''' invoices of the clients whose plan type has kwhControl set. The screen shows the
''' rows only; it prints no report (crTPDetalladaControl is not used here).
''' </summary>
Public Class frmTPConsulTarifaPlanaDetalladaControl

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            gridDatos.SetDataBinding(frmTPConsulTarifaPlanaDetallada.CargarFacturas(True, TxtDesde.Text, TxtHasta.Text, txtCliente.Text), "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
End Class
