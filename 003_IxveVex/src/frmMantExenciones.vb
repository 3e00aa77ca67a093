' Maintains the current company's exemption records, one per client, each pairing a client with an
' activity code, a percentage and an applied value. It loads the records into a main grid and lets
' the user step through them, add, edit, delete, save and print. Client and activity lookup tables
' are loaded once when the form opens and then filtered in memory as codes or names are typed; the
' filtered pop-up grids copy a chosen row into the edit boxes. Shared fields tie the flow
' together: dtDatos backs the main grid, filaSeleccionada is the row index pushed to the grid's
' selection and bookmark, alta chooses insert or update on save, and limpieza silences the search
' handlers while boxes are blanked. mostrarDatos must run again after every write so row indexes
' refer to the reloaded table.
Imports System.Data.SqlClient
Public Class frmMantExenciones
    ''' <summary>
    ''' Shared by the Load handler and mostrarDatos, and replaced on each use; Eliminar_Click and
    ''' guardarRegistro declare their own local commands instead.
    ''' </summary>
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' Zero-based index into dtDatos of the current record; navigation, delete and save set it,
    ''' then copy it to the grid's SelectedRows and Bookmark so both point at the same row.
    ''' </summary>
    Dim filaSeleccionada As Integer

    ''' <summary>
    ''' Replaced by a brand new table on every mostrarDatos call, so indexes and rows taken before a
    ''' refresh refer to the old contents.
    ''' </summary>
    Dim dtDatos As DataTable
    ''' <summary>
    ''' True after Nuevo_Click, so a save checks for a duplicate client and inserts; False after
    ''' Modificar_Click, so a save updates the row keyed on company and client.
    ''' </summary>
    Dim alta As Boolean
    ''' <summary>
    ''' Filled once in the Load handler and afterwards only filtered into copies, so the full list
    ''' stays available for the browse buttons and empty-box key presses.
    ''' </summary>
    Dim dtBuscarCli As New DataTable
    Dim dtBuscarEx As New DataTable
    ''' <summary>
    ''' Raised while limpiarCamposPantalla blanks the boxes, so every TextChanged handler returns at
    ''' once instead of filtering or clearing its partner box.
    ''' </summary>
    Dim limpieza As Boolean = False

    ''' <summary>
    ''' Order matters: mostrarDatos fills dtDatos before Bloqueado(False) enables the navigation
    ''' buttons that read it, and then both lookup tables are filled for the current company.
    ''' </summary>
    Private Sub frmMantActividades_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_Renamed
        mostrarDatos()
        Bloqueado(False)
        filaSeleccionada = 0

        Dim sql As String = "SELECT CodAbonado,NombreAbonado FROM Abonados WHERE Empresa=@Empresa order by codabonado"
        cmd = New SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        da = New SqlDataAdapter(cmd)
        da.Fill(dtBuscarCli)
        GridBuscarCli.SetDataBinding(dtBuscarCli, "")

        ' Percentage is loaded so that picking an activity can copy its default rate into txtPerc.
        sql = "SELECT Codigo,Descripcion,Porcentaje FROM IEActividades WHERE Empresa=@Empresa order by Codigo"
        cmd = New SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        da = New SqlDataAdapter(cmd)
        da.Fill(dtBuscarEx)
        GridBuscarEx.SetDataBinding(dtBuscarEx, "")

        Exit Sub
