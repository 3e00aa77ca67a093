' Lists the invoices of clients who have a non-weekly flat-rate tariff and are not yet recorded in
' TarifaPlanaFacturas. It recomputes each invoice's amounts from the tariff row valid on the
' invoice date and, on confirmation, writes them back to the invoice, receipt and flat-rate
' tables. Load fills dtBuscar with the clients that can be selected. The code and name boxes, the
' lookup grid and the four navigation buttons all set CodCli and FilaSeleccionada from it, with
' limpieza keeping the TextChanged handlers quiet when code changes the boxes. MostrarDatos builds
' dtDatos from the date boxes, CodCli and the sort buttons, adds the computed columns and fills
' the total boxes. Imprimir_Click and Guardar_Click both work from the dtDatos and totals of the
' last listing.
Imports C1.Win.C1TrueDBGrid
Imports System.Math

Public Class frmTPApliTarifaPlanaFacturas
    ''' <summary>
    ''' Last validated From date, set by TxtDesde_Leave and reset to 01/01/0001 when the box is
    ''' emptied; the listing query reads the text box itself, not this field.
    ''' </summary>
    Dim Fecha1 As Date
    ''' <summary>
    ''' Last validated To date, kept by TxtHasta_Leave under the same rules as Fecha1.
    ''' </summary>
    Dim Fecha2 As Date
    ''' <summary>
    ''' Reused by every query in the form; each query builds a new command and adapter into these
    ''' fields before running.
    ''' </summary>
    Dim cmd As SqlClient.SqlCommand
    ''' <summary>
    ''' Clients offered for selection, filled once on load; the code and name searches filter copies
    ''' of it, and the navigation buttons index it through FilaSeleccionada.
    ''' </summary>
    Dim dtBuscar As DataTable
    Dim da As SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Current listing, one row per invoice plus the computed RActual and DeduccionTarifaPlana
    ''' columns; rebuilt by each MostrarDatos and read by the grid, the report and Guardar_Click.
    ''' </summary>
    Dim dtDatos As DataTable
    ''' <summary>
    ''' Every TarifaPlanaClientes row of the company, reloaded by MostrarDatos to find the tariff in
    ''' force on each invoice date.
    ''' </summary>
    Dim dtTaPla As DataTable
    ''' <summary>
    ''' Index into dtBuscar for the navigation buttons. With no client chosen, Siguiente starts from
    ''' row 0.
    ''' </summary>
    Dim FilaSeleccionada As Integer
    Dim sql As String
    ''' <summary>
    ''' Selected client code; 0 means no client filter in MostrarDatos, and it makes Siguiente
    ''' restart from the first row.
    ''' </summary>
    Dim CodCli As Integer
    ''' <summary>
    ''' True while code assigns txtCod or TxtNombre, so their TextChanged handlers return at once
    ''' instead of filtering, clearing CodCli or reloading.
    ''' </summary>
    Dim limpieza As Boolean = False
    ''' <summary>
    ''' Date texts actually applied by the last MostrarDatos, blank when the box held no valid date;
    ''' they go to the report so its header matches the data rather than later edits to the boxes.
    ''' </summary>
    Dim DesdeConsulta As String = ""
    Dim HastaConsulta As String = ""
    ''' <summary>
    ''' Fills dtBuscar for the current company with one row per distinct code and name pair of
    ''' clients that have graphic receipts and a tariff row whose type is not 'RF' and whose period
    ''' is not 'S'.
    ''' </summary>
    Private Sub frmAplitarifaPlanaFacturas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'INICIALIZACIONES
            sql = "SELECT DISTINCT ReciboGrafico.CodAbonado, ReciboGrafico.NombreAbonado " &
                  "FROM ReciboGrafico inner join TarifaPlanaClientes " &
                  "on REcibografico.empresa=TarifaPlanaClientes.empresa and ReciboGrafico.codabonado=TarifaPlanaClientes.Cliente " &
                  "WHERE ReciboGrafico.empresa=@empresa and TarifaPlanaClientes.Tipo<>'RF' and TarifaPlanaClientes.Periodo<>'S' "
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

            da = New SqlClient.SqlDataAdapter(cmd)
            dtBuscar = New DataTable
            da.Fill(dtBuscar)

            ' With no matching clients the grid is unbound rather than bound to an empty table.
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
    ''' Steps to the next client in dtBuscar, shows it in both boxes and reruns the listing. After
    ''' an error, Resume Next shows the message and carries on at the following statement instead of
    ''' leaving the method.
    ''' </summary>
    Private Sub Siguiente_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Siguiente.Click
        On Error GoTo Err_Renamed
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' No client chosen: start before the first row, so the increment below lands on row 0.
        If CodCli = 0 Then FilaSeleccionada = -1
        If FilaSeleccionada = dtBuscar.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada + 1
        ' limpieza is raised around the two text assignments so the TextChanged handlers neither
        ' filter nor reset CodCli.
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        ' PerformClick runs Visualizar_Click, that is MostrarDatos with the new CodCli.
        Visualizar.PerformClick()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Mirror of Siguiente_Click that stops with a message on row 0. It does not reset
    ''' FilaSeleccionada when CodCli is 0, so it moves back from whatever row was last stored.
    ''' </summary>
    Private Sub Anterior_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Anterior.Click
        On Error GoTo Err_Renamed
        If dtBuscar.Rows.Count = 0 Then Exit Sub

        If FilaSeleccionada = 0 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada - 1
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        Visualizar.PerformClick()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to row 0 of dtBuscar and lists that client's invoices.
    ''' </summary>
    Private Sub Primero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Primero.Click
        On Error GoTo Err_Renamed
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = 0
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        Visualizar.PerformClick()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to the last row, Rows.Count - 1, and lists that client's invoices.
    ''' </summary>
    Private Sub Ultimo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Ultimo.Click
        On Error GoTo Err_Renamed
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = dtBuscar.Rows.Count - 1
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        Visualizar.PerformClick()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

