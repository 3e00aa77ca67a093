' Lists the current company's customers that have a flat-rate entry with application "SR", totals
' their amounts, and for each listed customer writes a receipt to Recibo and a matching entry to
' TarifaPlanaFacturas. MostrarDatos fills dtDatos, and the grid, the navigation buttons, the
' printed report and Guardar_Click all work on whatever it last loaded. FilaSeleccionada is the
' shared cursor into dtDatos: the navigation buttons move it and the customer search sets it. The
' code and name boxes search dtBuscar through the GridBuscar pick list, and the limpieza flag is
' raised while code writes both boxes so their TextChanged handlers skip a new search. Each date
' box is kept in step with its DateTimePicker through KeyPress, Leave and CloseUp handlers.
Imports System.Data.SqlClient
Public Class frmTPApliTarifaPlanaRecibos
    ''' <summary>
    ''' Last accepted Desde and Hasta dates, set by the Leave handlers and reset to 01/01/0001 when
    ''' their box is emptied.
    ''' </summary>
    Dim Fecha1 As DateTime
    Dim Fecha2 As DateTime
    Dim cmd As SqlCommand
    ''' <summary>
    ''' Source table for the customer pick list; every search filters it with DataTable.Select and
    ''' shows a clone holding only the matches.
    ''' </summary>
    Dim dtBuscar As DataTable
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' Rows shown in GridDatos; the navigation buttons index into it, Imprimir_Click reports it and
    ''' Guardar_Click writes one receipt per row.
    ''' </summary>
    Dim dtDatos As DataTable
    Dim dtTaPla As DataTable
    ''' <summary>
    ''' Zero-based position in dtDatos of the current row, kept in step with the grid's selection
    ''' and Bookmark by the navigation buttons.
    ''' </summary>
    Dim FilaSeleccionada As Integer
    Dim sql As String
    ''' <summary>
    ''' Customer code picked through the search boxes; 0 means no customer is chosen.
    ''' </summary>
    Dim CodCli As Integer
    ''' <summary>
    ''' While True, the TextChanged handlers of txtCod and TxtNombre return at once, so code can
    ''' fill both boxes without starting another search.
    ''' </summary>
    Private limpieza As Boolean = False

    Private Sub frmAplitarifaPlanaREcibos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Siguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        Try
            ' An empty result has no row to move to.
            If dtDatos.Rows.Count = 0 Then Exit Sub
            ' The last index is Count - 1; going past it would select a row that does not exist.
            If FilaSeleccionada = dtDatos.Rows.Count - 1 Then
                MessageBox.Show("No hay mas registros")
                Exit Sub
            Else
                FilaSeleccionada = FilaSeleccionada + 1
                ' Clearing first keeps only one row selected; setting Bookmark then moves the
                ' grid's current row to the same index.
                GridDatos.SelectedRows.Clear()
                GridDatos.SelectedRows.Add(FilaSeleccionada)
                GridDatos.Bookmark = FilaSeleccionada
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Anterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Anterior.Click
        Try
            If dtDatos.Rows.Count = 0 Then Exit Sub
            ' Index 0 is the first row, so there is nothing before it.
            If FilaSeleccionada = 0 Then
                MessageBox.Show("No hay mas registros")
                Exit Sub
            Else
                FilaSeleccionada = FilaSeleccionada - 1
                GridDatos.SelectedRows.Clear()
                GridDatos.SelectedRows.Add(FilaSeleccionada)
                GridDatos.Bookmark = FilaSeleccionada
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Primero_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Primero.Click
        Try
            If dtDatos.Rows.Count = 0 Then Exit Sub
            ' Jumps straight to index 0 without the end-of-list message the step buttons give.
            FilaSeleccionada = 0
            GridDatos.SelectedRows.Clear()
            GridDatos.SelectedRows.Add(FilaSeleccionada)
            GridDatos.Bookmark = FilaSeleccionada
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Ultimo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        Try
            If dtDatos.Rows.Count = 0 Then Exit Sub
            ' For 5 rows the last index is 4.
            FilaSeleccionada = dtDatos.Rows.Count - 1
            GridDatos.SelectedRows.Clear()
            GridDatos.SelectedRows.Add(FilaSeleccionada)
            GridDatos.Bookmark = FilaSeleccionada
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtDesde.KeyPress
        Try
            ' Enter moves to the Hasta box with its text fully selected so it can be typed over,
            ' and Handled stops the key from reaching the box.
            If Asc(e.KeyChar) = Keys.Return Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
                Exit Sub
            ElseIf e.KeyChar = "/" Then
                Exit Sub
            End If
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtHasta_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtHasta.KeyPress
        Try
            ' Enter moves focus to the name box; unlike the Desde box it does not leave early, so
            ' the check below still runs, but Handled is already True.
            If Asc(e.KeyChar) = Keys.Return Then
                TxtNombre.Focus()
                TxtNombre.SelectionStart = 0
                TxtNombre.SelectionLength = TxtNombre.Text.Length
                e.Handled = True
            End If
            If e.KeyChar = "/" Then
                Exit Sub
            End If
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves four pickers and picks the target box by the picker's upper-cased Name,
    ''' so renaming a picker stops its date from being copied.
    ''' </summary>
    Private Sub DTPDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp, DTPRecibo.CloseUp, DTPARemesar.CloseUp
        Try
            If CType(sender, DateTimePicker).Name.ToUpper = "DTPDESDE" Then
                ' The picked date is written as dd/MM/yyyy and the box's Leave handler is called
                ' directly so the same validation and Fecha1/Fecha2 update run as when typing.
                TxtDesde.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtDesde_Leave(TxtDesde, Nothing)
            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPHASTA" Then
                TxtHasta.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtHasta_Leave(TxtHasta, Nothing)
            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPRECIBO" Then
                TxtFechaRecibo.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtFechaRecibo_Leave(TxtFechaRecibo, Nothing)
            ElseIf CType(sender, DateTimePicker).Name.ToUpper = "DTPAREMESAR" Then
                TxtARemesar.Text = Format(CDate(CType(sender, DateTimePicker).Text), "dd/MM/yyyy")
                TxtARemesar_Leave(TxtARemesar, Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtDesde_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text <> "" Then
                ' The range check against the picker's MinDate/MaxDate comes before the picker's
                ' Text is set, so a parseable date outside that range is rejected with the message
                ' rather than handed to the picker.
                If IsDate(TxtDesde.Text) = True AndAlso CDate(TxtDesde.Text) >= DTPDesde.MinDate AndAlso CDate(TxtDesde.Text) <= DTPDesde.MaxDate Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    ' Comparing the formatted day strings means only a different calendar day
                    ' replaces Fecha1; a time part alone does not.
                    If Format(CDate(TxtDesde.Text), "dd/MM/yyyy") <> Format(Fecha1, "dd/MM/yyyy") Then Fecha1 = CDate(TxtDesde.Text)
                Else
                    MsgBox("La Fecha no es correcta")
                    ' Focus goes back to the box with all its text selected, so the wrong date can
                    ' be typed over.
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = TxtDesde.Text.Length
                End If
            Else
                ' An empty box resets Fecha1 to 01/01/0001, the lowest DateTime value.
                If Fecha1 <> CDate("01/01/0001") Then Fecha1 = CDate("01/01/0001")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtHasta_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtHasta.Leave
        Try

            If TxtHasta.Text <> "" Then
                ' Same rules as the Desde box, applied to the Hasta box, its picker and Fecha2.
                If IsDate(TxtHasta.Text) = True AndAlso CDate(TxtHasta.Text) >= DTPHasta.MinDate AndAlso CDate(TxtHasta.Text) <= DTPHasta.MaxDate Then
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
                ' An empty Hasta box resets Fecha2 to the lowest DateTime value.
                If Fecha2 <> CDate("01/01/0001") Then Fecha2 = CDate("01/01/0001")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Salir.Click
        ' The report viewer is closed in two steps: a first click hides it and undoes the
        ' maximizing done by Imprimir_Click, and only a click with the viewer hidden closes the
        ' form.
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
    ''' Reloads dtDatos from the database, rebinds the grid to it and writes the total of the
    ''' Importe column to txtSumaBase.
    ''' </summary>
    Private Sub MostrarDatos()
        Try

            ' DISTINCT removes repeated rows from the join; results are ordered by customer code,
            ' which fixes the row positions used by FilaSeleccionada.
            sql = "SELECT DISTINCT Abonados.CodAbonado, Abonados.NombreAbonado, " &
                 " Abonados.Nif, Abonados.CUPS, TPC.Importe,TPC.TIPO,TPC.Aplicacion FROM Abonados INNER JOIN TarifaPlanaClientes TPC ON Abonados.Empresa=TPC.Empresa AND Abonados.CodAbonado=TPC.Cliente " &
                 " WHERE Abonados.Empresa=@Empresa AND TPC.Aplicacion=@Aplicacion order by Abonados.Codabonado"

            cmd = New SqlCommand(sql, db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            ' Only flat-rate entries whose application is "SR" are listed.
            cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = "SR"
            da = New SqlDataAdapter(cmd)
            ' A new DataTable is created on each call, so rows from an earlier load never carry
            ' over.
            dtDatos = New DataTable

            da.Fill(dtDatos)
            GridDatos.SetDataBinding(dtDatos, "", True)

            Dim TotImporte As Double = 0
            Dim TotReciboActual As Double = 0
            Dim TotIvaOri As Double = 0
            Dim TotDeduc As Double = 0
            Dim TotBase As Double = 0
            Dim TotIva As Double = 0
            Dim TotImporteFac As Double = 0

            ' Passing 0.1 picks the Double overload of ParseBD, so a null or non-numeric Importe
            ' counts as 0; for amounts 10.5, DBNull and 4.5 the total is 15.
            For Each fila In dtDatos.Rows
                TotImporte += ParseBD(fila("Importe"), 0.1)
            Next

            ' A zero total leaves the box blank instead of showing 0.
            txtSumaBase.Text = IIf(TotImporte <> 0, TotImporte.ToString("N"), "")

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Grid display rule for numeric cells: 0 shows blank, any nonzero value under one cent in size
    ''' shows as 0,01 or -0,01, and everything else uses the "N" format.
    ''' </summary>
    Private Sub GridDatos_FormatText(ByVal sender As System.Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        If IsNumeric(e.Value) Then
            Dim P As Double = Double.Parse(e.Value)
            If P = 0 Then
                e.Value = ""
            ElseIf P > 0 AndAlso P < 0.01 Then
                e.Value = "0,01"
            ElseIf P < 0 AndAlso P > -0.01 Then
                e.Value = "-0,01"
            Else
                e.Value = P.ToString("N")
            End If
        End If
    End Sub

    Private Sub rbFecha_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFecha.CheckedChanged, rbFactura.CheckedChanged, rbCliente.CheckedChanged
        ' The three option buttons only reload when a result is already on screen; before the
        ' first load a change does nothing.
        If dtDatos Is Nothing OrElse dtDatos.Rows.Count = 0 Then
            Exit Sub
        Else
            MostrarDatos()
        End If
    End Sub

    ''' <summary>
    ''' Rounds to two decimals, then adds one cent when the value was exactly half a cent above that
    ''' rounding.
    ''' </summary>
    Private Function RedondeoLegal(ByVal Numero As Double) As Double
        Dim n As String
        ' The "N" format rounds to the culture's number of decimals, usually two, and Double.Parse
        ' reads the result back in the same culture.
        n = Numero.ToString("N")
        Dim Resultado As Double = Double.Parse(n)

        ' The gap is measured in thousandths and rounded to an integer; for 2.345 formatted as
        ' 2.34 the gap is 2345 - 2340 = 5, so 0.01 is added giving 2.35, while a gap of -5 adds
        ' nothing.
        Dim dif As Integer = Convert.ToInt16((Numero * 1000) - (Resultado * 1000))
        If dif = 5 Then
            Resultado += 0.01
        End If
        Return Resultado

    End Function

    ''' <summary>
    ''' Returns SQL fragments naming the quarters 1T to 4T that fall fully inside the months from
    ''' FechaI to fechaF, each starting with " OR ", so the caller must put them after another
    ''' condition.
    ''' </summary>
    Private Function Checktrimestre(ByVal FechaI As Date, ByVal fechaF As Date) As String
        Dim T1 As Boolean = False
        Dim T2 As Boolean = False
        Dim T3 As Boolean = False
        Dim T4 As Boolean = False
        ' Across years, the start month marks the quarters left in the first year and the end
        ' month marks those already reached in the last year; a gap of more than one year marks
        ' all four.
        If FechaI.Year < fechaF.Year Then
            If fechaF.Year - FechaI.Year > 1 Then
                T1 = True
                T2 = True
                T3 = True
                T4 = True
            End If
            ' Example: February 2020 to June 2021 sets T2, T3 and T4 from month 2 and T1, T2 from
            ' month 6, so all four quarters are included.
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
            ' Within one year a quarter counts only if the range covers its first and last month;
            ' January to June gives " OR Periodo = '1T' OR Periodo = '2T'".
            If FechaI.Month = 1 AndAlso fechaF.Month >= 3 Then T1 = True
            If FechaI.Month <= 4 AndAlso fechaF.Month >= 6 Then T2 = True
            If FechaI.Month <= 7 AndAlso fechaF.Month >= 9 Then T3 = True
            If FechaI.Month <= 10 AndAlso fechaF.Month = 12 Then T4 = True
        End If

        ' If FechaI is in a later year than fechaF no flag is set and an empty string is returned.
        Dim sql As String = ""

        If T1 = True Then sql += " OR Periodo = '1T'"
        If T2 = True Then sql += " OR Periodo = '2T'"
        If T3 = True Then sql += " OR Periodo = '3T'"
        If T4 = True Then sql += " OR Periodo = '4T'"

        Return sql

    End Function

    Private Sub txtCod_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCod.KeyDown
        ' While the pick list is shown, Up and Down move its current row inside its bounds, so the
        ' user can choose without leaving the code box.
        If GridBuscar.Visible Then
            If e.KeyCode = Keys.Down Then
                If GridBuscar.Row < GridBuscar.RowCount - 1 Then
                    GridBuscar.Row = GridBuscar.Row + 1
                End If
            ElseIf e.KeyCode = Keys.Up Then
                If GridBuscar.Row > 0 Then
                    GridBuscar.Row = GridBuscar.Row - 1
                End If
            End If
        Else
            Try
            ' With the list hidden, only Up or Down opens it.
            If e.KeyCode <> Keys.Down And e.KeyCode <> Keys.Up Then Exit Sub
            If txtCod.Text.Trim <> "" Then
                ' Integer.Parse drops leading zeros, so "007" searches for codes containing 7;
                ' text that is not a whole number throws and is shown by the Catch.
                Dim Filtro As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & Integer.Parse(txtCod.Text) & "*'"
                Dim FilasEncontradas() As DataRow = dtBuscar.Select(Filtro)

                Dim filtrado As New DataTable
                filtrado = dtBuscar.Clone
                For Each row As DataRow In FilasEncontradas
                    filtrado.ImportRow(row)
                Next
                ' The list opens only for several matches; an empty box instead shows the whole
                ' dtBuscar.
                If filtrado.Rows.Count > 1 Then
                    GridBuscar.DataSource = filtrado
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                End If
            Else
                GridBuscar.DataSource = dtBuscar
                GridBuscar.Visible = True
            End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Welnerio")
            End Try

        End If
    End Sub

    Private Sub txtCod_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCod.KeyPress
        ' Enter takes the pick list's current row into both boxes; limpieza is raised around the
        ' writes so the TextChanged handlers do not search again.
        If e.KeyChar = Chr(13) Then
            If GridBuscar.Visible Then
                limpieza = True
                txtCod.Text = GridBuscar(GridBuscar.Row)("CodAbonado")
                CodCli = CInt(txtCod.Text)
                Me.TxtNombre.Text = GridBuscar(GridBuscar.Row)("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If

        ElseIf e.KeyChar = Chr(8) Or e.KeyChar = "."c Then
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

    Private Sub txtCod_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCod.TextChanged
        If limpieza = True Then Exit Sub
        Dim valor As String = txtCod.Text


        Try
            ' Example: with codes 12, 112 and 120, typing "12" matches three and opens the list,
            ' while typing "120" matches only 120 and selects it; "0120" also finds 120 but is not
            ' selected because the text differs.
            If valor.Trim <> "" AndAlso IsNumeric(valor.Trim) Then
                Dim Filtro As String = "CONVERT(CodAbonado, System.String)  LIKE '*" & Integer.Parse(txtCod.Text) & "*'"
                Dim FilasEncontradas() As DataRow = dtBuscar.Select(Filtro)

                Dim filtrado As New DataTable
                filtrado = dtBuscar.Clone
                For Each row As DataRow In FilasEncontradas
                    filtrado.ImportRow(row)
                Next
                ' Several matches open the pick list. A single match equal to the code becomes the
                ' chosen customer; the list is hidden when the name matches it too.
                If filtrado.Rows.Count > 1 Then
                    GridBuscar.DataSource = filtrado
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf filtrado.Rows.Count = 0 Then
                    Exit Sub
                Else
                    If txtCod.Text = filtrado.Rows(0).Item("CodAbonado") Then
                        CodCli = CInt(filtrado.Rows(0).Item("CodAbonado"))
                        If TxtNombre.Text = filtrado.Rows(0).Item("NombreAbonado") Then GridBuscar.Visible = False
                    End If
                End If
            Else
                ' Empty or non-numeric text clears the name and the chosen customer, reloads the
                ' grid and hides the list.
                TxtNombre.Text = ""
                CodCli = 0
                MostrarDatos()
                GridBuscar.Visible = False

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub TxtNombre_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtNombre.KeyDown
        ' Same keyboard movement of the pick list as in the code box.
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

            ' With the list hidden, any key pressed in the name box runs the search, not only Up
            ' and Down.
            If TxtNombre.Text.Trim <> "" Then
                ' Apostrophes are doubled so the name stays inside the quoted LIKE literal; the
                ' asterisks match the text anywhere in the name.
                Dim Filtro As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim FilasEncontradas() As DataRow = dtBuscar.Select(Filtro)

                Dim filtrado As New DataTable
                filtrado = dtBuscar.Clone
                For Each row As DataRow In FilasEncontradas
                    filtrado.ImportRow(row)
                Next
                If filtrado.Rows.Count > 1 Then
                    GridBuscar.DataSource = filtrado
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                End If
            Else
                GridBuscar.DataSource = dtBuscar
                GridBuscar.Visible = True
            End If
        End If
    End Sub

    Private Sub TxtNombre_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtNombre.KeyPress
        ' Enter copies the pick list's current row into both boxes under limpieza, as in the code
        ' box.
        If e.KeyChar = Chr(13) Then
            If GridBuscar.Visible Then
                limpieza = True
                txtCod.Text = GridBuscar(GridBuscar.Row)("CodAbonado")
                CodCli = CInt(txtCod.Text)
                Me.TxtNombre.Text = GridBuscar(GridBuscar.Row)("NombreAbonado")
                limpieza = False
                GridBuscar.Visible = False
            End If
        ElseIf e.KeyChar = Chr(8) Or e.KeyChar = "."c Then
            If TxtNombre.Text = "" Then
                CodCli = 0
                limpieza = True
                txtCod.Text = ""
                limpieza = False
            End If
        End If
    End Sub
    Private Sub TxtNombre_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtNombre.TextChanged
        If limpieza = True Then Exit Sub
        Try

            ' Several matches open the pick list; with no match nothing changes.
            If TxtNombre.Text.Trim <> "" Then
                Dim Filtro As String = "NombreAbonado LIKE '*" & TxtNombre.Text.Replace("'", "''") & "*'"
                Dim FilasEncontradas() As DataRow = dtBuscar.Select(Filtro)

                Dim filtrado As New DataTable
                filtrado = dtBuscar.Clone
                For Each row As DataRow In FilasEncontradas
                    filtrado.ImportRow(row)
                Next
                If filtrado.Rows.Count > 1 Then
                    GridBuscar.DataSource = filtrado
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf filtrado.Rows.Count = 0 Then
                    Exit Sub
                Else
                    ' When both boxes already show the single match the list is just hidden;
                    ' otherwise the match's name and code are written into the boxes.
                    If TxtNombre.Text = filtrado.Rows(0).Item("NombreAbonado") AndAlso txtCod.Text <> "" AndAlso txtCod.Text = filtrado.Rows(0).Item("CodAbonado") Then
                        GridBuscar.Visible = False
                    Else
                        ' These writes happen without limpieza, so a changed value runs the
                        ' TextChanged search of the box it is written to.
                        TxtNombre.Text = filtrado.Rows(0).Item("NombreAbonado")
                        txtCod.Text = filtrado.Rows(0).Item("CodAbonado")
                        CodCli = CInt(filtrado.Rows(0).Item("CodAbonado"))

                        ' FilaSeleccionada is set to the matching row's position in dtDatos.
                        GridBuscar.Visible = False
                        If dtDatos IsNot Nothing Then
                            For i As Integer = 0 To dtDatos.Rows.Count - 1
                                If dtDatos.Rows(i).Item("CodAbonado") = filtrado.Rows(0).Item("CodAbonado") Then
                                    FilaSeleccionada = i
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Else
                ' An empty name clears the code and customer, reloads the grid and hides the list.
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
    ''' Double-clicking a pick-list row chooses that customer, reading the code and name by column
    ''' position 0 and 1, so those columns must stay first in dtBuscar.
    ''' </summary>
    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        limpieza = True
        txtCod.Text = GridBuscar(GridBuscar.Row)(0)
        CodCli = GridBuscar(GridBuscar.Row)(0)
        Me.TxtNombre.Text = GridBuscar(GridBuscar.Row)(1)
        limpieza = False

        GridBuscar.Visible = False
        ' Only FilaSeleccionada is moved to the customer's row in dtDatos; the grid selection is
        ' not, and the next Previous or Next click starts from this position.
        If dtDatos IsNot Nothing Then
            For i As Integer = 0 To dtDatos.Rows.Count - 1
                If dtDatos.Rows(i).Item("CodAbonado") = CodCli Then
                    FilaSeleccionada = i
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub btnCom_Click(sender As Object, e As EventArgs) Handles btnCom.Click
        ' Shows or hides the pick list without running a search.
        If GridBuscar.Visible Then
            GridBuscar.Visible = False
        Else
            GridBuscar.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the report from the rows in dtDatos, passes the header values as formula fields and
    ''' shows it in crv over the form.
    ''' </summary>
    Private Sub Imprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Imprimir.Click
        Try
            If dtDatos.Rows.Count = 0 Then Exit Sub

            Dim rpt As New crTPApliTarifaPlanaFacturas
            rpt.SetDataSource(dtDatos)
            ' Each formula value is a single-quoted string literal, so the report prints it as
            ' text.
            rpt.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"
            If txtCod.Text <> "" AndAlso Me.TxtNombre.Text <> "" Then
                rpt.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & " - " & TxtNombre.Text.Replace("'", "''") & "'"
            ElseIf txtCod.Text = "" AndAlso Me.TxtNombre.Text <> "" Then
                rpt.DataDefinition.FormulaFields("Cliente").Text = "'" & TxtNombre.Text.Replace("'", "''") & "'"
            ElseIf TxtNombre.Text = "" AndAlso txtCod.Text <> "" Then
                rpt.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & "'"
            Else
                rpt.DataDefinition.FormulaFields("Cliente").Text = "'Todos'"
            End If
            rpt.DataDefinition.FormulaFields("FDesde").Text = "'" & TxtDesde.Text & "'"
            rpt.DataDefinition.FormulaFields("FHasta").Text = "'" & TxtHasta.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaBase").Text = "'" & txtSumaBase.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaDed").Text = "'" & txtSumaDed.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaFac").Text = "'" & txtSumaFac.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaIVA").Text = "'" & txtSumaIVA.Text & "'"
            rpt.DataDefinition.FormulaFields("Total").Text = "'" & txtTotal.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaRecibo").Text = "'" & txtSumaRecibo.Text & "'"
            rpt.DataDefinition.FormulaFields("SumaRActual").Text = "'" & txtSumaRActual.Text & "'"

            'Llenamos el CR
            If TypeOf crv.ReportSource Is crTPApliTarifaPlanaFacturas Then
                CType(crv.ReportSource, crTPApliTarifaPlanaFacturas).Close()
                CType(crv.ReportSource, crTPApliTarifaPlanaFacturas).Dispose()
            End If
            crv.ReportSource = rpt
            crv.Visible = True
            crv.BringToFront()
            ' Maximizing gives the report room; Salir_Click restores the normal size when it hides
            ' the viewer.
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Reads a database value as Integer; Nothing, DBNull or a value that cannot be converted gives
    ''' 0.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object) As Integer
        Try
            If (Not entrada Is Nothing) AndAlso (Not entrada Is DBNull.Value) Then
                Return Convert.ToInt32(entrada)
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The second argument only picks this Double overload and its value is never read; Nothing,
    ''' DBNull or a failed conversion gives 0.0.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As Double) As Double
        Try
            If (Not entrada Is Nothing) AndAlso (Not entrada Is DBNull.Value) Then
                Return Convert.ToDouble(entrada)
            Else
                Return 0.0
            End If
        Catch ex As Exception
            Return 0.0
        End Try
    End Function
    ''' <summary>
    ''' String overload chosen by passing "", as muestra is never read; Nothing, DBNull or a failure
    ''' gives an empty string.
    ''' </summary>
    Private Function ParseBD(ByVal entrada As Object, ByVal muestra As String) As String
        Try
            If (Not entrada Is Nothing) AndAlso (Not entrada Is DBNull.Value) Then
                Return Convert.ToString(entrada)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' After confirmation, writes one receipt to Recibo and one entry to TarifaPlanaFacturas for
    ''' every row currently in dtDatos.
    ''' </summary>
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        If MessageBox.Show("¿Desea aplicar la Tarifa Plana en los clientes visualizados?", "Aplicar tarifa plana", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then Exit Sub
        Try
            ' Both dates are required before anything is written; the Leave handlers already
            ' rejected invalid ones.
            If TxtFechaRecibo.Text = "" Then
                MessageBox.Show("Debe seleccionar una Fecha de Recibo", "Welnerio")
                TxtFechaRecibo.Focus()
                Exit Sub
            End If
            If TxtARemesar.Text = "" Then
                MessageBox.Show("Debe seleccionar una Fecha a Remesar", "Welnerio")
                TxtARemesar.Focus()
                Exit Sub
            End If

            ' Dt0 takes its column layout from this Recibo query, which NewRow below relies on,
            ' and the command builder derives the insert, update and delete commands from the same
            ' select.
            Dim Co0 As New SqlCommand("Select * from Recibo where codigo_Empresa=@empresa", db)
            Co0.Parameters.Add("@Empresa", SqlDbType.Int).Value = 0
            Dim Da0 As New SqlDataAdapter(Co0)
            Dim Dt0 As New DataTable
            Da0.Fill(Dt0)
            Dim builder0 As SqlClient.SqlCommandBuilder = New SqlCommandBuilder(Da0)
            Da0.UpdateCommand = builder0.GetUpdateCommand
            Da0.InsertCommand = builder0.GetInsertCommand
            Da0.DeleteCommand = builder0.GetDeleteCommand

            Dim Id As Long = 0
            Dim NumeroRecibo As Long
            ' Any exception stops the loop at that row; receipts saved by Da0.Update in earlier
            ' passes are already in the database.
            For Each fila In dtDatos.Rows
                ' The next number is the highest nine-character receipt number starting with 7788
                ' plus one, e.g. 778800041 becomes 778800042; Da0.Update at the end of each pass
                ' stores the new receipt so the next row's query sees it.
                Dim Co As New SqlCommand("Select max(numero_recibo) from Recibo where codigo_empresa=@Empresa and Numero_recibo like '7788%' and len(numero_recibo)=9", db)
                Co.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                If Co.ExecuteScalar IsNot DBNull.Value Then
                    NumeroRecibo = Co.ExecuteScalar + 1
                Else
                    ' With no matching receipt yet, numbering starts at 778800001.
                    NumeroRecibo = "778800001"
                End If
                Dim registro As DataRow = Dt0.NewRow()
                registro("Codigo_Empresa") = CodigoEmpresa
                registro("Numero_Recibo") = NumeroRecibo
                registro("Codigo_Cliente") = fila("CodAbonado")
                ' The receipt number is also used as the invoice code.
                registro("Codigo_Factura") = NumeroRecibo

                registro("Fecha_Factura") = Format(CDate(TxtFechaRecibo.Text), "dd/MM/yyyy")
                registro("FechaARemesar") = Format(CDate(TxtARemesar.Text), "dd/MM/yyyy")

                registro("Importe") = fila("Importe")
                Dim CxD As New SqlCommand("Select * from TablaClientes where [cli-emp]=@Empresa and [cli-cli]=@Cliente", db)
                CxD.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                CxD.Parameters.Add("@Cliente", SqlDbType.Int).Value = fila("CodAbonado")
                Dim dato As New SqlDataAdapter(CxD)
                Dim dt As New DataTable
                dato.Fill(dt)
                ' Payment method and bank details are copied from the customer's TablaClientes
                ' row; a customer without one gets a receipt without these fields set.
                If dt.Rows.Count <> 0 Then
                    registro("Forma_de_pago") = dt.Rows(0).Item("cli-pag")
                    registro("Codigo_Banco_Domiciliado") = dt.Rows(0).Item("cli-ban")
                    registro("Codigo_Sucursal_Domiciliado") = dt.Rows(0).Item("cli-age")
                    registro("Clave_Oficial_bancaria") = dt.Rows(0).Item("cli-cta")
                End If

                ' The due date is ten days after the receipt date, e.g. 05/03/2024 gives
                ' 15/03/2024.
                registro("Fecha_Vencimiento") = DateAdd(DateInterval.Day, 10, CDate(registro("fecha_factura")))
                registro("Situacion_efecto") = "PE"
                registro("TipoCobro") = "CO"

                ' The document type is the lowest td-codigo whose text contains TRANSFE; if none
                ' exists TipoDoc is left unset.
                Dim ConsTD As New SqlCommand("Select [td-codigo] from TipoDocumento where [td-empresa]=@Empresa and [td-texto] like '%TRANSFE%' order by [td-codigo]", db)
                ConsTD.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                ConsTD.Parameters.Add("@Cliente", SqlDbType.Int).Value = fila("CodAbonado")
                Dim datoT As New SqlDataAdapter(ConsTD)
                Dim dtT As New DataTable
                datoT.Fill(dtT)
                If dtT.Rows.Count <> 0 Then
                    registro("TipoDoc") = dtT.Rows(0).Item("td-codigo")
                End If

                ' Dt0 keeps every row added in this loop; Update only sends rows still marked as
                ' new, so each receipt is inserted once.
                Dt0.Rows.Add(registro)
                GrabarDatosSEPA(Dt0, True, Id)
                Id += 1
                Da0.Update(Dt0)

                ' An existing entry for the same company, invoice, date and customer is updated;
                ' otherwise a new one is inserted.
                sql = "SELECT COUNT(*) FROM TarifaPlanaFacturas WHERE Empresa=@Empresa AND Factura=@Factura AND FechaFactura = @FechaFactura AND Cliente=@Cliente"
                cmd = New SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumeroRecibo
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Format(CDate(TxtFechaRecibo.Text), "dd/MM/yyyy")
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = fila("CodAbonado")

                If cmd.ExecuteScalar = 1 Then
                    sql = "Update TarifaPlanaFacturas SET FechaFactura = @FechaFactura, " &
                   " Cliente = @Cliente,NombreCliente = @NombreCliente,DNI = @DNI,CUPS = @CUPS, " &
                   " Tipo = @Tipo, Aplicacion = @Aplicacion, " &
                   " BaseImponibleReal = @BaseImponibleReal, " &
                   " PorcIVAOrigen=@PorcIVAOrigen, ImporteIVAOrigen=@ImporteIVAOrigen, " &
                   " DeduccionTarifaPlana = @DeduccionTarifaPlana, " &
                   " BaseImponibleFacturada = @BaseImponibleFacturada, PorcIVA=@PorcIVA, ImporteIVA = @ImporteIVA, ImporteFactura = @ImporteFactura, ImporteReciboOrigen=@ImporteReciboOrigen, ImporteReciboActual=@ImporteReciboActual ,kWhConsumido = @kWhConsumido WHERE Empresa=@Empresa AND Factura=@Factura"
                Else
                    sql = "INSERT INTO TarifaPlanaFacturas (Empresa,Factura ,FechaFactura,Cliente,NombreCliente,DNI,CUPS, Tipo, Aplicacion, " &
                    "BaseImponibleReal, PorcIVAOrigen, ImporteIVAOrigen, DeduccionTarifaPlana," &
                   "BaseImponibleFacturada, PorcIVA, ImporteIVA,ImporteFactura,ImporteReciboOrigen, ImporteReciboActual ,kWhConsumido) " &
                    "VALUES(@Empresa,@Factura,@FechaFactura,@Cliente,@NombreCliente,@DNI,@CUPS,@Tipo,@Aplicacion,@BaseImponibleReal,@PorcIVAOrigen,@ImporteIvaOrigen,@DeduccionTarifaPlana,@BaseImponibleFacturada,@PorcIVA,@ImporteIVA,@ImporteFactura,@ImporteReciboOrigen,@ImporteReciboActual,@kWhConsumido)"
                End If
                cmd = New SqlCommand(sql, db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Factura", SqlDbType.NVarChar).Value = NumeroRecibo
                cmd.Parameters.Add("@FechaFactura", SqlDbType.DateTime).Value = Format(CDate(TxtFechaRecibo.Text), "dd/MM/yyyy")
                ' The Integer overload of ParseBD turns a missing customer code into 0.
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = ParseBD(fila("CodAbonado"))
                cmd.Parameters.Add("@NombreCliente", SqlDbType.NVarChar).Value = ParseBD(fila("NombreAbonado"), "")
                cmd.Parameters.Add("@DNI", SqlDbType.NVarChar).Value = ParseBD(fila("NIF"), "")
                cmd.Parameters.Add("@CUPS", SqlDbType.NVarChar).Value = ParseBD(fila("CUPS"), "")
                cmd.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = ParseBD(fila("Tipo"), "")
                cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = ParseBD(fila("Aplicacion"), "")
                ' The tax and base columns are stored as 0 here; only the original receipt amount
                ' comes from the row.
                cmd.Parameters.Add("@BaseImponibleReal", SqlDbType.Float).Value = 0
                cmd.Parameters.Add("@PorcIVAOrigen", SqlDbType.Float).Value = 0
                cmd.Parameters.Add("@ImporteIVAOrigen", SqlDbType.Float).Value = 0
                cmd.Parameters.Add("@DeduccionTarifaPlana", SqlDbType.Float).Value = 0

                If fila("Aplicacion") = "BI" Then
                    cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = 0
                    cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = 0
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = 0
                Else
                    cmd.Parameters.Add("@BaseImponibleFacturada", SqlDbType.Float).Value = 0
                    cmd.Parameters.Add("@PorcIVA", SqlDbType.Float).Value = 0
                    cmd.Parameters.Add("@ImporteIVA", SqlDbType.Float).Value = 0
                End If

                cmd.Parameters.Add("@ImporteFactura", SqlDbType.Float).Value = 0
                ' Passing 0.1 selects the Double overload, so a missing Importe is stored as 0.
                cmd.Parameters.Add("@ImporteReciboOrigen", SqlDbType.Float).Value = ParseBD(fila("Importe"), 0.1)
                cmd.Parameters.Add("@ImporteReciboActual", SqlDbType.Float).Value = 0
                cmd.Parameters.Add("@kWhConsumido", SqlDbType.Float).Value = 0
                cmd.ExecuteNonQuery()
            Next

            MessageBox.Show("Proceso terminado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub TxtFechaRecibo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtFechaRecibo.KeyPress
        Try
            ' Enter moves to the remittance date box with its text selected; that box's Enter
            ' moves back here, so the two alternate.
            If Asc(e.KeyChar) = Keys.Return Then
                TxtARemesar.Focus()
                TxtARemesar.SelectionStart = 0
                TxtARemesar.SelectionLength = TxtARemesar.Text.Length
                e.Handled = True
                Exit Sub
            ElseIf e.KeyChar = "/" Then
                Exit Sub
            End If
            ' As in the other date boxes, the slash is allowed and other keys are blocked when
            ' compruebaNumero returns 0.
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub TxtFechaRecibo_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFechaRecibo.Leave
        Try
            ' An empty box is left as it is here; Guardar_Click refuses to run until it is filled.
            If TxtFechaRecibo.Text <> "" Then
                ' A valid date inside the picker's range is rewritten as dd/MM/yyyy and copied to
                ' the picker; anything else is refused and focus returns with the text selected.
                If IsDate(TxtFechaRecibo.Text) = True AndAlso CDate(TxtFechaRecibo.Text) >= DTPRecibo.MinDate AndAlso CDate(TxtFechaRecibo.Text) <= DTPRecibo.MaxDate Then
                    TxtFechaRecibo.Text = Format(CDate(TxtFechaRecibo.Text), "dd/MM/yyyy")
                    DTPRecibo.Text = TxtFechaRecibo.Text
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtFechaRecibo.Focus()
                    TxtFechaRecibo.SelectionStart = 0
                    TxtFechaRecibo.SelectionLength = TxtFechaRecibo.Text.Length
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtARemesar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtARemesar.KeyPress
        Try
            ' Enter sends focus back to the receipt date box, completing the cycle between the two
            ' boxes.
            If Asc(e.KeyChar) = Keys.Return Then
                TxtFechaRecibo.Focus()
                TxtFechaRecibo.SelectionStart = 0
                TxtFechaRecibo.SelectionLength = TxtFechaRecibo.Text.Length
                e.Handled = True
                Exit Sub
            ElseIf e.KeyChar = "/" Then
                Exit Sub
            End If
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    Private Sub TxtARemesar_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtARemesar.Leave
        Try
            ' Same validation as the receipt date box, applied to the remittance date and its
            ' picker; an empty box is left for Guardar_Click to reject.
            If TxtARemesar.Text <> "" Then
                If IsDate(TxtARemesar.Text) = True AndAlso CDate(TxtARemesar.Text) >= DTPARemesar.MinDate AndAlso CDate(TxtARemesar.Text) <= DTPARemesar.MaxDate Then
                    TxtARemesar.Text = Format(CDate(TxtARemesar.Text), "dd/MM/yyyy")
                    DTPARemesar.Text = TxtARemesar.Text
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtARemesar.Focus()
                    TxtARemesar.SelectionStart = 0
                    TxtARemesar.SelectionLength = TxtARemesar.Text.Length
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
