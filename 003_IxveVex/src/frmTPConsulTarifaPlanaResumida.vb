' Builds a per-client summary of flat-rate invoices for the current company, optionally limited to
' a date range and to the client in CodCli, and shows it in a grid with column totals. Dates can
' be typed into two text boxes or picked from two date pickers; picker close-up copies the date
' into the box and reuses the box's leave-validation. MostrarDatos runs the grouped query, adds
' three computed columns and fills the total boxes. Imprimir_Click needs that result in dtDatos
' and passes it, with the total boxes and the date range captured at query time, to a report shown
' in crv. Salir first hides an open report and only closes the form when none is shown.
Imports System.Data.SqlClient
Public Class frmTPConsulTarifaPlanaResumida
    ''' <summary>
    ''' Fecha1 and Fecha2 are written only by the leave handlers, while the query reads the date
    ''' text boxes directly. dtDatos keeps the last query result for both the grid and printing.
    ''' </summary>
    Dim Fecha1, Fecha2 As Date, cmd As SqlCommand
    Dim dtBuscar As DataTable, da As SqlDataAdapter, dtDatos As DataTable
    Dim FilaSeleccionada As Integer, sql As String, CodCli As Integer
    Dim limpieza As Boolean = False
    ''' <summary>
    ''' Date texts actually used by the last MostrarDatos run, so the printed header matches the
    ''' data even if the boxes were edited afterwards.
    ''' </summary>
    Dim DesdeConsulta As String = "", HastaConsulta As String = ""

    Private Sub TxtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            ' Enter (code 13) jumps to the end-date box with its text selected for overwriting;
            ' "/" passes through as a date separator; any other key for which compruebaNumero
            ' returns 0 is suppressed.
            If Asc(e.KeyChar) = 13 Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
                Exit Sub
            ElseIf e.KeyChar = "/" Then
                Exit Sub
            ElseIf compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            ' Enter moves focus to the toolbar's Visualizar button. There is no Exit Sub here, so
            ' the key still reaches the checks below with Handled already True.
            If Asc(e.KeyChar) = 13 Then
                ToolBar.Focus()
                Visualizar.Select()
                e.Handled = True
            End If
            If e.KeyChar = "/" Then
                Exit Sub
            ElseIf compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both pickers and branched on the control name. Calling the matching Leave handler
    ''' directly applies the same normalisation and Fecha update as leaving the box by hand.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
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
    Private Sub TxtDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDesde.Leave
        Try
            ' A valid date is rewritten as dd/MM/yyyy and mirrored into the picker. An invalid one
            ' shows a message and puts focus back with the text selected. An empty box resets
            ' Fecha1 to the minimum date.
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) Then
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
                If Fecha1 <> Date.Parse("01/01/0001") Then Fecha1 = Date.Parse("01/01/0001")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHasta.Leave
        Try
            ' Same rules as TxtDesde_Leave, applied to the end date, its picker and Fecha2.
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) Then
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
                End If
            Else
                If Fecha2 <> Date.Parse("01/01/0001") Then Fecha2 = Date.Parse("01/01/0001")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Salir.Click
        ' First press closes the report view and restores the window size set by Imprimir_Click; a
        ' press with no report visible closes the form.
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
    Private Sub MostrarDatos()
        ' Groups by Cliente, NombreCliente, DNI and CUPS, so one client may give several rows. Fac
        ' counts the invoices in each group, and max(Aplicacion) gives one Aplicacion value per
        ' group.
        sql = "SELECT Cliente, NombreCliente, SUM(BaseImponibleReal) AS BaseImponibleReal, " &
            "SUM(ImporteIVAOrigen) AS ImporteIVAOrigen, SUM(BaseImponibleFacturada) AS BaseImponibleFacturada, " &
            "SUM(ImporteIVA) AS ImporteIVA, SUM(ImporteFactura) AS ImporteFactura, " &
            "SUM(ImporteReciboOrigen) AS ImporteReciboOrigen, SUM(ImporteReciboActual) AS ImporteReciboActual, " &
            "SUM(kWhConsumido) AS kWhConsumido, Count(*) AS Fac,max(Aplicacion) as Aplicacion " &
            "FROM TarifaPlanaFacturas WHERE Empresa=@Empresa "
        ' Each filter fragment is added under the same IsDate test used later to add its
        ' parameter, so every placeholder in the text gets a value.
        If IsDate(TxtDesde.Text) Then
            sql = sql & "AND FechaFactura>=@FechaInicial"
        End If
        If IsDate(TxtHasta.Text) Then
            sql = sql & " AND FechaFactura<=@FechaFinal"
        End If
        ' An unparsable box counts as no limit both in the query and in the saved header text.
        DesdeConsulta = If(IsDate(TxtDesde.Text), TxtDesde.Text, "")
        HastaConsulta = If(IsDate(TxtHasta.Text), TxtHasta.Text, "")
        If CodCli <> 0 Then
            sql = sql & " AND Cliente=@CodigoCliente"
        End If
        sql = sql & " GROUP BY Cliente, NombreCliente, DNI, CUPS ORDER BY Cliente ASC"
        cmd = New SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        If IsDate(TxtDesde.Text) Then cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(TxtDesde.Text)
        If IsDate(TxtHasta.Text) Then cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(TxtHasta.Text)
        If CodCli <> 0 Then cmd.Parameters.Add("@CodigoCliente", SqlDbType.Int).Value = CodCli
        da = New SqlDataAdapter(cmd)
        dtDatos = New DataTable
        da.Fill(dtDatos)
        Dim BasetO As Double = 0
        Dim IvatO As Double = 0
        Dim ToTalo As Double = 0
        Dim BasetTP As Double = 0
        Dim IvatTP As Double = 0
        Dim ToTaTP As Double = 0
        Dim DesvioTP As Double = 0
        Dim ReciboO As Double = 0
        Dim ReciboAct As Double = 0
        Dim DesvioRec As Double = 0
        Dim kWhConsumidos As Double = 0
        Dim CoFac As Integer = 0
        ' Computed columns added after Fill, so the grid shows them next to the SQL sums.
        dtDatos.Columns.Add("ImporteOrigen", GetType(Double))
        dtDatos.Columns.Add("DesvioTP", GetType(Double))
        dtDatos.Columns.Add("DesvioRecibo", GetType(Double))
        Dim ConsuResu As Boolean = False
        Dim ImporteReciboResumido As Double = 0
        ' ImporteOrigen must be written before DesvioTP because DesvioTP reads it back from the
        ' row.
        For Each row As Object In dtDatos.Rows
            row("ImporteOrigen") = ParseBD(row("BaseImponibleReal"), 0.1) + ParseBD(row("ImporteIVAOrigen"), 0.1)
            row("DesvioTP") = ParseBD(row("ImporteFactura"), 0.1) - ParseBD(row("ImporteOrigen"), 0.1)
            ' For "SR" rows DesvioRecibo is a running total of ImporteReciboOrigen rather than a
            ' difference. With SR rows of 10 and 20, their DesvioRecibo values are 10 and 30 and
            ' ImporteReciboResumido ends at 30.
            If row("Aplicacion") = "SR" Then
                ConsuResu = True
                row("DesvioRecibo") = ParseBD(row("ImporteReciboOrigen"), 0.1) + ImporteReciboResumido
                ImporteReciboResumido = ImporteReciboResumido + ParseBD(row("ImporteReciboOrigen"), 0.1)
            Else
                row("DesvioRecibo") = ParseBD(row("ImporteReciboActual"), 0.1) - ParseBD(row("ImporteReciboOrigen"), 0.1)
            End If
            ' DesvioTP has already used the original ImporteFactura. From here on, a row with no
            ' billed base and no VAT shows a blank invoice amount and adds 0 to ToTaTP.
            If row("BaseImponibleFacturada") Is DBNull.Value AndAlso row("ImporteIVA") Is DBNull.Value Then
                row("ImporteFactura") = DBNull.Value
            End If
            BasetO += ParseBD(row("BaseImponibleReal"), 0.1)
            IvatO += ParseBD(row("ImporteIVAOrigen"), 0.1)
            ToTalo += ParseBD(row("ImporteOrigen"), 0.1)
            BasetTP += ParseBD(row("BaseImponibleFacturada"), 0.1)
            IvatTP += ParseBD(row("ImporteIVA"), 0.1)
            ToTaTP += ParseBD(row("ImporteFactura"), 0.1)
            DesvioTP += ParseBD(row("DesvioTP"), 0.1)
            ReciboO += ParseBD(row("ImporteReciboOrigen"), 0.1)
            ReciboAct += ParseBD(row("ImporteReciboActual"), 0.1)
            DesvioRec += ParseBD(row("DesvioRecibo"), 0.1)
            kWhConsumidos += ParseBD(row("kWhConsumido"), 0.1)
            ' Uses the Integer overload, chosen by the argument 1, so the count is added as a
            ' whole number.
            CoFac = CoFac + ParseBD(row("Fac"), 1)
        Next
        ' A zero total leaves its box blank instead of showing 0,00.
        txtSumaBaseO.Text = CType(IIf(BasetO <> 0, BasetO.ToString("N"), " "), String)
        txtSumaIVAO.Text = CType(IIf(IvatO <> 0, IvatO.ToString("N"), ""), String)
        txtTotalO.Text = CType(IIf(ToTalo <> 0, ToTalo.ToString("N"), ""), String)
        txtSumaBaseTP.Text = CType(IIf(BasetTP <> 0, BasetTP.ToString("N"), " "), String)
        txtSumaIVATP.Text = CType(IIf(IvatTP <> 0, IvatTP.ToString("N"), " "), String)
        txtTotalTP.Text = CType(IIf(ToTaTP <> 0, ToTaTP.ToString("N"), " "), String)
        txtSumaDesvioTP.Text = CType(IIf(DesvioTP <> 0, DesvioTP.ToString("N"), " "), String)
        txtSumaROrigen.Text = CType(IIf(ReciboO <> 0, ReciboO.ToString("N"), ""), String)
        txtSumaRMod.Text = CType(IIf(ReciboAct <> 0, ReciboAct.ToString("N"), ""), String)

        ' If any row was "SR", the deviation box shows the SR running total and ignores DesvioRec,
        ' which also summed the non-SR differences.
        If ConsuResu Then
            txtSumaRDesvio.Text = ImporteReciboResumido.ToString("N")
        Else
            txtSumaRDesvio.Text = CType(IIf(DesvioRec <> 0, DesvioRec.ToString("N"), ""), String)
        End If
        txtSumaKWh.Text = CType(IIf(kWhConsumidos <> 0, kWhConsumidos.ToString("N0"), " "), String)
        txtContFac.Text = CType(IIf(CoFac <> 0, CoFac.ToString("N0"), " "), String)

        ' The grid binds directly to dtDatos, so the computed columns appear without further
        ' mapping.
        GridDatos.SetDataBinding(dtDatos, "", True)

    End Sub
    ''' <summary>
    ''' The three overloads are told apart only by the type of muestra, whose value is never read.
    ''' Nothing, DBNull or a value that fails conversion gives 0, or "" for the String overload.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Integer) As Integer
        ParseBD = 0
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                ParseBD = Convert.ToInt32(entrada)
            End If
        Catch ex As Exception
            ParseBD = 0
        End Try
    End Function
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Double) As Double
        ParseBD = 0
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                ParseBD = Convert.ToDouble(entrada)
            End If
        Catch ex As Exception
            ParseBD = 0
        End Try
    End Function
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As String) As String
        ParseBD = ""
        Try
            If Not entrada Is Nothing AndAlso Not entrada Is DBNull.Value Then
                ParseBD = Convert.ToString(entrada)
            End If
        Catch ex As Exception
            ParseBD = ""
        End Try
    End Function

    Private Sub Imprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Imprimir.Click
        Try
            ' Printing depends on a prior MostrarDatos run; without rows it does nothing.
            If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then Exit Sub
            Dim TxtDesdeFecha, TxtHastaFecha As Boolean
            ' Only emptiness is tested here. A non-empty text that is not a date makes Date.Parse
            ' throw, which ends in the message box below.
            If TxtDesde.Text = "" Then TxtDesdeFecha = False Else TxtDesdeFecha = True
            If TxtHasta.Text = "" Then TxtHastaFecha = False Else TxtHastaFecha = True
            BorrarTabla("tmpcrTPResumida")
            ' SELECT INTO creates tmpcrTPResumida on the server from the same grouping, filtered
            ' only by company and dates. BorrarTabla runs first, so INTO does not hit an existing
            ' table. The ALTER below then adds the three computed columns as float.
            sql = "SELECT Cliente, NombreCliente, SUM(BaseImponibleReal) AS BaseImponibleReal, " &
            "SUM(ImporteIVAOrigen) AS ImporteIVAOrigen, SUM(BaseImponibleFacturada) AS BaseImponibleFacturada, " &
            "SUM(ImporteIVA) AS ImporteIVA, SUM(ImporteFactura) AS ImporteFactura, " &
            "SUM(ImporteReciboOrigen) AS ImporteReciboOrigen, SUM(ImporteReciboActual) AS ImporteReciboActual, " &
            "SUM(kWhConsumido) AS kWhConsumido, Count(*) AS Fac " &
            "INTO tmpcrTPResumida FROM TarifaPlanaFacturas WHERE Empresa=@Empresa" &
            IIf(TxtDesdeFecha, " AND FechaFactura>=@FechaInicial", "") &
            IIf(TxtHastaFecha, " AND FechaFactura<=@FechaFinal", "")
            sql = sql & " GROUP BY Cliente, NombreCliente, DNI, CUPS ORDER BY Cliente ASC"
            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            If TxtDesdeFecha Then cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(TxtDesde.Text)
            If TxtHastaFecha Then cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(TxtHasta.Text)

            cmd.ExecuteNonQuery()
            sql = "ALTER TABLE tmpcrTPResumida ADD ImporteOrigen float, " &
            "DesvioTP float, " &
            "DesvioRecibo float "
            cmd = New SqlCommand(sql, db)
            cmd.ExecuteNonQuery()
            If dtDatos.Rows.Count = 0 Then Exit Sub
            ' objetos CrReports
            Dim crw As New crTPResumida()
            ' The report is fed from the in-memory dtDatos, which already holds the computed
            ' columns and the client filter of the last query.
            crw.SetDataSource(dtDatos)
            ' Each value is wrapped in single quotes so the report formula reads it as a string
            ' literal. The totals are sent as the already formatted box texts.
            crw.DataDefinition.FormulaFields.Item("Empresa").Text = "'" & NombreEmpresa & "'"
            crw.DataDefinition.FormulaFields.Item("FDesde").Text = "'" & DesdeConsulta & "'"
            crw.DataDefinition.FormulaFields.Item("FHasta").Text = "'" & HastaConsulta & "'"
            crw.DataDefinition.FormulaFields.Item("TBaseO").Text = "'" & txtSumaBaseO.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TIVAO").Text = "'" & txtSumaIVAO.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TImporteO").Text = "'" & txtTotalO.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TBaseTP").Text = "'" & txtSumaBaseTP.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TIVATP").Text = "'" & txtSumaIVATP.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TImporteTP").Text = "'" & txtTotalTP.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TDesviosTP").Text = "'" & txtSumaDesvioTP.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TROriginal").Text = "'" & txtSumaROrigen.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TRModificado").Text = "'" & txtSumaRMod.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TRDesvio").Text = "'" & txtSumaRDesvio.Text & "'"
            crw.DataDefinition.FormulaFields.Item("TkWh").Text = "'" & txtSumaKWh.Text & "'"
            ' The previously shown report is closed and disposed before being replaced, so each
            ' print does not leave an open report behind.
            If TypeOf crv.ReportSource Is crTPResumida Then
                CType(crv.ReportSource, crTPResumida).Close()
                CType(crv.ReportSource, crTPResumida).Dispose()
            End If
            crv.ReportSource = crw
            crv.Visible = True
            crv.BringToFront()
            ' Salir_Click undoes this maximise when the report is hidden.
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub GridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        ' Zero is shown blank. Non-zero values whose magnitude is below 0.01 are shown as ±0,01 so
        ' they do not look like zero; for example 0.004 displays as "0,01". Columns 15 and 16 are
        ' shown without decimals, everything else with two.
        If IsNumeric(e.Value) Then
            Dim Valor As Double = Double.Parse(e.Value)
            If Valor = 0 Then
                e.Value = ""
            ElseIf Valor > 0 AndAlso Valor < 0.01 Then
                e.Value = "0,01"
            ElseIf Valor < 0 AndAlso Valor > -0.01 Then
                e.Value = "-0,01"
            Else
                If e.ColIndex = 15 Or e.ColIndex = 16 Then
                    e.Value = Valor.ToString("N0")
                Else
                    e.Value = Valor.ToString("N")
                End If
            End If
        End If
    End Sub
    Private Sub frmTPConsulTarifaPlanaResumida_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
