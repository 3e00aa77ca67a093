' Lets the user pick an account, either a subscriber from Abonados or a distributor from
' EmpresasDistribuidoras, by typing part of its name or code. It then lists that account's
' economic movements between two dates with debit, credit and running balance totals, and can hand
' the list to a report viewer. The rbCliente handler loads the lookup table dtBuscar, and the name
' and code boxes filter it into GridBuscar, recording the pick in FilaSeleccionada and Codigo.
' MostrarDatos reads that pick and the date boxes to build dtDatos, which the grid shows and
' Imprimir copies into a work table and a report.
Imports System.Data.SqlClient
Public Class frmVerMoviEco
    Private Ini As Boolean
    ''' <summary>
    ''' Lookup list of Codigo/Nombre pairs. It starts with no columns and only gets them when
    ''' rbCliente_CheckedChanged fills it, so the filter handlers depend on that load having run.
    ''' </summary>
    Dim dtBuscar As New DataTable
    ''' <summary>
    ''' Movement rows built by MostrarDatos. Imprimir does nothing while this table has no rows,
    ''' which is also its state before the first search.
    ''' </summary>
    Dim dtDatos As New DataTable
    ''' <summary>
    ''' Index into dtBuscar of the last picked entry. It stays 0 until a pick is made, so until then
    ''' the key-press checks compare against the first entry.
    ''' </summary>
    Dim FilaSeleccionada As Integer
    ''' <summary>
    ''' Copies of the two date boxes kept by the Leave handlers; an empty box resets its field to
    ''' the minimum date.
    ''' </summary>
    Dim fecha1, fecha2 As Date
    ''' <summary>
    ''' Code of the picked account. Visualizar only runs the query while txtCod still shows exactly
    ''' this value.
    ''' </summary>
    Dim Codigo As Integer

    Private Sub frmVerMoviEco_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'colocación de descripciones de las fechas
        Dim FechaVerifactu As Integer = Date.Today.Year
        ' Defaults the range to the whole current year, as day/month/year text that the Leave
        ' handlers and MostrarDatos later parse.
        TxtDesde.Text = "01/01/" & FechaVerifactu
        TxtHasta.Text = "31/12/" & FechaVerifactu
        ' Company 1 is fixed here, and its name is fetched once at load for the print heading.
        Datos.CodigoEmpresa = 1
        Dim cmd As New SqlCommand("SELECT NombreEmpresa FROM EMPRESA WHERE CodigoEmpresa = 1", db)
        Datos.NombreEmpresa = cmd.ExecuteScalar
        ' Brings the lookup grid to the front so that, when shown, it lies over the other controls
        ' rather than behind them.
        GridBuscar.BringToFront()
        Ini = True
    End Sub

    Private Sub TxtNom_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNom.KeyDown
        ' While the lookup grid is open, the arrow keys move its highlighted row, clamped to the
        ' first and last rows, so the user can choose without leaving the text box; Enter in
        ' KeyPress then takes that row.
        If GridBuscar.Visible = True Then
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
            ' With the grid closed, a key re-runs the contains filter and reopens the grid only
            ' when more than one entry matches; an empty box opens the full list instead.
            If txtNom.Text.Trim <> "" Then
                Dim expresion As String
                ' Asterisks on both sides match the text anywhere in the name, so 'ar' finds both
                ' 'Barco' and 'Carta'. Single quotes are doubled so that a quote in the typed text
                ' does not break the expression.
                expresion = "Nombre LIKE '*" & txtNom.Text.Replace("'", "''") & "*'"
                Dim foundRows() As DataRow
                foundRows = dtBuscar.Select(expresion)
                Dim dtBuscar1 As New DataTable
                dtBuscar1 = dtBuscar.Clone
                For Each dr As DataRow In foundRows
                    dtBuscar1.ImportRow(dr)
                Next
                If dtBuscar1.Rows.Count > 1 Then
                    GridBuscar.SetDataBinding(dtBuscar1, "", True)
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                End If
            Else
                GridBuscar.SetDataBinding(dtBuscar, "", True)
                GridBuscar.Visible = True
            End If
        End If
    End Sub

    Private Sub TxtNom_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNom.KeyPress
        ' Enter (character 13) with the grid open copies the highlighted name into the box, then
        ' scans dtBuscar for that name to learn its position and code.
        If e.KeyChar = Chr(13) Then
            If GridBuscar.Visible = True Then
                txtNom.Text = GridBuscar(GridBuscar.Row)("Nombre")
                For i = 0 To dtBuscar.Rows.Count - 1
                    ' Grid column 1 is Nombre and column 0 is Codigo, because both lookup queries
                    ' select Codigo first and Nombre second. If two entries share a name, the
                    ' first one in dtBuscar wins.
                    If dtBuscar.Rows(i).Item("Nombre") = GridBuscar(GridBuscar.Row)(1) Then
                        FilaSeleccionada = i
                        Codigo = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
                        txtCod.Text = Codigo
                        GridBuscar.Visible = False
                        Exit For
                    End If
                Next
            End If
        Else
            ' Once the box holds exactly the picked name, backspace (8) or code 46 clears the
            ' whole box and every other key is swallowed. A completed name can therefore only be
            ' cleared, not edited one character at a time; before a full match, keys pass through
            ' normally.
            If Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                If txtNom.Text = dtBuscar(FilaSeleccionada).Item("Nombre").ToString Then
                    e.Handled = True
                    txtNom.Text = ""
                Else
                    e.Handled = False
                End If
            Else
                If txtNom.Text = dtBuscar(FilaSeleccionada).Item("Nombre").ToString Then
                    e.Handled = True
                End If
            End If
        End If
    End Sub

    Private Sub TxtNom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNom.TextChanged
        Try
            ' Runs on every change to the name box, including changes made by code, and acts on
            ' the match count. Several matches show the filtered grid, no match leaves everything
            ' as it was, and a single match completes the name.
            If txtNom.Text.Trim <> "" Then
                Dim expresion As String
                expresion = "Nombre LIKE '*" & txtNom.Text.Replace("'", "''") & "*'"
                Dim foundRows() As DataRow
                foundRows = dtBuscar.Select(expresion)
                Dim dtBuscar1 As New DataTable
                dtBuscar1 = dtBuscar.Clone
                For Each dr As DataRow In foundRows
                    dtBuscar1.ImportRow(dr)
                Next
                If dtBuscar1.Rows.Count > 1 Then
                    GridBuscar.SetDataBinding(dtBuscar1, "", True)
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf dtBuscar1.Rows.Count = 0 Then
                    Exit Sub
                Else
                    ' With a single match, if the box already holds the full name, the grid just
                    ' closes. Otherwise the full name is written back, which raises this handler
                    ' again; on that second pass it takes this first branch.
                    If txtNom.Text = dtBuscar1.Rows(0).Item("Nombre") Then
                        GridBuscar.Visible = False
                    Else
                        ' Example: typing 'Barc' when only 'Barco' contains it replaces the text
                        ' with 'Barco' and sets Codigo and txtCod from that entry.
                        txtNom.Text = dtBuscar1.Rows(0).Item("Nombre")
                        For i = 0 To dtBuscar.Rows.Count - 1
                            If dtBuscar.Rows(i).Item("Nombre") = dtBuscar1.Rows(0).Item("Nombre") Then
                                FilaSeleccionada = i
                                GridBuscar.Visible = False
                                Codigo = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
                                ' Writing txtCod raises the code box's own TextChanged handler,
                                ' which filters by the new code and can in turn write txtNom.
                                txtCod.Text = Codigo
                                Exit For
                            End If
                        Next
                    End If
                End If
            Else
                GridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtCod_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCod.KeyDown
        If GridBuscar.Visible = True Then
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
            If txtCod.Text.Trim <> "" Then
                Dim expresion As String
                ' Codigo is converted to text so LIKE can match digits anywhere in the code.
                ' Typing '12' matches 12, 123 and 312, and more than one match opens the grid.
                expresion = "Convert(Codigo, 'System.String') LIKE '*" & txtCod.Text.Replace("'", "''") & "*'"
                Dim foundRows() As DataRow
                foundRows = dtBuscar.Select(expresion)
                Dim dtBuscar1 As New DataTable
                dtBuscar1 = dtBuscar.Clone
                For Each dr As DataRow In foundRows
                    dtBuscar1.ImportRow(dr)
                Next
                If dtBuscar1.Rows.Count > 1 Then
                    GridBuscar.SetDataBinding(dtBuscar1, "", True)
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                End If
            Else
                GridBuscar.SetDataBinding(dtBuscar, "", True)
                GridBuscar.Visible = True
            End If
        End If
    End Sub

    Private Sub TxtCod_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCod.KeyPress
        If e.KeyChar = Chr(13) Then
            If GridBuscar.Visible = True Then
                ' Same pick as in the name box, but keyed on column 0 (Codigo). It fills both
                ' boxes, which raises both TextChanged handlers.
                txtCod.Text = GridBuscar(GridBuscar.Row)("Codigo")
                For i = 0 To dtBuscar.Rows.Count - 1
                    If dtBuscar.Rows(i).Item("Codigo") = GridBuscar(GridBuscar.Row)(0) Then
                        FilaSeleccionada = i
                        Codigo = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
                        txtNom.Text = dtBuscar.Rows(FilaSeleccionada).Item("Nombre")
                        GridBuscar.Visible = False
                        Exit For
                    End If
                Next
            End If
        Else
            ' As in the name box, a completed code can only be cleared with backspace or code 46,
            ' and other keys are swallowed while the box matches the pick. Any non-numeric
            ' character is rejected regardless of the box content.
            If Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) = 8 Then
                If txtCod.Text = dtBuscar(FilaSeleccionada).Item("Codigo").ToString Then
                    e.Handled = True
                    txtCod.Text = ""
                Else
                    e.Handled = False
                End If
            Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                Else
                    If txtCod.Text = dtBuscar(FilaSeleccionada).Item("Codigo").ToString Then
                        e.Handled = True
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub TxtCod_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCod.TextChanged
        Try
            If txtCod.Text.Trim <> "" Then
                Dim expresion As String
                ' Same contains match on the code text as in TxtCod_KeyDown, but here the match
                ' count also drives auto-completion.
                expresion = "Convert(Codigo, 'System.String') LIKE '*" & txtCod.Text.Replace("'", "''") & "*'"
                Dim foundRows() As DataRow
                foundRows = dtBuscar.Select(expresion)
                Dim dtBuscar1 As New DataTable
                dtBuscar1 = dtBuscar.Clone
                For Each dr As DataRow In foundRows
                    dtBuscar1.ImportRow(dr)
                Next
                If dtBuscar1.Rows.Count > 1 Then
                    GridBuscar.SetDataBinding(dtBuscar1, "", True)
                    GridBuscar.Refresh()
                    GridBuscar.Visible = True
                ElseIf dtBuscar1.Rows.Count = 0 Then
                    Exit Sub
                Else
                    ' A single match that already equals the box text is taken as it is: the name
                    ' is filled and Codigo is set from the text, but FilaSeleccionada is not
                    ' moved.
                    If txtCod.Text = dtBuscar1.Rows(0).Item("Codigo") Then
                        txtNom.Text = dtBuscar1.Rows(0).Item("Nombre")
                        GridBuscar.Visible = False
                        Codigo = txtCod.Text
                    Else
                        ' Otherwise the box is replaced by the matching code. Typing '31' when
                        ' only 312 contains it sets the box to 312, and the nested pass through
                        ' this handler then takes the branch above.
                        txtCod.Text = dtBuscar1.Rows(0).Item("Codigo")
                        For i = 0 To dtBuscar.Rows.Count - 1
                            If dtBuscar.Rows(i).Item("Codigo") = dtBuscar1.Rows(0).Item("Codigo") Then
                                FilaSeleccionada = i
                                GridBuscar.Visible = False
                                Codigo = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
                                txtNom.Text = dtBuscar.Rows(FilaSeleccionada).Item("Nombre")
                                txtCod.Text = Codigo
                                Exit For
                            End If
                        Next
                    End If
                End If
            Else
                GridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtDesde_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDesde.KeyPress
        Dim IntKey As Integer
        Try
            IntKey = Asc(e.KeyChar)
            ' Enter moves focus to the end date with its text fully selected, so typing replaces
            ' it.
            If IntKey = System.Windows.Forms.Keys.Enter Then
                TxtHasta.Focus()
                TxtHasta.SelectionStart = 0
                TxtHasta.SelectionLength = TxtHasta.Text.Length
                e.Handled = True
                Exit Sub
            End If
            ' The slash separator always passes; any other key is swallowed when compruebaNumero
            ' returns 0 for its character code.
            If e.KeyChar = "/" Then
                Exit Sub
            End If
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtHasta_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtHasta.KeyPress
        Dim IntKey As Integer
        Try
            IntKey = Asc(e.KeyChar)
            ' Enter moves on to the name box with its text selected, giving the order start date,
            ' end date, then account.
            If IntKey = System.Windows.Forms.Keys.Enter Then
                txtNom.Focus()
                txtNom.SelectionStart = 0
                txtNom.SelectionLength = txtNom.Text.Length
                e.Handled = True
            End If
            If e.KeyChar = "/" Then
                Exit Sub
            End If
            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub DTPDesde_CloseUp(sender As Object, e As EventArgs) Handles DTPDesde.CloseUp, DTPHasta.CloseUp
        Try
            ' One handler serves both pickers and tells them apart by control name. The chosen
            ' date is written to the matching box, and that box's Leave handler is called directly
            ' so fecha1 or fecha2 updates as if the user had typed it.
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


    Private Sub GridBuscar_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscar.DoubleClick
        ' Double-clicking a row makes the same pick as Enter in the name box, matching on column 1
        ' (Nombre).
        txtNom.Text = GridBuscar(GridBuscar.Row)("Nombre")
        For i = 0 To dtBuscar.Rows.Count - 1
            If dtBuscar.Rows(i).Item("Nombre") = GridBuscar(GridBuscar.Row)(1) Then
                FilaSeleccionada = i
                Codigo = dtBuscar.Rows(FilaSeleccionada).Item("Codigo")
                txtCod.Text = Codigo
                GridBuscar.Visible = False
                Exit For
            End If
        Next
    End Sub

    Private Sub TxtDesde_Leave(sender As Object, e As EventArgs) Handles TxtDesde.Leave
        Try
            If TxtDesde.Text <> "" Then
                ' A valid date is rewritten with a two-digit day and month and a four-digit year,
                ' then pushed to the picker so both controls agree.
                If IsDate(TxtDesde.Text) Then
                    TxtDesde.Text = Format(CDate(TxtDesde.Text), "dd/MM/yyyy")
                    DTPDesde.Text = TxtDesde.Text
                    'poner dia a 0 hora de la fecha
                    If Not Format(CDate(TxtDesde.Text), "dd/MM/yyyy") = Format(fecha1, "dd/MM/yyyy") Then
                        fecha1 = CDate(TxtDesde.Text)
                    End If
                Else
                    ' An unreadable date keeps focus in the box with its text selected so it can
                    ' be retyped.
                    MsgBox("La Fecha no es correcta")
                    TxtDesde.Focus()
                    TxtDesde.SelectionStart = 0
                    TxtDesde.SelectionLength = TxtDesde.Text.Length
                End If
            Else
                ' An empty box resets fecha1 to the minimum date; '01/01/0001' reads the same
                ' whichever of day or month comes first.
                If Not fecha1 = DateTime.Parse("01/01/0001") Then
                    fecha1 = DateTime.Parse("01/01/0001")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub TxtHasta_Leave(sender As Object, e As EventArgs) Handles TxtHasta.Leave
        Try
            If TxtHasta.Text <> "" Then
                ' Same rules as for the start date, kept in fecha2 and DTPHasta.
                If IsDate(TxtHasta.Text) Then
                    TxtHasta.Text = Format(CDate(TxtHasta.Text), "dd/MM/yyyy")
                    DTPHasta.Text = TxtHasta.Text
                    'poner dia a 0 hora de la fecha
                    If Not Format(CDate(TxtHasta.Text), "dd/MM/yyyy") = Format(fecha2, "dd/MM/yyyy") Then
                        fecha2 = CDate(TxtHasta.Text)
                    End If
                Else
                    MsgBox("La Fecha no es correcta")
                    TxtHasta.Focus()
                    TxtHasta.SelectionStart = 0
                    TxtHasta.SelectionLength = TxtHasta.Text.Length
                End If
            Else
                If Not fecha2 = DateTime.Parse("01/01/0001") Then
                    fecha2 = DateTime.Parse("01/01/0001")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub GridDatos_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridDatos.FormatText
        ' Column 0 is the date: its value is parsed and shown as dd/MM/yyyy without a time part.
        If e.ColIndex = 0 Then
            e.Value = Date.Parse(e.Value).ToString("dd/MM/yyyy")
        ElseIf IsNumeric(e.Value) Then
            Dim Numero As Double = Double.Parse(e.Value)
            ' The document-number columns (captions Factura, Recibo, Remesa, Caja) have empty
            ' cases, so they drop out of the Select and are shown below as whole numbers, with
            ' zero as blank. Every other numeric column is handled in Case Else and returns there.
            Select Case e.Column.Caption
                Case "Factura"
                Case "Recibo"
                Case "Remesa"
                Case "Caja"
                Case Else
                    ' For amounts, zero shows blank and the rest use the N format. A nonzero value
                    ' under one cent shows as 0,01 or -0,01, so 0.004, which N would round to
                    ' zero, appears as 0,01.
                    If Numero = 0 Then
                        e.Value = ""
                    ElseIf Numero > 0 And Numero < 0.01 Then
                        e.Value = "0,01"
                    ElseIf Numero < 0 And Numero > -0.01 Then
                        e.Value = "-0,01"
                    Else
                        e.Value = Numero.ToString("N")
                    End If
                    Exit Sub
            End Select
            If Numero = 0 Then
                e.Value = ""
            Else
                e.Value = Numero.ToString("F0")
            End If
        End If
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        ' The button first acts as Back: while the report viewer is showing, it hides the viewer
        ' and restores the window that Imprimir maximised. Only a second press closes the form.
        If crv.Visible Then
            crv.Visible = False
            Me.WindowState = FormWindowState.Normal
        Else
            Me.Close()
        End If
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        ' Nothing happens, and no message is shown, unless both dates and a selected code are filled in.
        If TxtDesde.Text <> "" And TxtHasta.Text <> "" Then
            ' Comparing txtCod with Codigo ensures the code box still holds a completed pick, not
            ' a partial entry.
            If Not txtCod.Text = "" AndAlso txtCod.Text = Codigo.ToString Then
                MostrarDatos()
            End If
        End If
    End Sub

    Private Sub rbCliente_CheckedChanged(sender As Object, e As EventArgs) Handles rbCliente.CheckedChanged
        Dim ConsultaSQL As String = ""
        ' Runs whenever rbCliente changes state, in either direction, and reloads the lookup list
        ' from the matching source.
        If rbCliente.Checked Then
            ' Subscriber columns are aliased to Codigo and Nombre so both sources share the column
            ' names the filters and pick handlers use.
            ConsultaSQL = "SELECT CodAbonado AS Codigo, NombreAbonado AS Nombre FROM Abonados"
        Else
            ConsultaSQL = "SELECT Codigo, Nombre FROM EmpresasDistribuidoras"
        End If
        Dim cmd As New SqlCommand(ConsultaSQL, db)
        Dim da As New SqlDataAdapter(cmd)
        ' A new table replaces the old list and the grid is rebound to it, while the text boxes
        ' and FilaSeleccionada keep their earlier values.
        dtBuscar = New DataTable
        da.Fill(dtBuscar)
        GridBuscar.SetDataBinding(dtBuscar, "", True)
    End Sub

    Private Sub LimpiarCampos()
        ' Clears both pick boxes, unbinds the movements grid and hides the lookup list; Codigo and
        ' FilaSeleccionada are left as they were.
        txtCod.Clear()
        txtNom.Clear()
        GridDatos.DataSource = Nothing
        GridBuscar.Visible = False
    End Sub

    Private Sub MostrarDatos()
        Dim tipo As String
        Dim SqlSel As String
        ' TipoCuenta 'C' selects client movements and 'P' everything else, following the same
        ' radio button that chose the lookup source.
        If rbCliente.Checked = True Then
            tipo = " AND TipoCuenta='C'"
        Else
            tipo = " AND TipoCuenta='P'"
        End If
        ' Both ends of the range are inclusive and are parsed straight from the text boxes; the
        ' account code and type narrow the rows further.
        SqlSel = " SELECT * FROM MovimientosEconomicos WHERE Fecha >= @FechaI AND Fecha <= @FechaF AND CodigoCuenta = @Codigo " & tipo
        Dim cmd As New SqlCommand(SqlSel, db)
        cmd.Parameters.Add("@FechaI", SqlDbType.Date).Value = DateTime.Parse(TxtDesde.Text)
        cmd.Parameters.Add("@FechaF", SqlDbType.Date).Value = DateTime.Parse(TxtHasta.Text)
        cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = Integer.Parse(Codigo)
        Dim da As New SqlDataAdapter(cmd)
        Dim dtResult As New DataTable
        da.Fill(dtResult)
        ' Column order is fixed. Imprimir copies rows by position 0 to 12 into a work table
        ' created in the same order, so a column added or moved here must change there too.
        dtDatos = New DataTable
        dtDatos.Columns.Add("Fecha", Type.GetType("System.DateTime"))
        dtDatos.Columns.Add("Orden", Type.GetType("System.Int32"))
        dtDatos.Columns.Add("TipoMovimiento", Type.GetType("System.String"))
        dtDatos.Columns.Add("NumeroFactura", Type.GetType("System.String"))
        dtDatos.Columns.Add("NumeroRecibo", Type.GetType("System.Int32"))
        dtDatos.Columns.Add("NumeroRemesa", Type.GetType("System.Int32"))
        dtDatos.Columns.Add("NumeroCaja", Type.GetType("System.Int32"))
        dtDatos.Columns.Add("EstadoRecibo", Type.GetType("System.String"))
        dtDatos.Columns.Add("EstadoImpagado", Type.GetType("System.String"))
        dtDatos.Columns.Add("ImporteGastos", Type.GetType("System.Double"))
        dtDatos.Columns.Add("Debe", Type.GetType("System.Double"))
        dtDatos.Columns.Add("Haber", Type.GetType("System.Double"))
        dtDatos.Columns.Add("Saldo", Type.GetType("System.Double"))

        'Cargando las columnas
        Dim Saldo As Double = 0
        Dim Debe As Double = 0
        Dim Haber As Double = 0
        Dim Gastos As Double = 0
        Dim TDoc As String
        ' Saldo is a running total that starts from zero and follows the order in which the query
        ' returns rows.
        For Each d In dtResult.Rows
            Dim row As DataRow = dtDatos.NewRow
            row.Item("Fecha") = d.Item("Fecha")
            row.Item("Orden") = d.Item("Orden")
            row.Item("NumeroFactura") = d.Item("NumeroFactura")
            row.Item("NumeroRecibo") = d.Item("NumeroRecibo")
            row.Item("NumeroRemesa") = d.Item("NumeroRemesa")
            row.Item("NumeroCaja") = d.Item("NumeroCaja")
            row.Item("EstadoRecibo") = d.Item("EstadoRecibo")
            row.Item("EstadoImpagado") = d.Item("EstadoImpagado")
            row.Item("ImporteGastos") = d.Item("ImporteGastos")
            ' Expenses are summed over every row, whatever its movement type.
            Gastos = Gastos + d.Item("ImporteGastos")
            TDoc = d.Item("TipoMovimiento")
            ' Importe is rounded to cents, half away from zero, so 10.005 becomes 10.01 and -2.345
            ' becomes -2.35. The rounded value is written back into the source row, so the row,
            ' the totals and the balance all use it.
            d.Item("Importe") = Decimal.Round(Decimal.Parse(d.Item("Importe")), 2, MidpointRounding.AwayFromZero)
            Dim t1 As String
            t1 = UCase(TDoc)
            Select Case t1
                Case "F" 'Factura
                    row.Item("TipoMovimiento") = "Factura"
                    row.Item("Debe") = d.Item("Importe")
                    Debe = Debe + d.Item("Importe")
                    row.Item("Haber") = 0
                    Saldo = Saldo + d.Item("Importe")
                    row.Item("Saldo") = Saldo
                Case "R" 'Remesa
                    row.Item("TipoMovimiento") = "Remesa"
                    row.Item("Debe") = 0
                    row.Item("Haber") = d.Item("Importe")
                    Haber = Haber + d.Item("Importe")
                    Saldo = Saldo - d.Item("Importe")
                    row.Item("Saldo") = Saldo
                Case "I" 'Impago
                    row.Item("TipoMovimiento") = "Impago"
                    row.Item("Debe") = d.Item("Importe")
                    Debe = Debe + d.Item("Importe")
                    row.Item("Haber") = 0
                    Saldo = Saldo + d.Item("Importe")
                    row.Item("Saldo") = Saldo
                Case "C" 'Cobro
                    row.Item("TipoMovimiento") = "Cobro"
                    row.Item("Debe") = 0
                    row.Item("Haber") = d.Item("Importe")
                    Haber = Haber + d.Item("Importe")
                    Saldo = Saldo - d.Item("Importe")
                    row.Item("Saldo") = Saldo
                ' RP, FP, FV and O rows only get a label: their Debe, Haber and Saldo stay null
                ' and they leave the running totals unchanged. A code not listed here gets no
                ' label at all.
                Case "RP"
                    row.Item("TipoMovimiento") = "Recibo Pago"
                Case "FP"
                    row.Item("TipoMovimiento") = "Factura Peaje"
                Case "FV"
                    row.Item("TipoMovimiento") = "Factura Varios"
                Case "O"
                    row.Item("TipoMovimiento") = "Factura OMIE/MEFF"
            End Select
            dtDatos.Rows.Add(row)
        Next
        'Prepara Gastos, Debe, Haber y saldo y los pasa a string
        txtGastos.Text = IIf(Gastos <> 0, Gastos.ToString("N"), "")
        txtDebe.Text = IIf(Debe <> 0, Debe.ToString("N"), "")
        txtHaber.Text = IIf(Haber <> 0, Haber.ToString("N"), "")
        txtSaldo.Text = IIf(Saldo <> 0, Saldo.ToString("N"), "")
        GridDatos.SetDataBinding(dtDatos, Nothing, True)
    End Sub

    Private Sub Imprimir_Click(sender As Object, e As EventArgs) Handles Imprimir.Click
        Try
            ' There is nothing to print until MostrarDatos has produced rows.
            If dtDatos.Rows.Count = 0 Then Exit Sub
            Dim Report As New crMoviEco
            Dim SqlDrop As String
            Dim cmd As SqlCommand
            ' The work table is dropped if ExisteTabla reports it and is then recreated, so each
            ' print starts empty; its column list mirrors dtDatos.
            If ExisteTabla("tmpcrMoviEco") Then
                SqlDrop = "DROP TABLE tmpcrMoviEco"
                cmd = New SqlCommand(SqlDrop, db)
                cmd.ExecuteNonQuery()
            End If
            Dim SqlCrear As String
            SqlCrear = "CREATE TABLE tmpcrMoviEco (Fecha Date NOT NULL, Orden int NOT NULL, TipoMovimiento nvarchar(20) NOT NULL, NumeroFactura nvarchar(20) NULL, NumeroRecibo int NULL, NumeroRemesa int NULL, NumeroCaja int NULL, EstadoRecibo nvarchar(2) NULL, EstadoImpagado nvarchar(2) NULL, ImporteGastos Float NULL, Debe Float NULL, Haber float NULL, Saldo float NULL)"
            cmd = New SqlCommand(SqlCrear, db)
            cmd.ExecuteNonQuery()
            For Each row In dtDatos.Rows
                Dim SqlInsertar As String
                ' VALUES has no column list, so @row0 to @row12 map by position to the CREATE
                ' TABLE columns and to dtDatos columns 0 to 12.
                SqlInsertar = "INSERT INTO tmpcrMoviEco VALUES(@row0, @row1, @row2, @row3, @row4, @row5, @row6, @row7, @row8, @row9, @row10, @row11, @row12)"
                cmd = New SqlCommand(SqlInsertar, db)
                cmd.Parameters.Add("@row0", SqlDbType.Date).Value = DateTime.Parse(row(0))
                cmd.Parameters.Add("@row1", SqlDbType.Int).Value = Integer.Parse(row(1))
                cmd.Parameters.Add("@row2", SqlDbType.NVarChar).Value = row(2)
                cmd.Parameters.Add("@row3", SqlDbType.NVarChar).Value = row(3)
                cmd.Parameters.Add("@row4", SqlDbType.Int).Value = row(4)
                cmd.Parameters.Add("@row5", SqlDbType.Int).Value = row(5)
                cmd.Parameters.Add("@row6", SqlDbType.Int).Value = row(6)
                cmd.Parameters.Add("@row7", SqlDbType.NVarChar).Value = row(7)
                cmd.Parameters.Add("@row8", SqlDbType.NVarChar).Value = row(8)
                cmd.Parameters.Add("@row9", SqlDbType.Float).Value = row(9)
                cmd.Parameters.Add("@row10", SqlDbType.Float).Value = row(10)
                cmd.Parameters.Add("@row11", SqlDbType.Float).Value = row(11)
                cmd.Parameters.Add("@row12", SqlDbType.Float).Value = row(12)
                cmd.ExecuteNonQuery()
            Next
            ' The report is bound to dtDatos itself. The heading values go in as formula fields,
            ' each wrapped in single quotes to form a string literal, with any quotes in the
            ' account name doubled.
            Report.SetDataSource(dtDatos)
            Report.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"
            Report.DataDefinition.FormulaFields("Cliente").Text = "'" & txtCod.Text & " - " & txtNom.Text.Replace("'", "''") & "'"
            Report.DataDefinition.FormulaFields("FDesde").Text = "'" & TxtDesde.Text & "'"
            Report.DataDefinition.FormulaFields("FHasta").Text = "'" & TxtHasta.Text & "'"
            Report.DataDefinition.FormulaFields("TotGastos").Text = "'" & txtGastos.Text & "'"
            Report.DataDefinition.FormulaFields("TotDebe").Text = "'" & txtDebe.Text & "'"
            Report.DataDefinition.FormulaFields("TotHaber").Text = "'" & txtHaber.Text & "'"
            Report.DataDefinition.FormulaFields("TotSaldo").Text = "'" & txtSaldo.Text & "'"
            ' The viewer is shown on top and the form maximised; Salir undoes both.
            crv.ReportSource = Report
            crv.Visible = True
            crv.BringToFront() 'trae delante el visor de informes
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