#Region "FECHAS"
    ''' <summary>
    ''' Enter moves focus to TxtHasta with its text selected, and a slash passes through; any other
    ''' key is dropped when compruebaNumero returns 0 for its character code.
    ''' </summary>
    Private Sub TxtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
            Else
                If e.KeyChar = "/" Then Exit Sub
                If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves on to TxtNombre with its text selected. The slash and compruebaNumero checks
    ''' still run afterwards, on every key including Enter.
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
    ''' One handler serves both pickers, told apart by control name. The chosen date is copied into
    ''' the matching box as dd/MM/yyyy, and that box's Leave handler is called to validate it and
    ''' update Fecha1 or Fecha2.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
        Try
            If CType(sender, System.Windows.Forms.DateTimePicker).Name.ToUpper = "DTPDESDE" Then
                TxtDesde.Text = Format(CType(CType(sender, System.Windows.Forms.DateTimePicker).Text, Date), "dd/MM/yyyy")
                TxtDesde_Leave(TxtDesde, Nothing)
            ElseIf CType(sender, System.Windows.Forms.DateTimePicker).Name.ToUpper = "DTPHASTA" Then
                TxtHasta.Text = Format(CType(CType(sender, System.Windows.Forms.DateTimePicker).Text, Date), "dd/MM/yyyy")
                TxtHasta_Leave(TxtHasta, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a date only inside the picker's MinDate to MaxDate range, rewrites it as dd/MM/yyyy
    ''' and copies it to DTPDesde; for example 5/3/2020 becomes 05/03/2020. Invalid text keeps the
    ''' focus, with everything selected for retyping.
    ''' </summary>
    Private Sub TxtDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) AndAlso Date.Parse(TxtDesde.Text) >= DTPDesde.MinDate AndAlso Date.Parse(TxtDesde.Text) <= DTPDesde.MaxDate Then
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
                End If
            Else
                ' An emptied box sets Fecha1 to 01/01/0001, the default Date value.
                If Fecha1 <> Date.Parse("01/01/0001") Then Fecha1 = Date.Parse("01/01/0001")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as TxtDesde_Leave, applied to the To date, DTPHasta and Fecha2.
    ''' </summary>
    Private Sub TxtHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHasta.Leave
        Try
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) AndAlso Date.Parse(TxtHasta.Text) >= DTPHasta.MinDate AndAlso Date.Parse(TxtHasta.Text) <= DTPHasta.MaxDate Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then Fecha2 = CDate(TxtHasta.Text)
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = TxtHasta.Text.Length
                End If
            Else
                If Fecha2 <> Date.Parse("01/01/0001") Then Fecha2 = Date.Parse("01/01/0001")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Two-stage exit: while the report viewer is shown, a click hides it and restores the window,
    ''' and only a click with the viewer hidden closes the form.
    ''' </summary>
    Private Sub Salir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Salir.Click
        If crv.Visible = True Then
            crv.Visible = False
            Me.WindowState = FormWindowState.Normal
        Else
            Me.Close()
        End If
    End Sub

    Private Sub Visualizar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Visualizar.Click
        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Rebuilds dtDatos for the current filters, recomputes the flat-rate amounts of each invoice,
    ''' binds the grid and fills the seven total boxes. Any failure is only reported in a message
    ''' box.
    ''' </summary>
    Private Sub MostrarDatos()
        Try
            ' The order check runs only when both boxes hold dates; a lone date just adds one
            ' bound below.
            If IsDate(TxtDesde.Text) And IsDate(TxtHasta.Text) Then
                If Date.Parse(TxtDesde.Text) > Date.Parse(TxtHasta.Text) Then
                    MessageBox.Show("La fecha inicial no puede ser superior a la fecha final")
                    Exit Sub
                End If
            End If
            'DATAGRID
            sql = "SELECT DISTINCT RG.Fecha, RG.NumFactura, RG.CodAbonado, RG.NombreAbonado, " &
                        " RG.NIF, RG.CUPS, TPC.TIPO, TPC.Aplicacion, " &
                        "RG.BaseImponible, " &
                        " RG.BaseImponible AS BaseImponibleFacturada, " &
                        "RG.ImporteIVA, RG.Importe,isnull(RG.iva1,0) as IVA, " &
                        " R.IMPORTE AS Recibo, " &
                        "RG.TipoPeriodo, RG.AM " &
                  "FROM ReciboGrafico RG " &
                  "INNER JOIN Recibo R ON RG.CodAbonado = R.CODIGO_CLIENTE " &
                  " AND RG.NumFactura=R.CODIGO_FACTURA AND RG.Empresa=R.CODIGO_EMPRESA " &
                  "CROSS APPLY (SELECT TOP 1 T.Tipo, T.Aplicacion, T.Periodo FROM TarifaPlanaClientes T WHERE T.Empresa=RG.Empresa AND T.Cliente=RG.CodAbonado AND T.Periodo<>@Semanal " &
                  "ORDER BY CASE WHEN (T.FechaInicio IS NULL OR T.FechaInicio<=RG.Fecha) AND (T.FechaFinal IS NULL OR T.FechaFinal>=RG.Fecha) THEN 0 ELSE 1 END) TPC " &
                  "WHERE RG.Empresa=@Empresa and TPC.Periodo<>@Semanal" &
                  " AND RG.NumFactura NOT IN (select distinct Factura from TarifaPlanaFacturas WHERE Empresa=@Empresa )"
            ' The base query joins each graphic receipt to its Recibo row and, through CROSS
            ' APPLY, to a single non-weekly tariff row of the client. It prefers a row whose
            ' FechaInicio to FechaFinal range, open where null, contains the invoice date, and
            ' otherwise takes any other row. Invoices already in TarifaPlanaFacturas are left out,
            ' so rows saved by Guardar_Click drop out of later listings.
            If IsDate(TxtDesde.Text) Then
                sql += " AND Fecha>=@FechaInicial"
            End If
            If IsDate(TxtHasta.Text) Then
                sql += " AND Fecha<=@FechaFinal"
            End If
            ' Records what was applied, for the report header.
            DesdeConsulta = If(IsDate(TxtDesde.Text), TxtDesde.Text, "")
            HastaConsulta = If(IsDate(TxtHasta.Text), TxtHasta.Text, "")
            ' CodCli 0 lists every client.
            If CodCli <> 0 Then
                sql += " AND CodAbonado=@CodigoCliente"
            End If
            ' Sort order follows the radio buttons; with none checked, no ORDER BY is added.
            If rbFecha.Checked Then
                sql += " ORDER BY Fecha ASC, NumFactura ASC"
            ElseIf rbFactura.Checked Then
                sql += " ORDER BY NumFactura ASC"
            ElseIf rbCliente.Checked Then
                sql += " ORDER BY CodAbonado ASC, Fecha ASC"
            End If
            ' Each parameter is added under the same condition as its clause above, so the command
            ' never names a parameter the text lacks.
            cmd = New SqlClient.SqlCommand(sql, db)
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
            ' @Semanal excludes weekly tariff periods both inside the CROSS APPLY and in the outer
            ' WHERE.
            cmd.Parameters.Add("@Semanal", SqlDbType.NVarChar).Value = "S"

            da = New SqlClient.SqlDataAdapter(cmd)
            dtDatos = New DataTable
            da.Fill(dtDatos)
            ' Computed columns: RActual is the new receipt amount, and DeduccionTarifaPlana is the
            ' change in taxable base.
            dtDatos.Columns.Add(New DataColumn("RActual", Type.GetType("System.Double")))
            dtDatos.Columns.Add(New DataColumn("DeduccionTarifaPlana", Type.GetType("System.Double")))

            'revisamos si hay cambios en la tarifa que afecten a la factura

            dtTaPla = New DataTable
            ' All tariff rows of the company; each invoice is matched against them in memory
            ' below.
            sql = "SELECT * FROM TarifaPlanaClientes WHERE Empresa=@Empresa"
            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

            da = New SqlClient.SqlDataAdapter(cmd)
            da.Fill(dtTaPla)
            ' For each invoice, selects the client's tariff rows whose range covers the invoice
            ' date, treating a null start or end as open, and lets the first match decide. The
            ' dates go into the filter string in their text form, which DataTable.Select then
            ' compares as dates.
            For Each dr In dtDatos.Rows
                Dim drX As DataRow() = dtTaPla.Select("Cliente= '" & dr.Item("CodAbonado") & "' AND " &
                "(FechaInicio is null OR FechaInicio <= '" & dr.Item("Fecha") &
                "' ) AND (FechaFinal IS NULL OR FechaFinal >= '" & dr.Item("Fecha") & "')")
                ' No tariff covers the date: the receipt keeps its original amount and no
                ' deduction is set.
                If drX.Length < 1 Then
                    dr.Item("RActual") = dr.Item("Recibo")
                    Continue For
                End If
                ' An 'RE' tariff sets the receipt directly to the tariff Importe and leaves the
                ' invoice columns as loaded.
                If drX(0).Item("Aplicacion") = "RE" Then
                    dr.Item("RActual") = drX(0).Item("Importe")
                    dr.Item("DeduccionTarifaPlana") = DBNull.Value
                Else
                    'bIMPONIBLEREAL
                    Dim dMaxBaseActual As Double = ParseBD(drX(0).Item("Importe"), 0.1)
                    ' Any other tariff replaces the taxable base with the tariff Importe and
                    ' recomputes VAT at the invoice's rate. Example: tariff 50, original base 80
                    ' and IVA 21 give a deduction of 50 - 80 = -30, VAT of 50 × 0.21 = 10.5, and
                    ' 60.5 for both Importe and RActual.
                    Dim dMaxBaseOrigen As Double = ParseBD(dr.Item("BaseImponible"), 0.1)
                    Dim dDeduccion As Double = dMaxBaseActual - dMaxBaseOrigen
                    Dim dImpIVA As Double = dMaxBaseActual * ParseBD(dr.Item("Iva") / 100, 0.1)
                    Dim dMaxBaseActualConIva As Double = dMaxBaseActual + dImpIVA

                    ' BaseImponible keeps the original base, while the other columns are
                    ' overwritten in dtDatos only; nothing reaches the database until
                    ' Guardar_Click.
                    dr.Item("BaseImponibleFacturada") = dMaxBaseActual
                    dr.Item("DeduccionTarifaPlana") = dDeduccion
                    dr.Item("ImporteIVA") = dImpIVA
                    dr.Item("Importe") = dMaxBaseActualConIva
                    dr.Item("RActual") = dMaxBaseActualConIva
                End If
            Next

            ' Binding comes before the totals, so an error while summing still leaves the grid
            ' showing the new rows.
            GridDatos.SetDataBinding(dtDatos, "", True)
            'calculamos las sumas

            Dim SumBase As Double = 0
            Dim SumDed As Double = 0
            Dim SumFac As Double = 0
            Dim SumIVA As Double = 0
            Dim SumTotal As Double = 0
            Dim SumRecibo As Double = 0
            Dim SumRActual As Double = 0
            ' Null cells count as 0 through ParseBD, so 'RE' rows and rows without a tariff add
            ' nothing to SumDed.
            For Each dr In dtDatos.Rows
                SumBase += ParseBD(dr.Item("BaseImponible"), 0.1)
                SumDed += ParseBD(dr.Item("DeduccionTarifaPlana"), 0.1)
                SumFac += ParseBD(dr.Item("BaseImponibleFacturada"), 0.1)
                SumIVA += ParseBD(dr.Item("ImporteIVA"), 0.1)
                SumTotal += ParseBD(dr.Item("Importe"), 0.1)
                SumRecibo += ParseBD(dr.Item("Recibo"), 0.1)
                SumRActual += ParseBD(dr.Item("RActual"), 0.1)
            Next
            ' A total of exactly 0 leaves its box blank; the others use the N format with two
            ' decimals.
            txtSumaBase.Text = IIf(SumBase <> 0, SumBase.ToString("N"), "")
            txtSumaDed.Text = IIf(SumDed <> 0, SumDed.ToString("N"), "")
            txtSumaFac.Text = IIf(SumFac <> 0, SumFac.ToString("N"), "")
            txtSumaIVA.Text = IIf(SumIVA <> 0, SumIVA.ToString("N"), "")
            txtTotal.Text = IIf(SumTotal <> 0, SumTotal.ToString("N"), "")
            txtSumaRecibo.Text = IIf(SumRecibo <> 0, SumRecibo.ToString("N"), "")
            txtSumaRActual.Text = IIf(SumRActual <> 0, SumRActual.ToString("N"), "")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Formats every cell whose text is numeric: zero becomes blank, a magnitude under one cent
    ''' shows as 0,01 or -0,01 so it never looks like zero, and any other value uses the N format.
    ''' Example: 0.004 shows 0,01, and -0.004 shows -0,01.
    ''' </summary>
    Private Sub GridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        If IsNumeric(e.Value) Then
            Dim Numero As Double = Double.Parse(e.Value)
            If Numero = 0 Then
                e.Value = ""
                Exit Sub
            End If
            If Numero > 0 Then
                If Numero < 0.01 Then
                    e.Value = "0,01"
                    Exit Sub
                End If
            ElseIf Numero < 0 Then
                If Numero > -0.01 Then
                    e.Value = "-0,01"
                    Exit Sub
                End If
            End If
            e.Value = Numero.ToString("N")
        End If
    End Sub

    ''' <summary>
    ''' Shared by the three sort buttons; it re-queries only when a non-empty listing exists.
    ''' CheckedChanged fires for the button losing the check as well as the one gaining it, so one
    ''' switch can run MostrarDatos twice.
    ''' </summary>
    Private Sub rbFecha_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbFecha.CheckedChanged, rbFactura.CheckedChanged, rbCliente.CheckedChanged
        If dtDatos Is Nothing Then Exit Sub
        If dtDatos.Rows.Count = 0 Then Exit Sub
        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Rounds to two decimals through the N format, then adds a cent when the input lies exactly
    ''' five thousandths above the rounded value. Example: if 2.345 formats as 2.34, the difference
    ''' is 5 and the result is 2.35; if it formats as 2.35, the difference is -5 and 2.35 is kept.
    ''' </summary>
    Private Function RedondeoLegal(ByVal Numero As Double) As Double
        'para arreglar errores de redondeos
        Dim Temp As String = Numero.ToString("N")
        Dim temp2 As Double = Double.Parse(Temp)

        ' Convert.ToInt16 rounds the difference to a whole number of thousandths, absorbing binary
        ' noise such as 4.9999.
        Dim Temp3 As Integer = Convert.ToInt16(Numero * 1000 - temp2 * 1000)
        If Temp3 = 5 Then temp2 += 0.01
        Return temp2

    End Function

    ''' <summary>
    ''' Returns one " OR Periodo = 'nT'" clause for each quarter, 1T to 4T, judged fully covered
    ''' between the two dates by month alone. The text starts with OR, so the caller must place it
    ''' after another condition, and an empty string means no quarter.
    ''' </summary>
    Private Function Checktrimestre(ByVal FechaI As Date, ByVal fechaF As Date) As String
        Dim primeroT As Boolean = False
        Dim segundoT As Boolean = False
        Dim tercerT As Boolean = False
        Dim cuartoT As Boolean = False
        ' Different years: more than a year apart covers every quarter. Otherwise the start month
        ' decides which quarters up to December count, and the end month decides which quarters
        ' from January count.
        If FechaI.Year < fechaF.Year Then
            If fechaF.Year - FechaI.Year > 1 Then
                primeroT = True
                segundoT = True
                tercerT = True
                cuartoT = True
            End If
            ' Start month 1 covers all four quarters; 2 to 4 from the second; 5 to 7 from the
            ' third; 8 to 10 only the fourth; 11 and 12 none in the start year.
            Select Case FechaI.Month
                Case 1
                    primeroT = True
                    segundoT = True
                    tercerT = True
                    cuartoT = True
                Case 2, 3, 4
                    segundoT = True
                    tercerT = True
                    cuartoT = True
                Case 5, 6, 7
                    tercerT = True
                    cuartoT = True
                Case 8, 9, 10
                    cuartoT = True
            End Select

            ' End month 12 covers all four quarters; 9 to 11 up to the third; 6 to 8 up to the
            ' second; 3 to 5 only the first; 1 and 2 none.
            Select Case fechaF.Month
                Case 12
                    primeroT = True
                    segundoT = True
                    tercerT = True
                    cuartoT = True
                Case 9, 10, 11
                    primeroT = True
                    segundoT = True
                    tercerT = True
                Case 6, 7, 8
                    primeroT = True
                    segundoT = True
                Case 3, 4, 5
                    primeroT = True
            End Select
        ElseIf FechaI.Year = fechaF.Year Then
            ' Same year: a quarter counts when the start month is no later than its first month
            ' and the end month no earlier than its last. Example: January to June gives 1T and
            ' 2T.
            If FechaI.Month = 1 Then
                If fechaF.Month >= 3 Then primeroT = True
            End If
            If FechaI.Month <= 4 Then
                If fechaF.Month >= 6 Then segundoT = True
            End If
            If FechaI.Month <= 7 Then
                If fechaF.Month >= 9 Then tercerT = True
            End If
            If FechaI.Month <= 10 Then
                If fechaF.Month = 12 Then cuartoT = True
            End If
        End If
        Dim sTrimestres As String = ""
        If primeroT Then sTrimestres += " OR Periodo = '1T'"
        If segundoT Then sTrimestres += " OR Periodo = '2T'"
        If tercerT Then sTrimestres += " OR Periodo = '3T'"
        If cuartoT Then sTrimestres += " OR Periodo = '4T'"
        Return sTrimestres
    End Function

    ''' <summary>
    ''' With the lookup grid open, Up and Down move its current row within bounds. With it closed,
    ''' either arrow opens it: with the full list for an empty box, or with the clients whose code
    ''' contains the typed number when there is more than one; with one match or none it stays
    ''' closed.
    ''' </summary>
    Private Sub txtCod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCod.KeyDown
        If GridBuscar.Visible = True Then
            If e.KeyCode = System.Windows.Forms.Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then
                    GridBuscar.Row += 1
                End If
            ElseIf e.KeyCode = System.Windows.Forms.Keys.Up Then
                If GridBuscar.Row > 0 Then
                    GridBuscar.Row -= 1
                End If
            End If

        Else
            If e.KeyCode = System.Windows.Forms.Keys.Down Or e.KeyCode = System.Windows.Forms.Keys.Up Then
                If Not txtCod.Text.Trim = "" Then
                    ' The integer parse drops leading zeros, so "007" matches any code containing 7.
                    Dim codigoBuscado As Integer
                    If Not Integer.TryParse(txtCod.Text, codigoBuscado) Then Exit Sub
                    Dim val As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & codigoBuscado & "*'"
                    Dim foundrows() As DataRow = dtBuscar.Select(val)
                    Dim dtNuevo As New DataTable
                    ' Clone copies only the columns, so dtNuevo starts empty and ImportRow copies
                    ' the matches into it, leaving dtBuscar unfiltered as the source.
                    dtNuevo = dtBuscar.Clone
                    For Each sRow As DataRow In foundrows
                        dtNuevo.ImportRow(sRow)
                    Next
                    If dtNuevo.Rows.Count > 1 Then
                        GridBuscar.DataSource = dtNuevo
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
    ''' Enter takes the grid's current row into both boxes and closes the grid. A backspace in an
    ''' already empty box clears the client, since KeyPress runs before the text changes. Any other
    ''' key is accepted only if numeric.
    ''' </summary>
    Private Sub txtCod_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCod.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(13) Then 'Salir
            If GridBuscar.Visible = True Then
                limpieza = True
                txtCod.Text = GridBuscar(GridBuscar.Row)("CodAbonado")
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar(GridBuscar.Row)("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If
        ElseIf (e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Back) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Delete)) Then
            If txtCod.Text = "" Then
                CodCli = 0
                limpieza = True
                TxtNombre.Text = ""
                limpieza = False
            End If
        ElseIf IsNumeric(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Live filter as the code is typed. Empty or non-numeric text drops the client filter, reloads
    ''' the listing for all clients and closes the grid.
    ''' </summary>
    Private Sub txtCod_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCod.TextChanged
        If limpieza Then Exit Sub
        Dim strCodigo As String = txtCod.Text
        Try
            If strCodigo.Trim = "" OrElse IsNumeric(strCodigo.Trim) = False Then
                TxtNombre.Text = ""
                CodCli = 0
                MostrarDatos()
                GridBuscar.Visible = False
                Exit Sub
            End If
            ' Example: typing 12 with clients 12, 120 and 312 gives three matches and opens the
            ' grid, while 120 alone is a single match.
            Dim val As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & Integer.Parse(txtCod.Text) & "*'"
            Dim foundrows() As DataRow = dtBuscar.Select(val)
            Dim dtNuevo As New DataTable
            dtNuevo = dtBuscar.Clone
            For Each sRow As DataRow In foundrows
                dtNuevo.ImportRow(sRow)
            Next
            If dtNuevo.Rows.Count > 1 Then
                GridBuscar.DataSource = dtNuevo
                GridBuscar.Refresh()
                GridBuscar.Visible = True
            ElseIf dtNuevo.Rows.Count = 0 Then
                Exit Sub
            Else
                ' A single match is taken as the client only when the text equals its code in
                ' full, and the grid closes only if the name box already shows that client too.
                ' FilaSeleccionada and the listing are not updated here.
                If txtCod.Text = dtNuevo.Rows(0).Item("CodAbonado") Then
                    CodCli = dtNuevo.Rows(0).Item("CodAbonado")
                    If TxtNombre.Text = dtNuevo.Rows(0).Item("NombreAbonado") Then
                        GridBuscar.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Works like txtCod_KeyDown but by name. With the grid closed, any key, not only an arrow,
    ''' opens it with the clients whose name contains the text, or with the full list when the box
    ''' is empty.
    ''' </summary>
    Private Sub TxtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtNombre.KeyDown
        If GridBuscar.Visible = True Then
            If e.KeyCode = System.Windows.Forms.Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then
                    GridBuscar.Row += 1
                End If
            End If
            If e.KeyCode = System.Windows.Forms.Keys.Up Then
                If GridBuscar.Row > 0 Then
                    GridBuscar.Row -= 1
                End If
            End If
        Else
            If Not TxtNombre.Text.Trim = "" Then
                ' Quotes are doubled so a name with an apostrophe stays a single string literal in
                ' the Select expression.
                Dim val As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim foundrows() As DataRow = dtBuscar.Select(val)
                Dim dtNuevo As New DataTable
                dtNuevo = dtBuscar.Clone
                Dim sRow As DataRow
                For Each sRow In foundrows
                    dtNuevo.ImportRow(sRow)
                Next
                If dtNuevo.Rows.Count > 1 Then
                    GridBuscar.DataSource = dtNuevo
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
    ''' limpieza is set here, so neither TextChanged handler runs on these assignments.
    ''' </summary>
    Private Sub TxtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtNombre.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(13) Then
            If GridBuscar.Visible = True Then
                limpieza = True
                ' Values come from the grid's current row by column name, and that row may belong
                ' to a filtered copy of dtBuscar.
                txtCod.Text = GridBuscar(GridBuscar.Row)("CodAbonado")
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar(GridBuscar.Row)("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Live name search. A single match that differs from what is shown fills both boxes, sets
    ''' CodCli and moves FilaSeleccionada to that client's row in dtBuscar; an empty box clears the
    ''' client and reloads the listing.
    ''' </summary>
    Private Sub TxtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtNombre.TextChanged
        If limpieza Then Exit Sub
        Try
            If Not TxtNombre.Text.Trim = "" Then
                Dim val As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim foundrows() As DataRow = dtBuscar.Select(val)
                Dim dtNuevo As New DataTable
                dtNuevo = dtBuscar.Clone
                Dim sRow As DataRow
                For Each sRow In foundrows
                    dtNuevo.ImportRow(sRow)
                Next
                If dtNuevo.Rows.Count > 1 Then
                    GridBuscar.DataSource = dtNuevo
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf dtNuevo.Rows.Count = 0 Then
                    Exit Sub
                Else
                    ' Already showing that client with a non-empty code: only the grid is closed.
                    If TxtNombre.Text = dtNuevo.Rows(0).Item("NombreAbonado") AndAlso txtCod.Text <> "" AndAlso txtCod.Text = dtNuevo.Rows(0).Item("CodAbonado") Then
                        GridBuscar.Visible = False
                    Else
                        ' limpieza stays false here, so each text that actually changes raises its
                        ' TextChanged handler, this one included.
                        TxtNombre.Text = dtNuevo.Rows(0).Item("NombreAbonado")
                        Me.txtCod.Text = dtNuevo.Rows(0).Item("CodAbonado")
                        CodCli = dtNuevo.Rows(0).Item("CodAbonado")
                        ' The match comes from a filtered copy, so its position is looked up again
                        ' in dtBuscar for the navigation buttons.
                        For i As Integer = 0 To dtBuscar.Rows.Count - 1
                            If dtBuscar.Rows(i).Item("CodAbonado") = dtNuevo.Rows(0).Item("CodAbonado") Then
                                FilaSeleccionada = i
                                GridBuscar.Visible = False
                                Exit For
                            End If
                        Next
                    End If
                End If
            Else
                ' Clearing a non-empty code also runs txtCod_TextChanged, which reloads the
                ' listing before the call below.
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
    ''' Takes the double-clicked row by column position, 0 for the code and 1 for the name as in the
    ''' Load query, then finds that client in dtBuscar to set FilaSeleccionada; the grid closes only
    ''' once that row is found.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridBuscar.DoubleClick
        limpieza = True
        txtCod.Text = GridBuscar(GridBuscar.Row)(0)
        CodCli = GridBuscar(GridBuscar.Row)(0)
        TxtNombre.Text = GridBuscar(GridBuscar.Row)(1)
        limpieza = False
        For i As Integer = 0 To dtBuscar.Rows.Count - 1
            If dtBuscar.Rows(i).Item("CodAbonado") = GridBuscar(GridBuscar.Row)(0) Then
                FilaSeleccionada = i
                GridBuscar.Visible = False
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows or hides the lookup grid without changing its contents.
    ''' </summary>
    Private Sub btnCom_Click(sender As Object, e As EventArgs) Handles btnCom.Click
        If GridBuscar.Visible = True Then
            GridBuscar.Visible = False
        Else
            GridBuscar.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The report is bound to dtDatos with its computed columns. Header and totals come from the
    ''' text boxes, the dates from the last listing, wrapped in single quotes so Crystal reads them
    ''' as string literals.
    ''' </summary>
    Private Sub Imprimir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Imprimir.Click
        Try
            ' An empty listing has nothing to print.
            If dtDatos.Rows.Count = 0 Then Exit Sub

            'carga datos
            Dim rpt As New crTPApliTarifaPlanaFacturas
            rpt.SetDataSource(dtDatos)

            'cargar parametros
            rpt.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"

            'mostrar clientes
            If txtCod.Text <> "" And TxtNombre.Text <> "" Then
                rpt.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & " - " & TxtNombre.Text.Replace("'", "''") & "'"
            ElseIf txtCod.Text = "" And TxtNombre.Text <> "" Then
                rpt.DataDefinition.FormulaFields("Cliente").Text = "'" & TxtNombre.Text.Replace("'", "''") & "'"
            ElseIf TxtNombre.Text = "" And txtCod.Text <> "" Then
                rpt.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & "'"
            Else
                rpt.DataDefinition.FormulaFields("Cliente").Text = "'Todos'"
            End If
            rpt.DataDefinition.FormulaFields("FDesde").Text = "'" & DesdeConsulta & "'"
            rpt.DataDefinition.FormulaFields("FHasta").Text = "'" & HastaConsulta & "'"
            ' Totals go in as the already formatted text, blank where the sum was 0.
            rpt.DataDefinition.FormulaFields("SumaBase").Text = "'" & txtSumaBase.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaDed").Text = "'" & txtSumaDed.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaFac").Text = "'" & txtSumaFac.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaIVA").Text = "'" & txtSumaIVA.Text & "'"
            rpt.DataDefinition.FormulaFields("Total").Text = "'" & txtTotal.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaRecibo").Text = "'" & txtSumaRecibo.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaRActual").Text = "'" & txtSumaRActual.Text & "'"
            ' The previous report is closed and disposed before it is replaced, so repeated
            ' printing does not keep earlier report objects open.
            If TypeOf crv.ReportSource Is crTPApliTarifaPlanaFacturas Then
                CType(crv.ReportSource, crTPApliTarifaPlanaFacturas).Close()
                CType(crv.ReportSource, crTPApliTarifaPlanaFacturas).Dispose()
            End If
            crv.ReportSource = rpt
            crv.Visible = True
            crv.BringToFront()
            ' Maximized to make room for the viewer; Salir_Click restores the window.
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Integer reading of a database value: Nothing, DBNull or a value Convert.ToInt32 cannot
    ''' convert gives 0, and a fractional value is rounded to the nearest integer, with halves going
    ''' to the even one.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object) As Integer
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToInt32(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Double reading: the second argument only selects this overload and its value is never read;
    ''' Nothing, DBNull or a failed conversion gives 0.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Double) As Double
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToDouble(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' String reading: the second argument only selects this overload, and Nothing, DBNull or a
    ''' failure gives an empty string.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As String) As String
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToString(entrada)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes the current listing to the database one invoice at a time. Each row is re-read from
    ''' ReciboGrafico and FacturaPeaje and skipped with a message if either is missing. 'BI' rows
    ''' then get a new base, VAT and total, plus an extra line for the deduction, and every row is
    ''' recorded in TarifaPlanaFacturas with its Recibo amount set to RActual. The statements run
    ''' one by one with no transaction in this code, so an error stops the loop after earlier
    ''' invoices are already written.
    ''' </summary>
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        If MessageBox.Show("¿Desea aplicar la Tarifa Plana en las facturas visualizadas?", "Aplicar tarifa plana", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then Exit Sub
        Try
            'si hay La Factura la modificamos y se lo indicamos
            For Each dr In dtDatos.Rows

                'comprobamos si existe el recibo
                sql = "SELECT * FROM ReciboGrafico " &
                    "WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                ' Company, client and invoice number identify the invoice in every statement of
                ' the loop.
                cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(dr.Item("NumFactura"))

                Dim dtRec As New DataTable
                da = New SqlClient.SqlDataAdapter(cmd)
                da.Fill(dtRec)
                If dtRec.Rows.Count = 0 Then
                    MessageBox.Show("Ha ocurrido un error con la factura ( " & ParseBD(dr.Item("NumFactura")) & " ) se omitirá en el proceso")
                    Continue For
                End If
                ' Supplies NIF, CUPS, IVA1, ImporteIVA and the reading year and period used below.
                Dim drRec As DataRow = dtRec.Rows(0)

                'compruebas factura
                sql = "SELECT * FROM FacturaPeaje " &
                    "WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"

                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(dr.Item("NumFactura"))

                dtRec = New DataTable
                da = New SqlClient.SqlDataAdapter(cmd)
                da.Fill(dtRec)
                If dtRec.Rows.Count = 0 Then
                    MessageBox.Show("Ha ocurrido un error con la factura ( " & ParseBD(dr.Item("NumFactura")) & " ) se omitirá en el proceso")
                    Continue For
                End If
                ' Supplies the six period consumptions summed into kWhConsumido.
                Dim drFact As DataRow = dtRec.Rows(0)

                'modificamos recibo ReciboGrafico
                'si tiene Base Imponible ajustamos los iva
                If dr.Item("Aplicacion") = "BI" Then
                    ' Base1 and Cuota1 receive the same values as BaseImponible and ImporteIVA.
                    sql = "UPDATE ReciboGrafico SET BaseImponible=@BaseImponible," &
                "Base1=@BaseImponible, " &
                " ImporteIVA=@ImporteIVA, " &
                " Cuota1=@ImporteIVA," &
                " Importe=@Importe " &
                "WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"

                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                    cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(dr.Item("NumFactura"))
                    cmd.Parameters.Add("@BaseImponible", SqlDbType.Float).Value = ParseBD(dr.Item("BaseImponibleFacturada"), 0.1)
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(dr.Item("ImporteIVA"), 0.1)
                    cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dr.Item("Importe"), 0.1)
                    cmd.ExecuteNonQuery()

                    'modificamos factura peaje
                    sql = "UPDATE FacturaPeaje SET " &
                    "BaseImponible=@BaseImponible, " &
                    "Cuotaiva=@ImporteIVA, " &
                    " Total=@Importe " &
                    "WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                    cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(dr.Item("NumFactura"))
                    cmd.Parameters.Add("@BaseImponible", SqlDbType.Float).Value = ParseBD(dr.Item("BaseImponibleFacturada"), 0.1)
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(dr.Item("ImporteIVA"), 0.1)
                    cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dr.Item("Importe"), 0.1)
                    cmd.ExecuteNonQuery()

                    'linea de factura adicional
                    sql = "SELECT MAX(Linea) " &
                    "FROM FacturasMLLineasAdicionales " &
                    "WHERE Empresa=@Empresa AND Cliente=@Cliente AND AñoAFacturar=@AñoAFacturar AND MesAFacturar=@MesAFacturar"
                    ' Next line number among the client's additional lines for that year and
                    ' period is MAX + 1, and 1 when none exist, because ParseBD turns a null MAX
                    ' into 0.
                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                    ' Year and period come from AñoLectura and BimLectura of the graphic receipt.
                    cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(drRec.Item("AñoLectura"))
                    cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(drRec.Item("BimLectura"))
                    Dim iLin As Integer = ParseBD(cmd.ExecuteScalar)
                    iLin += 1

                    sql = "INSERT INTO facturasMLLineasAdicionales  " &
                    "(Empresa, Cliente, AñoAFacturar, MesAFacturar, Linea, CodigoBiblioteca, Descripcion," &
                    "Cantidad, PrecioUnitario ,Importe ,FacturaIncluida) " &
                    "VALUES(@Empresa, @Cliente, @AñoAFacturar, @MesAFacturar, @Linea, @CodigoBiblioteca, @Descripcion," &
                    "@Cantidad, @PrecioUnitario, @Importe, @FacturaIncluida)"

                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                    cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(drRec.Item("AñoLectura"))
                    cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(drRec.Item("BimLectura"))
                    cmd.Parameters.Add("@Linea", SqlDbType.Int).Value = iLin
                    ' Library code 500, quantity 1, and the deduction as both unit price and
                    ' amount, so a deduction of -30 adds a line of -30.
                    cmd.Parameters.Add("@CodigoBiblioteca", SqlDbType.Int).Value = 500
                    cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = "Aplicacion de Tarifa Plana"
                    cmd.Parameters.Add("@Cantidad", SqlDbType.Int).Value = 1
                    cmd.Parameters.Add("@PrecioUnitario", SqlDbType.Float).Value = ParseBD(dr.Item("DeduccionTarifaPlana"), 0.1)
                    cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dr.Item("DeduccionTarifaPlana"), 0.1)
                    ' Links the added line to the invoice it was applied to.
                    cmd.Parameters.Add("@FacturaIncluida", SqlDbType.Int).Value = ParseBD(dr.Item("NumFactura"))
                    cmd.ExecuteNonQuery()

                    'insertamos linea en facturas peaje
                    sql = "SELECT MAX(Linea) FROM facturapeajelineas WHERE Empresa=@Empresa AND CodAbonado=@Cliente " &
                    "AND Año=@AñoAFacturar AND Mes=@MesAFacturar and NumFactura=@Factura"
                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                    cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(drRec.Item("AñoLectura"))
                    cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(drRec.Item("BimLectura"))
                    cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(dr.Item("NumFactura"))
                    ' Same MAX + 1 numbering, here counted per invoice within facturapeajelineas.
                    iLin = ParseBD(cmd.ExecuteScalar)
                    iLin += 1
                    sql = "INSERT INTO facturapeajelineas (Empresa, Año, Mes, CodAbonado, NumFactura, Linea, " &
                    "CodigoBiblioteca, Descripcion," &
                    "Cantidad, PrecioUnitario, Importe, TipoPeriodo, AM) " &
                    "VALUES(@Empresa, @AñoAFacturar, @MesAFacturar, @Cliente, @FacturaIncluida, @Linea, " &
                    "@CodigoBiblioteca, @Descripcion," &
                    "@Cantidad, @PrecioUnitario, @Importe, @TipoPeriodo, @AM)"

                    cmd = New SqlClient.SqlCommand(sql, db)
                    cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                    cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(drRec.Item("AñoLectura"))
                    cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(drRec.Item("BimLectura"))
                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                    cmd.Parameters.Add("@FacturaIncluida", SqlDbType.Int).Value = ParseBD(dr.Item("NumFactura"))
                    cmd.Parameters.Add("@Linea", SqlDbType.Int).Value = iLin
                    cmd.Parameters.Add("@CodigoBiblioteca", SqlDbType.Int).Value = 500
                    cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = "Aplicacion de Tarifa Plana"
                    cmd.Parameters.Add("@Cantidad", SqlDbType.Int).Value = 1
                    cmd.Parameters.Add("@PrecioUnitario", SqlDbType.Float).Value = ParseBD(dr.Item("DeduccionTarifaPlana"), 0.1)
                    cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dr.Item("DeduccionTarifaPlana"), 0.1)
                    ' TipoPeriodo and AM are copied from the listing row.
                    cmd.Parameters.Add("@TipoPeriodo", SqlDbType.NVarChar).Value = dr.Item("TipoPeriodo").ToString
                    cmd.Parameters.Add("@AM", SqlDbType.NVarChar).Value = dr.Item("AM").ToString
                    cmd.ExecuteNonQuery()
                End If
                'INSERTAMOS FACTURA EN TARIFA PLANA FACTURAS
                sql = "SELECT COUNT(*) FROM TarifaPlanaFacturas WHERE Empresa=@Empresa AND Factura=@Factura AND " &
                "FechaFactura = @FechaFactura AND Cliente=@Cliente"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = ParseBD(dr.Item("NumFactura"))
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(dr.Item("Fecha"))
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                ' An existing record for this invoice, date and client is updated when the count
                ' is exactly one; any other count inserts a new record. Both statements share the
                ' parameter list built below.
                If cmd.ExecuteScalar = 1 Then
                    sql = "Update TarifaPlanaFacturas SET " &
                "FechaFactura = @FechaFactura, " &
                " Cliente = @Cliente," &
                "NombreCliente = @NombreCliente," &
                "DNI = @DNI," &
                "CUPS = @CUPS, " &
                " Tipo = @Tipo," &
                " Aplicacion = @Aplicacion, " &
                " BaseImponibleReal = @BaseImponibleReal, " &
                " PorcIVAOrigen=@PorcIVAOrigen," &
                " ImporteIVAOrigen=@ImporteIVAOrigen, " &
                " DeduccionTarifaPlana = @DeduccionTarifaPlana, " &
                " BaseImponibleFacturada = @BaseImponibleFacturada," &
                " PorcIVA=@PorcIVA," &
                " ImporteIVA = @ImporteIVA," &
                " ImporteFactura = @ImporteFactura," &
                " ImporteReciboOrigen=@ImporteReciboOrigen," &
                " ImporteReciboActual=@ImporteReciboActual ," &
                "kWhConsumido = @kWhConsumido " &
                "WHERE Empresa=@Empresa AND Factura=@Factura"

                Else
                    sql = "INSERT INTO TarifaPlanaFacturas " &
                     "(Empresa,Factura ,FechaFactura,Cliente,NombreCliente,DNI,CUPS, Tipo, Aplicacion, BaseImponibleReal, " &
                     "PorcIVAOrigen, ImporteIVAOrigen, DeduccionTarifaPlana," &
                     "BaseImponibleFacturada, PorcIVA, ImporteIVA,ImporteFactura,ImporteReciboOrigen, " &
                     "ImporteReciboActual ,kWhConsumido) VALUES" &
            "(@Empresa,@Factura,@FechaFactura,@Cliente,@NombreCliente,@DNI,@CUPS,@Tipo,@Aplicacion,@BaseImponibleReal," &
                     "@PorcIVAOrigen,@ImporteIvaOrigen,@DeduccionTarifaPlana,@BaseImponibleFacturada," &
                     "@PorcIVA,@ImporteIVA,@ImporteFactura,@ImporteReciboOrigen,@ImporteReciboActual,@kWhConsumido)"

                End If
                ' The UPDATE matches on company and invoice only, while the count above also
                ' checked the date and client.
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = ParseBD(dr.Item("NumFactura"))
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(dr.Item("Fecha"))
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                cmd.Parameters.Add("@NombreCliente", SqlDbType.NVarChar).Value = ParseBD(dr.Item("NombreAbonado"), "")
                cmd.Parameters.Add("@DNI", SqlDbType.NVarChar).Value = ParseBD(drRec.Item("NIF"), "")
                cmd.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = ParseBD(drRec.Item("CUPS"), "")
                cmd.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = ParseBD(dr.Item("Tipo"), "")
                cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = ParseBD(dr.Item("Aplicacion"), "")
                cmd.Parameters.Add("@BaseImponibleReal", SqlDbType.Float).Value = ParseBD(dr.Item("BaseImponible"), 0.1)
                cmd.Parameters.Add("@PorcIVAOrigen", SqlDbType.Float).Value = ParseBD(drRec.Item("IVA1"), 0.1)
                cmd.Parameters.Add("@ImporteIVAOrigen", SqlDbType.Float).Value = ParseBD(drRec.Item("ImporteIVA"), 0.1)
                cmd.Parameters.Add("@DeduccionTarifaPlana", SqlDbType.Float).Value = ParseBD(dr.Item("DeduccionTarifaPlana"), 0.1)
                ' Only 'BI' rows store the new base, rate and VAT; other rows store nulls in those
                ' three columns.
                If dr.Item("Aplicacion") = "BI" Then
                    cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = ParseBD(dr.Item("BaseImponibleFacturada"), 0.1)
                    cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = ParseBD(drRec.Item("IVA1"), 0.1)
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(dr.Item("ImporteIVA"), 0.1)
                Else
                    cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = DBNull.Value
                    cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = DBNull.Value
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = DBNull.Value
                End If
                cmd.Parameters.Add("@ImporteFactura", SqlDbType.Float).Value = ParseBD(dr.Item("Importe"), 0.1)
                cmd.Parameters.Add("@ImporteReciboOrigen", SqlDbType.Float).Value = ParseBD(dr.Item("Recibo"), 0.1)
                cmd.Parameters.Add("@ImporteReciboActual", SqlDbType.Float).Value = ParseBD(dr.Item("RActual"), 0.1)
                ' Total consumption is the sum of periods P1 to P6, with nulls counted as 0.
                cmd.Parameters.Add("@kWhConsumido", SqlDbType.Float).Value = ParseBD(drFact.Item("TotConsumoP1"), 0.1) +
                    ParseBD(drFact.Item("TotConsumoP2"), 0.1) +
                    ParseBD(drFact.Item("TotConsumoP3"), 0.1) +
                    ParseBD(drFact.Item("TotConsumoP4"), 0.1) +
                    ParseBD(drFact.Item("TotConsumoP5"), 0.1) +
                    ParseBD(drFact.Item("TotConsumoP6"), 0.1)
                cmd.ExecuteNonQuery()

                'modificamos el importe en el recibo
                sql = "UPDATE RECIBO SET " &
                "IMPORTE=@Importe, " &
                "IMPORTE_EUROS=@Importe  " &
                "WHERE CODIGO_EMPRESA = @Empresa AND CODIGO_CLIENTE=@Cliente AND CODIGO_FACTURA = @Factura"
                ' Every saved row, whatever its Aplicacion, sets the receipt amount and its euro
                ' copy to RActual: the tariff amount for 'RE', the recomputed total for other
                ' tariffs, and the original amount when no tariff covered the date.
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(dr.Item("CodAbonado"))
                cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(dr.Item("NumFactura"))
                cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(dr.Item("RActual"), 0.1)
                cmd.ExecuteNonQuery()
            Next

            MessageBox.Show("Proceso terminado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information _
                , MessageBoxDefaultButton.Button1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
        ' Runs even after an error, so the list then shows only invoices not yet recorded in
        ' TarifaPlanaFacturas.
        MostrarDatos()
    End Sub

End Class
