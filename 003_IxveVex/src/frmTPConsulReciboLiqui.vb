' Queries the TarifaPlanaLiquidaciones rows with Aplicacion 'RE' for the current company, shows
' them in GridDatos with four totals, and can hand the same rows to a Crystal report. The customer
' list loaded at startup in dtBuscar drives everything else. The code boxes, the name boxes, the
' lookup grid and the first/previous/next/last buttons all set CodCli and the name fields.
' MostrarDatos then builds and runs the filtered query into dtDatos, which Imprimir reuses. The
' limpieza flag must be set around any code that writes txtCod or TxtNombre, so their TextChanged
' handlers do not start a new search.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid

Public Class frmTPConsulReciboLiqui
    ''' <summary>
    ''' Set only by the date boxes' Leave logic. They keep the last accepted dates, or the year-one
    ''' default when a box is emptied; the query reads the text boxes directly.
    ''' </summary>
    Dim Fecha1 As Date
    Dim Fecha2 As Date
  
    Dim cmd As SqlCommand
    Dim dtBuscar As DataTable
    Dim da As SqlDataAdapter
    Dim dtDatos As DataTable
    ''' <summary>
    ''' Index into dtBuscar of the customer currently shown. It starts at 0, so Previous reports no
    ''' more records until a customer has been chosen.
    ''' </summary>
    Dim FilaSeleccionada As Integer
    Dim sql As String
    ''' <summary>
    ''' Customer code used as a query filter; 0 means no customer filter, so MostrarDatos returns
    ''' every customer.
    ''' </summary>
    Dim CodCli As Integer
    ''' <summary>
    ''' While True, the TextChanged handlers of txtCod and TxtNombre return at once. This lets code
    ''' fill both boxes without reopening the lookup list or re-running the query.
    ''' </summary>
    Dim limpieza As Boolean = False
    ''' <summary>
    ''' Date texts actually used by the last query, kept so the report header matches the data shown
    ''' even if the boxes are edited afterwards.
    ''' </summary>
    Dim DesdeConsulta As String = ""
    Dim HastaConsulta As String = ""
    Private Sub frmConsulFacturaBaseILiqui_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' Builds the distinct customers that have 'RE' rows. This table feeds the lookup grid, the
        ' code and name filters and the navigation buttons, so it must be filled before any of
        ' them run.
        sql = "SELECT DISTINCT L.Cliente AS CodAbonado, A.NombreAbonado" _
            & " FROM TarifaPlanaLiquidaciones L" _
            & " INNER JOIN Abonados A ON L.Empresa=A.Empresa AND L.Cliente=A.CodAbonado" _
            & " WHERE L.Empresa=@Empresa AND L.Aplicacion = 'RE'"

        cmd = New SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

        da = New SqlDataAdapter(cmd)
        dtBuscar = New DataTable
        da.Fill(dtBuscar)
        ' An empty result leaves dtBuscar empty rather than Nothing, which the navigation buttons
        ' rely on when they check Rows.Count.
        If dtBuscar.Rows.Count = 0 Then
            GridBuscar.DataSource = Nothing
        Else
            GridBuscar.SetDataBinding(dtBuscar, "", True)
        End If
    End Sub
    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click
        ' On any error the message is shown and Resume Next continues with the statement after the
        ' failing one.
        On Error GoTo ERR
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' FilaSeleccionada indexes dtBuscar. With no customer chosen, Next starts from row 0.
        If CodCli = 0 Then FilaSeleccionada = -1
        ' Stops at the last row; for example, with 5 customers and index 4 selected, Next only
        ' shows the message.
        If FilaSeleccionada = dtBuscar.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada + 1

            ' The flag is raised while both boxes are written, so neither TextChanged handler
            ' filters the list or re-queries midway.
            limpieza = True
            TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
            CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
            txtCod.Text = CodCli
            limpieza = False

            ' Runs MostrarDatos through the button's click handler, so the grid and totals follow
            ' the newly selected customer.
            Visualizar.PerformClick()

        End If
        Exit Sub
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click
        On Error GoTo ERR
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        ' Index 0 is also the starting value, so this message appears before any customer has been
        ' selected.
        If FilaSeleccionada = 0 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        Else
            FilaSeleccionada = FilaSeleccionada - 1
            limpieza = True
            TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
            CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
            txtCod.Text = CodCli
            limpieza = False
            Visualizar.PerformClick()
        End If
        Exit Sub
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        On Error GoTo ERR
        If dtBuscar.Rows.Count = 0 Then Exit Sub
        FilaSeleccionada = 0
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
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
        ' Jumps to the final row; the Count check above guarantees the index is at least 0.
        FilaSeleccionada = dtBuscar.Rows.Count - 1
        limpieza = True
        TxtNombre.Text = dtBuscar.Rows(FilaSeleccionada)("NombreAbonado")
        CodCli = dtBuscar.Rows(FilaSeleccionada)("CodAbonado")
        txtCod.Text = CodCli
        limpieza = False
        Visualizar.PerformClick()

        Exit Sub
