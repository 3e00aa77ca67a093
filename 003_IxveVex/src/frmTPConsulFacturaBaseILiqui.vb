''' <summary>
''' Queries flat-rate liquidation rows of application 'BI' for the current company, joined with
''' customer names and invoice totals, and shows them in a grid with summed totals that can be
''' printed through a Crystal Reports viewer. On load it caches the distinct customers that have
''' such rows in dtBuscar. The code and name boxes filter that cache into a pop-up list
''' (GridBuscar), and the first/previous/next/last buttons step through it. Each way of choosing a
''' customer stores its code in CodCli, and MostrarDatos rebuilds the SQL from CodCli, the date
''' boxes and the sort option. limpieza must be set while code fills the boxes, so that their
''' TextChanged handlers do not re-filter or re-query; printing reuses dtDatos and the totals and
''' dates of the last query.
''' </summary>
Public Class frmTPConsulFacturaBaseILiqui
    ''' <summary>
    ''' Last valid date accepted from TxtDesde; it is reset to the minimum date (01/01/0001) when
    ''' the box is emptied.
    ''' </summary>
    Dim Fecha1 As Date
    ''' <summary>
    ''' Last valid date accepted from TxtHasta, handled the same way as Fecha1.
    ''' </summary>
    Dim Fecha2 As Date
    Dim cmd As SqlClient.SqlCommand
    ''' <summary>
    ''' Cache of distinct customers (CodAbonado, NombreAbonado) filled on load; it feeds the lookup
    ''' list and the record navigation buttons.
    ''' </summary>
    Dim dtBuscar As DataTable
    Dim da As SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Result of the last MostrarDatos query; it is bound to GridDatos and is the data source for
    ''' the printed report.
    ''' </summary>
    Dim dtDatos As DataTable
    ''' <summary>
    ''' Index into dtBuscar of the current customer, used by the navigation buttons; it starts at 0.
    ''' </summary>
    Dim FilaSeleccionada As Integer
    Dim sql As String
    ''' <summary>
    ''' Customer code used as a filter; 0 means no customer filter, so MostrarDatos returns rows for
    ''' all customers.
    ''' </summary>
    Dim CodCli As Integer
    ''' <summary>
    ''' While True, the TextChanged handlers of txtCod and TxtNombre do nothing, so that boxes
    ''' filled by code do not trigger filtering.
    ''' </summary>
    Dim limpieza As Boolean = False
    ''' <summary>
    ''' Date texts actually used by the last query, kept so that the report headers match the grid
    ''' rather than what is now typed.
    ''' </summary>
    Dim DesdeConsulta As String = ""
    Dim HastaConsulta As String = ""
    Private Sub frmConsulFacturaBaseILiqui_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only customers that have at least one 'BI' liquidation for this company are listed, each
        ' one once because of DISTINCT.
        sql = "SELECT DISTINCT L.Cliente AS CodAbonado, A.NombreAbonado " &
        "FROM TarifaPlanaLiquidaciones L " &
        "INNER JOIN Abonados A ON L.Empresa=A.Empresa AND L.Cliente=A.CodAbonado " &
        "WHERE L.Empresa=@Empresa AND L.Aplicacion = 'BI'"
        cmd = New SqlClient.SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        da = New SqlClient.SqlDataAdapter(cmd)
        dtBuscar = New DataTable
        da.Fill(dtBuscar)
        ' With no customers the lookup grid is unbound, and every navigation handler exits early
        ' on the empty table.
        If dtBuscar.Rows.Count = 0 Then
            GridBuscar.DataSource = Nothing
        Else
            GridBuscar.SetDataBinding(dtBuscar, "", True)
        End If
    End Sub

    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click
        ' On any error the message is shown and Resume Next continues with the statement after the
        ' one that failed.
        On Error GoTo ERR
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' FilaSeleccionada indexes dtBuscar. With no customer chosen, Next starts from row 0.
        If CodCli = 0 Then FilaSeleccionada = -1
        ' On the last row it stops with a message instead of indexing past the end of dtBuscar.
        If FilaSeleccionada = dtBuscar.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        FilaSeleccionada = FilaSeleccionada + 1
        ' Both boxes are set under limpieza so their TextChanged handlers do not re-filter the
        ' lookup list.
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada).Item("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada).Item("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        ' PerformClick runs Visualizar_Click, which calls MostrarDatos with the new CodCli.
        Visualizar.PerformClick()
        Exit Sub
ERR:    MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click
        On Error GoTo ERR
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' FilaSeleccionada is 0 both at start and when no customer is chosen, so Previous then
        ' reports no more records.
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
ERR:    MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        On Error GoTo ERR
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' Jumps to the first cached customer whatever the current selection is, then loads and
        ' queries it like Next.
        FilaSeleccionada = 0
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada).Item("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada).Item("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        Visualizar.PerformClick()
        Exit Sub
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Ultimo_Click(sender As Object, e As EventArgs) Handles Ultimo.Click
        On Error GoTo ERR
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' Jumps to the last cached customer; for 5 rows FilaSeleccionada becomes 4.
        FilaSeleccionada = dtBuscar.Rows.Count - 1
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada).Item("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada).Item("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        Visualizar.PerformClick()
        Exit Sub
ERR:    MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub TxtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            ' Enter (code 13) moves focus to TxtHasta with its text selected, so the next typed
            ' date replaces it.
            If Asc(e.KeyChar) = 13 Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
            ElseIf e.KeyChar = "/" Then
            ElseIf compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            ' Enter moves focus on to the customer name box with its text selected.
            If Asc(e.KeyChar) = 13 Then
                TxtNombre.Focus()
                TxtNombre.SelectionStart = 0
                TxtNombre.SelectionLength = TxtNombre.Text.Length
                e.Handled = True
            End If
            ' '/' is accepted, and other characters are filtered by compruebaNumero as in
            ' TxtDesde.
            If e.KeyChar = "/" Then
            ElseIf compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both date pickers; it tells them apart by control name, copies the picked
    ''' date into the matching text box as dd/MM/yyyy and runs that box's Leave logic so the picker,
    ''' the text and Fecha1/Fecha2 stay in step.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(sender As Object, e As EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
        Try
            If DirectCast(sender, DateTimePicker).Name.ToUpper = "DTPDESDE" Then
                TxtDesde.Text = Format(CDate(DirectCast(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtDesde_Leave(TxtDesde, Nothing)
            ElseIf DirectCast(sender, DateTimePicker).Name.ToUpper = "DTPHASTA" Then
                TxtHasta.Text = Format(CDate(DirectCast(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtHasta_Leave(TxtHasta, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtDesde_Leave(sender As Object, e As EventArgs) Handles TxtDesde.Leave
        Try
            ' A valid date is normalised to dd/MM/yyyy and copied to the picker; an invalid one
            ' shows a message and keeps focus with the text selected for retyping.
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    ' Fecha1 changes only when the day differs, so re-entering the same date
                    ' leaves it as it is.
                    If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then Fecha1 = CDate(TxtDesde.Text)
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = TxtDesde.Text.Length
                End If
            ElseIf Fecha1 <> Date.Parse("01/01/0001") Then
                Fecha1 = Date.Parse("01/01/0001")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtHasta_Leave(sender As Object, e As EventArgs) Handles TxtHasta.Leave
        Try
            ' Same rules as TxtDesde_Leave, applied to the upper date and Fecha2.
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    If Format(CDate(TxtHasta.Text), "dd/MM/yyyy") <> Format(Fecha2, "dd/MM/yyyy") Then Fecha2 = CDate(TxtHasta.Text)
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = TxtHasta.Text.Length
                End If
            ElseIf Fecha2 <> Date.Parse("01/01/0001") Then
                Fecha2 = Date.Parse("01/01/0001")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        ' While the report viewer is shown, Exit first hides it and restores the window that
        ' Imprimir maximised; only a second click closes the form.
        If crv.Visible Then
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
    ''' Builds the detail query with optional clauses, fills dtDatos, binds it to the grid and
    ''' recomputes the four totals shown below it.
    ''' </summary>
    Private Sub MostrarDatos()
        sql = "SELECT L.Cliente, A.NombreAbonado, L.FacturaOriginal, L.FechaOriginal, L.BaseOrigen, L.BaseFacturada, " &
        " L.BaseImponible, L.FacturaLiquidacion, L.FechaLiquidacion, P.FAP_TOTALBRUTO, L.NumeroRecibo " &
        "FROM TarifaPlanaLiquidaciones " &
        " L INNER JOIN ABONADOS A ON L.Empresa=A.Empresa AND L.Cliente=A.CodAbonado " &
        "INNER JOIN FACTURAS_PIE P ON L.Empresa=P.FAP_EMPRESA " &
        " AND L.FacturaLiquidacion=P.FAP_NUMERO WHERE L.Empresa=@Empresa AND L.Aplicacion='BI' "

        ' Each optional clause is added only when its value is usable, and the parameters below
        ' are added under the same tests, so every placeholder in the text has a value.
        If IsDate(TxtDesde.Text) Then
            sql += "AND L.FechaOriginal>=@FechaInicial"
        End If
        If IsDate(TxtHasta.Text) Then
            sql += " AND L.FechaOriginal<=@FechaFinal"
        End If
        ' The dates actually used are stored for the report; an invalid or empty box is stored as
        ' "".
        DesdeConsulta = If(IsDate(TxtDesde.Text), TxtDesde.Text, "")
        HastaConsulta = If(IsDate(TxtHasta.Text), TxtHasta.Text, "")
        If CodCli <> 0 Then
            sql += " AND L.Cliente=@CodigoCliente"
        End If
        ' The chosen radio button decides the ORDER BY; if none is checked no ordering is added.
        If rbFacturaL.Checked = True Then
            sql += " ORDER BY L.FacturaLiquidacion ASC"
        ElseIf rbFacturaO.Checked = True Then
            sql += " ORDER BY L.FacturaOriginal ASC"
        ElseIf rbCliente.Checked = True Then
            sql += " ORDER BY L.Cliente ASC, L.FacturaOriginal ASC"
        End If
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

        da = New SqlClient.SqlDataAdapter(cmd)
        dtDatos = New DataTable
        da.Fill(dtDatos)
        GridDatos.SetDataBinding(dtDatos, "", True)
        Dim TotalImporte As Double = 0
        Dim TotalBaseOriginal As Double = 0
        Dim TotalBaseFacturada As Double = 0
        Dim TotalDesvios As Double = 0
        For Each Fila In dtDatos.Rows
            ' The 0.1 argument is a Double, so the Double overload of ParseBD is chosen; null or
            ' unconvertible values add 0.
            TotalBaseOriginal += ParseBD(Fila("BaseOrigen"), 0.1)
            TotalBaseFacturada += ParseBD(Fila("BaseFacturada"), 0.1)
            TotalDesvios += ParseBD(Fila("BaseImponible"), 0.1)
        Next
        'ajustamos el importe
        Dim dtTrim As DataTable
        ' ToTable(True, ...) gives one row per distinct FacturaLiquidacion of the current result.
        dtTrim = dtDatos.DefaultView.ToTable(True, "FacturaLiquidacion")
        For Each Fila In dtTrim.Rows
            ' For each invoice the MAX of its repeated FAP_TOTALBRUTO is added once; two rows of
            ' invoice 100, each showing 50, add 50 rather than 100.
            TotalImporte += ParseBD(dtDatos.Compute("MAX(FAP_TOTALBRUTO)", "FacturaLiquidacion='" & Fila("FacturaLiquidacion") & "'"), 0.1)
        Next
        ' "N" formats with group separators and two decimals in the current culture.
        txtSumaBaseOriginal.Text = TotalBaseOriginal.ToString("N")
        txtSumaBaseFacturada.Text = TotalBaseFacturada.ToString("N")
        txtSumaDesvios.Text = TotalDesvios.ToString("N")
        txtSumaImporte.Text = TotalImporte.ToString("N")
    End Sub

    ''' <summary>
    ''' Display rule for numeric cells: zero shows blank, and non-zero values below one cent in
    ''' magnitude show as "0,01" or "-0,01" so they are not shown as zero.
    ''' </summary>
    Private Sub GridDatos_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        If IsNumeric(e.Value) Then
            Dim Valor As Double = Double.Parse(e.Value)
            If Valor = 0 Then
                e.Value = ""
            ElseIf Valor > 0 AndAlso Valor < 0.01 Then
                e.Value = "0,01"
            ElseIf Valor < 0 AndAlso Valor > -0.01 Then
                e.Value = "-0,01"
            Else
                ' Column 17 is shown without decimals; every other numeric column uses two.
                If e.ColIndex = 17 Then
                    e.Value = Valor.ToString("N0")
                Else
                    e.Value = Valor.ToString("N")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Changing the sort order re-queries only when the name, from and to boxes all hold text.
    ''' </summary>
    Private Sub rbFecha_CheckedChanged(sender As Object, e As EventArgs) Handles rbFacturaO.CheckedChanged, rbFacturaL.CheckedChanged, rbCliente.CheckedChanged
        If TxtNombre.Text <> "" Then
            If TxtDesde.Text <> "" Then
                If TxtHasta.Text <> "" Then MostrarDatos()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Formats Numero to two decimals, parses it back and compares thousandths; e.g. if 1.235 is
    ''' shown as 1.23, Modulo = 1235 − 1230 = 5, so 0.01 is added to give 1.24.
    ''' </summary>
    Private Function RedondeoLegal(Numero As Double) As Double
        Dim NumString = Numero.ToString("N")
        Dim ImporteFinal As Double = Double.Parse(NumString)
        Dim Modulo As Integer = Convert.ToInt16((Numero * 1000) - (ImporteFinal * 1000))
        If Modulo = 5 Then
            ImporteFinal = ImporteFinal + 0.01
        End If
        Return ImporteFinal
    End Function

    ''' <summary>
    ''' Returns a " OR Periodo = 'nT'" fragment for each quarter that counts as covered by the
    ''' range, with a leading " OR " for the caller to join onto a condition. Across years a gap of
    ''' more than one year marks all four; otherwise the start month marks the quarters from it to
    ''' year end and the end month those from January to it. In one year a quarter counts when the
    ''' range reaches its last month, e.g. January–June gives " OR Periodo = '1T' OR Periodo =
    ''' '2T'".
    ''' </summary>
    Private Function Checktrimestre(FechaI As Date, fechaF As Date) As String
        Dim primeroT As Boolean = False
        Dim segundoT As Boolean = False
        Dim tercerT As Boolean = False
        Dim cuartoT As Boolean = False
        If FechaI.Year < fechaF.Year Then
            If fechaF.Year - FechaI.Year > 1 Then
                primeroT = True
                segundoT = True
                tercerT = True
                cuartoT = True
            End If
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
        If primeroT Then
            sTrimestres = sTrimestres & " OR Periodo = '1T'"
        End If
        If segundoT Then
            sTrimestres = sTrimestres & " OR Periodo = '2T'"
        End If
        If tercerT Then
            sTrimestres = sTrimestres & " OR Periodo = '3T'"
        End If
        If cuartoT Then
            sTrimestres = sTrimestres & " OR Periodo = '4T'"
        End If
        Return sTrimestres
    End Function

    Private Sub txtCod_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCod.KeyDown
        ' While the list is open, the arrow keys move its current row, limited to the first and
        ' last rows; otherwise a key press re-filters the list from the code box.
        If GridBuscar.Visible = True Then
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then GridBuscar.Row = GridBuscar.Row + 1
            End If
            If e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then GridBuscar.Row = GridBuscar.Row - 1
            End If
        Else
            If txtCod.Text.Trim <> "" Then
                Dim CodigoBuscado As Integer
                If Not Integer.TryParse(txtCod.Text, CodigoBuscado) Then Exit Sub
                ' The code is matched as a substring of the customer code converted to text, so 12
                ' matches 12, 112 and 1205.
                Dim NuevoFiltro As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & CodigoBuscado & "*'"
                Dim FilasConsultadas As DataRow() = dtBuscar.Select(NuevoFiltro)
                Dim TablaAuxiliar As New DataTable
                TablaAuxiliar = dtBuscar.Clone
                For Fila = 0 To FilasConsultadas.Length - 1
                    TablaAuxiliar.ImportRow(FilasConsultadas(Fila))
                Next
                ' The list is shown only when more than one customer matches; an empty box shows
                ' the whole cache.
                If TablaAuxiliar.Rows.Count > 1 Then
                    GridBuscar.DataSource = TablaAuxiliar
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                End If

            Else
                GridBuscar.DataSource = dtBuscar
                GridBuscar.Visible = True
            End If
        End If
    End Sub

    Private Sub txtCod_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCod.KeyPress
        ' Enter copies the highlighted list row into both boxes and CodCli under limpieza and
        ' closes the list; it does not run the query.
        If e.KeyChar = Chr(13) Then
            If GridBuscar.Visible = True Then
                limpieza = True
                txtCod.Text = GridBuscar.Item(GridBuscar.Row)("CodAbonado")
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar.Item(GridBuscar.Row)("NombreAbonado")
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
        End If
    End Sub

    Private Sub txtCod_TextChanged(sender As Object, e As EventArgs) Handles txtCod.TextChanged
        If limpieza = False Then
            Dim CodigoCliente As String = txtCod.Text
            Try
                ' Non-numeric or empty text is taken as clearing the customer: the name and CodCli
                ' are reset and all customers are queried.
                If CodigoCliente.Trim <> "" AndAlso IsNumeric(CodigoCliente.Trim) Then
                    Dim NuevoFiltro As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & Integer.Parse(txtCod.Text) & "*'"
                    Dim FilasConsultadas As DataRow() = dtBuscar.Select(NuevoFiltro)
                    Dim TablaAuxiliar As New DataTable
                    TablaAuxiliar = dtBuscar.Clone
                    For Fila = 0 To FilasConsultadas.Length - 1
                        TablaAuxiliar.ImportRow(FilasConsultadas(Fila))
                    Next
                    ' Several matches open the list, none leaves everything as it is, and one
                    ' match closes the list only if both boxes already show that customer.
                    If TablaAuxiliar.Rows.Count > 1 Then
                        GridBuscar.DataSource = TablaAuxiliar
                        GridBuscar.Refresh()
                        GridBuscar.Visible = True
                    ElseIf TablaAuxiliar.Rows.Count = 0 Then
                        Exit Sub
                    Else
                        If txtCod.Text = TablaAuxiliar.Rows(0).Item("CodAbonado") AndAlso TxtNombre.Text = TablaAuxiliar.Rows(0).Item("NombreAbonado") Then
                            GridBuscar.Visible = False
                        Else
                            GridBuscar.DataSource = TablaAuxiliar
                            GridBuscar.Refresh()
                            GridBuscar.Visible = True
                        End If
                    End If
                Else
                    TxtNombre.Text = ""
                    CodCli = 0
                    MostrarDatos()
                    GridBuscar.Visible = False
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Welnerio")
            End Try
        End If
    End Sub

    Private Sub TxtNombre_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtNombre.KeyDown
        If GridBuscar.Visible = True Then
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then GridBuscar.Row = GridBuscar.Row + 1
            End If
            If e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then GridBuscar.Row = GridBuscar.Row - 1
            End If
        Else
            ' Filters by a name substring; single quotes are doubled so the text stays a valid
            ' DataTable filter literal.
            If TxtNombre.Text.Trim <> "" Then
                Dim NuevoFiltro As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim FilasConsultadas As DataRow() = dtBuscar.Select(NuevoFiltro)
                Dim TablaAuxiliar As New DataTable
                TablaAuxiliar = dtBuscar.Clone
                For Fila = 0 To FilasConsultadas.Length - 1
                    TablaAuxiliar.ImportRow(FilasConsultadas(Fila))
                Next
                If TablaAuxiliar.Rows.Count > 1 Then
                    GridBuscar.DataSource = TablaAuxiliar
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
    ''' Mirrors txtCod_KeyPress: Enter picks the list row, and Backspace or '.' on an empty name
    ''' clears the code and CodCli.
    ''' </summary>
    Private Sub TxtNombre_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtNombre.KeyPress
        If e.KeyChar = Chr(13) Then
            If GridBuscar.Visible = True Then
                limpieza = True
                txtCod.Text = GridBuscar.Item(GridBuscar.Row)("CodAbonado")
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar.Item(GridBuscar.Row)("NombreAbonado")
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

    Private Sub TxtNombre_TextChanged(sender As Object, e As EventArgs) Handles TxtNombre.TextChanged
        If limpieza = False Then
            Try
                ' As soon as at least one customer matches, the list is opened on the matches; an
                ' empty name resets the code and CodCli and queries all customers.
                If TxtNombre.Text.Trim <> "" Then
                    Dim NuevoFiltro As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                    Dim FilasConsultadas As DataRow() = dtBuscar.Select(NuevoFiltro)
                    Dim TablaAuxiliar As New DataTable
                    TablaAuxiliar = dtBuscar.Clone
                    For Fila = 0 To FilasConsultadas.Length - 1
                        TablaAuxiliar.ImportRow(FilasConsultadas(Fila))
                    Next
                    If TablaAuxiliar.Rows.Count >= 1 Then
                        GridBuscar.DataSource = TablaAuxiliar
                        GridBuscar.Refresh()
                        GridBuscar.Visible = True
                    ElseIf TablaAuxiliar.Rows.Count = 0 Then
                        Exit Sub
                    Else
                        If TxtNombre.Text = TablaAuxiliar.Rows(0).Item("NombreAbonado") AndAlso txtCod.Text <> "" AndAlso txtCod.Text = TablaAuxiliar.Rows(0).Item("CodAbonado") Then
                            GridBuscar.Visible = False
                        Else
                            GridBuscar.DataSource = TablaAuxiliar
                            GridBuscar.Refresh()
                            GridBuscar.Visible = True
                        End If
                    End If
                Else
                    txtCod.Text = ""
                    CodCli = 0
                    MostrarDatos()
                    GridBuscar.Visible = False
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Welnerio")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Picks the clicked row using columns 0 and 1, which follow the load query's order (code,
    ''' name), then finds it in dtBuscar so Next/Previous continue from it; no query is run.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        limpieza = True
        txtCod.Text = GridBuscar.Item(GridBuscar.Row)(0)
        CodCli = GridBuscar.Item(GridBuscar.Row)(0)
        TxtNombre.Text = GridBuscar.Item(GridBuscar.Row)(1)
        limpieza = False
        For _Fila As Integer = 0 To dtBuscar.Rows.Count - 1
            If dtBuscar.Rows(_Fila).Item("CodAbonado") = GridBuscar.Item(GridBuscar.Row)(0) Then
                FilaSeleccionada = _Fila
                GridBuscar.Visible = False
                Exit For
            End If
        Next
    End Sub

    Private Sub btnCom_Click(sender As Object, e As EventArgs) Handles btnCom.Click
        ' Shows or hides the lookup list without changing its contents.
        If GridBuscar.Visible = True Then
            GridBuscar.Visible = False
        Else
            GridBuscar.Visible = True
        End If
    End Sub

    Private Sub Imprimir_Click(sender As Object, e As EventArgs) Handles Imprimir.Click
        Try
            ' Nothing is printed until a query has produced rows.
            If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then Exit Sub
            Dim IMPRINFORME As New crTPConsulFacturaBaseILiqui
            IMPRINFORME.SetDataSource(dtDatos)
            ' Formula fields are given as quoted string literals; the customer name has its
            ' apostrophes doubled so the literal stays valid.
            IMPRINFORME.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"
            IMPRINFORME.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & " - " & TxtNombre.Text.Replace("'", "''") & "'"
            IMPRINFORME.DataDefinition.FormulaFields("FDesde").Text = "'" & DesdeConsulta & "'"
            IMPRINFORME.DataDefinition.FormulaFields("FHasta").Text = "'" & HastaConsulta & "'"
            IMPRINFORME.DataDefinition.FormulaFields("TotalBaseOriginal").Text = "'" & txtSumaBaseOriginal.Text & "'"
            IMPRINFORME.DataDefinition.FormulaFields("TotalBaseFacturada").Text = "'" & txtSumaBaseFacturada.Text & "'"
            IMPRINFORME.DataDefinition.FormulaFields("TotalDesvios").Text = "'" & txtSumaDesvios.Text & "'"
            IMPRINFORME.DataDefinition.FormulaFields("TotalImporte").Text = "'" & txtSumaImporte.Text & "'"

            ' The report already in the viewer is closed and disposed before the new one replaces
            ' it.
            If TypeOf crv.ReportSource Is crTPConsulFacturaBaseILiqui Then
                CType(crv.ReportSource, crTPConsulFacturaBaseILiqui).Close()
                CType(crv.ReportSource, crTPConsulFacturaBaseILiqui).Dispose()
            End If
            crv.ReportSource = IMPRINFORME
            crv.Visible = True
            crv.BringToFront()
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' The muestra argument only selects the overload by its type; its value is ignored. Nothing,
    ''' DBNull or an unconvertible value gives 0.
    ''' </summary>
    Private Function ParseBD(entrada As Object, muestra As Integer) As Integer
        Try
            If entrada IsNot Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToInt32(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Double overload used for the totals; a missing or unconvertible value counts as 0.
    ''' </summary>
    Private Function ParseBD(entrada As Object, muestra As Double) As Double
        Try
            If entrada IsNot Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToDouble(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' String overload; a missing or unconvertible value gives an empty string.
    ''' </summary>
    Private Function ParseBD(entrada As Object, muestra As String) As String
        Try
            If entrada IsNot Nothing AndAlso entrada IsNot DBNull.Value Then
                Return Convert.ToString(entrada)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
End Class
