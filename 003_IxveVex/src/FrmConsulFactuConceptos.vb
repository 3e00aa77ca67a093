Imports System.Data.SqlClient

''' <summary>
''' Query of the pool purchase invoice lines by concept: PoolComprasFacturasLineas joined to its
''' invoice (PoolComprasFacturasDatos) and its concept (PoolCompraEnergiaConceptos), with the joins
''' FrmConsulFactuCompraEnergia uses. Dates filter the invoice date; a blank concept means all.
''' </summary>
Public Class FrmConsulFactuConceptos

    Private Sub FrmConsulFactuConceptos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Loads the current company's concepts, sorted by Orden and then by code, as the items
            ' of the concept filter combo.
            Dim cmd As New SqlCommand("SELECT Concepto, Descripcion FROM PoolCompraEnergiaConceptos WHERE Empresa=@Empresa ORDER BY Orden, Concepto", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim dt As New DataTable
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            ' The blank first row stands for every concept.
            Dim fila As DataRow = dt.NewRow
            fila("Concepto") = ""
            fila("Descripcion") = ""
            ' Because the blank row is inserted at position 0, it is the first item in the combo
            ' once the table is bound.
            dt.Rows.InsertAt(fila, 0)
            cmbConcepto.DataSource = dt
            cmbConcepto.DisplayMember = "Descripcion"
            cmbConcepto.ValueMember = "Concepto"
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            ' The inner join drops any line that has no invoice header, since the date filter
            ' needs FechaFactura. The left join keeps lines whose concept has no row in
            ' PoolCompraEnergiaConceptos, and those lines show a null Descripcion.
            Dim sql As String = "SELECT L.Concepto, C.Descripcion, L.Proveedor, L.Serie, L.NumeroFactura, D.FechaFactura, L.Linea, L.EnergiaMwh, L.Precio, L.Importe " &
                                "FROM PoolComprasFacturasLineas L INNER JOIN PoolComprasFacturasDatos D ON L.Empresa=D.Empresa AND L.Proveedor=D.Proveedor " &
                                "AND L.Serie=D.Serie AND L.NumeroFactura=D.NumeroFactura " &
                                "LEFT JOIN PoolCompraEnergiaConceptos C ON L.Empresa=C.Empresa AND L.Concepto=C.Concepto WHERE L.Empresa=@Empresa"
            ' The command starts with empty text so that parameters can be added as each optional
            ' condition is appended. Its text is set only once the whole query has been built.
            Dim cmd As New SqlCommand("", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' Each date bound is optional and inclusive. Text that is not a valid date leaves that
            ' side of the range open.
            If IsDate(TxtDesde.Text) Then
                sql &= " AND D.FechaFactura>=@Fecha1"
                cmd.Parameters.Add("@Fecha1", SqlDbType.DateTime).Value = CDate(TxtDesde.Text)
            End If
            If IsDate(TxtHasta.Text) Then
                sql &= " AND D.FechaFactura<=@Fecha2"
                cmd.Parameters.Add("@Fecha2", SqlDbType.DateTime).Value = CDate(TxtHasta.Text)
            End If
            ' SelectedValue is Nothing when nothing is selected. The blank first row gives ""
            ' here, so neither case adds a concept filter.
            If cmbConcepto.SelectedValue IsNot Nothing AndAlso cmbConcepto.SelectedValue.ToString <> "" Then
                sql &= " AND L.Concepto=@Concepto"
                cmd.Parameters.Add("@Concepto", SqlDbType.NVarChar).Value = cmbConcepto.SelectedValue.ToString
            End If
            ' In SQL Server, nulls sort first in ascending order, so lines whose concept is
            ' missing from the concept table are listed before the others.
            cmd.CommandText = sql & " ORDER BY C.Orden, L.Concepto, D.FechaFactura, L.NumeroFactura, L.Linea"
            Dim dt As New DataTable
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            gridDatos.SetDataBinding(dt, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
End Class
