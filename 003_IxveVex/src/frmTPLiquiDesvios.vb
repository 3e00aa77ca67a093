Imports System.Data.SqlClient

''' <summary>
''' Settles the flat-rate deviations of a client over a date range. It lists the client's BI and
''' RE invoices of TarifaPlanaFacturas not yet settled, with the deviations of
''' frmTPConsulTarifaPlanaResumida (option 52), and Liquidar writes one TarifaPlanaLiquidaciones
''' row per invoice, the rows options 54, 55 and 56 read. The settling invoice or receipt is not
''' in the code, so its number and date are typed.
''' </summary>
Public Class frmTPLiquiDesvios

    ''' <summary>
    ''' Holds the rows last shown by Visualizar_Click. Liquidar_Click does not read it: it queries
    ''' again, so what it settles follows the filters at that moment, not the grid.
    ''' </summary>
    Dim dtDatos As DataTable

    ''' <summary>
    ''' True in frmTPLiquiDesviosControl (option 94), which keeps only the clients whose plan type
    ''' has kwhControl set, as frmTPConsulTarifaPlanaResumidaControl does.
    ''' </summary>
    Protected Overridable ReadOnly Property SoloControl As Boolean
        Get
            ' False leaves out the two joins in CargarDesvios, so every client of the company is
            ' listed; frmTPLiquiDesviosControl returns True.
            Return False
        End Get
    End Property

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            dtDatos = CargarDesvios(TxtDesde.Text, TxtHasta.Text, txtCliente.Text)
            ' The totals are built in Double over the computed columns. CargarDesvios always fills
            ' these columns with a number, so a row with null amounts adds 0 here rather than
            ' failing.
            Dim DesvioTP As Double = 0
            Dim DesvioRec As Double = 0
            For Each row As DataRow In dtDatos.Rows
                DesvioTP += row("DesvioTP")
                DesvioRec += row("DesvioRecibo")
            Next
            ' A zero total leaves the box empty instead of showing 0,00. Rows with DesvioTP 12.5
            ' and -12.5 look the same as no rows at all; 12.5 and -2.5 show 10 in the culture's
            ' "N" format.
            txtSumaDesvioTP.Text = IIf(DesvioTP <> 0, DesvioTP.ToString("N"), "")
            txtSumaRDesvio.Text = IIf(DesvioRec <> 0, DesvioRec.ToString("N"), "")
            ' Binding comes after the totals, so an exception in the query leaves both the grid
            ' and the totals as they were.
            gridDatos.SetDataBinding(dtDatos, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' The BI and RE flat-rate invoices not yet in TarifaPlanaLiquidaciones, by date and client
    ''' (each filter only when given, both dates inclusive). Each row gets the summary's
    ''' deviations: DesvioTP = ImporteFactura - (BaseImponibleReal + ImporteIVAOrigen),
    ''' DesvioRecibo = ImporteReciboActual - ImporteReciboOrigen, and the same in base,
    ''' DesvioBase = BaseImponibleFacturada - BaseImponibleReal; a null amount counts as 0.
    ''' </summary>
    Private Function CargarDesvios(ByVal Desde As String, ByVal Hasta As String, ByVal Cliente As String) As DataTable
        ' The column list carries the amounts the deviation columns need and the Factura and
        ' FechaFactura values that GrabarLiquidacion copies into the settlement row.
        Dim sql As String = "SELECT TarifaPlanaFacturas.Cliente, TarifaPlanaFacturas.NombreCliente, TarifaPlanaFacturas.Factura, TarifaPlanaFacturas.FechaFactura, " &
            "TarifaPlanaFacturas.Aplicacion, TarifaPlanaFacturas.BaseImponibleReal, TarifaPlanaFacturas.ImporteIVAOrigen, TarifaPlanaFacturas.BaseImponibleFacturada, " &
            "TarifaPlanaFacturas.ImporteIVA, TarifaPlanaFacturas.ImporteFactura, TarifaPlanaFacturas.ImporteReciboOrigen, TarifaPlanaFacturas.ImporteReciboActual " &
            "FROM TarifaPlanaFacturas "
        ' These are inner joins, so an invoice whose client has no TarifaPlanaClientes row, or
        ' whose plan code has no TarifaPlanaTipos row, is dropped as well.
        If SoloControl Then
            sql &= "INNER JOIN TarifaPlanaClientes ON TarifaPlanaFacturas.Empresa=TarifaPlanaClientes.Empresa AND TarifaPlanaFacturas.Cliente=TarifaPlanaClientes.Cliente " &
                   "INNER JOIN TarifaPlanaTipos ON TarifaPlanaClientes.Empresa=TarifaPlanaTipos.Empresa AND TarifaPlanaClientes.CodigoTarifaPlana=TarifaPlanaTipos.CodigoTarifaPlana " &
                   "WHERE ISNULL(TarifaPlanaTipos.kwhControl,0)<>0 AND "
        Else
            sql &= "WHERE "
        End If
        ' The NOT EXISTS subquery matches a settlement only by company and invoice number. Once
        ' Liquidar writes an invoice, every later load leaves it out, and so the same invoice
        ' cannot be settled twice.
        sql &= "TarifaPlanaFacturas.Empresa=@Empresa AND TarifaPlanaFacturas.Aplicacion IN ('BI','RE') " &
               "AND NOT EXISTS (SELECT * FROM TarifaPlanaLiquidaciones L WHERE L.Empresa=TarifaPlanaFacturas.Empresa AND L.FacturaOriginal=TarifaPlanaFacturas.Factura)"
        ' The command starts with empty text because each parameter is added as its filter is
        ' appended; the text is set only once the WHERE is complete.
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        ' IsDate and Date.Parse both read the text in the current culture. An empty or unreadable
        ' box simply drops that bound.
        If IsDate(Desde) Then
            sql &= " AND TarifaPlanaFacturas.FechaFactura>=@FechaInicial"
            cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(Desde)
        End If
        If IsDate(Hasta) Then
            sql &= " AND TarifaPlanaFacturas.FechaFactura<=@FechaFinal"
            cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(Hasta)
        End If
        ' IsNumeric accepts values that CInt cannot hold. A number too large for Integer throws
        ' here, and the caller's Catch shows the message.
        If IsNumeric(Cliente) Then
            sql &= " AND TarifaPlanaFacturas.Cliente=@CodigoCliente"
            cmd.Parameters.Add("@CodigoCliente", SqlDbType.Int).Value = CInt(Cliente)
        End If
        cmd.CommandText = sql & " ORDER BY TarifaPlanaFacturas.Cliente, TarifaPlanaFacturas.FechaFactura"
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        ' The four columns are added after Fill, so they exist only in memory and never reach the
        ' database query.
        dt.Columns.Add("ImporteOrigen", GetType(Double))
        dt.Columns.Add("DesvioTP", GetType(Double))
        dt.Columns.Add("DesvioRecibo", GetType(Double))
        dt.Columns.Add("DesvioBase", GetType(Double))
        For Each row As DataRow In dt.Rows
            ' With BaseImponibleReal 100 and ImporteIVAOrigen 21, ImporteOrigen is 121. An
            ' ImporteFactura of 130 then gives DesvioTP 9.
            row("ImporteOrigen") = ParseBD(row("BaseImponibleReal")) + ParseBD(row("ImporteIVAOrigen"))
            ' ImporteOrigen is already a Double written on the line above, so it is used directly
            ' without going through ParseBD.
            row("DesvioTP") = ParseBD(row("ImporteFactura")) - row("ImporteOrigen")
            ' With ImporteReciboActual 50 and ImporteReciboOrigen 45, DesvioRecibo is 5. If the
            ' current receipt amount is null, DesvioRecibo is -45.
            row("DesvioRecibo") = ParseBD(row("ImporteReciboActual")) - ParseBD(row("ImporteReciboOrigen"))
            row("DesvioBase") = ParseBD(row("BaseImponibleFacturada")) - ParseBD(row("BaseImponibleReal"))
        Next
        Return dt
    End Function

    Private Sub Liquidar_Click(sender As Object, e As EventArgs) Handles Liquidar.Click
        Try
            ' A numeric client is required, so one settlement covers a single client. The dates
            ' stay optional, and with both empty all of that client's pending BI and RE invoices
            ' are settled.
            If Not IsNumeric(txtCliente.Text) Then
                MessageBox.Show("Debe introducir un Cliente", "Welnerio")
                txtCliente.Focus()
                Exit Sub
            End If
            If TxtDocumento.Text.Trim = "" Then
                MessageBox.Show("Debe introducir el Número de Factura o Recibo de la liquidación", "Welnerio")
                TxtDocumento.Focus()
                Exit Sub
            End If
            If Not IsDate(TxtFechaDocumento.Text) Then
                MessageBox.Show("Debe introducir la Fecha de la liquidación", "Welnerio")
                TxtFechaDocumento.Focus()
                Exit Sub
            End If
            ' The rows are reloaded rather than taken from dtDatos, so invoices settled since the
            ' last Visualizar are already left out.
            Dim dt As DataTable = CargarDesvios(TxtDesde.Text, TxtHasta.Text, txtCliente.Text)
            If dt.Rows.Count = 0 Then
                MessageBox.Show("No hay facturas que liquidar", "Welnerio")
                Exit Sub
            End If
            If MessageBox.Show("Desea liquidar las " & dt.Rows.Count & " facturas del cliente?", "Welnerio", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Exit Sub
            ' Each row is inserted by its own command, with no transaction here. An error midway
            ' leaves the earlier rows written and jumps to the Catch. A new run skips those rows
            ' through NOT EXISTS and settles the rest.
            For Each row As DataRow In dt.Rows
                ' Every row gets the same typed document number and date. Whether they land in the
                ' invoice or the receipt columns depends on each row's Aplicacion.
                GrabarLiquidacion(row, TxtDocumento.Text.Trim, Date.Parse(TxtFechaDocumento.Text))
            Next
            MessageBox.Show("Liquidación Grabada", "Welnerio")
            ' The reload runs the same query, which now leaves out the settled invoices. The grid
            ' and both totals therefore usually come back empty.
            Visualizar.PerformClick()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' A BI invoice fills the base columns and the settling invoice (option 54), an RE invoice the
    ''' receipt columns and the settling receipt (option 55); the other group stays null.
    ''' </summary>
    Private Sub GrabarLiquidacion(ByVal row As DataRow, ByVal Documento As String, ByVal Fecha As Date)
        ' The comparison is exact and case-sensitive. Any Aplicacion other than "BI" takes the
        ' receipt branch, and the load query lets through only "RE" besides "BI".
        Dim BI As Boolean = row("Aplicacion").ToString = "BI"
        Dim cmd As New SqlCommand("INSERT INTO TarifaPlanaLiquidaciones (Empresa, Cliente, Aplicacion, FacturaOriginal, FechaOriginal, " &
            "BaseOrigen, BaseFacturada, BaseImponible, FacturaLiquidacion, FechaLiquidacion, ReciboOrigen, ReciboEmitido, ImporteRecibo, NumeroRecibo, FechaRecibo) " &
            "VALUES (@Empresa, @Cliente, @Aplicacion, @FacturaOriginal, @FechaOriginal, @BaseOrigen, @BaseFacturada, @BaseImponible, @FacturaLiquidacion, " &
            "@FechaLiquidacion, @ReciboOrigen, @ReciboEmitido, @ImporteRecibo, @NumeroRecibo, @FechaRecibo)", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = row("Cliente")
        cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = row("Aplicacion")
        cmd.Parameters.Add("@FacturaOriginal", SqlDbType.NVarChar).Value = row("Factura")
        cmd.Parameters.Add("@FechaOriginal", SqlDbType.DateTime).Value = row("FechaFactura")
        cmd.Parameters.Add("@BaseOrigen", SqlDbType.Float).Value = If(BI, ParseBD(row("BaseImponibleReal")), DBNull.Value)
        cmd.Parameters.Add("@BaseFacturada", SqlDbType.Float).Value = If(BI, ParseBD(row("BaseImponibleFacturada")), DBNull.Value)
        ' BaseImponible receives the base deviation, not a base. Facturada 110 and Real 100 store
        ' 10.
        cmd.Parameters.Add("@BaseImponible", SqlDbType.Float).Value = If(BI, row("DesvioBase"), DBNull.Value)
        cmd.Parameters.Add("@FacturaLiquidacion", SqlDbType.NVarChar).Value = If(BI, Documento, DBNull.Value)
        cmd.Parameters.Add("@FechaLiquidacion", SqlDbType.DateTime).Value = If(BI, Fecha, DBNull.Value)
        cmd.Parameters.Add("@ReciboOrigen", SqlDbType.Float).Value = If(BI, DBNull.Value, ParseBD(row("ImporteReciboOrigen")))
        cmd.Parameters.Add("@ReciboEmitido", SqlDbType.Float).Value = If(BI, DBNull.Value, ParseBD(row("ImporteReciboActual")))
        ' ImporteRecibo receives the receipt deviation computed in CargarDesvios, not either
        ' receipt amount.
        cmd.Parameters.Add("@ImporteRecibo", SqlDbType.Float).Value = If(BI, DBNull.Value, row("DesvioRecibo"))
        cmd.Parameters.Add("@NumeroRecibo", SqlDbType.NVarChar).Value = If(BI, DBNull.Value, Documento)
        cmd.Parameters.Add("@FechaRecibo", SqlDbType.DateTime).Value = If(BI, DBNull.Value, Fecha)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Nothing, DBNull or a value that does not convert gives 0.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object) As Double
        Try
            If entrada IsNot Nothing AndAlso entrada IsNot DBNull.Value Then Return Convert.ToDouble(entrada)
        Catch ex As Exception
        End Try
        Return 0
    End Function

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
End Class