ERR:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    Private Sub TxtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            ' Comprobar si es un retorno de carro. 
            If (Asc(e.KeyChar) = 13) Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
                Exit Sub
            End If

            ' The slash is let through so dates can be typed as dd/MM/yyyy; any other character
            ' that compruebaNumero rejects with 0 is discarded.
            If e.KeyChar = "/" Then Exit Sub

            ' Comprobar si el carácter introducido es un dígito. 
            If (compruebaNumero(Asc(e.KeyChar)) = 0) Then
                ' Si el carácter no es un dígito anular el carácter 
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            ' Comprobar si es un retorno de carro. 
            If (Asc(e.KeyChar) = 13) Then
                TxtNombre.Focus()

                TxtNombre.SelectionStart = 0

                TxtNombre.SelectionLength = TxtNombre.Text.Length

                e.Handled = True

            End If
            If e.KeyChar = "/" Then Exit Sub
            ' Comprobar si el carácter introducido es un dígito. 
            If (compruebaNumero(Asc(e.KeyChar)) = 0) Then
                ' Si el carácter no es un dígito anular el carácter 
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves both pickers and tells them apart by control name. The picked date is
    ''' copied into the matching text box, then that box's Leave logic is run so the stored date is
    ''' updated the same way as for typed input.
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
    Private Sub TxtDesde_Leave(sender As Object, e As EventArgs) Handles TxtDesde.Leave
        Try

            ' A valid date is rewritten as dd/MM/yyyy and pushed to the picker. An invalid one
            ' keeps focus in the box with its text selected. An empty box resets Fecha1 to the
            ' year-one date, the Date default.
            If TxtDesde.Text <> "" Then
                If IsDate(TxtDesde.Text) = True Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    ' Compares at day precision, so Fecha1 is only replaced when the calendar day
                    ' actually differs.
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
                If Fecha1 <> Date.Parse("01/01/0001") Then
                    Fecha1 = Date.Parse("01/01/0001")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtHasta_Leave(sender As Object, e As EventArgs) Handles TxtHasta.Leave

        Try
            ' Same rules as the start box: normalise and sync a valid date, refocus on an invalid
            ' one, reset Fecha2 when the box is emptied.
            If TxtHasta.Text <> "" Then
                If IsDate(TxtHasta.Text) = True Then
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
                If Fecha2 <> Date.Parse("01/01/0001") Then
                    Fecha2 = Date.Parse("01/01/0001")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        ' When the report viewer is open, the first click only closes it and restores the window
        ' size that Imprimir maximised; a second click closes the form.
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
    Private Sub MostrarDatos()
        ' Base query that joins each row to its customer name and to the receipt's IMPORTE. The
        ' trailing space after 'RE' is what separates the first optional AND clause appended
        ' below.
        sql = "SELECT L.Cliente, A.NombreAbonado, L.FacturaOriginal, L.FechaOriginal, L.ReciboOrigen, L.ReciboEmitido, " _
            & " L.ImporteRecibo, L.NumeroRecibo, L.FechaRecibo, R.IMPORTE" _
            & " FROM TarifaPlanaLiquidaciones L" _
            & " INNER JOIN ABONADOS A ON L.Empresa=A.Empresa AND L.Cliente=A.CodAbonado" _
            & " INNER JOIN recibo R ON L.Empresa=R.CODIGO_EMPRESA AND L.NumeroRecibo=R.NUMERO_RECIBO" _
            & " WHERE L.Empresa=@Empresa AND L.Aplicacion='RE' "


        ' The optional filters are added only for dates that parse and for a non-zero CodCli. The
        ' parameter block further down repeats exactly the same tests, so every placeholder in the
        ' text gets a value.
        If IsDate(TxtDesde.Text) Then
            sql = sql & "AND L.FechaOriginal>=@FechaInicial"
        End If
        If IsDate(TxtHasta.Text) Then
            sql = sql & " AND L.FechaOriginal<=@FechaFinal"
        End If
        DesdeConsulta = If(IsDate(TxtDesde.Text), TxtDesde.Text, "")
        HastaConsulta = If(IsDate(TxtHasta.Text), TxtHasta.Text, "")
       
        If CodCli <> 0 Then
            sql = sql & " AND L.Cliente=@CodigoCliente"
        End If
        ' With none of the three sort buttons checked, no ORDER BY is added and the server decides
        ' the row order.
        If rbFacturaL.Checked Then
            sql = sql & " ORDER BY L.NumeroRecibo ASC"
        ElseIf rbFacturaO.Checked Then
            sql = sql & " ORDER BY L.FacturaOriginal ASC"
        ElseIf rbCliente.Checked Then
            sql = sql & " ORDER BY L.Cliente ASC, L.FacturaOriginal ASC"
        End If


        cmd = New SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        ' Date.Parse reads the same text that IsDate accepted, so a box that passes the test above
        ' always yields a parameter here.
        If IsDate(TxtDesde.Text) Then
            cmd.Parameters.Add("@FechaInicial", SqlDbType.Date).Value = Date.Parse(TxtDesde.Text)
        End If
        If IsDate(TxtHasta.Text) Then
            cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = Date.Parse(TxtHasta.Text)
        End If
      
        If CodCli <> 0 Then
            cmd.Parameters.Add("@CodigoCliente", SqlDbType.Int).Value = CodCli
        End If
        da = New SqlDataAdapter(cmd)
        dtDatos = New DataTable
        da.Fill(dtDatos)

        GridDatos.SetDataBinding(dtDatos, "", True)

        '***CALCULOS******

        Dim SumaImporte As Double = 0
        Dim SumaROrigen As Double = 0
        Dim SumaREmitido As Double = 0
        Dim SumaDesvio As Double = 0
        ' These three columns are summed row by row, so a receipt appearing on several rows
        ' contributes each of its rows.
        For Each IT As DataRow In dtDatos.Rows
            SumaROrigen = SumaROrigen + ParseBD(IT("ReciboOrigen"), 0.1)
            SumaREmitido = SumaREmitido + ParseBD(IT("ReciboEmitido"), 0.1)
            SumaDesvio = SumaDesvio + ParseBD(IT("ImporteRecibo"), 0.1)
        Next
        ' Receipt amounts come from the joined recibo table and repeat on every row of the same
        ' receipt. The distinct NumeroRecibo list lets each receipt's IMPORTE be added once: three
        ' rows of receipt 10 with IMPORTE 50 add 50, not 150.
        Dim dt2 As DataTable = dtDatos.DefaultView.ToTable(True, "NumeroRecibo")
        For Each IT2 As DataRow In dt2.Rows
            SumaImporte = SumaImporte + ParseBD(dtDatos.Compute("MAX(IMPORTE)", "NumeroRecibo='" & IT2("NumeroRecibo") & "'"), 0.1)
            
        Next

        txtSumaImporte.Text = SumaImporte.ToString("N")
        txtSumaROrigen.Text = SumaROrigen.ToString("N")
        txtSumaREmitido.Text = SumaREmitido.ToString("N")
        txtSumaDesvio.Text = SumaDesvio.ToString("N")

    End Sub
    ''' <summary>
    ''' Display-only formatting for the results grid. Zero shows as blank, magnitudes between 0 and
    ''' 0,01 show as 0,01 or -0,01 so they are not printed as zero, column 17 shows whole numbers,
    ''' and everything else gets two decimals.
    ''' </summary>
    Private Sub GridDatos_FormatText(sender As Object, e As FormatTextEventArgs) Handles GridDatos.FormatText
        Dim num As Double
        If IsNumeric(e.Value) Then
            num = Double.Parse(e.Value)
            If num = 0 Then
                e.Value = ""
            ElseIf num > 0 AndAlso num < 0.01 Then
                e.Value = "0,01"
            ElseIf num < 0 AndAlso num > -0.01 Then
                e.Value = "-0,01"
            Else
                If e.ColIndex = 17 Then
                    e.Value = num.ToString("N0")
                Else
                    e.Value = num.ToString("N")
                End If

            End If

        End If
    End Sub
    Private Sub rbFecha_CheckedChanged(sender As Object, e As EventArgs) Handles rbFacturaL.CheckedChanged, rbFacturaO.CheckedChanged, rbCliente.CheckedChanged

        ' Re-sorting re-runs the query only when a customer name and both dates are filled in;
        ' otherwise the new order applies on the next search.
        If TxtNombre.Text <> "" AndAlso TxtDesde.Text <> "" AndAlso TxtHasta.Text <> "" Then

            MostrarDatos()
        End If
    End Sub
    ''' <summary>
    ''' Formats Numero to two decimals, then measures the gap in thousandths between the input and
    ''' that value. For example, if 1,005 formats as 1,00 the gap is 5 and the result becomes 1,01.
    ''' A gap of -5 or anything else leaves the formatted value.
    ''' </summary>
    Private Function RedondeoLegal(ByVal Numero As Double) As Double
        Dim auxCadena As String = Numero.ToString("N")
        Dim valorDevuelto As Double = Double.Parse(auxCadena)
        Dim resto As Integer
        ' Convert.ToInt16 rounds the double difference to the nearest integer, so small
        ' floating-point noise still lands on 5.
        resto = Convert.ToInt16((Numero * 1000) - (valorDevuelto * 1000))
        If resto = 5 Then
            valorDevuelto = valorDevuelto + 0.01
        End If
        Return valorDevuelto
    End Function
    ''' <summary>
    ''' Returns one " OR Periodo = 'nT'" fragment per calendar quarter that the two dates fully
    ''' cover. Each fragment starts with OR, so it only makes sense after a preceding condition. For
    ''' example, February to July of one year gives only the fragment for 2T; a start month of 1 and
    ''' an end month of 3 or later adds 1T.
    ''' </summary>
    Private Function Checktrimestre(ByVal FechaI As Date, ByVal fechaF As Date) As String
        Dim T1 As Boolean = False
        Dim T2 As Boolean = False
        Dim T3 As Boolean = False
        Dim T4 As Boolean = False
        ' For different years, quarters are flagged from the start month to the end of its year
        ' and from the start of the end year to the end month, without regard to the year. A gap
        ' of more than one year sets all four.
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
                If fechaF.Month >= 3 Then
                    T1 = True
                End If
            End If
            If FechaI.Month <= 4 Then
                If fechaF.Month >= 6 Then
                    T2 = True
                End If
            End If
            If FechaI.Month <= 7 Then
                If fechaF.Month >= 9 Then
                    T3 = True
                End If
            End If
            If FechaI.Month <= 10 Then
                If fechaF.Month = 12 Then
                    T4 = True
                End If
            End If
        End If
        Dim CadenaT As String = ""
        If T1 Then
            CadenaT = CadenaT & " OR Periodo = '1T'"
        End If
        If T2 Then
            CadenaT = CadenaT & " OR Periodo = '2T'"
        End If
        If T3 Then
            CadenaT = CadenaT & " OR Periodo = '3T'"
        End If
        If T4 Then
            CadenaT = CadenaT & " OR Periodo = '4T'"

        End If
        Return CadenaT

    End Function
    Private Sub txtCod_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCod.KeyDown
        If GridBuscar.Visible Then
            ' Down and Up move the highlighted row in the lookup
            ' list while the focus stays in the text box.
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then
                    GridBuscar.Row = GridBuscar.Row + 1
                End If
            End If
            If e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then
                    GridBuscar.Row = GridBuscar.Row - 1
                End If
            End If
        Else

            ' With the list hidden, any key opens it, filtered by the typed code, or with every
            ' customer when the box is empty or does not hold a whole number.
            Dim CodTecleado As Integer
            If txtCod.Text.Trim <> "" AndAlso Integer.TryParse(txtCod.Text, CodTecleado) Then


                Dim Filtro As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & CodTecleado & "*'"


                Dim Lista() As DataRow = dtBuscar.Select(Filtro)

                Dim dtNuevo As DataTable = New DataTable
                dtNuevo = dtBuscar.Clone()

                For Each fil As DataRow In Lista
                    dtNuevo.ImportRow(fil)
                Next
                ' The filtered list only replaces the grid contents when more than one customer
                ' matches; with zero or one match the list is shown unchanged.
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
    Private Sub txtCod_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCod.KeyPress
        ' Enter copies the highlighted lookup row into both boxes and CodCli under the limpieza
        ' guard, then hides the list; it does not run the query itself.
        If e.KeyChar = ChrW(Keys.Enter) Then
            If GridBuscar.Visible Then
                limpieza = True
                txtCod.Text = GridBuscar(GridBuscar.Row)("CodAbonado")
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar(GridBuscar.Row)("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If

        ElseIf e.KeyChar = ChrW(Keys.Back) Or e.KeyChar = "."c Then
            If txtCod.Text = "" Then
                CodCli = 0
                limpieza = True
                TxtNombre.Text = ""
                limpieza = False
            End If
        End If
    End Sub
    Private Sub txtCod_TextChanged(sender As Object, e As EventArgs) Handles txtCod.TextChanged
        If limpieza = True Then Exit Sub
        Dim Cadena As String = txtCod.Text


        Try

            ' A numeric text filters the list by code substring. Several matches show the list; no
            ' match leaves everything as it was. A single match hides the list only when both
            ' boxes already hold that customer, which is the case right after a selection.
            If Cadena.Trim <> "" AndAlso IsNumeric(Cadena.Trim) Then


                Dim Filtro As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & Integer.Parse(txtCod.Text) & "*'"


                Dim Lista() As DataRow = dtBuscar.Select(Filtro)

                Dim dtNuevo As DataTable = New DataTable
                dtNuevo = dtBuscar.Clone()

                For Each fil As DataRow In Lista
                    dtNuevo.ImportRow(fil)
                Next
                If dtNuevo.Rows.Count > 1 Then
                    GridBuscar.DataSource = dtNuevo
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf dtNuevo.Rows.Count = 0 Then
                    Exit Sub
                Else
                    If txtCod.Text = dtNuevo.Rows(0)("CodAbonado") AndAlso TxtNombre.Text = dtNuevo.Rows(0)("NombreAbonado") Then
                        GridBuscar.Visible = False
                    Else
                        GridBuscar.DataSource = dtNuevo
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

    End Sub
    Private Sub TxtNombre_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtNombre.KeyDown
        If GridBuscar.Visible Then
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then
                    GridBuscar.Row = GridBuscar.Row + 1
                End If
            End If
            If e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then
                    GridBuscar.Row = GridBuscar.Row - 1
                End If
            End If
        Else
            ' The name filter doubles single quotes so names containing an apostrophe stay valid
            ' inside the Select expression string.
            If TxtNombre.Text.Trim <> "" Then
                Dim Filtro As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim Lista() As DataRow = dtBuscar.Select(Filtro)

                Dim dtNuevo As DataTable = New DataTable
                dtNuevo = dtBuscar.Clone()

                For Each fil As DataRow In Lista
                    dtNuevo.ImportRow(fil)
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
    ''' Mirrors the code box: Enter takes the highlighted row, and Backspace or a dot on an already
    ''' empty name clears the code and CodCli.
    ''' </summary>
    Private Sub TxtNombre_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtNombre.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If GridBuscar.Visible Then

                limpieza = True
                txtCod.Text = GridBuscar(GridBuscar.Row)("CodAbonado")
                CodCli = txtCod.Text
                TxtNombre.Text = GridBuscar(GridBuscar.Row)("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If
        ElseIf e.KeyChar = ChrW(Keys.Back) Or e.KeyChar = "."c Then
            If TxtNombre.Text = "" Then
                CodCli = 0
                limpieza = True
                txtCod.Text = ""
                limpieza = False
            End If
        End If
    End Sub
    Private Sub TxtNombre_TextChanged(sender As Object, e As EventArgs) Handles TxtNombre.TextChanged
        If limpieza = True Then Exit Sub

        Try

            ' Name filtering follows the same rules as the code box. The single-match check also
            ' requires a non-empty code, so a name typed by hand keeps the list open until a row
            ' is chosen.
            If TxtNombre.Text.Trim <> "" Then

                Dim Filtro As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim Lista() As DataRow = dtBuscar.Select(Filtro)

                Dim dtNuevo As DataTable = New DataTable
                dtNuevo = dtBuscar.Clone()

                For Each fil As DataRow In Lista
                    dtNuevo.ImportRow(fil)
                Next
                If dtNuevo.Rows.Count > 1 Then
                    GridBuscar.DataSource = dtNuevo
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf dtNuevo.Rows.Count = 0 Then
                    Exit Sub
                Else

                    If TxtNombre.Text = dtNuevo.Rows(0)("NombreAbonado") AndAlso txtCod.Text <> "" AndAlso txtCod.Text = dtNuevo.Rows(0)("CodAbonado") Then
                        GridBuscar.Visible = False
                    Else
                        GridBuscar.DataSource = dtNuevo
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

    End Sub
    ''' <summary>
    ''' Columns 0 and 1 are the code and name, in the order the Load query selects them.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        limpieza = True
        txtCod.Text = GridBuscar(GridBuscar.Row)(0)
        CodCli = GridBuscar(GridBuscar.Row)(0)
        TxtNombre.Text = GridBuscar(GridBuscar.Row)(1)
        limpieza = False
        ' Finds the chosen customer's position in the full dtBuscar list so Next and Previous
        ' continue from it. The list is hidden only when that position is found.
        For I As Integer = 0 To dtBuscar.Rows.Count - 1
            If dtBuscar.Rows(I)("CodAbonado") = GridBuscar(GridBuscar.Row)(0) Then
                FilaSeleccionada = I
                GridBuscar.Visible = False
                Exit For
            End If
        Next
    End Sub
    Private Sub btnCom_Click(sender As Object, e As EventArgs) Handles btnCom.Click
        If GridBuscar.Visible Then
            GridBuscar.Visible = False
        Else

            GridBuscar.Visible = True
        End If
    End Sub
    Private Sub Imprimir_Click(sender As Object, e As EventArgs) Handles Imprimir.Click

        Try
            ' Without a query result there is nothing to print, so no report is created.
            If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then
                Exit Sub
            End If
            Dim report As New crTPConsulRecibosLiqui


            report.SetDataSource(dtDatos)

            ' Each formula value is wrapped in single quotes to form a string literal in the
            ' report, and quotes inside the customer name are doubled.
            report.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"

            report.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & " - " & TxtNombre.Text.Replace("'", "''") & "'"
            ' Uses the dates saved by the last query, not the current box contents, so the header
            ' describes the rows printed.
            report.DataDefinition.FormulaFields("FDesde").Text = "'" & DesdeConsulta & "'"
            report.DataDefinition.FormulaFields("FHasta").Text = "'" & HastaConsulta & "'"

            report.DataDefinition.FormulaFields("TotalROrigen").Text = "'" & txtSumaROrigen.Text & "'"
            report.DataDefinition.FormulaFields("TotalREmitido").Text = "'" & txtSumaREmitido.Text & "'"
            report.DataDefinition.FormulaFields("TotalDesvio").Text = "'" & txtSumaDesvio.Text & "'"
            report.DataDefinition.FormulaFields("TotalImporte").Text = "'" & txtSumaImporte.Text & "'"
            ' Any report already shown by the viewer is closed and disposed before it is replaced,
            ' so each print keeps only one report document alive.
            If TypeOf crv.ReportSource Is crTPConsulRecibosLiqui Then
                CType(crv.ReportSource, crTPConsulRecibosLiqui).Close()
                CType(crv.ReportSource, crTPConsulRecibosLiqui).Dispose()
            End If
            crv.ReportSource = report
            crv.Visible = True
            crv.BringToFront()
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' The second argument is never read; its type only selects the overload. All three overloads
    ''' return 0 or an empty string for Nothing, DBNull or a value that fails to convert.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Integer) As Integer
        Try
            If entrada IsNot Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToInt32(entrada)
            End If
            Return 0
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Double) As Double
        Try
            If entrada IsNot Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToDouble(entrada)
            End If
            Return 0
        Catch ex As Exception
            Return 0
        End Try
    End Function
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As String) As String
        Try
            If entrada IsNot Nothing AndAlso Not entrada Is DBNull.Value Then
                Return Convert.ToString(entrada)
            End If
            Return ""
        Catch ex As Exception
            Return ""
        End Try
    End Function


End Class
