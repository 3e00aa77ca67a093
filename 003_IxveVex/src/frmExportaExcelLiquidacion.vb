Imports System.IO

''' <summary>
''' Interactive twin of option 58 (worker bgExportaLiqui): the settlement costs of a client for a
''' year and period, from Liquidaciones.CargarCostesDataSet, saved with ExcelDataSet into
''' LiquidacionesPassPool\ under the name option 58 gives, and opened. A close code (Cierre) makes
''' the settlement read the historic prices, as option 58's fifth field does.
''' </summary>
Public Class frmExportaExcelLiquidacion

    Private Sub Exportar_Click(sender As Object, e As EventArgs) Handles Exportar.Click
        Try
            If Not IsNumeric(txtCliente.Text) Or Not IsNumeric(txtAño.Text) Or Not IsNumeric(txtMes.Text) Then
                MessageBox.Show("Introduzca cliente, año y periodo", "Welnerio")
                Exit Sub
            End If
            ' The same module fields option 58 fills from its command line.
            cliente = txtCliente.Text
            año = txtAño.Text
            mes = txtMes.Text
            FacturaLiqui = txtFactura.Text
            CierreLiqui = txtCierre.Text
            Me.Cursor = Cursors.WaitCursor
            Dim dsTablas As DataSet = Liquidaciones.CargarCostesDataSet(CInt(cliente), CInt(año), CInt(mes))
            Me.Cursor = Cursors.Default
            If dsTablas Is Nothing OrElse dsTablas.Tables.Count = 0 Then
                MessageBox.Show("No hay datos de liquidación para exportar", "Welnerio")
                Exit Sub
            End If
            Directory.CreateDirectory(AppPath(True) & "LiquidacionesPassPool\")
            Dim archivoSalida As String = AppPath(True) & "LiquidacionesPassPool\" &
                                          "Liquidacion_" & cliente & "_" & FacturaLiqui & "_" &
                                          Format(Now, "yyyyMMdd_HHmm") & "_" & CierreLiqui & ".xlsx"
            ExcelDataSet(dsTablas, archivoSalida, True)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub txtCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliente.KeyPress, txtAño.KeyPress, txtMes.KeyPress, txtFactura.KeyPress
        If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub
End Class
