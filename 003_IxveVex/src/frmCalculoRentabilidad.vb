''' <summary>
''' Runs clsCalculaIndexadoRentabilidad for one invoice: the indexed cost of the client's profiled
''' hourly consumption for the year and period (hourly prices, losses and operator fees), shown in
''' txtImporte. The class stays at 0 when it finds no data for the period. The reasons it writes in
''' logErroresExportaLiqui go to LiquidacionesPassPool\Erroneas\ as option 58 writes them, and are shown.
''' </summary>
Public Class frmCalculoRentabilidad

    Private Sub Calcular_Click(sender As Object, e As EventArgs) Handles Calcular.Click
        Try
            If Not IsNumeric(txtCliente.Text) Or Not IsNumeric(txtAño.Text) Or Not IsNumeric(txtMes.Text) Then
                MessageBox.Show("Introduzca cliente, año y periodo", "Welnerio")
                Exit Sub
            End If
            Me.Cursor = Cursors.WaitCursor
            logErroresExportaLiqui = ""
            Dim calculo As New clsCalculaIndexadoRentabilidad(CInt(txtCliente.Text), CInt(txtAño.Text), CInt(txtMes.Text), txtFactura.Text)
            calculo.CargarDatos()
            txtImporte.Text = calculo.ImporteCalculado.ToString("N2")
            If logErroresExportaLiqui.Trim() <> "" Then
                IO.Directory.CreateDirectory(AppPath(True) & "LiquidacionesPassPool\Erroneas")
                IO.File.WriteAllText(AppPath(True) & "LiquidacionesPassPool\Erroneas\Liquidacion_" & txtCliente.Text & "_" & txtFactura.Text & "_" & Format(Now, "yyyyMMdd_HHmm") & ".txt", logErroresExportaLiqui)
                MessageBox.Show(logErroresExportaLiqui, "Welnerio")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub txtCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliente.KeyPress, txtAño.KeyPress, txtMes.KeyPress
        If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub
End Class
