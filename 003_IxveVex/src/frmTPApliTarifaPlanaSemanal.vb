' Lists the invoices of clients on a weekly flat-rate plan that have not yet had it applied, works
' out for each one how much of the client's pending advance receipts reduces its receipt, and
' writes that result back to the database when the user confirms. The client list loaded at start
' feeds the code and name search boxes, the pop-up GridBuscar and the first, previous, next and
' last buttons. These set CodCli and, in most cases, FilaSeleccionada, while the limpieza flag
' stops the boxes' change handlers from reacting when code fills them. MostrarDatos builds the
' query from the date boxes, CodCli and the sort option, then fills dtDatos, adds the RActual and
' DeduccionTarifaPlana columns and computes the totals. Imprimir and Guardar both work from
' dtDatos as last shown, so a query must have run first. Guardar ends by querying again, and the
' invoices it handled are then left out by the query's NOT IN on FacturaRecibo.
Imports C1.Win.C1TrueDBGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports ClosedXML.Excel
Imports Ionic.Zip
Public Class frmTPApliTarifaPlanaSemanal
    'Fechas Listado
    Dim Fecha1, Fecha2 As DateTime
    'Para el Buscador
    Dim cmd As SqlClient.SqlCommand
    ''' <summary>
    ''' Client list loaded once at start, one code and name per row. Every search filter, the pop-up
    ''' list and the navigation buttons index into it, so FilaSeleccionada is a row number of this
    ''' table.
    ''' </summary>
    Dim dtBuscar As DataTable
    ''' <summary>
    ''' The command and adapter are shared fields, but each query builds new ones before filling, so
    ''' nothing carries over from one call to the next.
    ''' </summary>
    Dim da As SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Rows of the last query plus the computed RActual and DeduccionTarifaPlana columns. Imprimir
    ''' prints this table and Guardar writes it back, so both use the figures as last shown.
    ''' </summary>
    Dim dtDatos As DataTable
    Dim dtTaPla As DataTable
    'Para el bloque de ir al primero, anterior,siguiente y último
    Dim FilaSeleccionada As Integer
    ''' <summary>
    ''' CodCli 0 means no client is chosen and the query covers every client; any other value adds a
    ''' CodAbonado filter. sql holds whichever statement was built last.
    ''' </summary>
    Dim sql As String, CodCli As Integer
    ''' <summary>
    ''' Set to True while code writes into txtCod or TxtNombre, so that their TextChanged handlers
    ''' return at once instead of filtering the list again. Each writer sets it back to False
    ''' afterwards.
    ''' </summary>
    Dim limpieza As Boolean = False
    ''' <summary>
    ''' Date texts used by the last query, empty when a box held no valid date. The report prints
    ''' these, so its header matches the rows whatever the boxes hold now.
    ''' </summary>
    Dim DesdeConsulta As String = ""
    Dim HastaConsulta As String = ""

    ''' <summary>
    ''' Loads each client that has a weekly ('S') flat-rate entry of a type other than 'RF' and at
    ''' least one ReciboGrafico row in the current company. DISTINCT leaves one row per code and
    ''' name pair. With no rows the pop-up list is unbound, but dtBuscar stays an empty table, which
    ''' the navigation handlers test before indexing.
    ''' </summary>
    Private Sub frmAplitarifaPlanaFacturas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            sql = "SELECT DISTINCT ReciboGrafico.CodAbonado, ReciboGrafico.NombreAbonado " &
                "FROM ReciboGrafico inner join TarifaPlanaClientes on REcibografico.empresa=TarifaPlanaClientes.empresa and ReciboGrafico.codabonado=TarifaPlanaClientes.Cliente " &
                "WHERE ReciboGrafico.empresa=@empresa and TarifaPlanaClientes.Tipo<>'RF' and TarifaPlanaClientes.Periodo='S' "

            cmd = New SqlClient.SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            da = New SqlClient.SqlDataAdapter(cmd)
            dtBuscar = New DataTable
            da.Fill(dtBuscar)
            If dtBuscar.Rows.Count = 0 Then
                GridBuscar.DataSource = Nothing
            Else
                GridBuscar.SetDataBinding(dtBuscar, "", True)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Siguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        ' On error the message is shown and Resume Next carries on at the statement after the one
        ' that failed, so the later steps, including the query, still run.
        On Error GoTo err_siguiente
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' With no client chosen the index is set to -1, so the first press lands on row 0 rather
        ' than on the row after an old index.
        If CodCli = 0 Then FilaSeleccionada = -1
        ' At the last row the index stays where it is and no query runs.
        If FilaSeleccionada = dtBuscar.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        ' Writes the new client's name and code with limpieza on, then runs the query for it
        ' through the Visualizar button.
        FilaSeleccionada = FilaSeleccionada + 1
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada).Item("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada).Item("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False

        Visualizar.PerformClick()
        Exit Sub

err_siguiente:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Steps back one row and stops with a message at row 0. Unlike Siguiente it does not test
    ''' CodCli, so after a client was picked by typing it moves back from whatever FilaSeleccionada
    ''' last held.
    ''' </summary>
    Private Sub Anterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Anterior.Click
        On Error GoTo err_anterior
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        If FilaSeleccionada = 0 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada - 1
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada).Item("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada).Item("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False

        Visualizar.PerformClick()
        Exit Sub

err_anterior:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to row 0 of dtBuscar and queries that client; the empty-table exit is the only bound
    ''' check it needs.
    ''' </summary>
    Private Sub Primero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Primero.Click
        On Error GoTo err_primero
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = 0
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada).Item("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada).Item("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False

        ' PerformClick goes through Visualizar_Click, so MostrarDatos runs with the CodCli just
        ' set.
        Visualizar.PerformClick()
        Exit Sub

err_primero:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to the last row, Rows.Count - 1; for a list of three clients that is index 2.
    ''' </summary>
    Private Sub Ultimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        On Error GoTo err_primero
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = dtBuscar.Rows.Count - 1
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada).Item("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada).Item("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False

        Visualizar.PerformClick()
        Exit Sub

err_primero:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Enter moves to TxtHasta with its text selected and is swallowed. '/' passes through, and any
    ''' other character is rejected when compruebaNumero returns 0 for its character code.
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
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves to TxtNombre with its text selected. Other keys follow the same '/' and
    ''' compruebaNumero rule as TxtDesde.
    ''' </summary>
    Private Sub TxtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                TxtNombre.Focus()
                TxtNombre.SelectionStart = 0
                TxtNombre.SelectionLength = TxtNombre.Text.Length()
                e.Handled = True
            End If
            If e.KeyChar = "/" Then Exit Sub
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Serves both pickers and tells them apart by control name. The chosen date is written into
    ''' the matching box as dd/MM/yyyy, and that box's Leave handler is called directly, so
    ''' validation and the Fecha field update happen as if the date had been typed. The Leave
    ''' handlers never read their EventArgs, so Nothing is passed.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(sender As Object, e As EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
        Try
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
    ''' Accepts the text only if IsDate parses it under the current culture and it lies between
    ''' DTPDesde's MinDate and MaxDate, the range the picker can take when its Text is set below.
    ''' Accepted text is rewritten as dd/MM/yyyy and copied to the picker; Fecha1 changes only when
    ''' the day differs. The query itself reads the box text, not Fecha1.
    ''' </summary>
    Private Sub TxtDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) AndAlso DateTime.Parse(TxtDesde.Text) >= DTPDesde.MinDate AndAlso Not DateTime.Parse(TxtDesde.Text) > DTPDesde.MaxDate Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then
                        Fecha1 = CDate(TxtDesde.Text)
                    End If
                Else
                    ' Rejected text stays in the box with all of it selected, and focus returns
                    ' there so it can be retyped.
                    MsgBox("La Fecha no es correcta")
                    TxtDesde.Focus()
                    'seleccionamos todo el contenido del textbox
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = TxtDesde.Text.Length
                End If
                'sino se ha introducido nada en el textbox fecha
            Else
                ' An empty box resets Fecha1 to #1/1/0001#, the DateTime default.
                If Fecha1 <> #1/1/0001# Then
                    Fecha1 = #1/1/0001#
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same rules as TxtDesde_Leave, checked against DTPHasta's range and stored in Fecha2.
    ''' </summary>
    Private Sub TxtHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHasta.Leave
        Try
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) AndAlso DateTime.Parse(TxtHasta.Text) >= DTPHasta.MinDate AndAlso Not DateTime.Parse(TxtHasta.Text) > DTPHasta.MaxDate Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then
                        Fecha2 = CDate(TxtHasta.Text)
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    'seleccionamos todo el contenido del textbox
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = TxtHasta.Text.Length
                End If
                'sino se ha introducido nada en el textbox fecha
            Else
                If Fecha2 <> #1/1/0001# Then
                    Fecha2 = #1/1/0001#
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' With the report viewer open, the first press hides it and restores the window that Imprimir
    ''' maximised. Only a press with the viewer hidden closes the form.
    ''' </summary>
    Private Sub Salir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Salir.Click
        If crv.Visible Then
            crv.Visible = False
            Me.WindowState = FormWindowState.Normal
        Else
            Me.Close()
        End If
    End Sub

    Private Sub Visualizar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Visualizar.Click
        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Rebuilds the invoice grid and the totals. A from-date later than the to-date stops it before
    ''' any query. The check runs only when both boxes hold dates, so one empty box skips it.
    ''' </summary>
    Private Sub MostrarDatos()
        If IsDate(TxtDesde.Text) And IsDate(TxtHasta.Text) Then
            If DateTime.Parse(TxtDesde.Text) > DateTime.Parse(TxtHasta.Text) Then
                MessageBox.Show("La fecha inicial no puede ser superior a la fecha final")
                Exit Sub
            End If
        End If
        ' Each ReciboGrafico invoice of the company is joined to its Recibo row for the receipt
        ' amount and to the client's weekly flat-rate rows. Invoices whose number already appears
        ' as FacturaRecibo in TarifaPlanaFacturas are left out, which is how invoices handled by
        ' Guardar drop off the list. BaseImponible is read twice so the grid also has a
        ' BaseImponibleFacturada column. DISTINCT merges rows only when every selected column
        ' matches, so a client with two weekly rows that differ in Tipo or Aplicacion gets each
        ' invoice twice.
        sql = "SELECT DISTINCT RG.Fecha, RG.NumFactura, RG.CodAbonado, RG.NombreAbonado, " &
              " RG.NIF, RG.CUPS, TPC.TIPO, TPC.Aplicacion, RG.BaseImponible, " &
              " RG.BaseImponible AS BaseImponibleFacturada, RG.ImporteIVA, RG.Importe, " &
              " R.IMPORTE AS Recibo, RG.TipoPeriodo, RG.AM " &
              "FROM ReciboGrafico RG INNER JOIN Recibo R ON RG.CodAbonado = R.CODIGO_CLIENTE " &
              " AND RG.NumFactura=R.CODIGO_FACTURA AND RG.Empresa=R.CODIGO_EMPRESA INNER JOIN TarifaPlanaClientes TPC ON RG.Empresa=TPC.Empresa AND RG.CodAbonado=TPC.Cliente" &
              " WHERE RG.Empresa=@Empresa and TPC.Periodo=@Semana AND RG.NumFactura NOT IN (select distinct FacturaRecibo from TarifaPlanaFacturas where FacturaRecibo is not null and Empresa=@Empresa )"

        ' A filter is added only for a box that holds a date, and the matching parameter below
        ' uses the same test, so the SQL never names a parameter that was not added.
        If IsDate(TxtDesde.Text) Then sql += " AND Fecha>=@FechaInicial"
        If IsDate(TxtHasta.Text) Then sql += " AND Fecha<=@FechaFinal"
        ' Saved for the report header; a box without a valid date is saved as empty.
        DesdeConsulta = If(IsDate(TxtDesde.Text), TxtDesde.Text, "")
        HastaConsulta = If(IsDate(TxtHasta.Text), TxtHasta.Text, "")
        If CodCli <> 0 Then sql += " AND CodAbonado=@CodigoCliente"
        ' With no sort option checked no ORDER BY is added. The order also decides how the loop
        ' below splits a client's pending advances among that client's rows.
        If rbFecha.Checked = True Then
            sql = sql & " ORDER BY Fecha ASC, NumFactura ASC"
        ElseIf rbFactura.Checked = True Then
            sql = sql & " ORDER BY NumFactura ASC"
        ElseIf rbCliente.Checked = True Then
            sql = sql & " ORDER BY CodAbonado ASC, Fecha ASC"
        End If

        cmd = New SqlClient.SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

        If IsDate(TxtDesde.Text) Then cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = DateTime.Parse(TxtDesde.Text)
        If IsDate(TxtHasta.Text) Then cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = DateTime.Parse(TxtHasta.Text)
        If CodCli <> 0 Then cmd.Parameters.Add("@CodigoCliente", SqlDbType.Int).Value = CodCli
        ' Weekly period code for TarifaPlanaClientes.Periodo, the same 'S' the client list filters
        ' on.
        cmd.Parameters.Add("@Semana", SqlDbType.NVarChar).Value = "S"
        da = New SqlClient.SqlDataAdapter(cmd)

        dtDatos = New DataTable
        da.Fill(dtDatos)
        ' Added after Fill so the query's own columns keep their positions; the loop below fills
        ' them for each row.
        dtDatos.Columns.Add("RActual", Type.GetType("System.Double"))
        dtDatos.Columns.Add("DeduccionTarifaPlana", Type.GetType("System.Double"))
        dtTaPla = New DataTable
        ' For each invoice, sums the pending 'SR' advance amounts of that client dated on or
        ' before the invoice, where FacturaRecibo is NULL or 0. Example: a receipt of 120.00 with
        ' pending entries of 30.00 and 25.00 gives DeduccionTarifaPlana 55.00 and RActual 65.00.
        ' Guardar gives each entry to the first row of the client dated on or after it, so a later
        ' row of the same client counts only the entries after the latest date counted before it.
        Dim fechaContada As New Dictionary(Of Integer, Date)
        Dim importeContado As New Dictionary(Of Integer, Double)
        For Each item In dtDatos.Rows
            ' Same WHERE clause as the listing and marking queries in Guardar. Changing one
            ' without the others makes the deduction shown here differ from what Guardar records.
            cmd = New SqlClient.SqlCommand("Select sum(ImporteReciboOrigen) as Importe " &
                                       "from TarifaPlanaFacturas where Empresa=@Empresa and Cliente=@Cliente and Aplicacion=@Aplicacion and FechaFactura<=@FechaFactura " &
                                       "and isnull(FacturaRecibo,0)=@FacturaRecibo  ", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
            cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = "SR"
            cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(item.Item("Fecha"))
            cmd.Parameters.Add("@FacturaRecibo", SqlDbType.Int).Value = 0
            da = New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)
            Dim cliente As Integer = ParseBD(item.Item("CodAbonado"))
            ' For one client with pending advances of 30 dated before invoice A and 20 dated
            ' between A and a later invoice B, processed A then B: A's sum is 30, so it deducts 30
            ' and records A's date and 30. B's sum is 50, less the 30 already counted, so it
            ' deducts 20. If B is processed first it deducts 50, and A, dated before B, then gets
            ' none.
            If fechaContada.ContainsKey(cliente) AndAlso Date.Parse(item.Item("Fecha")) <= fechaContada(cliente) Then
                item.Item("DeduccionTarifaPlana") = DBNull.Value
                item.Item("RActual") = item.Item("Recibo")
            ElseIf dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0).Item("Importe")) Then
                Dim yaContado As Double = 0
                importeContado.TryGetValue(cliente, yaContado)
                item.Item("DeduccionTarifaPlana") = dt.Rows(0).Item("Importe") - yaContado
                item.Item("RActual") = item.Item("Recibo") - item.Item("DeduccionTarifaPlana")
                fechaContada(cliente) = Date.Parse(item.Item("Fecha"))
                importeContado(cliente) = dt.Rows(0).Item("Importe")
            Else
                item.Item("DeduccionTarifaPlana") = DBNull.Value
                item.Item("RActual") = item.Item("Recibo")
            End If
        Next
        ' Bound before the totals loop, which only reads dtDatos.
        GridDatos.SetDataBinding(dtDatos, "", True)
        Dim sumaBase As Double = 0
        Dim sumaDed As Double = 0
        Dim SumaFac As Double = 0
        Dim sumaIVA As Double = 0
        Dim sumaTotal As Double = 0
        Dim sumaRec As Double = 0
        Dim sumaActual As Double = 0

        ' ParseBD's Double overload turns DBNull into 0, so rows without a deduction add nothing
        ' to sumaDed. The 0.1 argument only selects that overload.
        For Each fila In dtDatos.Rows
            sumaBase += ParseBD(fila("BaseImponible"), 0.1)
            sumaDed += ParseBD(fila("DeduccionTarifaPlana"), 0.1)
            SumaFac += ParseBD(fila("BaseImponibleFacturada"), 0.1)
            sumaIVA += ParseBD(fila("ImporteIVA"), 0.1)
            sumaTotal += ParseBD(fila("Importe"), 0.1)
            sumaRec += ParseBD(fila("Recibo"), 0.1)
            sumaActual += ParseBD(fila("RActual"), 0.1)
        Next

        ' A zero total shows as an empty box, in line with how the grid blanks zeros. Imprimir
        ' copies these texts to the report as they are.
        txtSumaBase.Text = CType(IIf(sumaBase <> 0, sumaBase.ToString("N"), ""), String)
        txtSumaDed.Text = CType(IIf(sumaDed <> 0, sumaDed.ToString("N"), ""), String)
        txtSumaFac.Text = CType(IIf(SumaFac <> 0, SumaFac.ToString("N"), ""), String)
        txtSumaIVA.Text = CType(IIf(sumaIVA <> 0, sumaIVA.ToString("N"), ""), String)
        txtTotal.Text = CType(IIf(sumaTotal <> 0, sumaTotal.ToString("N"), ""), String)
        txtSumaRecibo.Text = CType(IIf(sumaRec <> 0, sumaRec.ToString("N"), ""), String)
        txtSumaRActual.Text = CType(IIf(sumaActual <> 0, sumaActual.ToString("N"), ""), String)

    End Sub


    ''' <summary>
    ''' Only numeric cell values are reformatted. Zero shows blank, and magnitudes under one cent
    ''' show as 0,01 or -0,01 instead of rounding to zero; that text is a fixed literal with a comma
    ''' whatever the culture. The rest use the culture's N format with two decimals, so 1234.5 shows
    ''' as 1,234.50 or 1.234,50 depending on the culture.
    ''' </summary>
    Private Sub GridDatos_FormatText(sender As Object, e As FormatTextEventArgs) Handles GridDatos.FormatText
        If IsNumeric(e.Value) Then
            If Double.Parse(e.Value) = 0.0 Then
                e.Value = ""
            ElseIf Double.Parse(e.Value) > 0 And Double.Parse(e.Value) < 0.01 Then
                e.Value = "0,01"
            ElseIf Double.Parse(e.Value) < 0 And Double.Parse(e.Value) > -0.01 Then
                e.Value = "-0,01"
            Else
                e.Value = Double.Parse(e.Value).ToString("N")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the three sort options. The order is applied in SQL, so it re-runs the query, but
    ''' only once a result is already on screen.
    ''' </summary>
    Private Sub rbFecha_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFecha.CheckedChanged, rbFactura.CheckedChanged, rbCliente.CheckedChanged
        If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then Exit Sub
        MostrarDatos()
    End Sub

    ''' <summary>
    ''' Rounds to two decimals through the culture's N format and reads the text back with
    ''' Double.Parse in the same culture. It then takes the thousandths left over, Numero*1000 minus
    ''' the rounded value*1000, converted to an integer, and adds one cent when that residue is
    ''' exactly 5. For 1.2349 the text gives 1.23 and the residue 1234.9 - 1230 converts to 5, so
    ''' 1.24 is returned. For 1.2344 the residue is 4 and 1.23 is kept.
    ''' </summary>
    Private Function RedondeoLegal(Numero As Double) As Double
        Dim Sep As String
        Dim A1 As Double
        Dim A2 As Integer

        Sep = Numero.ToString("N")

        A1 = Double.Parse(Sep)
        A2 = Convert.ToInt16((Numero * 1000) - (A1 * 1000))

        If A2 = 5 Then
            A1 = A1 + 0.01
        End If

        Return A1
    End Function

    ''' <summary>
    ''' Builds an SQL fragment with one Periodo = 'nT' term for each quarter the range covers. Each
    ''' term starts with ' OR ', so the text can only follow an existing condition. No covered
    ''' quarter gives an empty string, and a start year after the end year sets no quarter.
    ''' </summary>
    Private Function Checktrimestre(FechaI As Date, fechaF As Date) As String
        Dim T1 As Boolean = False
        Dim T2 As Boolean = False
        Dim T3 As Boolean = False
        Dim T4 As Boolean = False

        ' Across years, a gap of more than one year sets all four quarters. Otherwise the start
        ' month sets the quarters still ahead in its year and the end month sets those already
        ' reached in the final year. Starting in month 11 and ending in month 4 of the next year
        ' gives only ' OR Periodo = '1T''.
        If FechaI.Year < fechaF.Year Then
            If fechaF.Year - FechaI.Year > 1 Then
                T1 = True
                T2 = True
                T3 = True
                T4 = True
            End If
            Select Case FechaI.Month
                Case 1
                    T1 = True
                    T2 = True
                    T3 = True
                    T4 = True
                Case 2, 3, 4
                    T2 = True
                    T3 = True
                    T4 = True
                Case 5, 6, 7
                    T3 = True
                    T4 = True
                Case 8, 9, 10
                    T4 = True
            End Select
            Select Case fechaF.Month
                Case 12
                    T1 = True
                    T2 = True
                    T3 = True
                    T4 = True
                Case 9, 10, 11
                    T1 = True
                    T2 = True
                    T3 = True
                Case 6, 7, 8
                    T1 = True
                    T2 = True
                Case 3, 4, 5
                    T1 = True
            End Select
        ElseIf FechaI.Year = fechaF.Year Then
            If FechaI.Month = 1 Then
                If Not fechaF.Month < 3 Then T1 = True
            End If
            If FechaI.Month <= 4 Then
                If Not fechaF.Month < 6 Then T2 = True
            End If
            If FechaI.Month <= 7 Then
                If Not fechaF.Month < 9 Then T3 = True
            End If
            If FechaI.Month <= 10 Then
                If fechaF.Month = 12 Then T4 = True
            End If
        End If

        Dim condicionTrimestres As String = ""
        If T1 Then condicionTrimestres &= " OR Periodo = '1T'"
        If T2 Then condicionTrimestres &= " OR Periodo = '2T'"
        If T3 Then condicionTrimestres &= " OR Periodo = '3T'"
        If T4 Then condicionTrimestres &= " OR Periodo = '4T'"

        Return condicionTrimestres
    End Function

    ''' <summary>
    ''' With the list open the Down and Up arrow keys move its selection within
    ''' its bounds. With the list closed, only an arrow key opens it.
    ''' </summary>
    Private Sub txtCod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCod.KeyDown
        If GridBuscar.Visible = True Then
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then GridBuscar.Row += 1
            ElseIf e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then GridBuscar.Row -= 1
            End If
        Else
            If e.KeyCode <> Keys.Down And e.KeyCode <> Keys.Up Then Exit Sub
            If txtCod.Text.Trim <> "" Then
                ' Codes are matched as text containing the typed digits, so typing 12 also matches
                ' 112 and 1205. The integer parse drops leading zeros, so "007" searches for 7.
                Dim codigoBuscado As Integer
                If Not Integer.TryParse(txtCod.Text, codigoBuscado) Then Exit Sub
                Dim strFiltro As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & codigoBuscado & "*'"
                Dim rows() As DataRow = dtBuscar.Select(strFiltro)
                Dim dt As New DataTable
                dt = dtBuscar.Clone()
                For Each row As DataRow In rows
                    dt.ImportRow(row)
                Next
                ' A single match leaves the list closed. A client is then chosen by typing its
                ' exact code, which txtCod_TextChanged picks up.
                If dt.Rows.Count > 1 Then
                    GridBuscar.DataSource = dt
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                End If
            Else
                ' An empty box opens the full client list.
                GridBuscar.DataSource = dtBuscar
                GridBuscar.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' KeyPress runs before the key changes the text. Enter with the list open takes the
    ''' highlighted row as the client and fills both boxes with limpieza on. FilaSeleccionada is not
    ''' moved, and no query runs until Visualizar is pressed.
    ''' </summary>
    Private Sub txtCod_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCod.KeyPress
        If e.KeyChar = vbCr Then
            If GridBuscar.Visible = True Then
                limpieza = True
                txtCod.Text = GridBuscar(GridBuscar.Row).Item("CodAbonado")
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar(GridBuscar.Row).Item("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If
        ElseIf e.KeyChar = Chr(8) Or e.KeyChar = "." Then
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
    ''' Filters the list by the typed code on each change. More than one match opens the list and no
    ''' match changes nothing. With exactly one match, CodCli is set only when the box holds exactly
    ''' that code, and the list closes only if the name box already shows that client's name.
    ''' </summary>
    Private Sub txtCod_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCod.TextChanged
        If limpieza Then Exit Sub
        Dim texto As String = txtCod.Text
        Try
            If texto.Trim <> "" AndAlso IsNumeric(texto.Trim) Then
                Dim strFiltro As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & Integer.Parse(txtCod.Text) & "*'"
                Dim rows() As DataRow = dtBuscar.Select(strFiltro)
                Dim dt As New DataTable
                dt = dtBuscar.Clone()
                For Each row As DataRow In rows
                    dt.ImportRow(row)
                Next
                If dt.Rows.Count > 1 Then
                    GridBuscar.DataSource = dt
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf dt.Rows.Count = 0 Then
                    Exit Sub
                Else
                    If txtCod.Text = dt.Rows(0).Item("CodAbonado") Then
                        CodCli = dt.Rows(0).Item("CodAbonado")
                        If TxtNombre.Text = dt.Rows(0).Item("NombreAbonado") Then GridBuscar.Visible = False
                    End If
                End If
            Else
                ' Empty or non-numeric text means no client: CodCli returns to 0 and the query
                ' runs at once for all clients. Clearing a non-empty TxtNombre here, with limpieza
                ' off, also runs that box's empty-name branch.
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
    ''' Works like txtCod_KeyDown, but with the list closed any key, not only the arrows, filters by
    ''' name. KeyDown comes before the key reaches the text, so the filter uses the name as it stood
    ''' before that keystroke.
    ''' </summary>
    Private Sub TxtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtNombre.KeyDown
        If GridBuscar.Visible = True Then
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then GridBuscar.Row = GridBuscar.Row + 1
            End If
            If e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then GridBuscar.Row = GridBuscar.Row - 1
            End If
        Else
            If TxtNombre.Text.Trim <> "" Then
                ' Single quotes are doubled so DataTable.Select reads them as part of the string,
                ' and the * on each side makes it a contains match.
                Dim strFiltro As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim rows() As DataRow = dtBuscar.Select(strFiltro)
                Dim dt As New DataTable
                dt = dtBuscar.Clone()
                For Each row As DataRow In rows
                    dt.ImportRow(row)
                Next
                If dt.Rows.Count > 1 Then
                    GridBuscar.DataSource = dt
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                End If
            Else

                ' An empty box opens the full client list.
                GridBuscar.DataSource = dtBuscar
                GridBuscar.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter picks the highlighted row into both boxes as in txtCod_KeyPress, and Backspace or '.'
    ''' on an already empty box clears the code and CodCli. Unlike the code box, any character may
    ''' be typed here.
    ''' </summary>
    Private Sub TxtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtNombre.KeyPress
        If e.KeyChar = vbCr Then
            If GridBuscar.Visible = True Then
                limpieza = True
                txtCod.Text = GridBuscar(GridBuscar.Row).Item("CodAbonado")
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar(GridBuscar.Row).Item("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If
        ElseIf e.KeyChar = Chr(8) Or e.KeyChar = "." Then
            If TxtNombre.Text = "" Then
                CodCli = 0
                limpieza = True
                txtCod.Text = ""
                limpieza = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Filters the list by name on each change, and several matches open the list. A single match
    ''' fills the code, name and CodCli and points FilaSeleccionada at that client, so typing any
    ''' part of a name that only one client has selects that client.
    ''' </summary>
    Private Sub TxtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtNombre.TextChanged
        If limpieza Then Exit Sub
        Try
            If TxtNombre.Text.Trim <> "" Then
                Dim strFiltro As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim rows() As DataRow = dtBuscar.Select(strFiltro)
                Dim dt As New DataTable
                dt = dtBuscar.Clone()
                For Each row As DataRow In rows
                    dt.ImportRow(row)
                Next
                If dt.Rows.Count > 1 Then
                    GridBuscar.DataSource = dt
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf dt.Rows.Count = 0 Then
                    Exit Sub
                Else
                    ' When both boxes already show this client, only the list is closed.
                    If TxtNombre.Text = dt.Rows(0).Item("NombreAbonado") AndAlso txtCod.Text <> "" AndAlso txtCod.Text = dt.Rows(0).Item("CodAbonado") Then
                        GridBuscar.Visible = False
                    Else
                        ' These writes run with limpieza off, so each one that changes its box
                        ' raises that box's TextChanged handler in turn.
                        TxtNombre.Text = dt.Rows(0).Item("NombreAbonado")
                        txtCod.Text = dt.Rows(0).Item("CodAbonado")
                        CodCli = dt.Rows(0).Item("CodAbonado")
                        ' Linear search for the chosen code in dtBuscar, so the navigation buttons
                        ' continue from this client.
                        For i = 0 To dtBuscar.Rows.Count - 1
                            If dtBuscar.Rows(i).Item("CodAbonado") = dt.Rows(0).Item("CodAbonado") Then
                                FilaSeleccionada = i
                                GridBuscar.Visible = False
                                Exit For
                            End If
                        Next
                    End If
                End If
            Else
                ' An empty name clears the client and re-runs the query at once for all clients.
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
    ''' Reads the code and name by column position 0 and 1, the order of the client list's SELECT,
    ''' and writes them with limpieza on. FilaSeleccionada then moves to that client, and the list
    ''' closes only once the code is found in dtBuscar. The query is not re-run.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridBuscar.DoubleClick
        limpieza = True
        txtCod.Text = GridBuscar(GridBuscar.Row).Item(0)
        CodCli = GridBuscar(GridBuscar.Row).Item(0)
        TxtNombre.Text = GridBuscar(GridBuscar.Row).Item(1)
        limpieza = False
        For i = 0 To dtBuscar.Rows.Count - 1
            If dtBuscar.Rows(i).Item("CodAbonado") = GridBuscar(GridBuscar.Row).Item(0) Then
                FilaSeleccionada = i
                GridBuscar.Visible = False
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows or hides the list without rebinding it, so it shows the last table bound to it,
    ''' filtered or full.
    ''' </summary>
    Private Sub btnCom_Click(sender As Object, e As EventArgs) Handles btnCom.Click
        If GridBuscar.Visible = True Then
            GridBuscar.Visible = False
        Else
            GridBuscar.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Prints the rows currently in dtDatos, and an empty result does nothing. Before any query has
    ''' run, dtDatos is Nothing and the resulting exception ends up in the Catch.
    ''' </summary>
    Private Sub Imprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Imprimir.Click

        Try
            If dtDatos.Rows.Count = 0 Then Exit Sub
            Dim Documento As New crTPApliTarifaPlanaFacturas
            Documento.SetDataSource(dtDatos)
            ' Formula fields take Crystal formula text, so each value is wrapped in single quotes
            ' to become a string literal.
            Documento.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"
            If txtCod.Text <> "" AndAlso TxtNombre.Text <> "" Then
                Documento.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & " - " & TxtNombre.Text.Replace("'", "''") & "'"
            ElseIf txtCod.Text = "" AndAlso TxtNombre.Text <> "" Then
                Documento.DataDefinition.FormulaFields("Cliente").Text = "'" & TxtNombre.Text.Replace("'", "''") & "'"
            ElseIf TxtNombre.Text = "" AndAlso txtCod.Text <> "" Then
                Documento.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & "'"
            Else
                Documento.DataDefinition.FormulaFields("Cliente").Text = "'Todos'"
            End If
            ' The dates come from the last query, not from the boxes, and the totals come from the
            ' text boxes, so the report matches what is on screen.
            Documento.DataDefinition.FormulaFields("FDesde").Text = "'" & DesdeConsulta & "'"
            Documento.DataDefinition.FormulaFields("FHasta").Text = "'" & HastaConsulta & "'"
            Documento.DataDefinition.FormulaFields("SumaBase").Text = "'" & txtSumaBase.Text & "'"
            Documento.DataDefinition.FormulaFields("SumaDed").Text = "'" & txtSumaDed.Text & "'"
            Documento.DataDefinition.FormulaFields("SumaFac").Text = "'" & txtSumaFac.Text & "'"
            Documento.DataDefinition.FormulaFields("SumaIVA").Text = "'" & txtSumaIva.Text & "'"
            Documento.DataDefinition.FormulaFields("Total").Text = "'" & txtTotal.Text & "'"
            Documento.DataDefinition.FormulaFields("SumaRecibo").Text = "'" & txtSumaRecibo.Text & "'"
            Documento.DataDefinition.FormulaFields("SumaRActual").Text = "'" & txtSumaRActual.Text & "'"
            ' The report already in the viewer is closed and disposed before it is replaced, so
            ' reprinting does not keep earlier report objects open.
            If TypeOf crv.ReportSource Is crTPApliTarifaPlanaFacturas Then
                CType(crv.ReportSource, crTPApliTarifaPlanaFacturas).Close()
                CType(crv.ReportSource, crTPApliTarifaPlanaFacturas).Dispose()
            End If
            crv.ReportSource = Documento
            crv.Visible = True
            crv.BringToFront()
            ' Salir later undoes the maximised state and hides the viewer.
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Nothing and DBNull give 0, and a value Convert.ToInt32 cannot handle also gives 0, since
    ''' Nothing for an Integer is 0. Text such as '12' gives 12, and doubles round to even, so 2.5
    ''' gives 2 and 3.5 gives 4.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object) As Integer
        Try
            If entrada IsNot Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToInt32(entrada)
            End If
            Return 0
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Double version; the second argument only selects this overload and is never read. DBNull,
    ''' Nothing and values that cannot be converted all give 0.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Double) As Double
        Try
            If entrada IsNot Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToDouble(entrada)
            End If
            Return 0
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' String version; DBNull, Nothing or a failed conversion give an empty string. The second
    ''' argument only selects the overload.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As String) As String
        Try
            If entrada IsNot Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToString(entrada)
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Applies the flat rate to every row of dtDatos as last shown. For each invoice it adds a line
    ''' per pending advance to the toll invoice, marks those advances as taken by this invoice, sets
    ''' the receipt and unpaid amounts to RActual, and records the invoice in TarifaPlanaFacturas.
    ''' The amounts written are the ones computed when the grid was filled; they are not recomputed
    ''' here.
    ''' </summary>
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        If MessageBox.Show("¿Desea aplicar la Tarifa Plana en las facturas visualizadas?", "Aplicar tarifa plana", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Exit Sub
        Try
            For Each item In dtDatos.Rows
                ' An invoice missing from ReciboGrafico or FacturaPeaje is reported and skipped,
                ' and the rows before and after it are still processed.
                sql = "SELECT * FROM ReciboGrafico WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(item.Item("NumFactura"))
                Dim dt As New DataTable
                da = New SqlClient.SqlDataAdapter(cmd)
                da.Fill(dt)
                If dt.Rows.Count = 0 Then
                    MessageBox.Show("Ha ocurrido un error con la factura ( " & ParseBD(item.Item("NumFactura")) & " ) se omitirá en el proceso")
                    Continue For
                End If

                Dim f As DataRow = dt.Rows(0)

                sql = "SELECT * FROM FacturaPeaje WHERE Empresa=@Empresa AND CodAbonado=@CodAbonado AND NumFactura=@NumFactura"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@CodAbonado", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd.Parameters.Add("@NumFactura", SqlDbType.Int).Value = ParseBD(item.Item("NumFactura"))
                dt = New DataTable
                da = New SqlClient.SqlDataAdapter(cmd)
                da.Fill(dt)
                If dt.Rows.Count = 0 Then
                    MessageBox.Show("Ha ocurrido un error con la factura ( " & ParseBD(item.Item("NumFactura")) & " ) se omitirá en el proceso")
                    Continue For
                End If
                Dim fPea As DataRow = dt.Rows(0)

                ' Next free line number of the toll invoice, for the reading year and period taken
                ' from ReciboGrafico. With no lines yet, MAX is NULL, ParseBD gives 0 and
                ' numbering starts at 1.
                sql = "SELECT MAX(Linea) FROM facturapeajelineas " &
                      "WHERE Empresa=@Empresa AND CodAbonado=@Cliente AND Año=@AñoAFacturar " &
                      "AND Mes=@MesAFacturar and NumFactura=@Factura"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(f.Item("AñoLectura"))
                cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(f.Item("BimLectura"))
                cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(item.Item("NumFactura"))
                Dim Linea As Integer = ParseBD(cmd.ExecuteScalar())
                Linea = Linea + 1

                'AQUI HAY QUE INSERTAR LAS LINEAS DE LAS QUE SE INCLUYEN EN ESTE RECIBO(recibogrfco ) que estan en TP y no lo tienen aplicado
                Dim cmd1 As New SqlClient.SqlCommand("Select FechaFactura,ImporteReciboOrigen " & _
                "from TarifaPlanaFacturas where Empresa=@Empresa and Cliente=@Cliente and Aplicacion=@Aplicacion and FechaFactura<=@FechaFactura " & _
                "and isnull(FacturaRecibo,0)=@FacturaRecibo order by FechaFactura ", db)
                cmd1.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd1.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd1.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = "SR"
                cmd1.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(item.Item("Fecha"))
                cmd1.Parameters.Add("@FacturaRecibo", SqlDbType.Int).Value = 0
                Dim da1 As New SqlClient.SqlDataAdapter(cmd1)
                Dim dt1 As New DataTable
                da1.Fill(dt1)
                ' Adds one information line per pending advance, oldest first, with zero price and
                ' amount; the description holds the advance's date and amount, ending in '30 €'
                ' for an advance of 30. This has to run before the UPDATE below, which marks the
                ' same rows as taken and would leave this query empty.
                If dt1.Rows.Count > 0 Then
                    For i = 0 To dt1.Rows.Count - 1
                        sql = "INSERT INTO facturapeajelineas (Empresa, Año, Mes, CodAbonado, NumFactura, Linea, CodigoBiblioteca, Descripcion," &
                        "Cantidad, PrecioUnitario, Importe, TipoPeriodo, AM) VALUES(@Empresa, @AñoAFacturar, @MesAFacturar, @Cliente, @FacturaIncluida, @Linea, @CodigoBiblioteca, @Descripcion," &
                        "@Cantidad, @PrecioUnitario, @Importe, @TipoPeriodo, @AM)"

                        cmd = New SqlClient.SqlCommand(sql, db)
                        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                        cmd.Parameters.Add("@AñoAFacturar", SqlDbType.Int).Value = ParseBD(f.Item("AñoLectura"))
                        cmd.Parameters.Add("@MesAFacturar", SqlDbType.Int).Value = ParseBD(f.Item("BimLectura"))
                        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                        cmd.Parameters.Add("@FacturaIncluida", SqlDbType.Int).Value = ParseBD(item.Item("NumFactura"))
                        cmd.Parameters.Add("@Linea", SqlDbType.Int).Value = Linea
                        cmd.Parameters.Add("@CodigoBiblioteca", SqlDbType.Int).Value = 0
                        cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = "Recibo a Cuenta " & Format(Date.Parse(dt1.Rows(i).Item("FechaFactura")), "dd/MM/yyyy") & " " & dt1.Rows(i).Item("ImporteReciboOrigen") & " €"
                        cmd.Parameters.Add("@Cantidad", SqlDbType.Int).Value = 1
                        cmd.Parameters.Add("@PrecioUnitario", SqlDbType.Float).Value = 0
                        cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = 0
                        cmd.Parameters.Add("@TipoPeriodo", SqlDbType.NVarChar).Value = item.Item("TipoPeriodo").ToString
                        cmd.Parameters.Add("@AM", SqlDbType.NVarChar).Value = item.Item("AM").ToString
                        cmd.ExecuteNonQuery()
                        Linea = Linea + 1
                    Next
                End If

                ' Marks every advance this invoice took by storing the invoice number in
                ' FacturaRecibo. Later invoices of the same client, in this loop or in
                ' MostrarDatos, then no longer count them.
                sql = "Update TarifaPlanaFacturas SET FacturaRecibo = @FacturaRecibo1 " _
                 & "where Empresa=@Empresa and Cliente=@Cliente and Aplicacion=@Aplicacion and FechaFactura<=@FechaFactura " _
                & "and isnull(FacturaRecibo,0)=@FacturaRecibo  "
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = "SR"
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(f.Item("Fecha"))
                cmd.Parameters.Add("@FacturaRecibo", SqlDbType.Int).Value = 0
                cmd.Parameters.Add("@FacturaRecibo1", SqlDbType.Int).Value = ParseBD(item.Item("NumFactura"))
                cmd.ExecuteNonQuery()
                ' The receipt amount becomes the reduced RActual, and IMPORTE and IMPORTE_EUROS
                ' get the same value.
                sql = "UPDATE RECIBO SET IMPORTE=@Importe, IMPORTE_EUROS=@Importe   WHERE CODIGO_EMPRESA = @Empresa AND CODIGO_CLIENTE=@Cliente AND CODIGO_FACTURA = @Factura"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(item.Item("NumFactura"))
                cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(item.Item("RActual"), 0.1)
                cmd.ExecuteNonQuery()
                ' If exactly one record matches by invoice, date and client, that record is
                ' updated (the UPDATE itself matches on company and invoice only). Zero or several
                ' matches insert a new record instead.
                sql = "SELECT COUNT(*) FROM TarifaPlanaFacturas " &
                      "WHERE Empresa=@Empresa AND Factura=@Factura AND FechaFactura = @FechaFactura AND Cliente=@Cliente"
                cmd = New SqlClient.SqlCommand(sql, db)

                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = ParseBD(item.Item("NumFactura"))
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(item.Item("Fecha"))
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))

                If cmd.ExecuteScalar = 1 Then
                    sql = "Update TarifaPlanaFacturas SET FechaFactura = @FechaFactura,  Cliente = @Cliente,NombreCliente = @NombreCliente,DNI = @DNI,CUPS = @CUPS, " &
                  " Tipo = @Tipo, Aplicacion = @Aplicacion, " &
                  " BaseImponibleReal = @BaseImponibleReal, " &
                  " PorcIVAOrigen=@PorcIVAOrigen, ImporteIVAOrigen=@ImporteIVAOrigen, " &
                  " DeduccionTarifaPlana = @DeduccionTarifaPlana, " &
                  " BaseImponibleFacturada = @BaseImponibleFacturada, PorcIVA=@PorcIVA, ImporteIVA = @ImporteIVA, ImporteFactura = @ImporteFactura, ImporteReciboOrigen=@ImporteReciboOrigen, ImporteReciboActual=@ImporteReciboActual ,kWhConsumido = @kWhConsumido,FacturaRecibo=@FacturaRecibo WHERE Empresa=@Empresa AND Factura=@Factura"
                Else
                    sql = "INSERT INTO TarifaPlanaFacturas (Empresa,Factura ,FechaFactura,Cliente,NombreCliente,DNI,CUPS, Tipo, Aplicacion, BaseImponibleReal, PorcIVAOrigen, ImporteIVAOrigen, DeduccionTarifaPlana,BaseImponibleFacturada, PorcIVA, ImporteIVA,ImporteFactura,ImporteReciboOrigen, ImporteReciboActual ,kWhConsumido,FacturaRecibo) " &
                  "VALUES(@Empresa,@Factura,@FechaFactura,@Cliente,@NombreCliente,@DNI,@CUPS,@Tipo,@Aplicacion,@BaseImponibleReal,@PorcIVAOrigen,@ImporteIvaOrigen,@DeduccionTarifaPlana,@BaseImponibleFacturada,@PorcIVA,@ImporteIVA,@ImporteFactura,@ImporteReciboOrigen,@ImporteReciboActual,@kWhConsumido,@FacturaRecibo)"
                End If
                cmd = New SqlClient.SqlCommand(sql, db)

                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = ParseBD(item.Item("NumFactura"))
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Date.Parse(item.Item("Fecha"))
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd.Parameters.Add("@NombreCliente", SqlDbType.NVarChar).Value = ParseBD(item.Item("NombreAbonado"), "")
                cmd.Parameters.Add("@DNI", SqlDbType.NVarChar).Value = ParseBD(f.Item("NIF"), "")
                cmd.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = ParseBD(f.Item("CUPS"), "")
                cmd.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = ParseBD(item.Item("Tipo"), "")
                cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = ParseBD(item.Item("Aplicacion"), "")
                cmd.Parameters.Add("@BaseImponibleReal", SqlDbType.Float).Value = ParseBD(item.Item("BaseImponible"), 0.1)
                cmd.Parameters.Add("@PorcIVAOrigen", SqlDbType.Float).Value = ParseBD(f.Item("IVA1"), 0.1)
                cmd.Parameters.Add("@ImporteIVAOrigen", SqlDbType.Float).Value = ParseBD(f.Item("ImporteIVA"), 0.1)
                ' DeduccionTarifaPlana is stored as 0, and the reduced amount goes into
                ' ImporteReciboActual.
                cmd.Parameters.Add("@DeduccionTarifaPlana", SqlDbType.Float).Value = 0
                cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = ParseBD(item.Item("BaseImponibleFacturada"), 0.1)
                cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = ParseBD(f.Item("IVA1"), 0.1)
                cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = ParseBD(item.Item("ImporteIVA"), 0.1)
                ' Setting FacturaRecibo to the invoice's own number is what makes MostrarDatos's
                ' NOT IN leave this invoice out of later lists.
                cmd.Parameters.Add("@FacturaRecibo", SqlDbType.NVarChar).Value = ParseBD(item.Item("NumFactura"))
                cmd.Parameters.Add("@ImporteFactura", SqlDbType.Float).Value = ParseBD(item.Item("Importe"), 0.1)
                ' The invoice total and the original receipt amount both take the invoice's
                ' Importe.
                cmd.Parameters.Add("@ImporteReciboOrigen", SqlDbType.Float).Value = ParseBD(item.Item("Importe"), 0.1)
                cmd.Parameters.Add("@ImporteReciboActual", SqlDbType.Float).Value = ParseBD(item.Item("RActual"), 0.1)
                ' Consumption is the sum of the six period totals of the toll invoice, with each
                ' DBNull read as 0.
                cmd.Parameters.Add("@kWhConsumido", SqlDbType.Float).Value = _
                ParseBD(fPea.Item("TotConsumoP1"), 0.1) + _
                ParseBD(fPea.Item("TotConsumoP2"), 0.1) + _
                ParseBD(fPea.Item("TotConsumoP3"), 0.1) + _
                ParseBD(fPea.Item("TotConsumoP4"), 0.1) + _
                ParseBD(fPea.Item("TotConsumoP5"), 0.1) + _
                ParseBD(fPea.Item("TotConsumoP6"), 0.1)
                cmd.ExecuteNonQuery()
                sql = "UPDATE RECIBO SET IMPORTE=@Importe, IMPORTE_EUROS=@Importe  WHERE CODIGO_EMPRESA = @Empresa AND CODIGO_CLIENTE=@Cliente AND CODIGO_FACTURA = @Factura"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(item.Item("NumFactura"))
                cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(item.Item("RActual"), 0.1)
                cmd.ExecuteNonQuery()
                ' The Impagados row for this invoice, if there is one, gets the same RActual
                ' amount; an UPDATE with no matching row changes nothing.
                sql = "UPDATE Impagados SET IMPORTE=@Importe   WHERE CODIGO_EMPRESA = @Empresa AND CODIGO_CLIENTE=@Cliente AND CODIGO_FACTURA = @Factura"
                cmd = New SqlClient.SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(item.Item("CodAbonado"))
                cmd.Parameters.Add("@Factura", SqlDbType.Int).Value = ParseBD(item.Item("NumFactura"))
                cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = ParseBD(item.Item("RActual"), 0.1)
                cmd.ExecuteNonQuery()
            Next

            ' Re-running the query makes the invoices just processed disappear from the grid. An
            ' exception earlier ends the loop at that row and skips this refresh, and rows already
            ' handled keep their changes.
            MostrarDatos()
            MessageBox.Show("Proceso terminado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub


End Class
