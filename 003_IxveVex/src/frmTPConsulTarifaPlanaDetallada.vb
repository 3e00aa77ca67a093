Imports System.Data.SqlClient

''' <summary>
''' Invoice-by-invoice twin of frmTPConsulTarifaPlanaResumida (option 52): the TarifaPlanaFacturas
''' rows the summary adds up, with the same date and client filters. The screen shows the
''' rows only; it prints no report (crTPDetallada is not used here).
''' </summary>
Public Class frmTPConsulTarifaPlanaDetallada

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            gridDatos.SetDataBinding(CargarFacturas(False, TxtDesde.Text, TxtHasta.Text, txtCliente.Text), "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The company's flat-rate invoices, by client and date. Control keeps only the clients whose
    ''' plan type has kwhControl set, as frmTPConsulTarifaPlanaResumidaControl does. Each filter
    ''' applies only when given; both dates are inclusive.
    ''' </summary>
    Friend Shared Function CargarFacturas(ByVal Control As Boolean, ByVal Desde As String, ByVal Hasta As String, ByVal Cliente As String) As DataTable
        Dim sql As String = "SELECT TarifaPlanaFacturas.* FROM TarifaPlanaFacturas "
        If Control Then
            sql &= "INNER JOIN TarifaPlanaClientes ON TarifaPlanaFacturas.Empresa=TarifaPlanaClientes.Empresa AND TarifaPlanaFacturas.Cliente=TarifaPlanaClientes.Cliente " &
                   "INNER JOIN TarifaPlanaTipos ON TarifaPlanaClientes.Empresa=TarifaPlanaTipos.Empresa AND TarifaPlanaClientes.CodigoTarifaPlana=TarifaPlanaTipos.CodigoTarifaPlana " &
                   "WHERE ISNULL(TarifaPlanaTipos.kwhControl,0)<>0 AND "
        Else
            sql &= "WHERE "
        End If
        sql &= "TarifaPlanaFacturas.Empresa=@Empresa"
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        If IsDate(Desde) Then
            sql &= " AND TarifaPlanaFacturas.FechaFactura>=@FechaInicial"
            cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(Desde)
        End If
        If IsDate(Hasta) Then
            sql &= " AND TarifaPlanaFacturas.FechaFactura<=@FechaFinal"
            cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(Hasta)
        End If
        If IsNumeric(Cliente) Then
            sql &= " AND TarifaPlanaFacturas.Cliente=@CodigoCliente"
            cmd.Parameters.Add("@CodigoCliente", SqlDbType.Int).Value = CInt(Cliente)
        End If
        cmd.CommandText = sql & " ORDER BY TarifaPlanaFacturas.Cliente, TarifaPlanaFacturas.FechaFactura"
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
End Class
