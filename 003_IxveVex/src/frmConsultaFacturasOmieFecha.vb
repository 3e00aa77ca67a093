''' <summary>
''' Query by invoice date of the OMIE invoices that FrmFactuCompraPool imports into
''' PoolComprasFacturasDatos. The OMIE supplier code is OMIEPROVEEDOR in PoolRelacionCuentas
''' (option 24); the query is frmConsulFactuMeffFecha's.
''' </summary>
Public Class frmConsultaFacturasOmieFecha

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            gridDatos.SetDataBinding(frmConsulFactuMeffFecha.CargarFacturasProveedor("OMIEPROVEEDOR", TxtDesde.Text, TxtHasta.Text), "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
End Class
