Imports System.Data.SqlClient

''' <summary>
''' Creates the regular flat-rate receipts (giros) of the RF clients, whom every apply screen
''' leaves out: one receipt per client for its TarifaPlanaClientes.Importe, made as
''' FrmControlReciboSinFactu (option 69) makes its own receipt, which then sets them against the
''' client's invoices.
''' </summary>
Public Class FrmCrearGirosTarifaPlana

    ''' <summary>
    ''' Holds the rows that the last Visualizar listed. CrearGiros creates receipts from these rows,
    ''' not from a fresh query, and the field stays Nothing until Visualizar has run.
    ''' </summary>
    Dim dtDatos As DataTable

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            ' DISTINCT removes only rows that are identical, Importe included. A client with two
            ' RF rows of different amounts is listed twice, so that client also gets two receipts.
            Dim cmd As New SqlCommand("Select distinct TarifaPlanaClientes.Cliente as CodAbonado,Abonados.NombreTitular,TarifaPlanaClientes.Importe from Abonados inner join TarifaPlanaClientes on Abonados.empresa=TarifaPlanaClientes.empresa and Abonados.CodAbonado=TarifaPlanaClientes.Cliente where Abonados.empresa=@Empresa and TarifaPlanaClientes.Tipo=@Tipo order by TarifaPlanaClientes.Cliente", Datos.db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
            cmd.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = "RF"
            Dim da As New SqlDataAdapter(cmd)
            dtDatos = New DataTable
            da.Fill(dtDatos)
            gridDatos.SetDataBinding(dtDatos, "", True)
            Dim Total As Double = 0
            For Each fila As DataRow In dtDatos.Rows
                If fila("Importe") IsNot DBNull.Value Then Total += fila("Importe")
            Next
            ' A zero total is shown as blank. Otherwise "N" formats it with two decimals and
            ' culture separators, so 1234.5 shows as 1,234.50 under an English culture.
            txtSumaImporte.Text = IIf(Total <> 0, Total.ToString("N"), "")
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub

    Private Sub CrearGiros_Click(sender As Object, e As EventArgs) Handles CrearGiros.Click
        Try
            If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then Exit Sub
            ' The receipt date is required because it supplies Fecha_Factura, FechaRecibo and the
            ' due date. The remittance date below is optional.
            If Not IsDate(TxtFechaRecibo.Text) Then
                MessageBox.Show("Debe introducir una Fecha de Recibo", "Welnerio")
                TxtFechaRecibo.Focus()
                Exit Sub
            End If
            If TxtFechaRemesar.Text <> "" And Not IsDate(TxtFechaRemesar.Text) Then
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                TxtFechaRemesar.Focus()
                Exit Sub
            End If
            If MessageBox.Show("Desea crear los Giros de los clientes Visualizados?", "Welnerio", MessageBoxButtons.OKCancel) = DialogResult.Cancel Then Exit Sub
            ' Filling from this query gives dtFactu the recibo columns that NewRow needs. The
            ' command builder derives the INSERT from the same SELECT.
            Dim cmdFactu As New SqlCommand("Select * from recibo where CODIGO_EMPRESA=0", Datos.db)
            Dim daFactu As New SqlDataAdapter(cmdFactu)
            Dim dtFactu As New DataTable
            daFactu.Fill(dtFactu)
            Dim cb As New SqlCommandBuilder(daFactu)
            daFactu.InsertCommand = cb.GetInsertCommand
            ' Same setup for TPRecibosSinFacturas, whose row pairs each receipt with its client.
            Dim cmdRecibos As New SqlCommand("Select * from TPRecibosSinFacturas where empresa=0", Datos.db)
            Dim daRecibos As New SqlDataAdapter(cmdRecibos)
            Dim dtRecibos As New DataTable
            daRecibos.Fill(dtRecibos)
            Dim cbr As New SqlCommandBuilder(daRecibos)
            daRecibos.InsertCommand = cbr.GetInsertCommand
            Dim Giros As Integer = 0
            For Each fila As DataRow In dtDatos.Rows
                ' Rows with a null or zero Importe are skipped and are not counted.
                If fila("Importe") IsNot DBNull.Value AndAlso fila("Importe") <> 0 Then
                    ' Each receipt is saved inside CrearGiro. If an exception occurs partway
                    ' through, the receipts already created stay saved, and the error message
                    ' replaces the count.
                    CrearGiro(fila("CodAbonado"), Datos.RoundSys(Double.Parse(fila("Importe").ToString), 2), dtFactu, daFactu, dtRecibos, daRecibos)
                    Giros += 1
                End If
            Next
            MessageBox.Show("Giros Creados: " & Giros, "Welnerio")
        Catch em As Exception
            MessageBox.Show(em.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' One receipt as btnOkImportacion_Click of FrmControlReciboSinFactu writes it: the next 8899
    ''' number, due seven days after the receipt date, the client's payment method, document type
    ''' Giro, type V, its SEPA data, and its TPRecibosSinFacturas row.
    ''' </summary>
    Private Sub CrearGiro(ByVal Cliente As Integer, ByVal Importe As Double, dtFactu As DataTable, daFactu As SqlDataAdapter, dtRecibos As DataTable, daRecibos As SqlDataAdapter)
        ' Takes the highest 8-character number starting with 8899 and adds one, giving 88990001
        ' when none exist. For example, 88990041 gives 88990042. The number is read again for each
        ' client after the previous insert, so successive receipts get consecutive numbers.
        Dim cmdAux As New SqlCommand("Select isnull(max(numero_recibo),88990000)+1 as maximo from recibo where codigo_empresa=@Empresa and Numero_recibo like '8899%' and len(numero_recibo)=8", Datos.db)
        cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
        Dim NumeroFra As Long = Long.Parse(cmdAux.ExecuteScalar.ToString)
        Dim FilaFactu As DataRow = dtFactu.NewRow
        FilaFactu("codigo_Empresa") = Datos.CodigoEmpresa
        FilaFactu("Numero_recibo") = NumeroFra
        FilaFactu("Codigo_Cliente") = Cliente
        ' The same number serves as receipt number, invoice code and the Recibo of the
        ' TPRecibosSinFacturas row.
        FilaFactu("Codigo_factura") = NumeroFra
        FilaFactu("Fecha_Factura") = Date.Parse(TxtFechaRecibo.Text)
        If TxtFechaRemesar.Text <> "" Then FilaFactu("FechaARemesar") = Date.Parse(TxtFechaRemesar.Text)
        ' For example, a receipt dated 10/05 falls due on 17/05.
        FilaFactu("Fecha_Vencimiento") = DateAndTime.DateAdd(DateInterval.Day, 7, Date.Parse(TxtFechaRecibo.Text))
        FilaFactu("Importe") = Importe
        cmdAux = New SqlCommand("Select TipoCobro as FormaPago from Abonados where empresa=@Empresa and CodAbonado=@Cliente", Datos.db)
        cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
        cmdAux.Parameters.Add("@Cliente", SqlDbType.Int).Value = Cliente
        Dim daAux As New SqlDataAdapter(cmdAux)
        Dim dtAux As New DataTable
        daAux.Fill(dtAux)
        If dtAux.Rows.Count = 0 Then
            ' Changing the text of the shared command lets daAux run the fallback query with the
            ' @empresa and @cliente parameters already added. If neither table has the client,
            ' Forma_de_pago stays unset.
            cmdAux.CommandText = "Select [cli-pag] as FormaPago from TablaClientes where [cli-emp]=@empresa and [cli-cli]=@cliente"
            dtAux = New DataTable
            daAux.Fill(dtAux)
        End If
        If dtAux.Rows.Count <> 0 Then FilaFactu("Forma_de_pago") = dtAux.Rows(0)("FormaPago")
        cmdAux = New SqlCommand("Select [td-codigo]  from TipoDocumento where [td-empresa]=@Empresa and [td-texto]=@Giro", Datos.db)
        cmdAux.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
        cmdAux.Parameters.Add("@Giro", SqlDbType.NVarChar).Value = "Giro"
        daAux = New SqlDataAdapter(cmdAux)
        dtAux = New DataTable
        daAux.Fill(dtAux)
        ' tipodoc stays unset when no TipoDocumento row has the text "Giro".
        If dtAux.Rows.Count <> 0 Then FilaFactu("tipodoc") = dtAux.Rows(0)("Td-codigo")
        FilaFactu("TipoFactura") = "V"
        FilaFactu("TipoVarios") = "V"
        ' The row must be in the table before its index is passed to GrabarDatosSEPA.
        dtFactu.Rows.Add(FilaFactu)
        Datos.GrabarDatosSEPA(dtFactu, True, dtFactu.Rows.IndexOf(FilaFactu))
        ' Update accepts the changes it writes, so later calls insert only the newly added row and
        ' do not insert earlier receipts again.
        daFactu.Update(dtFactu)
        Dim FilaRecibo As DataRow = dtRecibos.NewRow
        FilaRecibo("Empresa") = Datos.CodigoEmpresa.Trim
        FilaRecibo("Cliente") = Cliente
        FilaRecibo("Recibo") = NumeroFra
        FilaRecibo("FechaRecibo") = Date.Parse(TxtFechaRecibo.Text)
        If TxtFechaRemesar.Text <> "" Then FilaRecibo("FechaARemesar") = Date.Parse(TxtFechaRemesar.Text)
        FilaRecibo("Importe") = Importe
        dtRecibos.Rows.Add(FilaRecibo)
        daRecibos.Update(dtRecibos)
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub
End Class
