Imports System.Data.SqlClient

''' <summary>
''' Query by invoice date of the MEFF invoices that FrmFactuCompraPool imports into
''' PoolComprasFacturasDatos. The MEFF supplier code is MEFFPROVEEDOR in PoolRelacionCuentas
''' (option 24).
''' </summary>
Public Class frmConsulFactuMeffFecha

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            gridDatos.SetDataBinding(CargarFacturasProveedor("MEFFPROVEEDOR", TxtDesde.Text, TxtHasta.Text), "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Invoices of the supplier that the named PoolRelacionCuentas column gives, between the dates
    ''' when given (both inclusive), by invoice date.
    ''' </summary>
    Friend Shared Function CargarFacturasProveedor(ByVal CampoProveedor As String, ByVal Desde As String, ByVal Hasta As String) As DataTable
        Dim sql As String = "SELECT D.Proveedor, TablaProveedores.[pro-raz], D.Serie, D.NumeroFactura, D.FechaFactura, D.DesdeFecha, D.HastaFecha, " &
                            "D.EnergiaComprada, D.SumaImportes, D.TotalFactura, D.ImportePagar, D.Vencimiento, D.TipoFactura, D.PeriodoAño, D.PeriodoMes " &
                            "FROM PoolComprasFacturasDatos D INNER JOIN PoolRelacionCuentas R ON D.Empresa=R.Empresa AND D.Proveedor=R." & CampoProveedor & " " &
                            "LEFT JOIN TablaProveedores ON D.Empresa=TablaProveedores.[pro-emp] AND D.Proveedor=TablaProveedores.[pro-cod] " &
                            "WHERE D.Empresa=@Empresa"
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        If IsDate(Desde) Then
            sql &= " AND D.FechaFactura>=@Fecha1"
            cmd.Parameters.Add("@Fecha1", SqlDbType.DateTime).Value = CDate(Desde)
        End If
        If IsDate(Hasta) Then
            sql &= " AND D.FechaFactura<=@Fecha2"
            cmd.Parameters.Add("@Fecha2", SqlDbType.DateTime).Value = CDate(Hasta)
        End If
        cmd.CommandText = sql & " ORDER BY D.FechaFactura, D.Serie, D.NumeroFactura"
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
End Class
