' Lists one company's invoices for clients on a flat-rate plan that has a kWh allowance,
' recomputes their amounts and kWh balance against the plan, and can print the list or write the
' figures back to the invoice, receipt and plan tables. The client picker sets CodCli and the date
' boxes. It is made of the code and name boxes, the search grid filled from dtBuscar, and the
' first/previous/next/last buttons, and each navigation ends by clicking Visualizar, which runs
' MostrarDatos. MostrarDatos fills dtDatos from SQL, corrects each row in memory from the plan
' rows in dtTaPla, carries a running kWh total down the rows and fills the sum boxes.
' Imprimir_Click and Guardar_Click both work from dtDatos as last listed, so they follow that
' listing's filters and sort order. Code that writes the code or name boxes sets limpieza around
' the write, so that their TextChanged searches do not react to it.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine

Public Class frmTPApliTarifaPlanaFacturasControl

    ''' <summary>
    ''' Last dates accepted from the range boxes or pickers. Each is set to 01/01/0001 when its box
    ''' is emptied.
    ''' </summary>
    Private Fecha1, Fecha2 As Date
    Private cmd As SqlCommand
    ''' <summary>
    ''' Client list loaded once in Load, with one row per client and plan date range. A client with
    ''' several ranges therefore has several rows. The search grid, the text searches and the
    ''' navigation buttons all read this table.
    ''' </summary>
    Private dtBuscar As DataTable
    Private da As SqlDataAdapter
    ''' <summary>
    ''' Current listing built by MostrarDatos, including the RActual and DeduccionTarifaPlana
    ''' columns it adds. The grid, the printout and Guardar_Click all use this table.
    ''' </summary>
    Private dtDatos As DataTable
    ''' <summary>
    ''' All TarifaPlanaClientes rows of the company, reloaded on each listing and used to pick the
    ''' plan that covers each invoice date.
    ''' </summary>
    Private dtTaPla As DataTable
    ''' <summary>
    ''' Index into dtBuscar of the client shown, used by the navigation buttons. It starts at 0 and
    ''' is resynced when a client is chosen by name or from the grid.
    ''' </summary>
    Private FilaSeleccionada As Integer
    Dim sql As String
    ''' <summary>
    ''' Client filter for the listing. 0 means no client filter, so MostrarDatos lists every client.
    ''' </summary>
    Private CodCli As Integer
    ''' <summary>
    ''' While True, txtCod_TextChanged and TxtNombre_TextChanged exit at once. This lets code fill
    ''' both boxes without starting a new search or reopening the grid.
    ''' </summary>
    Private limpieza As Boolean = False
    ''' <summary>
    ''' Date texts actually used by the last listing, kept for the print header. They are empty when
    ''' the box did not parse as a date.
    ''' </summary>
    Private DesdeConsulta As String = ""
    Private HastaConsulta As String = ""

    ''' <summary>
    ''' Fills dtBuscar and binds it to the search grid. Every later search and navigation depends on
    ''' this table being loaded.
    ''' </summary>
    Private Sub frmAplitarifaPlanaFacturasControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Lists clients who have invoices in ReciboGrafico and a plan whose Tipo is not 'RF'
            ' and whose Periodo is not 'S', where the plan type has a non-zero kwhControl.
            ' Grouping by client and plan dates gives one row per range, and MAX picks a single
            ' name per group.
            sql = "SELECT ReciboGrafico.CodAbonado, max(ReciboGrafico.NombreAbonado) as NombreAbonado," &
                "TarifaPlanaClientes.FechaInicio,TarifaPlanaClientes.FechaFinal " &
                "FROM ReciboGrafico inner join TarifaPlanaClientes on REcibografico.empresa=TarifaPlanaClientes.empresa " &
                "and ReciboGrafico.codabonado=TarifaPlanaClientes.Cliente INNER JOIN TarifaPlanaTipos on TarifaPlanaClientes.empresa=TarifaPlanaTipos.empresa " &
                "and TarifaPlanaClientes.CodigoTarifaPlana=TarifaPlanaTipos.CodigoTarifaPlana " &
                "WHERE ReciboGrafico.empresa=@empresa and TarifaPlanaClientes.Tipo<>'RF' and TarifaPlanaClientes.Periodo<>'S' " &
                "and isnull(TarifaPlanaTipos.kwhControl,0)<>0 " &
                "group by ReciboGrafico.CodAbonado,TarifaPlanaClientes.FechaInicio,TarifaPlanaClientes.FechaFinal " &
                "order by ReciboGrafico.CodAbonado "

            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            da = New SqlDataAdapter(cmd)
            dtBuscar = New DataTable
            da.Fill(dtBuscar)
            ' With no matching clients the grid is unbound, and the navigation buttons then exit
            ' on their empty-table check.
            If dtBuscar.Rows.Count = 0 Then
                GridBuscar.DataSource = Nothing
            Else
                GridBuscar.SetDataBinding(dtBuscar, "", True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the next client in dtBuscar, copies its code, name and plan dates into the boxes,
    ''' and then lists that client's invoices.
    ''' </summary>
    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click
        ' On any error the message is shown and Resume Next continues with the statement after the
        ' one that failed, so the remaining boxes are still filled.
        On Error GoTo control
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' With no client selected the index is reset to -1, so the first press lands on row 0.
        ' Example: the boxes were cleared, CodCli = 0, the index becomes -1 and then 0.
        If CodCli = 0 Then FilaSeleccionada = -1
        If FilaSeleccionada = dtBuscar.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada + 1
            ' Guarded by limpieza so that writing the name and code does not run the text
            ' searches.
            limpieza = True
            TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
            CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
            ' A null plan date leaves the box, the picker and Fecha1 as they were, so the previous
            ' client's date stays in force for this listing.
            If dtBuscar.Rows(FilaSeleccionada)("FechaInicio") IsNot DBNull.Value Then
                TxtDesde.Text = Format(dtBuscar.Rows(FilaSeleccionada)("FechaInicio"), "dd/MM/yyyy")
                DTPDesde.Text = TxtDesde.Text
                ' Fecha1 changes only when the day differs; comparing dd/MM/yyyy strings ignores
                ' the time part.
                If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                    Fecha1 = CDate(TxtDesde.Text)
                End If
            End If
            If dtBuscar.Rows(FilaSeleccionada)("FechaFinal") IsNot DBNull.Value Then
                TxtHasta.Text = Format(dtBuscar.Rows(FilaSeleccionada)("FechaFinal"), "dd/MM/yyyy")
                DTPHasta.Text = TxtHasta.Text
                If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                    Fecha2 = CDate(TxtHasta.Text)
                End If
            End If
            txtCod.Text = CodCli
            limpieza = False
            ' Clicking Visualizar runs MostrarDatos with the new CodCli and dates.
            Visualizar.PerformClick()
            Exit Sub
        End If
control:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same steps as Siguiente_Click, one row back. It has no CodCli reset, so at the starting
    ''' index 0 it only reports that there are no more records.
    ''' </summary>
    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click
        On Error GoTo control
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        If FilaSeleccionada = 0 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada - 1
            limpieza = True
            TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
            CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
            If dtBuscar.Rows(FilaSeleccionada)("FechaInicio") IsNot DBNull.Value Then
                TxtDesde.Text = Format(dtBuscar.Rows(FilaSeleccionada)("FechaInicio"), "dd/MM/yyyy")
                DTPDesde.Text = TxtDesde.Text
                If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                    Fecha1 = CDate(TxtDesde.Text)
                End If
            End If
            If dtBuscar.Rows(FilaSeleccionada)("FechaFinal") IsNot DBNull.Value Then
                TxtHasta.Text = Format(dtBuscar.Rows(FilaSeleccionada)("FechaFinal"), "dd/MM/yyyy")
                DTPHasta.Text = TxtHasta.Text
                If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                    Fecha2 = CDate(TxtHasta.Text)
                End If
            End If
            txtCod.Text = CodCli
            limpieza = False
            Visualizar.PerformClick()
            Exit Sub
        End If
control:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to row 0 of dtBuscar, fills the boxes from it and lists. Null plan dates again leave
    ''' the date boxes unchanged.
    ''' </summary>
    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        On Error GoTo control
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = 0
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        If dtBuscar.Rows(FilaSeleccionada)("FechaInicio") IsNot DBNull.Value Then
            TxtDesde.Text = Format(dtBuscar.Rows(FilaSeleccionada)("FechaInicio"), "dd/MM/yyyy")
            DTPDesde.Text = TxtDesde.Text
            If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                Fecha1 = CDate(TxtDesde.Text)
            End If
        End If
        If dtBuscar.Rows(FilaSeleccionada)("FechaFinal") IsNot DBNull.Value Then
            TxtHasta.Text = Format(dtBuscar.Rows(FilaSeleccionada)("FechaFinal"), "dd/MM/yyyy")
            DTPHasta.Text = TxtHasta.Text
            If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                Fecha2 = CDate(TxtHasta.Text)
            End If
        End If
        Visualizar.PerformClick()
        Exit Sub
control:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to the last row of dtBuscar. Example: 12 clients give index 11, after which Siguiente
    ''' reports no more records.
    ''' </summary>
    Private Sub Ultimo_Click(sender As Object, e As EventArgs) Handles Ultimo.Click
        On Error GoTo control
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = dtBuscar.Rows.Count - 1
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
        txtCod.Text = CodCli
        If dtBuscar.Rows(FilaSeleccionada)("FechaInicio") IsNot DBNull.Value Then
            TxtDesde.Text = Format(dtBuscar.Rows(FilaSeleccionada)("FechaInicio"), "dd/MM/yyyy")
            DTPDesde.Text = TxtDesde.Text
            If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                Fecha1 = CDate(TxtDesde.Text)
            End If
        End If
        If dtBuscar.Rows(FilaSeleccionada)("FechaFinal") IsNot DBNull.Value Then
            TxtHasta.Text = Format(dtBuscar.Rows(FilaSeleccionada)("FechaFinal"), "dd/MM/yyyy")
            DTPHasta.Text = TxtHasta.Text
            If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                Fecha2 = CDate(TxtHasta.Text)
            End If
        End If
        limpieza = False
        Visualizar.PerformClick()
        Exit Sub
control:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Enter moves to the end-date box with its text selected. Otherwise only '/' and the keys
    ''' accepted by compruebaNumero reach the box.
    ''' </summary>
    Private Sub TxtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
                Exit Sub
            End If

            ' '/' is let through before the numeric check, so dates such as 05/03/2024 can be
            ' typed.
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter moves to the name box. There is no early exit, so the character then goes through the
    ''' '/' and numeric checks with Handled already True.
    ''' </summary>
    Private Sub TxtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtNombre.Focus()
                TxtNombre.SelectionStart = 0
                TxtNombre.SelectionLength = TxtNombre.Text.Length
                e.Handled = True
            End If
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both pickers. The picked date is written to the matching text box, and that box's
    ''' Leave handler then runs the same validation and Fecha update as typing would.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
        Try
            ' The picker is identified by its control name in upper case, so renaming either
            ' control breaks this match.
            If CType(sender, DateTimePicker).Name.ToUpper = "DTPDESDE" Then
                TxtDesde.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtDesde_Leave(TxtDesde, Nothing)
            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPHASTA" Then
                TxtHasta.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtHasta_Leave(TxtHasta, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Checks and normalises the typed start date to dd/MM/yyyy and copies it to the picker.
    ''' Invalid input keeps the focus in the box with the text selected.
    ''' </summary>
    Private Sub TxtDesde_Leave(sender As Object, e As EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text <> "" Then
                ' IsDate runs first so that AndAlso never lets DateTime.Parse see unparseable
                ' text. The picker range is checked because assigning an out-of-range date to the
                ' picker would throw.
                If IsDate(TxtDesde.Text) = True _
                AndAlso DateTime.Parse(TxtDesde.Text) >= DTPDesde.MinDate AndAlso DateTime.Parse(TxtDesde.Text) <= DTPDesde.MaxDate Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                        Fecha1 = CDate(TxtDesde.Text)
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = TxtDesde.Text.Length
                    Exit Sub
                End If
            Else
                ' An empty box resets Fecha1 to 01/01/0001, the smallest Date value. MostrarDatos
                ' then applies no lower bound, since an empty box is not a date.
                If DateTime.Compare(Fecha1, DateTime.Parse("01/01/0001")) <> 0 Then
                    Fecha1 = DateTime.Parse("01/01/0001")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Mirror of TxtDesde_Leave for the end date, Fecha2 and DTPHasta.
    ''' </summary>
    Private Sub TxtHasta_Leave(sender As Object, e As EventArgs) Handles TxtHasta.Leave
        Try
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) = True _
                AndAlso DateTime.Parse(TxtHasta.Text) >= DTPHasta.MinDate AndAlso DateTime.Parse(TxtHasta.Text) <= DTPHasta.MaxDate Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                        Fecha2 = CDate(TxtHasta.Text)
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = TxtHasta.Text.Length
                    Exit Sub
                End If
            Else
                If DateTime.Compare(Fecha2, DateTime.Parse("01/01/0001")) <> 0 Then
                    Fecha2 = DateTime.Parse("01/01/0001")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' The first press hides the report viewer and restores the window that Imprimir_Click
    ''' maximised. Only when the viewer is hidden does the press close the form.
    ''' </summary>
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        If crv.Visible = True Then
            crv.Visible = False
            Me.WindowState = FormWindowState.Normal
        Else
            Me.Close()
        End If
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        MostrarDatos()
    End Sub
    ''' <summary>
    ''' Builds and runs the listing query, then recomputes amounts and kWh in memory and fills the
    ''' sum boxes. It runs from Visualizar, the sort radios, emptied search boxes and the end of
    ''' Guardar_Click.
    ''' </summary>
    Private Sub MostrarDatos()
        Try
            ' The order check applies only when both boxes parse. With one side empty, that side
            ' is simply left unbounded.
            If IsDate(TxtDesde.Text) And IsDate(TxtHasta.Text) Then
                If Date.Parse(TxtDesde.Text) > Date.Parse(TxtHasta.Text) Then
                    MessageBox.Show("La fecha inicial no puede ser superior a la fecha final")
                    Exit Sub
                End If
            End If
            ' Gives one row per invoice of the company not yet recorded in TarifaPlanaFacturas.
            ' Recibo supplies the receipt amount and FacturaPeaje the six period consumptions,
            ' summed as kWhConsumidos. CROSS APPLY takes one non-'S' plan per invoice, ordering
            ' first a plan whose range covers RG.Fecha, with null ends counting as open, and
            ' otherwise falling back to another plan of the client. Invoices whose client has no
            ' such plan drop out of the listing.
            sql = "SELECT RG.Fecha, RG.NumFactura, RG.CodAbonado, RG.NombreAbonado, " &
                " RG.NIF, RG.CUPS, TPC.TIPO, TPC.Aplicacion, RG.BaseImponible, " &
                " RG.BaseImponible AS BaseImponibleFacturada, RG.ImporteIVA, RG.Importe, " &
                " R.IMPORTE AS Recibo, RG.TipoPeriodo, RG.AM,isnull(TPC.kWhControl,0) as kWhContratados," &
                "isnull(facturapeaje.totconsumop1,0)+isnull(FacturaPeaje.TotConsumoP2,0)+isnull(FacturaPeaje.TotConsumoP3,0)+isnull(FacturaPeaje.TotConsumoP4,0)+isnull(FacturaPeaje.TotConsumoP5,0)+isnull(FacturaPeaje.TotConsumoP6,0) as kWhConsumidos, " &
                " sum(isnull(TarifaPlanaFacturas.kWhConsumido,0)) + isnull(facturapeaje.totconsumop1,0)+isnull(FacturaPeaje.TotConsumoP2,0)+isnull(FacturaPeaje.TotConsumoP3,0)+isnull(FacturaPeaje.TotConsumoP4,0)+isnull(FacturaPeaje.TotConsumoP5,0)+isnull(FacturaPeaje.TotConsumoP6,0) as kWhConsumidosTotales, (sum(isnull(TarifaPlanaFacturas.kWhConsumido,0)) + isnull(facturapeaje.totconsumop1,0)+isnull(FacturaPeaje.TotConsumoP2,0)+isnull(FacturaPeaje.TotConsumoP3,0)+isnull(FacturaPeaje.TotConsumoP4,0)+isnull(FacturaPeaje.TotConsumoP5,0)+isnull(FacturaPeaje.TotConsumoP6,0)) - isnull(TPC.kWhControl,0) as SaldokWh," &
                " (case isnull(TPC.kWhControl,0) when 0 then 0 else (sum(isnull(TarifaPlanaFacturas.kWhConsumido,0)) + isnull(facturapeaje.totconsumop1,0)+isnull(FacturaPeaje.TotConsumoP2,0)+isnull(FacturaPeaje.TotConsumoP3,0)+isnull(FacturaPeaje.TotConsumoP4,0)+isnull(FacturaPeaje.TotConsumoP5,0)+isnull(FacturaPeaje.TotConsumoP6,0)) * 100/isnull(TPC.kWhControl,0) end) as PorcentajeConsumido " &
                " FROM ReciboGrafico RG" &
                " INNER JOIN Recibo R ON RG.CodAbonado = R.CODIGO_CLIENTE " &
                " AND RG.NumFactura=R.CODIGO_FACTURA AND RG.Empresa=R.CODIGO_EMPRESA " &
                " CROSS APPLY (SELECT TOP 1 T.Tipo, T.Aplicacion, T.Periodo, T.kWhControl FROM TarifaPlanaClientes T WHERE T.Empresa=RG.Empresa AND T.Cliente=RG.CodAbonado AND T.Periodo<>@Semanal " &
                " ORDER BY CASE WHEN (T.FechaInicio IS NULL OR T.FechaInicio<=RG.Fecha) AND (T.FechaFinal IS NULL OR T.FechaFinal>=RG.Fecha) THEN 0 ELSE 1 END) TPC inner join FacturaPeaje on RG.empresa=FacturaPeaje.empresa and RG.añolectura=FacturaPeaje.Año and RG.BimLectura=FacturaPeaje.Mes and RG.CodAbonado=FacturaPeaje.codabonado and RG.NumFactura=FacturaPeaje.NumFactura left join TarifaPlanaFacturas on RG.empresa=TarifaPlanaFacturas.empresa and RG.CodAbonado=TarifaPlanaFacturas.Cliente " &
                " WHERE RG.Empresa=@Empresa and TPC.Periodo<>@Semanal" &
                " AND RG.NumFactura NOT IN (select distinct Factura from TarifaPlanaFacturas WHERE Empresa=@Empresa )"
            ' Optional filters go after the fixed WHERE and before GROUP BY. The same IsDate and
            ' CodCli tests are repeated when the parameters are added, which keeps the SQL text
            ' and the parameter set in step.
            If IsDate(TxtDesde.Text) Then sql = sql & " AND RG.Fecha>=@FechaInicial"
            If IsDate(TxtHasta.Text) Then sql = sql & " AND RG.Fecha<=@FechaFinal"
            ' The printout reads these instead of the boxes, so its header shows the range this
            ' listing really used even if the boxes are edited afterwards.
            DesdeConsulta = If(IsDate(TxtDesde.Text), TxtDesde.Text, "")
            HastaConsulta = If(IsDate(TxtHasta.Text), TxtHasta.Text, "")
            If CodCli <> 0 Then sql = sql & " AND RG.CodAbonado=@CodigoCliente"
            ' GROUP BY is needed because of the LEFT JOIN to TarifaPlanaFacturas, which folds all
            ' of the client's recorded rows into one sum of kWhConsumido. Example: 300 kWh
            ' recorded, 200 on this invoice and kWhControl 1000 give kWhConsumidosTotales 500,
            ' SaldokWh -500 and PorcentajeConsumido 50. A zero kWhControl gives 0 through the CASE
            ' instead of dividing by zero.
            sql = sql & " group by RG.Fecha, RG.NumFactura, RG.CodAbonado, RG.NombreAbonado, RG.NIF, RG.CUPS, TPC.TIPO, TPC.Aplicacion, RG.BaseImponible, RG.BaseImponible, RG.ImporteIVA, RG.Importe, R.IMPORTE, RG.TipoPeriodo, RG.AM, isnull(TPC.kWhControl, 0),isnull(FacturaPeaje.totconsumop1, 0), isnull(FacturaPeaje.TotConsumoP2, 0), isnull(FacturaPeaje.TotConsumoP3, 0), isnull(FacturaPeaje.TotConsumoP4, 0), isnull(FacturaPeaje.TotConsumoP5, 0), isnull(FacturaPeaje.TotConsumoP6, 0),isnull(TPC.kWhControl, 0) "

            ' With no radio checked no ORDER BY is added. The order matters beyond display,
            ' because the running kWh total below follows the row order.
            If rbFecha.Checked Then
                sql = sql & " ORDER BY RG.Fecha ASC, RG.NumFactura ASC"
            ElseIf rbFactura.Checked Then
                sql = sql & " ORDER BY RG.NumFactura ASC"
            ElseIf rbCliente.Checked Then
                sql = sql & " ORDER BY RG.CodAbonado ASC, RG.Fecha ASC"
            End If

            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            If IsDate(TxtDesde.Text) Then
                cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(TxtDesde.Text)
            End If
            If IsDate(TxtHasta.Text) Then
                cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(TxtHasta.Text)
            End If
            If CodCli <> 0 Then
                cmd.Parameters.Add("@CodigoCliente", SqlDbType.Int).Value = CodCli
            End If
            ' Binds the 'S' period excluded both inside the CROSS APPLY and in the outer WHERE.
            cmd.Parameters.Add("@Semanal", SqlDbType.NVarChar).Value = "S"
            da = New SqlDataAdapter(cmd)
            dtDatos = New DataTable
            da.Fill(dtDatos)
            ' Columns filled only in memory. RActual is the receipt amount after the plan applies,
            ' and DeduccionTarifaPlana is the difference between plan base and invoice base.
            dtDatos.Columns.Add("RActual", Type.GetType("System.Double"))
            dtDatos.Columns.Add("DeduccionTarifaPlana", Type.GetType("System.Double"))
            dtTaPla = New DataTable
            ' Plan rows are reloaded here, so changes made to plans since the last listing are
            ' picked up.
            sql = "SELECT * FROM TarifaPlanaClientes WHERE Empresa=@Empresa"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            da = New SqlDataAdapter(cmd)
            da.Fill(dtTaPla)
            ' Running sum of the original kWhConsumidosTotales of the rows already visited, added
            ' to each following row.
            Dim variacionkwh, kwhant As Double
            variacionkwh = 0
            For Each dw In dtDatos.Rows
                ' Unlike the SQL fallback, this match needs a plan whose range really covers the
                ' invoice date, and it does not filter on Periodo. The first match found wins.
                Dim drsTarifaPlana() As DataRow = dtTaPla.Select("Cliente= '" & dw("CodAbonado") & "' AND (FechaInicio is null OR FechaInicio <= '" & dw("Fecha") & "' ) AND (FechaFinal IS NULL OR FechaFinal >= '" & dw("Fecha") & "')")
                If drsTarifaPlana.Length >= 1 Then
                    ' For 'RE' plans the receipt becomes the plan Importe, and the invoice amounts
                    ' stay as queried with no deduction.
                    If drsTarifaPlana(0)("Aplicacion") = "RE" Then
                        dw("RActual") = drsTarifaPlana(0)("Importe")
                        dw("DeduccionTarifaPlana") = DBNull.Value
                    Else
                        ' For other plans the plan Importe becomes the billed base, with IVA at
                        ' 21% of it. Example: plan 100 and invoice base 80 give
                        ' DeduccionTarifaPlana 20, ImporteIVA 21, Importe 121, and RActual 121.
                        Dim Base1 As Double = ParseBD(drsTarifaPlana(0)("Importe"), 0.1)
                        Dim Base2 As Double = ParseBD(dw("BaseImponible"), 0.1)
                        Dim Deduccion As Double = Base1 - Base2
                        Dim CuotaIVA As Double = Base1 * 0.21
                        Dim Importe As Double = Base1 + CuotaIVA
                        dw("BaseImponibleFacturada") = Base1
                        dw("DeduccionTarifaPlana") = Deduccion
                        dw("ImporteIVA") = CuotaIVA
                        dw("Importe") = Importe
                        dw("RActual") = Importe
                    End If
                Else
                    ' With no covering plan the receipt keeps its queried amount, and
                    ' BaseImponibleFacturada stays the copy of BaseImponible made in the SQL.
                    dw("RActual") = dw("Recibo")
                End If
                ' Totals accumulate down all listed rows in their current order, whatever their
                ' client. Example: rows of 500 and 200 stay 500 and become 700, and with 1000
                ' contracted the second row gets SaldokWh -300.
                If dw("kWhConsumidosTotales") IsNot DBNull.Value Then
                    kwhant = dw("kWhConsumidosTotales")
                    dw("kWhConsumidosTotales") = dw("kWhConsumidosTotales") + variacionkwh
                    variacionkwh = variacionkwh + kwhant
                    dw("SaldokWh") = dw("kWhConsumidosTotales") - dw("kWhContratados")
                    If dw("kWhContratados") <> 0 Then
                        dw("PorcentajeConsumido") = dw("kWhConsumidosTotales") * 100 / dw("kWhContratados")
                        ' While the balance is negative, that is while usage is below the
                        ' contracted kWh, the percentage is shown negated. For the example above
                        ' it shows -70 instead of 70.
                        If dw("SaldokWh") < 0 Then dw("PorcentajeConsumido") = -dw("PorcentajeConsumido")
                    Else
                        dw("PorcentajeConsumido") = 0
                    End If
                End If
            Next
            ' Binding happens after the in-memory changes, so the grid shows the recomputed
            ' values.
            GridDatos.SetDataBinding(dtDatos, "", True)
            Dim Suma_Base1, Suma_Deduccion, Suma_Base2, Suma_Cuota, Suma_Importe, Suma_RAntes, Suma_RDespues As Double
            Suma_Base1 = 0
            Suma_Deduccion = 0
            Suma_Base2 = 0
            Suma_Cuota = 0
            Suma_Importe = 0
            Suma_RAntes = 0
            Suma_RDespues = 0
            ' ParseBD turns nulls, such as the DeduccionTarifaPlana of 'RE' or unmatched rows,
            ' into 0, so they add nothing to the sums.
            For Each dw In dtDatos.Rows
                Suma_Base1 = Suma_Base1 + ParseBD(dw("BaseImponible"), 0.1)
                Suma_Deduccion = Suma_Deduccion + ParseBD(dw("DeduccionTarifaPlana"), 0.1)
                Suma_Base2 = Suma_Base2 + ParseBD(dw("BaseImponibleFacturada"), 0.1)
                Suma_Cuota = Suma_Cuota + ParseBD(dw("ImporteIVA"), 0.1)
                Suma_Importe = Suma_Importe + ParseBD(dw("Importe"), 0.1)
                Suma_RAntes = Suma_RAntes + ParseBD(dw("Recibo"), 0.1)
                Suma_RDespues = Suma_RDespues + ParseBD(dw("RActual"), 0.1)
            Next
            ' A zero sum is shown as an empty box rather than 0,00. The printout copies these
            ' texts as they stand.
            txtSumaBase.Text = IIf(Suma_Base1 <> 0, Suma_Base1.ToString("N"), "")
            txtSumaDed.Text = IIf(Suma_Deduccion <> 0, Suma_Deduccion.ToString("N"), "")
            txtSumaFac.Text = IIf(Suma_Base2 <> 0, Suma_Base2.ToString("N"), "")
            txtSumaIVA.Text = IIf(Suma_Cuota <> 0, Suma_Cuota.ToString("N"), "")
            txtTotal.Text = IIf(Suma_Importe <> 0, Suma_Importe.ToString("N"), "")
            txtSumaRecibo.Text = IIf(Suma_RAntes <> 0, Suma_RAntes.ToString("N"), "")
            txtSumaRActual.Text = IIf(Suma_RDespues <> 0, Suma_RDespues.ToString("N"), "")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Display-only formatting of numeric cells. Zero becomes blank, and the values in dtDatos are
    ''' left unchanged.
    ''' </summary>
    Private Sub GridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        Try
            If IsNumeric(e.Value) Then
                Dim numero As Double = Double.Parse(e.Value)
                If numero = 0 Then
                    e.Value = ""
                ElseIf e.ColIndex = 4 Or e.ColIndex = 5 Or e.ColIndex = 6 Or e.ColIndex = 7 Then
                    e.Value = Format(Double.Parse(e.Value), "###,##0")
                Else
                    ' With "N" a non-zero amount under one cent would read 0,00, so it is shown as
                    ' 0,01 or -0,01 with a literal comma decimal.
                    If numero > 0 AndAlso numero < 0.01 Then
                        e.Value = "0,01"
                    ElseIf numero < 0 AndAlso numero > -0.01 Then
                        e.Value = "-0,01"
                    Else
                        e.Value = numero.ToString("N")
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the three sort radios. It relists only when a listing already exists, so choosing
    ''' a sort order on an empty form runs no query.
    ''' </summary>
    Private Sub rbFecha_CheckedChanged(sender As Object, e As EventArgs) Handles rbFecha.CheckedChanged,
        rbFactura.CheckedChanged, rbCliente.CheckedChanged
        If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then Exit Sub

        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Rounds to two decimals through the culture's "N" text, then adds a cent when the value was
    ''' cut down by exactly half a cent. Example: if formatting gave 2.12 for 2.125, C = 2125 - 2120
    ''' = 5 and the result is 2.13. If it gave 2.13, C = -5 and the result stays 2.13.
    ''' </summary>
    Private Function RedondeoLegal(Numero As Double) As Double
        Dim A As String
        Dim B As Double
        Dim C As Integer
        A = Numero.ToString("N")
        B = Double.Parse(A)
        ' C is the thousandths left over after the two-decimal result, and Convert.ToInt16 rounds
        ' it to a whole number.
        C = Convert.ToInt16(Numero * 1000 - (B * 1000))
        If C = 5 Then
            B = B + 0.01
        End If
        RedondeoLegal = B
    End Function

    ''' <summary>
    ''' Returns SQL fragments naming the quarters '1T' to '4T' whose months lie inside FechaI to
    ''' fechaF, judged by month alone. The result starts with " OR ", so it must follow an existing
    ''' condition. It is empty when no whole quarter fits or when FechaI's year is later.
    ''' </summary>
    Private Function Checktrimestre(FechaI As Date, fechaF As Date) As String
        Dim t1, t2, t3, t4 As Boolean
        t1 = False
        t2 = False
        t3 = False
        t4 = False

        ' Across years, a gap of more than one year marks all four quarters. Otherwise the start
        ' month marks quarters from its own year onward and the end month marks quarters up to it.
        ' Example: start month 5 gives 3T and 4T, end month 8 of the next year gives 1T and 2T, so
        ' all four are marked.
        If FechaI.Year < fechaF.Year Then
            If fechaF.Year - FechaI.Year > 1 Then
                t1 = True
                t2 = True
                t3 = True
                t4 = True
            End If
            Select Case FechaI.Month
                Case 1
                    t1 = True
                    t2 = True
                    t3 = True
                    t4 = True
                Case 2, 3, 4
                    t2 = True
                    t3 = True
                    t4 = True
                Case 5, 6, 7
                    t3 = True
                    t4 = True
                Case 8, 9, 10
                    t4 = True
            End Select
            Select Case fechaF.Month
                Case 12
                    t1 = True
                    t2 = True
                    t3 = True
                    t4 = True
                Case 9, 10, 11
                    t1 = True
                    t2 = True
                    t3 = True
                Case 6, 7, 8
                    t1 = True
                    t2 = True
                Case 3, 4, 5
                    t1 = True
            End Select
        ElseIf FechaI.Year = fechaF.Year Then
            If (FechaI.Month = 1) AndAlso (fechaF.Month >= 3) Then
                t1 = True
            End If
            If (FechaI.Month <= 4) AndAlso (fechaF.Month >= 6) Then
                t2 = True
            End If
            If (FechaI.Month <= 7) AndAlso (fechaF.Month >= 9) Then
                t3 = True
            End If
            If (FechaI.Month <= 10) AndAlso (fechaF.Month = 12) Then
                t4 = True
            End If
        End If

        ' Example output for 3T and 4T: " OR Periodo = '3T' OR Periodo = '4T'".
        Dim salida As String = ""
        If t1 = True Then salida = salida & " OR Periodo = '1T'"
        If t2 = True Then salida = salida & " OR Periodo = '2T'"
        If t3 = True Then salida = salida & " OR Periodo = '3T'"
        If t4 = True Then salida = salida & " OR Periodo = '4T'"

        Return salida
    End Function

    ''' <summary>
    ''' While the grid is open, the arrows move its current row and stay within 0 and RowCount - 1.
    ''' Otherwise an arrow opens the grid filtered by the typed code, or with every client when the
    ''' box is empty.
    ''' </summary>
    Private Sub txtCod_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCod.KeyDown
        If GridBuscar.Visible Then
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then GridBuscar.Row += 1
            ElseIf e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then GridBuscar.Row -= 1
            End If
        Else
            If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
                If Not txtCod.Text.Trim = "" Then
                    Dim CodBuscado As Integer
                    If Not Integer.TryParse(txtCod.Text, CodBuscado) Then Exit Sub
                    ' Parsing to Integer first means only digits go into the filter text. CONVERT
                    ' to string lets LIKE with * match the code anywhere, so 12 matches 12, 112
                    ' and 120.
                    Dim CadenaBusqueda As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & CodBuscado & "*'"
                    Dim DRS() As DataRow = dtBuscar.Select(CadenaBusqueda)
                    Dim Dt As New DataTable
                    Dt = dtBuscar.Clone
                    For Each DR As DataRow In DRS
                        Dt.ImportRow(DR)
                    Next
                    ' The grid opens only for two or more matches. One match or none leaves it
                    ' closed.
                    If Dt.Rows.Count > 1 Then
                        GridBuscar.DataSource = Dt
                        GridBuscar.Refresh()
                        GridBuscar.Visible = True
                    End If
                Else
                    GridBuscar.DataSource = dtBuscar
                    GridBuscar.Visible = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter takes the grid's current row as the chosen client, with dates included. Backspace and
    ''' character 46 clear the client when the box is already empty. Other keys pass only if
    ''' numeric.
    ''' </summary>
    Private Sub txtCod_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCod.KeyPress
        If e.KeyChar = Chr(13) Then
            If GridBuscar.Visible Then
                ' limpieza stays set while the code and name are written, so neither TextChanged
                ' handler starts a new search. The dates follow the same null-keeps-old rule as
                ' the navigation buttons.
                limpieza = True
                CodCli = CInt(GridBuscar(GridBuscar.Row)("CodAbonado"))
                TxtNombre.Text = GridBuscar(GridBuscar.Row)("NombreAbonado")
                If GridBuscar(GridBuscar.Row)("FechaInicio").ToString <> "" Then
                    TxtDesde.Text = Format(GridBuscar(GridBuscar.Row)("FechaInicio"), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                        Fecha1 = CDate(TxtDesde.Text)
                    End If
                End If
                If GridBuscar(GridBuscar.Row)("FechaFinal").ToString <> "" Then
                    TxtHasta.Text = Format(GridBuscar(GridBuscar.Row)("FechaFinal"), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                        Fecha2 = CDate(TxtHasta.Text)
                    End If
                End If
                txtCod.Text = GridBuscar(GridBuscar.Row)("CodAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If
            Exit Sub
        ElseIf e.KeyChar = Chr(8) Or e.KeyChar = Chr(46) Then ' Retroceso borrado
            If txtCod.Text = "" Then
                CodCli = 0
                limpieza = True
                TxtNombre.Text = ""
                limpieza = False
            End If
            Exit Sub
        ElseIf IsNumeric(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Searches dtBuscar as the code is typed. The grid opens for several matches, and an exact
    ''' single match sets CodCli. Clearing the box or typing non-numeric text clears the client and
    ''' relists every client.
    ''' </summary>
    Private Sub txtCod_TextChanged(sender As Object, e As EventArgs) Handles txtCod.TextChanged
        If limpieza = True Then Exit Sub
        Dim LoTecleadoCod As String = txtCod.Text
        Try
            If Not LoTecleadoCod.Trim = "" AndAlso IsNumeric(LoTecleadoCod.Trim) Then
                Dim CadenaBusqueda As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & Integer.Parse(txtCod.Text) & "*'"
                Dim DRS() As DataRow = dtBuscar.Select(CadenaBusqueda)
                Dim Dt As New DataTable
                Dt = dtBuscar.Clone
                For Each DR As DataRow In DRS
                    Dt.ImportRow(DR)
                Next
                If Dt.Rows.Count > 1 Then
                    GridBuscar.DataSource = Dt
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf Dt.Rows.Count = 0 Then
                    Exit Sub
                ElseIf txtCod.Text = Dt.Rows(0)("CodAbonado") Then
                    CodCli = Dt.Rows(0)("CodAbonado")
                    If TxtNombre.Text = Dt.Rows(0)("NombreAbonado") Then GridBuscar.Visible = False
                End If
            Else
                ' Clearing the name here also raises TxtNombre_TextChanged, since limpieza is
                ' False, and that handler relists too.
                TxtNombre.Text = ""
                CodCli = 0
                MostrarDatos()
                GridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' While the grid is open the arrows move its row. Otherwise any key, not only the arrows, runs
    ''' a name search or opens the full list when the box is empty.
    ''' </summary>
    Private Sub TxtNombre_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtNombre.KeyDown
        If GridBuscar.Visible Then
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then GridBuscar.Row += 1
            End If
            If e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then GridBuscar.Row -= 1
            End If
        Else
            If Not TxtNombre.Text.Trim = "" Then
                ' Single quotes are doubled so that a name such as O'Neil stays a valid DataTable
                ' filter literal.
                Dim CadenaBusqueda As String = "NombreAbonado LIKE '*" + TxtNombre.Text.Replace("'", "''") & "*'"
                Dim DRS() As DataRow = dtBuscar.Select(CadenaBusqueda)
                Dim Dt As New DataTable
                Dt = dtBuscar.Clone
                For Each DR As DataRow In DRS
                    Dt.ImportRow(DR)
                Next
                If Dt.Rows.Count > 1 Then
                    GridBuscar.DataSource = Dt
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                End If
            Else
                GridBuscar.DataSource = dtBuscar
                GridBuscar.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter takes the grid row's code and name only. The date boxes and FilaSeleccionada keep
    ''' their values, unlike when a client is picked by code or by double-click.
    ''' </summary>
    Private Sub TxtNombre_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtNombre.KeyPress
        If e.KeyChar = Chr(13) Then
            If GridBuscar.Visible Then
                limpieza = True
                txtCod.Text = GridBuscar(GridBuscar.Row)("CodAbonado")
                ' CodCli is converted from the code text just written, which came from the grid
                ' row.
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar(GridBuscar.Row)("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If
            Exit Sub
        ElseIf e.KeyChar = Chr(8) Or e.KeyChar = Chr(46) Then ' Retroceso borrado
            If TxtNombre.Text = "" Then
                CodCli = 0
                limpieza = True
                txtCod.Text = ""
                limpieza = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Searches names as they are typed. The grid opens for several matches, and a single match
    ''' fills the code and name and syncs FilaSeleccionada. An empty box clears the client and
    ''' relists every client.
    ''' </summary>
    Private Sub TxtNombre_TextChanged(sender As Object, e As EventArgs) Handles TxtNombre.TextChanged
        If limpieza = True Then Exit Sub
        Try
            If Not TxtNombre.Text.Trim = "" Then
                Dim CadenaBusqueda As String = "NombreAbonado LIKE '*" + TxtNombre.Text.Replace("'", "''") & "*'"
                Dim DRS() As DataRow = dtBuscar.Select(CadenaBusqueda)
                Dim Dt As New DataTable
                Dt = dtBuscar.Clone
                For Each DR As DataRow In DRS
                    Dt.ImportRow(DR)
                Next
                If Dt.Rows.Count > 1 Then
                    GridBuscar.DataSource = Dt
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf Dt.Rows.Count = 0 Then
                    Exit Sub
                ElseIf TxtNombre.Text = Dt.Rows(0)("NombreAbonado") AndAlso txtCod.Text <> "" AndAlso txtCod.Text = Dt.Rows(0)("CodAbonado") Then
                    GridBuscar.Visible = False
                Else
                    ' Writing both boxes here with limpieza False raises both TextChanged handlers
                    ' again. The nested name search then finds this exact match and closes the
                    ' grid.
                    TxtNombre.Text = Dt.Rows(0)("NombreAbonado")
                    txtCod.Text = Dt.Rows(0)("CodAbonado")
                    CodCli = Dt.Rows(0)("CodAbonado")
                    ' The first dtBuscar row with this code is taken, so a client with several
                    ' plan ranges resumes from their first range.
                    For a As Integer = 0 To dtBuscar.Rows.Count - 1
                        If dtBuscar.Rows(a)("CodAbonado") = Dt.Rows(0)("CodAbonado") Then
                            FilaSeleccionada = a
                            GridBuscar.Visible = False
                            Exit For
                        End If
                    Next
                End If
            Else
                ' Writing the code box here also raises txtCod_TextChanged with an empty text,
                ' which clears the client and relists as well.
                txtCod.Text = ""
                CodCli = 0
                MostrarDatos()
                GridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Takes the double-clicked grid row as the client and syncs FilaSeleccionada. Unlike Enter in
    ''' the boxes, it does not list at once, and Visualizar must be pressed.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        Try
            limpieza = True
            ' Column ordinals 0 to 3 follow the load query: code, name, start date and end date.
            ' The filtered tables are clones of dtBuscar, so they share this order.
            txtCod.Text = GridBuscar(GridBuscar.Row)(0)
            CodCli = GridBuscar(GridBuscar.Row)(0)
            TxtNombre.Text = GridBuscar(GridBuscar.Row)(1)
            limpieza = False
            If GridBuscar(GridBuscar.Row)(2).ToString <> "" Then
                TxtDesde.Text = Format(GridBuscar(GridBuscar.Row)(2), "dd/MM/yyyy")
                DTPDesde.Text = TxtDesde.Text
                If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                    Fecha1 = CDate(TxtDesde.Text)
                End If
            End If
            If GridBuscar(GridBuscar.Row)(3).ToString <> "" Then
                TxtHasta.Text = Format(GridBuscar(GridBuscar.Row)(3), "dd/MM/yyyy")
                DTPHasta.Text = TxtHasta.Text
                If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                    Fecha2 = CDate(TxtHasta.Text)
                End If
            End If
            ' The position is searched in the full dtBuscar, because the grid may be showing a
            ' filtered copy whose row numbers differ.
            For a As Integer = 0 To dtBuscar.Rows.Count - 1
                If dtBuscar.Rows(a)("CodAbonado") = GridBuscar(GridBuscar.Row)(0) Then
                    FilaSeleccionada = a
                    GridBuscar.Visible = False
                    Exit For
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens or closes the search grid by hand without changing its data source.
    ''' </summary>
    Private Sub btnCom_Click(sender As Object, e As EventArgs) Handles btnCom.Click
        If GridBuscar.Visible = True Then
            GridBuscar.Visible = False
        Else
            GridBuscar.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The report is bound to dtDatos, including the columns added in MostrarDatos. Header values
    ''' are taken from the boxes as displayed, the dates from the last listing.
    ''' </summary>
    Private Sub Imprimir_Click(sender As Object, e As EventArgs) Handles Imprimir.Click
        Try
            ' An empty listing prints nothing. Before any listing dtDatos is Nothing, and the
            ' resulting error goes to the Catch message.
            If dtDatos.Rows.Count = 0 Then Exit Sub
            Dim cr As New crTPApliTarifaPlanaFacturasControl
            cr.SetDataSource(dtDatos)
            cr.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"
            If txtCod.Text <> "" AndAlso TxtNombre.Text <> "" Then
                cr.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & " - " & TxtNombre.Text.Replace("'", "''") & "'"
            ElseIf txtCod.Text = "" AndAlso TxtNombre.Text <> "" Then
                cr.DataDefinition.FormulaFields("Cliente").Text = "'" & TxtNombre.Text.Replace("'", "''") & "'"
            ElseIf TxtNombre.Text = "" AndAlso txtCod.Text <> "" Then
                cr.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & "'"
            Else
                cr.DataDefinition.FormulaFields("Cliente").Text = "'Todos'"
            End If
            cr.DataDefinition.FormulaFields("FDesde").Text = "'" & DesdeConsulta & "'"
            cr.DataDefinition.FormulaFields("FHasta").Text = "'" & HastaConsulta & "'"
            cr.DataDefinition.FormulaFields("SumaBase").Text = "'" & txtSumaBase.Text & "'"
            cr.DataDefinition.FormulaFields("SumaDed").Text = "'" & txtSumaDed.Text & "'"
            cr.DataDefinition.FormulaFields("SumaFac").Text = "'" & txtSumaFac.Text & "'"
            cr.DataDefinition.FormulaFields("SumaIVA").Text = "'" & txtSumaIVA.Text & "'"
            cr.DataDefinition.FormulaFields("Total").Text = "'" & txtTotal.Text & "'"
            cr.DataDefinition.FormulaFields("SumaRecibo").Text = "'" & txtSumaRecibo.Text & "'"
            cr.DataDefinition.FormulaFields("SumaRActual").Text = "'" & txtSumaRActual.Text & "'"
            ' The report already in the viewer is closed and disposed before being replaced, so
            ' printing again does not leave earlier report documents open.
            If TypeOf crv.ReportSource Is crTPApliTarifaPlanaFacturasControl Then
                CType(crv.ReportSource, crTPApliTarifaPlanaFacturasControl).Close()
                CType(crv.ReportSource, crTPApliTarifaPlanaFacturasControl).Dispose()
            End If
            crv.ReportSource = cr
            crv.Visible = True
            crv.BringToFront()
            ' The window is maximised for the viewer, and Salir_Click undoes this by hiding the
            ' viewer and restoring the window.
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Integer conversion for keys and line numbers. Nothing, DBNull and unconvertible values all
    ''' give 0. Example: a MAX over no rows returns DBNull, which gives 0 here.
    ''' </summary>
    Private Function ParseBD(entrada As Object) As Integer
        Try
            If entrada IsNot Nothing AndAlso Not entrada Is DBNull.Value Then
                Return System.Convert.ToInt32(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Double overload. The second argument only selects this overload and its value is never read.
    ''' Nothing, DBNull and failures give 0.
    ''' </summary>
    Private Function ParseBD(entrada As Object, muestra As Double) As Double
        Try
            If entrada IsNot Nothing AndAlso Not entrada Is DBNull.Value Then
                Return System.Convert.ToDouble(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' String overload, picked by passing a String second argument. Nothing, DBNull and failures
    ''' give an empty string.
    ''' </summary>
    Private Function ParseBD(entrada As Object, muestra As String) As String
        Try
            If entrada IsNot Nothing AndAlso Not entrada Is DBNull.Value Then
                Return System.Convert.ToString(entrada)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' After confirmation, writes each listed invoice's recomputed figures to the invoice, fee,
    ''' extra-line, plan-record and receipt tables, then relists.
    ''' </summary>
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        If MessageBox.Show("¿Desea aplicar la Tarifa Plana en las facturas visualizadas?", "Aplicar tarifa plana", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then Exit Sub
        Try
            ' The statements run one by one with no transaction. If one throws, the Catch ends the
            ' loop, the invoices already processed stay written and the rest are not touched.
            For Each dw In dtDatos.Rows
                sql = "SELECT * FROM ReciboGrafico WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
                cmd = New SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(dw("NumFactura"))
                Dim dtF As New DataTable
                da = New SqlDataAdapter(cmd)
                da.Fill(dtF)
                ' An invoice missing from ReciboGrafico or FacturaPeaje is reported and skipped,
                ' and nothing is written for it.
                If dtF.Rows.Count = 0 Then
                    MessageBox.Show("Ha ocurrido un error con la factura ( " & ParseBD(dw("NumFactura")) & " ) se omitirá en el proceso")
                    Continue For
                Else
                    Dim bw As DataRow = dtF.Rows(0)
                    sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
                    cmd = New SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                    cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(dw("NumFactura"))
                    dtF = New DataTable
                    da = New SqlDataAdapter(cmd)
                    da.Fill(dtF)
                    If dtF.Rows.Count = 0 Then
                        MessageBox.Show("Ha ocurrido un error con la factura ( " & ParseBD(dw("NumFactura")) & " ) se omitirá en el proceso")
                        Continue For
                    Else
                        Dim aw As DataRow = dtF.Rows(0)
                        ' Only 'BI' rows have their invoice amounts rewritten and a deduction line
                        ' added. Rows of every Aplicacion still get the plan record and the
                        ' receipt update below.
                        If dw("Aplicacion") = "BI" Then
                            ' The new base goes to both BaseImponible and Base1, and the new IVA
                            ' to both ImporteIVA and Cuota1, together with the kWh figures
                            ' computed in the listing.
                            sql = "UPDATE ReciboGrafico SET BaseImponible=@BaseImponible,Base1=@BaseImponible, " &
                                " ImporteIVA=@ImporteIVA, " &
                                " Cuota1=@ImporteIVA, Importe=@Importe,kWhContratados=@kWhContratados,kWhConsumidosTotales=@kWhConsumidosTotales,SaldokWh=@SaldokWh,PorcentajeConsumido=@PorcentajeConsumido " &
                                " WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"

                            cmd = New SqlCommand(sql, db)
                            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(dw("NumFactura"))
                            cmd.Parameters.Add("@BaseImponible", SqlDbType.Float).Value = ParseBD(dw("BaseImponibleFacturada"), 0.1)
                            cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(dw("ImporteIVA"), 0.1)
                            cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dw("Importe"), 0.1)
                            cmd.Parameters.Add("@kWhContratados", SqlDbType.Float).Value = ParseBD(dw("kWhContratados"), 0.1)
                            cmd.Parameters.Add("@kWhConsumidosTotales", SqlDbType.Float).Value = ParseBD(dw("kWhConsumidosTotales"), 0.1)
                            cmd.Parameters.Add("@SaldokWh", SqlDbType.Float).Value = ParseBD(dw("SaldokWh"), 0.1)
                            cmd.Parameters.Add("@PorcentajeConsumido", SqlDbType.Float).Value = ParseBD(dw("PorcentajeConsumido"), 0.1)
                            cmd.ExecuteNonQuery()

                            ' FacturaPeaje gets the same base, IVA and total as ReciboGrafico, so
                            ' both invoice tables agree.
                            sql = "UPDATE FacturaPeaje SET BaseImponible=@BaseImponible," &
                                " Cuotaiva=@ImporteIVA, " &
                                " Total=@Importe" &
                                " WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"

                            cmd = New SqlCommand(sql, db)
                            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                            cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(dw("NumFactura"))
                            cmd.Parameters.Add("@BaseImponible", SqlDbType.Float).Value = ParseBD(dw("BaseImponibleFacturada"), 0.1)
                            cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(dw("ImporteIVA"), 0.1)
                            cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dw("Importe"), 0.1)

                            cmd.ExecuteNonQuery()
                            sql = "SELECT MAX(Linea) FROM FacturasMLLineasAdicionales WHERE Empresa=@Empresa AND Cliente=@Cliente AND AñoAFacturar=@AñoAFacturar AND MesAFacturar=@MesAFacturar"
                            cmd = New SqlCommand(sql, db)
                            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                            cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(bw("AñoLectura"))
                            cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(bw("BimLectura"))
                            Dim Linea As Integer = ParseBD(cmd.ExecuteScalar)
                            Linea = Linea + 1
                            sql = "INSERT INTO facturasMLLineasAdicionales " &
                            " (Empresa, Cliente, AñoAFacturar, MesAFacturar, Linea, CodigoBiblioteca, Descripcion," &
                            "Cantidad, PrecioUnitario ,Importe ,FacturaIncluida) VALUES(@Empresa, @Cliente, @AñoAFacturar, @MesAFacturar, @Linea, @CodigoBiblioteca, @Descripcion," &
                            "@Cantidad, @PrecioUnitario, @Importe, @FacturaIncluida)"

                            cmd = New SqlCommand(sql, db)
                            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                            cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(bw("AñoLectura"))
                            cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(bw("BimLectura"))
                            cmd.Parameters.Add("@Linea", SqlDbType.Int).Value = Linea
                            cmd.Parameters.Add("@CodigoBiblioteca", SqlDbType.Int).Value = 500
                            cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = "Aplicacion de Tarifa Plana"
                            cmd.Parameters.Add("@Cantidad", SqlDbType.Int).Value = 1
                            ' Price and amount are both the deduction, since the quantity is 1.
                            ' Example: a deduction of 20 gives a line of 1 x 20 = 20.
                            cmd.Parameters.Add("@PrecioUnitario", SqlDbType.Float).Value = ParseBD(dw("DeduccionTarifaPlana"), 0.1)
                            cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dw("DeduccionTarifaPlana"), 0.1)
                            cmd.Parameters.Add("@FacturaIncluida", SqlDbType.Int).Value = ParseBD(dw("NumFactura"))

                            cmd.ExecuteNonQuery()

                            ' The same numbering as above, but also limited to this invoice, since
                            ' fee lines belong to one invoice.
                            sql = "SELECT MAX(Linea) FROM facturapeajelineas WHERE Empresa=@Empresa AND CodAbonado=@Cliente AND Año=@AñoAFacturar AND Mes=@MesAFacturar and NumFactura=@Factura"
                            cmd = New SqlCommand(sql, db)
                            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                            cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(bw("AñoLectura"))
                            cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(bw("BimLectura"))
                            cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(dw("NumFactura"))
                            Linea = ParseBD(cmd.ExecuteScalar)
                            Linea = Linea + 1
                            ' SqlClient binds parameters by name, so the order of the Add calls
                            ' need not follow the column list.
                            sql = "INSERT INTO facturapeajelineas (Empresa, Año, Mes, CodAbonado, NumFactura, Linea, " &
                            "CodigoBiblioteca, Descripcion,Cantidad, PrecioUnitario, Importe, TipoPeriodo, AM) " &
                            "VALUES(@Empresa, @AñoAFacturar, @MesAFacturar, @Cliente, @FacturaIncluida, @Linea, " &
                            "@CodigoBiblioteca, @Descripcion,@Cantidad, @PrecioUnitario, @Importe, @TipoPeriodo, @AM)"

                            cmd = New SqlCommand(sql, db)
                            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                            cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(bw("AñoLectura"))
                            cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(bw("BimLectura"))
                            cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                            cmd.Parameters.Add("@FacturaIncluida", SqlDbType.Int).Value = ParseBD(dw("NumFactura"))
                            cmd.Parameters.Add("@Linea", SqlDbType.Int).Value = Linea
                            cmd.Parameters.Add("@CodigoBiblioteca", SqlDbType.Int).Value = 500
                            cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = "Aplicacion de Tarifa Plana"
                            cmd.Parameters.Add("@Cantidad", SqlDbType.Int).Value = 1
                            cmd.Parameters.Add("@PrecioUnitario", SqlDbType.Float).Value = ParseBD(dw("DeduccionTarifaPlana"), 0.1)
                            cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dw("DeduccionTarifaPlana"), 0.1)
                            cmd.Parameters.Add("@TipoPeriodo", SqlDbType.NVarChar).Value = dw("TipoPeriodo").ToString
                            cmd.Parameters.Add("@AM", SqlDbType.NVarChar).Value = dw("AM").ToString
                            cmd.ExecuteNonQuery()

                        End If

                        ' Looks for an existing plan record for this invoice by company, invoice,
                        ' invoice date and client.
                        sql = "SELECT COUNT(*) FROM TarifaPlanaFacturas WHERE Empresa=@Empresa AND Factura=@Factura AND FechaFactura = @FechaFactura AND Cliente=@Cliente"
                        cmd = New SqlCommand(sql, db)
                        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                        cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = ParseBD(dw("NumFactura"))
                        cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(dw("Fecha"))
                        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                        ' Exactly one record means an update, whose WHERE matches on company and
                        ' invoice only. Zero or several records mean an insert. Both statements
                        ' take the same parameter set built below.
                        If cmd.ExecuteScalar = 1 Then
                            sql = "Update TarifaPlanaFacturas SET FechaFactura = @FechaFactura, " &
                                " Cliente = @Cliente,NombreCliente = @NombreCliente,DNI = @DNI,CUPS = @CUPS, " &
                                " Tipo = @Tipo, Aplicacion = @Aplicacion, " &
                                " BaseImponibleReal = @BaseImponibleReal, " &
                                " PorcIVAOrigen=@PorcIVAOrigen," &
                                " ImporteIVAOrigen=@ImporteIVAOrigen, " &
                                " DeduccionTarifaPlana = @DeduccionTarifaPlana, " &
                                " BaseImponibleFacturada = @BaseImponibleFacturada," &
                                " PorcIVA=@PorcIVA," &
                                " ImporteIVA = @ImporteIVA," &
                                " ImporteFactura = @ImporteFactura," &
                                " ImporteReciboOrigen=@ImporteReciboOrigen," &
                                " ImporteReciboActual=@ImporteReciboActual ,kWhConsumido = @kWhConsumido,kWhContratados=@kWhContratados,kWhConsumidosTotales=@kWhConsumidosTotales,SaldokWh=@SaldokWh,PorcentajeConsumido=@PorcentajeConsumido " &
                                " WHERE Empresa=@Empresa AND Factura=@Factura"
                        Else
                            sql = "INSERT INTO TarifaPlanaFacturas (Empresa,Factura ,FechaFactura,Cliente,NombreCliente,DNI,CUPS, Tipo," &
                                " Aplicacion, BaseImponibleReal, PorcIVAOrigen, ImporteIVAOrigen," &
                                " DeduccionTarifaPlana,BaseImponibleFacturada, PorcIVA, ImporteIVA,ImporteFactura,ImporteReciboOrigen, ImporteReciboActual ,kWhConsumido,kWhContratados,kWhConsumidosTotales,SaldokWh,PorcentajeConsumido)" &
                                " VALUES(@Empresa,@Factura,@FechaFactura,@Cliente,@NombreCliente,@DNI,@CUPS,@Tipo,@Aplicacion,@BaseImponibleReal,@PorcIVAOrigen,@ImporteIvaOrigen,@DeduccionTarifaPlana,@BaseImponibleFacturada,@PorcIVA,@ImporteIVA,@ImporteFactura,@ImporteReciboOrigen,@ImporteReciboActual,@kWhConsumido,@kWhContratados,@kWhConsumidosTotales,@SaldokWh,@PorcentajeConsumido)"
                        End If
                        cmd = New SqlCommand(sql, db)
                        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                        cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = ParseBD(dw("NumFactura"))
                        cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(dw("Fecha"))
                        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                        cmd.Parameters.Add("@NombreCliente", SqlDbType.NVarChar).Value = ParseBD(dw("NombreAbonado"), "")
                        cmd.Parameters.Add("@DNI", SqlDbType.NVarChar).Value = ParseBD(bw("NIF"), "")
                        cmd.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = ParseBD(bw("CUPS"), "")
                        cmd.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = ParseBD(dw("Tipo"), "")
                        cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = ParseBD(dw("Aplicacion"), "")
                        cmd.Parameters.Add("@BaseImponibleReal", SqlDbType.Float).Value = ParseBD(dw("BaseImponible"), 0.1)
                        cmd.Parameters.Add("@PorcIVAOrigen", SqlDbType.Float).Value = ParseBD(bw("IVA1"), 0.1)
                        cmd.Parameters.Add("@ImporteIVAOrigen", SqlDbType.Float).Value = ParseBD(bw("ImporteIVA"), 0.1)
                        cmd.Parameters.Add("@DeduccionTarifaPlana", SqlDbType.Float).Value = ParseBD(dw("DeduccionTarifaPlana"), 0.1)
                        cmd.Parameters.Add("@kWhContratados", SqlDbType.Float).Value = ParseBD(dw("kWhContratados"), 0.1)
                        cmd.Parameters.Add("@kWhConsumidosTotales", SqlDbType.Float).Value = ParseBD(dw("kWhConsumidosTotales"), 0.1)
                        cmd.Parameters.Add("@SaldokWh", SqlDbType.Float).Value = ParseBD(dw("SaldokWh"), 0.1)
                        cmd.Parameters.Add("@PorcentajeConsumido", SqlDbType.Float).Value = ParseBD(dw("PorcentajeConsumido"), 0.1)
                        ' Only 'BI' rows store the recomputed base, the invoice's IVA1 rate and
                        ' the new IVA. Other rows store nulls in those three columns.
                        If dw("Aplicacion") = "BI" Then
                            cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = ParseBD(dw("BaseImponibleFacturada"), 0.1)
                            cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = ParseBD(bw("IVA1"), 0.1)
                            cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(dw("ImporteIVA"), 0.1)
                        Else
                            cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = DBNull.Value
                            cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = DBNull.Value
                            cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = DBNull.Value
                        End If
                        cmd.Parameters.Add("@ImporteFactura", SqlDbType.Float).Value = ParseBD(dw("Importe"), 0.1)
                        cmd.Parameters.Add("@ImporteReciboOrigen", SqlDbType.Float).Value = ParseBD(dw("Recibo"), 0.1)
                        cmd.Parameters.Add("@ImporteReciboActual", SqlDbType.Float).Value = ParseBD(dw("RActual"), 0.1)
                        ' kWhConsumido is this invoice's own consumption from FacturaPeaje. Later
                        ' listings add these through the LEFT JOIN, so saving raises the starting
                        ' total of the client's next invoices.
                        cmd.Parameters.Add("@kWhConsumido", SqlDbType.Float).Value = ParseBD(aw("TotConsumoP1"), 0.1) + ParseBD(aw("TotConsumoP2"), 0.1) + ParseBD(aw("TotConsumoP3"), 0.1) + ParseBD(aw("TotConsumoP4"), 0.1) + ParseBD(aw("TotConsumoP5"), 0.1) + ParseBD(aw("TotConsumoP6"), 0.1)

                        cmd.ExecuteNonQuery()
                        ' Both receipt amount columns get RActual. That is the plan Importe for
                        ' 'RE' rows, the recomputed total for other covered rows, or the unchanged
                        ' receipt when no plan covered the date.
                        sql = "UPDATE RECIBO SET IMPORTE=@Importe, IMPORTE_EUROS=@Importe " &
                            " WHERE CODIGO_EMPRESA = @Empresa AND CODIGO_CLIENTE=@Cliente AND CODIGO_FACTURA = @Factura"
                        cmd = New SqlCommand(sql, db)
                        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dw("CodAbonado"))
                        cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(dw("NumFactura"))
                        cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dw("RActual"), 0.1)

                        cmd.ExecuteNonQuery()

                    End If
                End If
            Next
            MessageBox.Show("Proceso terminado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        ' Relisting drops the invoices just saved, since MostrarDatos excludes invoices already
        ' recorded in TarifaPlanaFacturas.
        MostrarDatos()
    End Sub

End Class