' A failure in any step skips the remaining steps, so if the client query fails the activity
' lookup also stays empty.
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Reloads every exemption of the company, inner-joined to its client and its activity, so a
    ''' record whose client or activity is absent for that company is not listed. Columns come back
    ''' as Cliente, Nombre, Exencion, Descripcion, Porcentaje, Aplicar; Modificar_Click,
    ''' Eliminar_Click and gridDatos_FormatText read them by these positions.
    ''' </summary>
    Private Sub mostrarDatos()
        On Error GoTo Err_Renamed

        Dim sql As String = "SELECT Ex.Cliente AS Cliente, " & _
                            "Ab.NombreAbonado AS Nombre, " & _
                            "Ex.Exencion, " & _
                            "Ac.Descripcion, " & _
                            "Ex.Porcentaje, " & _
                            "Ex.Aplicar " & _
                            " FROM IEExenciones Ex INNER JOIN Abonados Ab ON Ex.Cliente=Ab.CodAbonado AND EX.EMPRESA=AB.EMPRESA INNER JOIN IEActividades Ac ON Ex.Exencion=Ac.Codigo AND Ac.Empresa=Ex.Empresa WHERE Ex.Empresa=@EMPRESA order by Ex.Cliente"

        cmd = New SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        da = New SqlDataAdapter(cmd)

        dtDatos = New DataTable
        da.Fill(dtDatos)

        ' With no rows the grid is unbound rather than bound to an empty table; the navigation
        ' handlers check dtDatos.Rows.Count first, so they do nothing in that case.
        If (dtDatos.Rows.Count = 0) Then
            gridDatos.DataSource = Nothing
        Else
            gridDatos.SetDataBinding(dtDatos, "")
            gridDatos.AllowRowSelect = True
        End If

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' True enters edit mode: navigation, new, edit, delete, print and exit are disabled, only save
    ''' and cancel are enabled, and the edit panel with its six boxes is shown and enabled. False
    ''' reverses every setting.
    ''' </summary>
    Private Sub Bloqueado(ByVal valor As Boolean)
        Try
            Primero.Enabled = Not valor
            Anterior.Enabled = Not valor
            Siguiente.Enabled = Not valor
            Ultimo.Enabled = Not valor
            Nuevo.Enabled = Not valor
            Modificar.Enabled = Not valor
            Eliminar.Enabled = Not valor
            Guardar.Enabled = valor
            Cancelar.Enabled = valor
            Imprimir.Enabled = Not valor
            Salir.Enabled = Not valor

            pnlEdicion.Visible = valor

            txtCodigo.Enabled = valor
            txtNombre.Enabled = valor

            txtCodEx.Enabled = valor
            txtNomEx.Enabled = valor

            txtAplc.Enabled = valor
            txtPerc.Enabled = valor

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub limpiarCamposPantalla()
        Try
            ' Without this flag, blanking txtNombre would fire txtNombre_TextChanged, which clears
            ' txtCodigo and hides the client lookup.
            limpieza = True

            txtCodigo.Text = ""
            txtNombre.Text = ""
            txtCodEx.Text = ""
            txtNomEx.Text = ""

            txtPerc.Text = ""
            txtAplc.Text = ""

            limpieza = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Moves one row down, but at index Count - 1 it shows a message instead. Example: with 3 rows,
    ''' index 2 gives the message and index 1 becomes 2.
    ''' </summary>
    Private Sub Siguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub
        If filaSeleccionada = dtDatos.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If

        filaSeleccionada = filaSeleccionada + 1
        ' Selection and Bookmark are both reset so the highlighted row and the grid's current row
        ' stay on the same index.
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Mirrors Siguiente_Click: at index 0 it shows the message, otherwise it steps back one row.
    ''' </summary>
    Private Sub Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anterior.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub

        If filaSeleccionada = 0 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        filaSeleccionada = filaSeleccionada - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Jumps to index 0 and syncs selection and bookmark; does nothing on an empty table.
    ''' </summary>
    Private Sub Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Primero.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub
        filaSeleccionada = 0
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Jumps to index Count - 1, for example index 4 when there are 5 rows.
    ''' </summary>
    Private Sub Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub
        filaSeleccionada = dtDatos.Rows.Count - 1
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Enters insert mode. The main grid is disabled so a click there cannot move the current row
    ''' during entry; Cancelar_Click enables it again.
    ''' </summary>
    Private Sub Nuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nuevo.Click
        On Error GoTo Err_Renamed
        alta = True

        Bloqueado(True)
        ' Points at the last row, the index the save path reselects after it refreshes.
        filaSeleccionada = dtDatos.Rows.Count - 1
        gridDatos.Bookmark = gridDatos.RowCount - 1
        ' Client code and name are editable here, unlike in Modificar_Click, which locks them
        ' because the client is the key of the row being updated.
        txtCodigo.ReadOnly = False
        txtNombre.ReadOnly = False
        txtCodigo.BackColor = Color.White

        limpiarCamposPantalla()
        txtNombre.Focus()
        gridDatos.SelectedRows.Clear()
        gridDatos.Enabled = False
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Copies the grid's current row into the edit boxes by column position: 0 client, 1 name, 2
    ''' activity code, 3 description, 4 percentage, 5 applied value. These positions must match the
    ''' SELECT order in mostrarDatos.
    ''' </summary>
    Private Sub Modificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Modificar.Click
        On Error GoTo Err_Renamed
        If dtDatos.Rows.Count = 0 Then Exit Sub

        pnlEdicion.Visible = True

        txtCodigo.Text = gridDatos.Columns(0).Text
        txtNombre.Text = gridDatos.Columns(1).Text

        txtCodEx.Text = gridDatos.Columns(2).Text
        txtNomEx.Text = gridDatos.Columns(3).Text

        txtPerc.Text = gridDatos.Columns(4).Text
        txtAplc.Text = gridDatos.Columns(5).Text

        ' With alta False, guardarRegistro issues the UPDATE keyed on company and client.
        alta = False
        Bloqueado(True)
        txtCodigo.ReadOnly = True
        txtNombre.ReadOnly = True

        GridBuscarCli.Visible = False

        txtNomEx.Focus()
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' After a Yes answer, deletes the company's exemption rows for the current grid row's client,
    ''' then refreshes and keeps the selection on the same index or on the one before it.
    ''' </summary>
    Private Sub Eliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Eliminar.Click
        On Error GoTo Err_Renamed
        If gridDatos.RowCount = 0 Then Exit Sub
        If MessageBox.Show("¿Está seguro que desea eliminar el registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        ' Read before the refresh, because mostrarDatos rebinds the grid.
        Dim fila As Integer = gridDatos.Bookmark
        Dim cmd As SqlCommand = New SqlCommand("DELETE FROM IEExenciones WHERE EMPRESA=@EMPRESA  AND Cliente=@Cliente", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = Integer.Parse(gridDatos.Columns(0).Text)
        cmd.ExecuteNonQuery()

        mostrarDatos()
        ' Example: deleting index 4 of 5 rows leaves 4 rows, so 4 is out of range and becomes 3;
        ' deleting index 1 keeps index 1, which now shows the next record. Deleting the only row
        ' gives -1, which resets filaSeleccionada to 0 without touching the grid.
        If (Not (fila < dtDatos.Rows.Count)) Then
            fila = fila - 1
        End If
        If fila < 0 Then
            filaSeleccionada = 0
            Exit Sub
        End If
        filaSeleccionada = fila

        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(fila)
        gridDatos.Bookmark = fila

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' For a new record it first counts existing rows with the same company and client and refuses
    ''' a duplicate. It then writes through guardarRegistro, reloads dtDatos and restores the grid
    ''' position.
    ''' </summary>
    Private Sub Guardar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Guardar.Click
        On Error GoTo Err_Renamed

        Dim cmd2 As SqlCommand
        Dim Cod As String

        If alta = True Then
            If db.State <> ConnectionState.Open Then
                db.Open()
            End If
            cmd2 = New SqlCommand
            cmd2.Connection = db
            cmd2.CommandText = "SELECT COUNT(Empresa) FROM IEExenciones WHERE EMPRESA=@Empresa AND Cliente=@Cliente"
            cmd2.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' The text is assigned to an Int parameter, so a non-numeric code fails when the
            ' command runs and ends in this method's error handler.
            cmd2.Parameters.Add("@Cliente", SqlDbType.Int).Value = txtCodigo.Text
            ' Zero means the client has no exemption in this company yet. Any other count keeps
            ' edit mode and selects the code for retyping.
            If cmd2.ExecuteScalar <> 0 Then
                MessageBox.Show("Codigo repetido. Introduzca otro distinto")
                txtCodigo.Focus()
                txtCodigo.SelectionStart = 0
                txtCodigo.SelectionLength = Len(txtCodigo.Text)
                Exit Sub
            End If
        End If

        ' Kept before the refresh so the edited row can be found again in the reloaded table.
        Cod = txtCodigo.Text
        ' guardarRegistro raises its errors again, so a failed write jumps to this handler before
        ' the refresh runs.
        guardarRegistro()
        mostrarDatos()
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        ' After an insert the form returns to insert mode for the next record, with blank boxes
        ' and the grid disabled, and filaSeleccionada ends on the last row of the reloaded table.
        If alta = True Then
            Nuevo_Click(sender, e)

            txtNombre.Focus()
            txtNombre.SelectionStart = 0
            txtNombre.SelectionLength = Len(txtNombre.Text)

            txtNombre.Text = ""

            Nuevo_Click(sender, e)
            filaSeleccionada = dtDatos.Rows.Count - 1
        Else
            gridDatos.Focus()
            pnlEdicion.Visible = False
            Bloqueado(False)

            ' Searches the reloaded rows for the saved client code. The last match wins; with no
            ' match filaSeleccionada keeps its earlier value. The numeric column is compared with
            ' the string Cod through Visual Basic's loose conversion.
            For i = 0 To dtDatos.Rows.Count - 1
                If dtDatos.Rows(i).Item("Cliente") = Cod Then
                    filaSeleccionada = i
                End If
            Next
            gridDatos.SelectedRows.Clear()
            gridDatos.SelectedRows.Add(filaSeleccionada)
            gridDatos.Bookmark = filaSeleccionada
            limpiarCamposPantalla()
        End If

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Leaves edit mode without writing: blanks the boxes, restores the toolbar, enables the main
    ''' grid again and hides whichever lookup grid is open.
    ''' </summary>
    Private Sub Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancelar.Click
        Try
            limpiarCamposPantalla()
            Bloqueado(False)
            gridDatos.Enabled = True
            If GridBuscarCli.Visible = True Then
                GridBuscarCli.Visible = False
            End If
            If GridBuscarEx.Visible = True Then
                GridBuscarEx.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Builds one command for either path. Insert uses a positional VALUES list, so it depends on
    ''' the table's column order, with NULL for the last column. Update changes activity, percentage
    ''' and applied value for the company and client and also sets TipoCualificado to NULL.
    ''' </summary>
    Private Sub guardarRegistro()
        Dim cmd As SqlCommand
        On Error GoTo Err_Renamed

        If db.State <> ConnectionState.Open Then
            db.Open()
        End If

        cmd = New SqlCommand
        cmd.Connection = db

        If alta = True Then
            cmd.CommandText = "INSERT INTO IEExenciones VALUES (@Empresa,@Cliente,@Exencion,@Porcentaje,@Aplicar, NULL)"
        Else
            cmd.CommandText = "UPDATE IEExenciones SET Exencion=@Exencion,Porcentaje=@Porcentaje, Aplicar=@Aplicar, TipoCualificado=NULL where Empresa=@Empresa and Cliente=@Cliente"
        End If

        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        ' Integer.Parse and Double.Parse throw on empty or non-numeric text; the error handler
        ' below passes that on to the caller.
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = Integer.Parse(txtCodigo.Text)
        cmd.Parameters.Add("@Exencion", SqlDbType.NVarChar).Value = txtCodEx.Text
        cmd.Parameters.Add("@Porcentaje", SqlDbType.Float).Value = Double.Parse(txtPerc.Text)
        ' The applied value is optional: any text IsNumeric rejects, including an empty box, is
        ' stored as 0. Example: an empty box gives 0 and "12" gives 12.
        If IsNumeric(txtAplc.Text) Then
            cmd.Parameters.Add("@Aplicar", SqlDbType.Float).Value = Double.Parse(txtAplc.Text)
        Else
            cmd.Parameters.Add("@Aplicar", SqlDbType.Float).Value = 0
        End If

        cmd.ExecuteNonQuery()

        Exit Sub
' Errors are raised again, so Guardar_Click shows them and stops before it refreshes and
' repositions.
Err_Renamed:
        Err.Raise(Err.Number, Err.Source, Err.Description)
        On Error GoTo 0
    End Sub
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows columns 4 and 5, percentage and applied value, with group separators and two decimals,
    ''' and shows zero as blank. Example: 1234.5 displays as 1,234.50, and 0 displays as an empty
    ''' cell.
    ''' </summary>
    Private Sub gridDatos_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText
        Dim numero As Double = 0
        If e.ColIndex = 4 Or e.ColIndex = 5 Then
            If CDbl(e.Value) <> 0 Then
                e.Value = Format(Double.Parse(e.Value), "###,##0.00")
            Else
                e.Value = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' Filters the client lookup to codes that contain the typed number as a substring and shows
    ''' the result; empty or non-numeric text clears the name and hides the lookup.
    ''' </summary>
    Private Sub txtCodigo_TextChanged(sender As Object, e As EventArgs) Handles txtCodigo.TextChanged

        If limpieza Then Exit Sub

        Dim val As String = txtCodigo.Text
        Try
            If val.Trim <> "" AndAlso IsNumeric(val.Trim) Then
                ' Integer.Parse drops leading zeros, so typing 012 searches for codes containing
                ' 12.
                Dim likeString As String = "CONVERT(CodAbonado, System.String)  LIKE '%" & Integer.Parse(txtCodigo.Text) & "%'"

                Dim foundRows() As DataRow
                foundRows = dtBuscarCli.Select(likeString)

                Dim dataTable2 As New DataTable
                ' Clone copies only the schema, so matches are imported into a separate table and
                ' dtBuscarCli itself stays unfiltered for later searches.
                dataTable2 = dtBuscarCli.Clone
                For Each dr As DataRow In foundRows
                    dataTable2.ImportRow(dr)
                Next

                ' With no match the lookup keeps its previous contents and visibility.
                If dataTable2.Rows.Count = 0 Then
                Else
                    GridBuscarCli.SetDataBinding(dataTable2, "", True)
                    GridBuscarCli.Refresh()
                    GridBuscarCli.Visible = True
                End If
            Else
                txtNombre.Text = ""
                GridBuscarCli.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Filters clients whose name contains the typed text. More than one match shows the lookup;
    ''' exactly one match hides it only when both the name and the code boxes already equal that
    ''' row.
    ''' </summary>
    Private Sub txtNombre_TextChanged(sender As Object, e As EventArgs) Handles txtNombre.TextChanged

        If limpieza Then Exit Sub

        Try
            If txtNombre.Text.Trim <> "" Then
                ' Single quotes are doubled so that a name containing an apostrophe stays inside
                ' the filter's string literal.
                Dim likeString As String = "NombreAbonado LIKE '%" & Replace(txtNombre.Text, "'", "''") & "%'"

                Dim foundRows() As DataRow
                foundRows = dtBuscarCli.Select(likeString)

                Dim dataTable2 As New DataTable
                dataTable2 = dtBuscarCli.Clone

                For Each dr As DataRow In foundRows
                    dataTable2.ImportRow(dr)
                Next

                ' With zero matches, or with one match not yet present in both boxes, the lookup
                ' is left as it was.
                If dataTable2.Rows.Count > 1 Then

                    GridBuscarCli.SetDataBinding(dataTable2, "", True)
                    GridBuscarCli.Refresh()
                    GridBuscarCli.Visible = True

                Else
                    If dataTable2.Rows.Count = 1 AndAlso _
                        (txtNombre.Text = dataTable2.Rows.Item(0).Item("NombreAbonado")) AndAlso _
                        txtCodigo.Text <> "" AndAlso _
                        (txtCodigo.Text = dataTable2.Rows.Item(0).Item("CodAbonado")) Then

                        GridBuscarCli.Visible = False
                    Else
                    End If

                End If
            Else
                ' Clearing the name also clears the code, and the code box's own handler then
                ' hides the lookup as well.
                txtCodigo.Text = ""
                GridBuscarCli.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub
    ''' <summary>
    ''' Works like txtCodigo_TextChanged, but on activity codes in dtBuscarEx and the activity
    ''' lookup.
    ''' </summary>
    Private Sub txtCodEx_TextChanged(sender As Object, e As EventArgs) Handles txtCodEx.TextChanged

        If limpieza Then Exit Sub

        Dim val As String = txtCodEx.Text
        Try
            If val.Trim <> "" AndAlso IsNumeric(val.Trim) Then
                Dim likeString As String = "CONVERT(Codigo, System.String)  LIKE '%" & Integer.Parse(txtCodEx.Text) & "%'"

                Dim foundRows() As DataRow
                foundRows = dtBuscarEx.Select(likeString)

                Dim dataTable2 As New DataTable
                dataTable2 = dtBuscarEx.Clone
                For Each dr As DataRow In foundRows
                    dataTable2.ImportRow(dr)
                Next

                If dataTable2.Rows.Count = 0 Then
                Else
                    GridBuscarEx.SetDataBinding(dataTable2, "", True)
                    GridBuscarEx.Refresh()
                    GridBuscarEx.Visible = True
                End If
            Else
                txtNomEx.Text = ""
                GridBuscarEx.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Works like txtNombre_TextChanged, but on activity descriptions; the lookup hides only when
    ''' description and code already equal the single match.
    ''' </summary>
    Private Sub txtNomEx_TextChanged(sender As Object, e As EventArgs) Handles txtNomEx.TextChanged

        If limpieza Then Exit Sub

        Try
            If txtNomEx.Text.Trim <> "" Then
                Dim likeString As String = "Descripcion LIKE '%" & Replace(txtNomEx.Text, "'", "''") & "%'"

                Dim foundRows() As DataRow
                foundRows = dtBuscarEx.Select(likeString)

                Dim dataTable2 As New DataTable
                dataTable2 = dtBuscarEx.Clone

                For Each dr As DataRow In foundRows
                    dataTable2.ImportRow(dr)
                Next

                If dataTable2.Rows.Count > 1 Then

                    GridBuscarEx.SetDataBinding(dataTable2, "", True)
                    GridBuscarEx.Refresh()
                    GridBuscarEx.Visible = True

                Else
                    If dataTable2.Rows.Count = 1 AndAlso _
                        (txtNomEx.Text = dataTable2.Rows.Item(0).Item("Descripcion")) AndAlso _
                        txtCodEx.Text <> "" AndAlso _
                        (txtCodEx.Text = dataTable2.Rows.Item(0).Item("Codigo")) Then

                        GridBuscarEx.Visible = False
                    End If

                End If
            Else
                txtCodEx.Text = ""
                GridBuscarEx.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Copies the clicked row's code and name into the boxes; those assignments fire the
    ''' TextChanged filters. The loop then hides the lookup once that code is found in the full
    ''' client table.
    ''' </summary>
    Private Sub GridBuscarCli_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscarCli.DoubleClick
        txtCodigo.Text = GridBuscarCli(GridBuscarCli.Row)(0)
        txtNombre.Text = GridBuscarCli(GridBuscarCli.Row)(1)

        For i = 0 To dtBuscarCli.Rows.Count - 1
            If dtBuscarCli.Rows(i).Item("CodAbonado") = GridBuscarCli(GridBuscarCli.Row)(0) Then

                GridBuscarCli.Visible = False
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like the client double-click and also copies the activity's default percentage into
    ''' txtPerc.
    ''' </summary>
    Private Sub GridBuscarEx_DoubleClick(sender As Object, e As EventArgs) Handles GridBuscarEx.DoubleClick
        Try
            txtCodEx.Text = GridBuscarEx(GridBuscarEx.Row)(0)
            txtNomEx.Text = GridBuscarEx(GridBuscarEx.Row)(1)
            txtPerc.Text = GridBuscarEx(GridBuscarEx.Row)(2)

            If txtPerc.Text <> "" Then
                ' This pattern has no required integer digit, so 0.5 shows as .50, while
                ' txtPerc_Leave uses ###,##0.00 and shows 0.50.
                txtPerc.Text = Format(Double.Parse(txtPerc.Text), "###,##.00")
            End If

            For i = 0 To dtBuscarEx.Rows.Count - 1
                If dtBuscarEx.Rows(i).Item("Codigo") = GridBuscarEx(GridBuscarEx.Row)(0) Then

                    GridBuscarEx.Visible = False
                    Exit For
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter, while the client lookup is visible, accepts its current row into the code and name
    ''' boxes and closes it.
    ''' </summary>
    Private Sub txtCodigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigo.KeyPress

        If e.KeyChar = Chr(13) Then
            If GridBuscarCli.Visible Then
                txtCodigo.Text = GridBuscarCli(GridBuscarCli.Row)(0)
                txtNombre.Text = GridBuscarCli(GridBuscarCli.Row)(1)

                GridBuscarCli.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' With the lookup visible, Up and Down move its current row but keep it between 0 and RowCount
    ''' - 1. With it hidden, any key reruns the code filter and shows the lookup only for more than
    ''' one match, or shows the whole client list when the box is empty.
    ''' </summary>
    Private Sub txtCodigo_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCodigo.KeyDown
        Try
            If GridBuscarCli.Visible Then
                If e.KeyCode = Keys.Down Then
                    If GridBuscarCli.Row < GridBuscarCli.RowCount - 1 Then
                        GridBuscarCli.Row = GridBuscarCli.Row + 1
                    End If
                End If

                If e.KeyCode = Keys.Up Then
                    If GridBuscarCli.Row > 0 Then
                        GridBuscarCli.Row = GridBuscarCli.Row - 1
                    End If
                End If
            Else
                If txtCodigo.Text.Trim <> "" Then
                    ' Non-numeric text makes Integer.Parse throw, and the Catch reports it in a
                    ' message box.
                    Dim likeString As String = "CONVERT(CodAbonado, System.String)  LIKE '%" & Integer.Parse(txtCodigo.Text) & "%'"

                    Dim foundRows() As DataRow
                    foundRows = dtBuscarCli.Select(likeString)

                    Dim dataTable2 As New DataTable
                    dataTable2 = dtBuscarCli.Clone
                    For Each dr As DataRow In foundRows
                        dataTable2.ImportRow(dr)
                    Next

                    If dataTable2.Rows.Count > 1 Then
                        GridBuscarCli.SetDataBinding(dataTable2, "", True)
                        GridBuscarCli.Refresh()
                        GridBuscarCli.Visible = True
                    End If
                Else
                    GridBuscarCli.SetDataBinding(dtBuscarCli, "", True)
                    GridBuscarCli.Visible = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Handles Enter the same way as txtCodigo_KeyPress, from the name box.
    ''' </summary>
    Private Sub txtNombre_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNombre.KeyPress

        If e.KeyChar = Chr(13) Then
            If GridBuscarCli.Visible Then
                txtCodigo.Text = GridBuscarCli(GridBuscarCli.Row)(0)
                txtNombre.Text = GridBuscarCli(GridBuscarCli.Row)(1)

                GridBuscarCli.Visible = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Handles arrows and filtering the same way as txtCodigo_KeyDown, but matches the name text.
    ''' </summary>
    Private Sub txtNombre_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNombre.KeyDown
        If GridBuscarCli.Visible Then
            If e.KeyCode = Keys.Down Then
                If GridBuscarCli.Row < GridBuscarCli.RowCount - 1 Then
                    GridBuscarCli.Row = GridBuscarCli.Row + 1
                End If
            End If

            If e.KeyCode = Keys.Up Then
                If GridBuscarCli.Row > 0 Then
                    GridBuscarCli.Row = GridBuscarCli.Row - 1
                End If
            End If
        Else
            If txtNombre.Text.Trim <> "" Then
                Dim likeString As String = "NombreAbonado LIKE '%" & Replace(txtNombre.Text, "'", "''") & "%'"

                Dim foundRows() As DataRow
                foundRows = dtBuscarCli.Select(likeString)

                Dim dataTable2 As New DataTable
                dataTable2 = dtBuscarCli.Clone

                For Each dr As DataRow In foundRows
                    dataTable2.ImportRow(dr)
                Next

                If dataTable2.Rows.Count > 1 Then
                    GridBuscarCli.SetDataBinding(dataTable2, "", True)
                    GridBuscarCli.Refresh()
                    GridBuscarCli.Visible = True
                End If
            Else
                GridBuscarCli.SetDataBinding(dtBuscarCli, "", True)
                GridBuscarCli.Visible = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Enter accepts the current activity row, including its default percentage, which here is
    ''' copied without the formatting the double-click path applies.
    ''' </summary>
    Private Sub txtCodEx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodEx.KeyPress

        If e.KeyChar = Chr(13) Then
            If GridBuscarEx.Visible Then
                txtCodEx.Text = GridBuscarEx(GridBuscarEx.Row)(0)
                txtNomEx.Text = GridBuscarEx(GridBuscarEx.Row)(1)
                txtPerc.Text = GridBuscarEx(GridBuscarEx.Row)(2)

                GridBuscarEx.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like txtCodigo_KeyDown for activities, except that non-numeric text makes TryParse
    ''' fail and the handler returns quietly.
    ''' </summary>
    Private Sub txtCodEx_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCodEx.KeyDown
        If GridBuscarEx.Visible Then
            If e.KeyCode = Keys.Down Then
                If GridBuscarEx.Row < GridBuscarEx.RowCount - 1 Then
                    GridBuscarEx.Row = GridBuscarEx.Row + 1
                End If
            End If

            If e.KeyCode = Keys.Up Then
                If GridBuscarEx.Row > 0 Then
                    GridBuscarEx.Row = GridBuscarEx.Row - 1
                End If
            End If
        Else
            If txtCodEx.Text.Trim <> "" Then
                Dim codEx As Integer
                If Not Integer.TryParse(txtCodEx.Text, codEx) Then Exit Sub
                Dim likeString As String = "CONVERT(Codigo, System.String)  LIKE '%" & codEx & "%'"

                Dim foundRows() As DataRow
                foundRows = dtBuscarEx.Select(likeString)

                Dim dataTable2 As New DataTable
                dataTable2 = dtBuscarEx.Clone
                For Each dr As DataRow In foundRows
                    dataTable2.ImportRow(dr)
                Next

                If dataTable2.Rows.Count > 1 Then
                    GridBuscarEx.SetDataBinding(dataTable2, "", True)
                    GridBuscarEx.Refresh()
                    GridBuscarEx.Visible = True
                End If
            Else
                GridBuscarEx.SetDataBinding(dtBuscarEx, "", True)
                GridBuscarEx.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles Enter the same way as txtCodEx_KeyPress, from the description box.
    ''' </summary>
    Private Sub txtNomEx_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNomEx.KeyPress

        If e.KeyChar = Chr(13) Then
            If GridBuscarEx.Visible Then
                txtCodEx.Text = GridBuscarEx(GridBuscarEx.Row)(0)
                txtNomEx.Text = GridBuscarEx(GridBuscarEx.Row)(1)
                txtPerc.Text = GridBuscarEx(GridBuscarEx.Row)(2)

                GridBuscarEx.Visible = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Handles arrows and filtering the same way as txtCodEx_KeyDown, but matches the description
    ''' text.
    ''' </summary>
    Private Sub txtNomEx_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNomEx.KeyDown
        If GridBuscarEx.Visible Then
            If e.KeyCode = Keys.Down Then
                If GridBuscarEx.Row < GridBuscarEx.RowCount - 1 Then
                    GridBuscarEx.Row = GridBuscarEx.Row + 1
                End If
            End If

            If e.KeyCode = Keys.Up Then
                If GridBuscarEx.Row > 0 Then
                    GridBuscarEx.Row = GridBuscarEx.Row - 1
                End If
            End If
        Else
            If txtNomEx.Text.Trim <> "" Then
                Dim likeString As String = "Descripcion LIKE '%" & Replace(txtNomEx.Text, "'", "''") & "%'"

                Dim foundRows() As DataRow
                foundRows = dtBuscarEx.Select(likeString)

                Dim dataTable2 As New DataTable
                dataTable2 = dtBuscarEx.Clone

                For Each dr As DataRow In foundRows
                    dataTable2.ImportRow(dr)
                Next

                If dataTable2.Rows.Count > 1 Then
                    GridBuscarEx.SetDataBinding(dataTable2, "", True)
                    GridBuscarEx.Refresh()
                    GridBuscarEx.Visible = True
                End If
            Else
                GridBuscarEx.SetDataBinding(dtBuscarEx, "", True)
                GridBuscarEx.Visible = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' For the cells this event is raised for, zero or non-numeric values display blank.
    ''' </summary>
    Private Sub GridBuscarEx_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles GridBuscarEx.FormatText
        Try
            Dim num As Double = 0
            If IsNumeric(e.Value) Then num = Double.Parse(e.Value)
            If num = 0 Then
                e.Value = ""
            Else
                ' The value is rounded to two decimals, halves away from zero, and column 2 is
                ' then raised to at least 0.01 and shown in N format. Example: 12.345 shows 12.35;
                ' 0.004 passes the zero test, rounds to 0, and is then shown as 0.01, as is any
                ' negative value.
                num = CDbl(Decimal.Round(CDec(num), 2, MidpointRounding.AwayFromZero))
                If e.ColIndex = 2 Then
                    If num < 0.01 Then num = 0.01
                    e.Value = num.ToString("N")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' A second click hides the client list. Otherwise the list is resized, bound to the unfiltered
    ''' dtBuscarCli, shown and brought in front of the other controls.
    ''' </summary>
    Private Sub btnClientes_Click(sender As Object, e As EventArgs) Handles btnClientes.Click
        Try
            If GridBuscarCli.Visible Then
                GridBuscarCli.Visible = False
                Exit Sub
            End If

            GridBuscarCli.Size = New Size(493, 225)
            GridBuscarCli.SetDataBinding(dtBuscarCli, "", True)
            GridBuscarCli.Visible = True
            GridBuscarCli.BringToFront()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Same toggle as btnClientes_Click, for the full activity list.
    ''' </summary>
    Private Sub btnEx_Click(sender As Object, e As EventArgs) Handles btnEx.Click
        Try
            If GridBuscarEx.Visible Then
                GridBuscarEx.Visible = False
                Exit Sub
            End If

            GridBuscarEx.Size = New Size(572, 225)
            GridBuscarEx.SetDataBinding(dtBuscarEx, "", True)
            GridBuscarEx.Visible = True
            GridBuscarEx.BringToFront()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Only toggles the visibility of pnlGenerarTC.
    ''' </summary>
    Private Sub Generar_Click(sender As Object, e As EventArgs) Handles Generar.Click
        If pnlGenerarTC.Visible Then
            pnlGenerarTC.Visible = False

        Else
            pnlGenerarTC.Visible = True

        End If
    End Sub
    ''' <summary>
    ''' Enter moves focus to txtAplc, and Handled stops the box from processing the key itself.
    ''' </summary>
    Private Sub txtPerc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPerc.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                txtAplc.Focus()
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Reformats on leaving: 5 becomes 5.00 and 1234.5 becomes 1,234.50, with separators from the
    ''' current culture. Non-numeric text throws, is reported, and the box keeps its text.
    ''' </summary>
    Private Sub txtPerc_Leave(sender As Object, e As EventArgs) Handles txtPerc.Leave
        Try
            If txtPerc.Text <> "" Then
                txtPerc.Text = Format(Double.Parse(txtPerc.Text), "###,##0.00")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")

        End Try
    End Sub
    ''' <summary>
    ''' Enter leaves the last box by focusing the toolbar and selecting its Guardar item.
    ''' </summary>
    Private Sub txtAplc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAplc.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                ToolBar.Focus()
                ToolBar.Items("Guardar").Select()
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same reformatting as txtPerc_Leave, for the applied value.
    ''' </summary>
    Private Sub txtAplc_Leave(sender As Object, e As EventArgs) Handles txtAplc.Leave
        Try
            If txtAplc.Text <> "" Then
                txtAplc.Text = Format(Double.Parse(txtAplc.Text), "###,##0.00")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Binds the report to the same dtDatos the grid shows, passes the company name as a quoted
    ''' string formula, and shows the viewer filling the form.
    ''' </summary>
    Private Sub Imprimir_Click(sender As Object, e As EventArgs) Handles Imprimir.Click
        Try
            If dtDatos.Rows.Count = 0 Then
                MessageBox.Show("No hay registros que Imprimir", "Welnerio")

            Else
                Dim cr As New CrMantExenciones
                cr.DataDefinition.FormulaFields("Empresa").Text = "'" & NombreEmpresa & "'"
                cr.SetDataSource(dtDatos)
                ' The previous report source is kept and disposed only after the new one is
                ' assigned, so the viewer is not left on a disposed report and each print releases
                ' the earlier one.
                Dim anterior As IDisposable = TryCast(crv.ReportSource, IDisposable)
                crv.ReportSource = cr
                If anterior IsNot Nothing Then anterior.Dispose()
                crv.Dock = DockStyle.Fill
                crv.BringToFront()
                crv.Visible = True

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
