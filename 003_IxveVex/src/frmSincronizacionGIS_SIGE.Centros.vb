' Handles the transformer-centre sync tab: it searches centres, marks or unmarks them for sync,
' lists the marked ones, exports them and sends them to GIS. A centre is marked when it has a
' GISMovimientos row with Elemento 'CT' and a null Fecha. The search's left join brings back that
' row's proceso, which drives the green row colour and decides which selected rows marking and
' unmarking act on. Marking and unmarking re-run the search so colours and proceso stay current.
' Sending and exporting read the marked-panel grid, so that panel must have been loaded first by
' its show button.
Imports System.Data.SqlClient

Partial Public Class frmSincronizacionGIS_SIGE
    Inherits System.Windows.Forms.Form

#Region "Sincronizacion Centros"

    ''' <summary>
    ''' Copies code and name from the search grid's current row into the filter boxes, then hides
    ''' the lookup grid and moves on to the town filter.
    ''' </summary>
    Private Sub gridBuscarCentros_DoubleClick(sender As Object, e As EventArgs) Handles gridBuscarCentros.DoubleClick
        Try
            txtCodCentro2.Text = Me.gridBuscarCentros.Columns(0).Text
            txtNomCentro2.Text = Me.gridBuscarCentros.Columns(1).Text
            txtPoblacionCentro.Focus()
            Me.gridBuscarCentros.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each filter box that isn't blank adds one AND clause and its parameter. With every box
    ''' blank, all centres of the current company are returned.
    ''' </summary>
    Private Sub btnBuscarCentros_Click(sender As Object, e As EventArgs) Handles btnBuscarCentros.Click
        Try
            Dim DtbTemporal As New DataTable
            Dim DaTemporal As SqlDataAdapter
            Dim cmd As New SqlCommand
            cmd.Connection = db

            Dim WhereCentro As String = ""
            If txtCodCentro2.Text.Trim <> "" Then
                WhereCentro &= " and centros.CodCentro = @CodCentro"
                cmd.Parameters.AddWithValue("@CodCentro", txtCodCentro2.Text)
            End If
            If txtPoblacionCentro.Text.Trim <> "" Then
                ' The parameter is wrapped in '%' wildcards on the server, so any substring of the
                ' town matches.
                WhereCentro &= " and centros.Poblacion like '%' + @Poblacion + '%'"
                cmd.Parameters.AddWithValue("@Poblacion", txtPoblacionCentro.Text)
            End If
            If txtCalleCentro.Text.Trim <> "" Then
                WhereCentro &= " and upper(centros.Direccion) like '%' + @Calle + '%'"
                ' Upper-cased to match against upper(Direccion), apostrophes kept as stored, e.g.
                ' "o'donnell" is searched as "O'DONNELL".
                cmd.Parameters.AddWithValue("@Calle", txtCalleCentro.Text.ToUpper)
            End If
            If txtCPCentro.Text.Trim <> "" Then
                ' The text is cast to int on the server, so a non-numeric postcode makes the query
                ' fail and the Catch shows the error.
                WhereCentro &= " and centros.CodPostal = CAST(@CodPostal AS int)"
                cmd.Parameters.AddWithValue("@CodPostal", txtCPCentro.Text)
            End If

            ' @Empresa is always added because the base WHERE needs it, whatever filters were
            ' chosen.
            cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            ' The left join keeps every centre and fills proceso only from a pending 'CT' movement
            ' (Fecha null). For example, a centre with a pending 'U' row shows proceso 'U'; one
            ' without such a row gets DBNull, which the later ToString checks read as "".
            cmd.CommandText = "select centros.*, g.proceso  from " &
                    "Centros " &
                    " left join gismovimientos g on centros.empresa = g.empresa and centros.CodCentro = g.identificador and g.elemento = 'CT' and g.Fecha is null " &
                    " where Centros.empresa = @Empresa " & WhereCentro &
                    " order by CodCentro "
            DaTemporal = New SqlDataAdapter(cmd)
            DaTemporal.Fill(DtbTemporal)

            ' Both branches bind the same table, so an empty result still replaces the old rows.
            ' Only the counter text differs.
            If DtbTemporal.Rows.Count <> 0 Then
                gridDatosCentros.SetDataBinding(DtbTemporal, "", True)
                lblResultadosCentros.Text = DtbTemporal.Rows.Count & " resultados"
            Else
                gridDatosCentros.SetDataBinding(DtbTemporal, "", True)
                lblResultadosCentros.Text = "0 resultados"
            End If

            ' Unchecking here raises CheckedChanged, which clears the selection, so no row indices
            ' from the previous result stay selected.
            chkSeleccionarTodosCentros.Checked = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checking selects every row by index; unchecking clears the selection. DataSource is used
    ''' late-bound as the DataTable bound by the search.
    ''' </summary>
    Private Sub chkSeleccionarTodosCentros_CheckedChanged(sender As Object, e As EventArgs) Handles chkSeleccionarTodosCentros.CheckedChanged
        Try
            If chkSeleccionarTodosCentros.Checked = True Then
                If gridDatosCentros.DataSource Is Nothing Then Exit Sub
                ' Rows is reached through the late-bound DataSource, so this assumes the grid is
                ' bound to a DataTable, as the search binds it.
                If gridDatosCentros.DataSource.Rows.Count > 0 Then
                    gridDatosCentros.SelectedRows.Clear()
                    For i As Integer = 0 To gridDatosCentros.RowCount - 1
                        gridDatosCentros.SelectedRows.Add(i)
                    Next
                End If
            Else
                gridDatosCentros.SelectedRows.Clear()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves to the town box, and Handled stops the key being processed further. An error
    ''' shows its text and execution resumes at the next statement.
    ''' </summary>
    Private Sub txtCodCentro2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodCentro2.KeyPress
        On Error GoTo EXIT_PROCEDURE

        If Asc(e.KeyChar) = Keys.Enter Then
            txtPoblacionCentro.Focus()
            e.Handled = True
        End If
        Exit Sub

