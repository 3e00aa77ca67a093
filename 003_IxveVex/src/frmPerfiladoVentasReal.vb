Imports System.Data.SqlClient

''' <summary>
''' Profiles the ML invoices that option 63 (frmConsultaFacturasMLSinPerfilar) lists as not yet
''' profiled. For each selected invoice FacturaML reads it, PerfilarFactura spreads its period
''' consumption over the hours of each day, and those days replace the invoice's earlier rows in
''' PERFILADOFACTURASML, the table option 62 reads.
''' </summary>
Public Class frmPerfiladoVentasReal

    Private Sub frmPerfiladoVentasReal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The current calendar year, as option 63 starts.
        TxtDesde.Text = "01/01/" & Now.Year
        TxtHasta.Text = "31/12/" & Now.Year
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            If Not IsDate(TxtDesde.Text) Or Not IsDate(TxtHasta.Text) Then
                MessageBox.Show("Debe seleccionar las Fechas", "Welnerio")
                Exit Sub
            End If
            gridDatos.SetDataBinding(CargarFacturas(Date.Parse(TxtDesde.Text), Date.Parse(TxtHasta.Text)), "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Option 63's list: invoices of the date range joined to their toll bill, not yet in
    ''' PERFILADOFACTURASML and with some consumption in P1 to P6.
    ''' </summary>
    Private Function CargarFacturas(ByVal Desde As Date, ByVal Hasta As Date) As DataTable
        Dim sql As String = "SELECT R.CODABONADO, R.NOMBREABONADO, R.NUMFACTURA, R.FECHA, R.FECHALECTURAANT, R.FECHALECTURA, " &
            "F.TOTCONSUMOP1, F.TOTCONSUMOP2, F.TOTCONSUMOP3, F.TOTCONSUMOP4, F.TOTCONSUMOP5, F.TOTCONSUMOP6, " &
            "ISNULL(F.TOTCONSUMOP1,0)+ISNULL(F.TOTCONSUMOP2,0)+ISNULL(F.TOTCONSUMOP3,0)+ISNULL(F.TOTCONSUMOP4,0)+ISNULL(F.TOTCONSUMOP5,0)+ISNULL(F.TOTCONSUMOP6,0) AS Total, A.CURVACARGATM " &
            "FROM RECIBOGRAFICO R INNER JOIN FACTURAPEAJE F ON R.EMPRESA=F.EMPRESA AND R.AÑOLECTURA=F.AÑO AND R.BIMLECTURA=F.MES " &
            "AND R.NUMFACTURA=F.NUMFACTURA AND R.CODABONADO=F.CODABONADO " &
            "INNER JOIN ABONADOS A ON R.EMPRESA=A.EMPRESA AND R.CODABONADO=A.CODABONADO " &
            "WHERE R.EMPRESA=@Empresa AND R.FECHA BETWEEN @Desde AND @Hasta AND NOT R.NUMFACTURA IN (SELECT FACTURA FROM PERFILADOFACTURASML) " &
            "AND ISNULL(F.TOTCONSUMOP1,0)+ISNULL(F.TOTCONSUMOP2,0)+ISNULL(F.TOTCONSUMOP3,0)+ISNULL(F.TOTCONSUMOP4,0)+ISNULL(F.TOTCONSUMOP5,0)+ISNULL(F.TOTCONSUMOP6,0) <> 0 " &
            "ORDER BY R.CODABONADO, R.NUMFACTURA"
        Dim cmd As New SqlCommand(sql, db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Desde", SqlDbType.Date).Value = Desde
        cmd.Parameters.Add("@Hasta", SqlDbType.Date).Value = Hasta
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    Private Sub Perfilar_Click(sender As Object, e As EventArgs) Handles Perfilar.Click
        Try
            If gridDatos.SelectedRows.Count = 0 Then
                MessageBox.Show("Debe seleccionar las Facturas a perfilar", "Welnerio")
                Exit Sub
            End If
            Dim Perfiladas As Integer = 0
            For Each fila As Integer In gridDatos.SelectedRows
                ' This constructor reads the invoice itself: option 63's rows lack the tariff,
                ' calendar and distributor columns the DataRow one needs.
                Dim Factura As New FacturaML(CInt(gridDatos(fila)("CodAbonado")), gridDatos(fila)("NumFactura").ToString)
                If PerfilarVenta(Factura) Then Perfiladas += 1
            Next
            MessageBox.Show("Facturas perfiladas: " & Perfiladas, "Welnerio")
            Visualizar.PerformClick()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Profiles one invoice (3.0A kept in three periods, as clsCalculaIndexadoRentabilidad calls
    ''' PerfilarFactura) and writes its days in place of the invoice's earlier rows. Returns False
    ''' when PerfilarFactura gives Nothing: blank aggregation code or no coefficients.
    ''' </summary>
    Private Function PerfilarVenta(ByVal Factura As FacturaML) As Boolean
        Dim dtDias As DataTable = PerfilarFactura(Factura.CodigoCliente, Factura.Agregacion,
            Factura.ConsumoActivaP1, Factura.ConsumoActivaP2, Factura.ConsumoActivaP3, Factura.ConsumoActivaP4, Factura.ConsumoActivaP5, Factura.ConsumoActivaP6,
            Factura.ConsumoReactivaP1, Factura.ConsumoReactivaP2, Factura.ConsumoReactivaP3, Factura.ConsumoReactivaP4, Factura.ConsumoReactivaP5, Factura.ConsumoReactivaP6,
            Factura.CodTarifa, Factura.DesdeFecha, Factura.HastaFecha, Factura.NombreTarifa, Long.Parse(Factura.NumeroFactura), Factura.CodCalendario, False)
        If dtDias Is Nothing Then Return False

        Dim cmd As New SqlCommand("DELETE FROM PERFILADOFACTURASML WHERE EMPRESA=@Empresa AND FACTURA=@Factura", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = Long.Parse(Factura.NumeroFactura)
        cmd.ExecuteNonQuery()

        Dim Columnas As String = "EMPRESA, CLIENTE, FACTURA, CODIGOTARIFA, TARIFA, AÑO, MES, DIA"
        Dim Valores As String = "@Empresa, @Cliente, @Factura, @CodigoTarifa, @Tarifa, @Año, @Mes, @Dia"
        For h As Integer = 1 To 25
            Columnas &= ", CONSUMOH" & h
            Valores &= ", @H" & h
        Next
        For Each dia As DataRow In dtDias.Rows
            cmd = New SqlCommand("INSERT INTO PERFILADOFACTURASML (" & Columnas & ") VALUES (" & Valores & ")", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = dia("Cliente")
            cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = dia("Factura")
            ' CODIGOTARIFA is the calendar's tariff code and TARIFA its name, as option 62 reads
            ' them.
            cmd.Parameters.Add("@CodigoTarifa", SqlDbType.Int).Value = Factura.CodTarifa
            cmd.Parameters.Add("@Tarifa", SqlDbType.NVarChar).Value = Factura.NombreTarifa
            cmd.Parameters.Add("@Año", SqlDbType.SmallInt).Value = dia("Año")
            cmd.Parameters.Add("@Mes", SqlDbType.SmallInt).Value = dia("Mes")
            cmd.Parameters.Add("@Dia", SqlDbType.SmallInt).Value = dia("Dia")
            For h As Integer = 1 To 25
                cmd.Parameters.Add("@H" & h, SqlDbType.Float).Value = dia("ConsumoH" & h)
            Next
            cmd.ExecuteNonQuery()
        Next
        Return True
    End Function

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
End Class