EXIT_PROCEDURE:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Validates the typed code on leaving the box by looking up its name for the current company.
    ''' An unknown code clears both boxes and returns focus so a valid code can be entered; an empty
    ''' code just clears the name.
    ''' </summary>
    Private Sub txtCodCentro2_LostFocus(sender As Object, e As EventArgs) Handles txtCodCentro2.LostFocus
        On Error GoTo EXIT_PROCEDURE
        If txtCodCentro2.Text <> "" Then
            Dim DtbTemporal As New DataTable
            Dim DaTemporal As SqlDataAdapter

            Dim cmd As New SqlCommand
            cmd.Connection = db
            cmd.CommandText = "Select CodCentro, NomCentro from centros" _
            & " where Empresa = @Empresa" _
            & " and CodCentro = @CodCentro" _
            & " order by CodCentro"
            cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            cmd.Parameters.AddWithValue("@CodCentro", Trim(txtCodCentro2.Text))
            DaTemporal = New SqlDataAdapter(cmd)
            DaTemporal.Fill(DtbTemporal)

            If DtbTemporal.Rows.Count <> 0 Then
                ' A null NomCentro becomes an empty name rather than the text of DBNull.
                If Not IsDBNull(DtbTemporal.Rows(0).Item("NomCentro")) Then
                    txtNomCentro2.Text = DtbTemporal.Rows(0).Item("NomCentro").ToString
                Else
                    txtNomCentro2.Text = ""
                End If
            Else
                txtCodCentro2.Text = ""
                txtNomCentro2.Text = ""
                txtCodCentro2.Focus()
            End If
        Else
            txtNomCentro2.Text = ""
        End If

        Exit Sub
EXIT_PROCEDURE:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Marks each selected centre that has no pending movement by inserting a GISMovimientos row
    ''' with Proceso 'U'.
    ''' </summary>
    Private Sub btnMarcarSincronizarCentro_Click(sender As Object, e As EventArgs) Handles btnMarcarSincronizarCentro.Click
        Try
            ' The limit counts the marks already reported by getNMarcados for 'CT' plus every
            ' selected row, including selected rows that are already marked. For example, 2990
            ' existing plus 15 selected gives 3005 and is refused.
            If getNMarcados("CT") + gridDatosCentros.SelectedRows.Count > 3000 Then
                MessageBox.Show("No puede exceder el límite de elementos a sincronizar (3000)", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim dtb As New DataTable
            Dim cmd As New SqlCommand
            cmd.Connection = db
            ' empresa = -1 loads no rows, only the table's columns, so NewRow has the right schema
            ' and the command builder can generate the INSERT.
            cmd.CommandText = "Select * from GISMovimientos where empresa = -1"
            Dim dad As New SqlDataAdapter(cmd)
            Dim cb As New SqlCommandBuilder(dad)
            dad.Fill(dtb)

            Dim oDr As DataRow

            ' SelectedRows yields row indices, which are used directly against the bound
            ' DataTable, so they must line up with the table's row order.
            For Each s As Integer In gridDatosCentros.SelectedRows
                'Verificar que esté ya marcado para actualizar. Si no, que lo marque
                If gridDatosCentros.DataSource.rows(s)("Proceso").ToString = "" Then
                    ' Fecha is not set here. The search and the delete match pending marks only
                    ' where Fecha is null.
                    oDr = dtb.NewRow()
                    oDr("Empresa") = CodigoEmpresa
                    oDr("Elemento") = "CT"
                    oDr("Identificador") = gridDatosCentros.DataSource.rows(s)("CodCentro")
                    oDr("Proceso") = "U"
                    dtb.Rows.Add(oDr)
                    ' Update runs inside the loop, so each new row is written as it is added; rows
                    ' already written are no longer pending and are not sent again.
                    dad.Update(dtb)
                End If
            Next
            ' Re-running the search refreshes proceso and the row colours so the new marks show at
            ' once.
            btnBuscarCentros_Click(Me, Nothing)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Removes pending 'CT' movements for the selected centres that are currently marked.
    ''' </summary>
    Private Sub btnDesmarcarSincronizarCentro_Click(sender As Object, e As EventArgs) Handles btnDesmarcarSincronizarCentro.Click
        Try

            Dim cmd As New SqlCommand
            cmd.Connection = db

            Dim Seleccionados As String = ""
            ' Builds a comma list of CodCentro values for the IN clause. Selected rows without
            ' proceso are skipped because they have nothing to delete.
            For Each s As Integer In gridDatosCentros.SelectedRows
                If gridDatosCentros.DataSource.rows(s)("Proceso").ToString <> "" Then
                    Seleccionados &= gridDatosCentros.DataSource.Rows(s)("CodCentro") & ","
                End If
            Next
            ' If none of the selected rows is marked, no delete is issued.
            If Seleccionados = "" Then Exit Sub

            ' Drops the trailing comma, for example "12,15," becomes "12,15".
            Seleccionados = Seleccionados.Substring(0, Seleccionados.Length - 1)
            ' Only movements with a null fecha are deleted, so dated rows for the same centres
            ' stay in the table.
            cmd.CommandText = "Delete from GISMovimientos where empresa = @Empresa and fecha is null and Elemento = 'CT' and Identificador in (" & Seleccionados & ")"
            cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            cmd.ExecuteNonQuery()

            btnBuscarCentros_Click(Me, Nothing)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Paints rows that have a pending proceso pale green; the gradient is turned off so the solid
    ''' colour shows. e.Row indexes the bound DataTable directly.
    ''' </summary>
    Private Sub gridDatosCentros_FetchRowStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridDatosCentros.FetchRowStyle
        Try
            If gridDatosCentros.DataSource.rows(e.Row)("Proceso").ToString <> "" Then
                e.CellStyle.BackColor = Color.PaleGreen
                e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the marked panel and loads only centres that have a pending 'CT' movement.
    ''' </summary>
    Private Sub btnVerMarcadosCentros_Click(sender As Object, e As EventArgs) Handles btnVerMarcadosCentros.Click
        Try
            pnlMarcadosCentros.Visible = True
            pnlMarcadosCentros.BringToFront()

            Dim DtbTemporal As New DataTable
            Dim DaTemporal As SqlDataAdapter
            Dim cmd As New SqlCommand
            cmd.Connection = db
            ' The WHERE test on g.Elemento removes the rows the left join filled with nulls, so
            ' only marked centres remain. The result includes proceso and the address columns.
            cmd.CommandText = "select centros.CodCentro,centros.NomCentro,centros.Direccion,centros.Poblacion,centros.CodPostal,g.proceso  from " &
                    "Centros " &
                    " left join gismovimientos g on centros.empresa = g.empresa and centros.CodCentro = g.identificador and g.elemento = 'CT' and g.Fecha is null " &
                    " where Centros.empresa = @Empresa and g.Elemento = 'CT' order by CodCentro "
            cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)

            DaTemporal = New SqlDataAdapter(cmd)
            DaTemporal.Fill(DtbTemporal)

            If DtbTemporal.Rows.Count <> 0 Then
                gridMarcadosCentros.SetDataBinding(DtbTemporal, "", True)
                lblResultadosMarcadosCentros.Text = DtbTemporal.Rows.Count & " resultados"
            Else
                gridMarcadosCentros.SetDataBinding(DtbTemporal, "", True)
                lblResultadosMarcadosCentros.Text = "0 resultados"
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the marked list to a new .xlsx file, and only when that list is loaded and not
    ''' empty.
    ''' </summary>
    Private Sub btnExportarExcelCentros_Click(sender As Object, e As EventArgs) Handles btnExportarExcelCentros.Click
        Try

            If gridMarcadosCentros.DataSource Is Nothing Then Exit Sub
            If gridMarcadosCentros.DataSource.rows.count = 0 Then Exit Sub

            If MessageBox.Show("¿Desea exportar la tabla a Excel?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            If Not System.IO.Directory.Exists(AppPath(True) & "ExportacionesExcel\") Then
                System.IO.Directory.CreateDirectory(AppPath(True) & "ExportacionesExcel\")
            End If

            ' The name uses a yyyyMMdd_HHmmss timestamp, so exports made in different seconds get
            ' different files in the same folder.
            Dim NombreFichero As String = AppPath(True) & "ExportacionesExcel\" & "tmp" & Format(Date.Parse(Now), "yyyyMMdd_HHmmss") & ".xlsx"

            ExcelDataTable(gridMarcadosCentros.DataSource, NombreFichero, True)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' After confirmation, deletes every pending 'CT' movement of the current company, not just the
    ''' rows shown in a grid.
    ''' </summary>
    Private Sub btnDesmarcarTodosCentros_Click(sender As Object, e As EventArgs) Handles btnDesmarcarTodosCentros.Click
        Try
            If MessageBox.Show("¿Desea vaciar el listado de Centros de Transformación a Sincronizar?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            ' The delete runs only if the marked panel has been loaded, even though it doesn't use
            ' that grid's rows.
            If gridMarcadosCentros.DataSource Is Nothing Then Exit Sub

            Dim cmd As New SqlCommand
            cmd.Connection = db
            cmd.CommandText = "Delete from GISMovimientos where empresa = @Empresa and fecha is null and Elemento = 'CT'"
            cmd.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            cmd.ExecuteNonQuery()

            ' Unbinding the marked grid means a later send or export finds no DataSource until the
            ' panel is loaded again.
            gridMarcadosCentros.SetDataBinding(Nothing, "", True)
            lblResultadosMarcadosCentros.Text = "0 Resultados"

            ' The search is re-run so the main grid loses its green rows.
            btnBuscarCentros_Click(Me, Nothing)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCerrarPanelMarcadosCentros_Click(sender As Object, e As EventArgs) Handles btnCerrarPanelMarcadosCentros.Click
        pnlMarcadosCentros.Visible = False
    End Sub

    ''' <summary>
    ''' Sends the marked centres to GIS. It needs a GIS company name and a loaded, non-empty marked
    ''' list, so the marked panel must be opened first.
    ''' </summary>
    Private Sub btnEnviarCentros_Click(sender As Object, e As EventArgs) Handles btnEnviarCentros.Click
        Try
            If nombreGIS = "" Then
                MessageBox.Show("Es necesario indicar el nombre de empresa de GIS", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If gridMarcadosCentros.DataSource Is Nothing Then
                MessageBox.Show("No hay ningún Centro de Transformación marcado para sincronización", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If gridMarcadosCentros.DataSource.rows.count = 0 Then
                MessageBox.Show("No hay ningún Centro de Transformación marcado para sincronización", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If MessageBox.Show("¿Desea enviar ahora la información de Centros de Transformación a GIS?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            ' generarCambiosCentro must return "OK" before centros_trans.csv is sent. Any other
            ' string from either step is treated as error text and written to the log.
            Dim resu As String = generarCambiosCentro()
            If resu = "OK" Then
                ' Each of the three outcomes logs one row per marked centre with its result text.
                ' The pending marks are not removed here.
                Dim enviado As String = enviarFichero("centros_trans.csv", nombreGIS)
                If enviado = "OK" Then
                    MessageBox.Show("Se ha enviado la información correctamente. Los cambios pueden tardar unos minutos en aplicarse", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    'Grabar Log de todos
                    GuardarLogCentros(gridMarcadosCentros.DataSource, "OK")
                Else
                    'Grabar Log del error
                    GuardarLogCentros(gridMarcadosCentros.DataSource, "Error enviado la información - " & enviado)
                End If
            Else
                'Grabar Log del error
                GuardarLogCentros(gridMarcadosCentros.DataSource, "Error generando los datos - " & resu)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts one GISLogSincro row by column position, so the table's column order must match this
    ''' list. The identifier is passed as Int, so a non-numeric value fails and the Catch shows the
    ''' error.
    ''' </summary>
    Sub GuardarLog(_tipoelemento As String, _identificador As String, _resultado As String)
        Try
            Dim SQLAdd As String = "Insert into GISLogSincro values (@empresa,@Gestor,@elemento,@identificador,@fecha,@resultado)"
            Dim cmdInsertar As New SqlCommand(SQLAdd, db)
            cmdInsertar.Parameters.Add("@empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmdInsertar.Parameters.Add("@Gestor", SqlDbType.Int).Value = CodigoUsuario
            cmdInsertar.Parameters.Add("@elemento", SqlDbType.NVarChar).Value = _tipoelemento
            cmdInsertar.Parameters.Add("@identificador", SqlDbType.Int).Value = _identificador
            cmdInsertar.Parameters.Add("@fecha", SqlDbType.DateTime).Value = Now
            cmdInsertar.Parameters.Add("@resultado", SqlDbType.NVarChar).Value = _resultado
            ' A timeout of 0 lets the insert wait with no time limit.
            cmdInsertar.CommandTimeout = 0
            cmdInsertar.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Logs one 'PS' entry per row, taking the identifier from CodAbonado. GuardarLog catches its
    ''' own errors, so a failed row still lets the loop go on.
    ''' </summary>
    Sub GuardarLogAbonados(_tabla As DataTable, _resultado As String)
        Try
            For Each oDr As DataRow In _tabla.Rows
                'Grabar log
                GuardarLog("PS", oDr("CodAbonado"), _resultado)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Logs one 'CT' entry per row of the marked-panel table, which carries CodCentro.
    ''' </summary>
    Sub GuardarLogCentros(_tabla As DataTable, _resultado As String)
        Try
            For Each oDr As DataRow In _tabla.Rows
                'Grabar log
                GuardarLog("CT", oDr("CodCentro"), _resultado)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
