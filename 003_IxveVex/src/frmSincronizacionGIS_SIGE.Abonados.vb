Imports C1.Win.C1TrueDBGrid
Partial Public Class frmSincronizacionGIS_SIGE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each step runs only if the one before it did not throw; a failure in cargarLogAbonados, for
    ''' example, skips cargarLogCentros and shows the message.
    ''' </summary>
    Private Sub frmSincronizacionGIS_SIGE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            nombreGIS = getNombreGIS()

            cargarLogAbonados()


            cargarLogCentros()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Returns nombreEmpresaGIS for the current company. If no Empresa row matches, Rows(0) throws,
    ''' the error is shown and an empty string is returned.
    ''' </summary>
    Function getNombreGIS() As String
        Try
            Dim dtblRN As New DataTable
            Dim adapta As SqlClient.SqlDataAdapter
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = db
            cmd.CommandText = "Select nombreEmpresaGIS   from Empresa  where CodigoEmpresa = " & CodigoEmpresa & " "
            adapta = New SqlClient.SqlDataAdapter(cmd)
            adapta.Fill(dtblRN)
            Return dtblRN.Rows(0).Item(0).ToString
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return ""
        End Try

    End Function
    Private Sub btnMarcarSincronizarAbonados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMarcarSincronizarAbonados.Click
        Try
            ' The queue for PS is capped at 3000 entries. The selected count includes rows that
            ' the loop below will skip, so the check can refuse early: with 2990 already marked
            ' and 15 rows selected, 3005 > 3000 is rejected even if some of the 15 are already
            ' queued.
            If getNMarcados("PS") + gridDatos.SelectedRows.Count() > 3000 Then
                MessageBox.Show("No puede exceder el límite de elementos a sincronizar (3000)", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Dim dtblLog As New DataTable
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = db
            ' Filling from this query gives a table with GISMovimientos' columns for the new rows.
            ' The command builder derives the INSERT that Update runs from this SELECT.
            cmd.CommandText = "Select * from GISMovimientos where empresa = -1"
            Dim adapta As New SqlClient.SqlDataAdapter(cmd)
            Dim buildVeh As New SqlClient.SqlCommandBuilder(adapta)
            adapta.Fill(dtblLog)

            Dim añadidos As New System.Collections.Generic.List(Of String)
            ' SelectedRows yields row indices, which are used directly as positions in the bound
            ' DataTable.
            For Each i As Integer In gridDatos.SelectedRows
                ' Rows that already have a pending Proceso are skipped. The joins can return the
                ' same CodAbonado on several rows, for example one per meter, so the list keeps it
                ' to one movement per subscriber.
                If gridDatos.DataSource.rows(i).Item("Proceso").ToString = "" AndAlso Not añadidos.Contains(gridDatos.DataSource.rows(i).Item("CodAbonado").ToString) Then
                    añadidos.Add(gridDatos.DataSource.rows(i).Item("CodAbonado").ToString)
                    Dim rowVeh As DataRow = dtblLog.NewRow
                    rowVeh("Empresa") = CodigoEmpresa
                    rowVeh("Elemento") = "PS"
                    rowVeh("Identificador") = gridDatos.DataSource.rows(i).Item("CodAbonado")
                    rowVeh("Proceso") = IIf(rbInsertar.Checked, "I", "U")
                    dtblLog.Rows.Add(rowVeh)
                End If
            Next
            ' Update sends one INSERT for each row added above. If every selected row was skipped,
            ' nothing is written.
            adapta.Update(dtblLog)
            ' Re-running the search refreshes the Proceso column, the green row colouring and the
            ' result count.
            btnBuscarAbonados_Click(Me, Nothing)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub btnDesmarcarSincronizarAbonados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDesmarcarSincronizarAbonados.Click
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = db

            Dim cadena As String = ""

            For Each i As Integer In gridDatos.SelectedRows
                ' Only rows that show a pending Proceso contribute a code.
                If gridDatos.DataSource.rows(i).Item("Proceso").ToString <> "" Then
                    ' Builds a comma list. Selected marked codes 12 and 40 give "12,40," here and
                    ' "12,40" after the trailing comma is cut below.
                    cadena = cadena & gridDatos.DataSource.Rows(i).Item("CodAbonado") & ","
                End If
            Next

            ' With no marked row among the selection there is nothing to delete, and the grid is
            ' not refreshed.
            If cadena = "" Then Exit Sub
            cadena = cadena.Substring(0, cadena.Length - 1)

            ' Only pending PS movements are removed. Rows whose Fecha has been set stay in
            ' GISMovimientos. The codes go into the IN list unquoted, exactly as the grid shows
            ' them.
            cmd.CommandText = "Delete from GISMovimientos where empresa = " & CodigoEmpresa & " and fecha is null and Elemento = 'PS' and Identificador in (" & cadena & ")"
            cmd.ExecuteNonQuery()


            btnBuscarAbonados_Click(Me, Nothing)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Works as a toggle: a click while the popup is open only closes it.
    ''' </summary>
    Private Sub btnBuscarCentroCod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarCentroCod.Click
        Try
            If gridBuscar.Visible = True Then
                gridBuscar.Visible = False
                Exit Sub
            End If
            Dim dtblCentro As New DataTable
            Dim adapta As SqlClient.SqlDataAdapter
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = db
            gridBuscar.DataSource = Nothing

            ' An empty code lists every centre of the company. Otherwise the code must match
            ' exactly.
            If txtCodCentro.Text.Trim = "" Then
                cmd.CommandText = "Select CodCentro, NomCentro from centros where Empresa = " & CodigoEmpresa & " order by CodCentro"
            Else
                cmd.CommandText = "Select CodCentro, NomCentro from centros where Empresa = " & CodigoEmpresa & " and CodCentro = @CodCentro order by CodCentro "
                cmd.Parameters.AddWithValue("@CodCentro", Trim(txtCodCentro.Text))
            End If
            adapta = New SqlClient.SqlDataAdapter(cmd)
            adapta.Fill(dtblCentro)

            ' The popup is placed at a fixed point on the form and only appears when there is
            ' something to pick; no match keeps it hidden.
            If dtblCentro.Rows.Count > 0 Then
                gridBuscar.SetDataBinding(dtblCentro, "", True)
                gridBuscar.Location = New Point(182, 37)
                gridBuscar.Visible = True
            Else
                gridBuscar.DataSource = Nothing
                gridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Same toggle and popup as the code search, but it matches any part of the name and sorts by
    ''' name.
    ''' </summary>
    Private Sub btnBuscarCentroNom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarCentroNom.Click
        Try
            If gridBuscar.Visible = True Then
                gridBuscar.Visible = False
                Exit Sub
            End If
            Dim dtblCentro As New DataTable
            Dim adapta As SqlClient.SqlDataAdapter
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = db
            gridBuscar.DataSource = Nothing

            If txtNomCentro.Text.Trim = "" Then
                cmd.CommandText = "Select CodCentro, NomCentro from centros where Empresa = " & CodigoEmpresa & " order by NomCentro"
            Else
                cmd.CommandText = "Select CodCentro, NomCentro from centros where Empresa = " & CodigoEmpresa & " and NomCentro like '%' + @NomCentro + '%' order by NomCentro"
                cmd.Parameters.AddWithValue("@NomCentro", Trim(txtNomCentro.Text))
            End If
            adapta = New SqlClient.SqlDataAdapter(cmd)
            adapta.Fill(dtblCentro)

            If dtblCentro.Rows.Count > 0 Then
                gridBuscar.SetDataBinding(dtblCentro, "", True)
                gridBuscar.Location = New Point(182, 37)
                gridBuscar.Visible = True
            Else
                gridBuscar.DataSource = Nothing
                gridBuscar.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub txtCodCentro_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodCentro.KeyPress
        On Error GoTo errElDato
        ' Enter (character 13) moves focus to the town box. Handled keeps the key from being
        ' processed further by the text box.
        If Asc(e.KeyChar) = 13 Then
            txtPoblacion.Focus()
            e.Handled = True
            Exit Sub
        End If

        ' Stops the normal path from falling into the error handler below.
        Exit Sub
errElDato:
        MsgBox(Err.Description)
        ' After showing the error, execution continues with the statement after the one that
        ' failed.
        Resume Next
    End Sub
    Private Sub txtCodCentro_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCodCentro.LostFocus
        On Error GoTo errElDato
        ' Clearing the code also clears the name. An unknown code clears both boxes and returns
        ' focus so the user can correct it.
        If txtCodCentro.Text = "" Then
            txtNomCentro.Text = ""
        Else
            Dim dtblCentro As New DataTable
            Dim adapta As SqlClient.SqlDataAdapter
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = db
            cmd.CommandText = "Select CodCentro, NomCentro from centros where Empresa = " & CodigoEmpresa & " and CodCentro = @CodCentro order by CodCentro"
            cmd.Parameters.AddWithValue("@CodCentro", Trim(txtCodCentro.Text))
            adapta = New SqlClient.SqlDataAdapter(cmd)
            adapta.Fill(dtblCentro)
            If dtblCentro.Rows.Count <> 0 Then
                If Not IsDBNull(dtblCentro.Rows(0).Item("NomCentro")) Then
                    txtNomCentro.Text = dtblCentro.Rows(0).Item("NomCentro").ToString
                Else
                    txtNomCentro.Text = ""
                End If
            Else
                txtCodCentro.Text = ""
                txtNomCentro.Text = ""
                txtCodCentro.Focus()
            End If
        End If
        Exit Sub
errElDato:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub gridBuscar_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridBuscar.DoubleClick
        Try
            ' Column 0 and column 1 hold the code and the name of the row under the cursor, in the
            ' order the lookup query selects them.
            txtCodCentro.Text = gridBuscar.Columns.Item(0).Text
            txtNomCentro.Text = gridBuscar.Columns.Item(1).Text
            txtPoblacion.Focus()
            gridBuscar.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub btnBuscarAbonados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuscarAbonados.Click
        Try
            Dim dtblCabA As New DataTable
            Dim adapta As SqlClient.SqlDataAdapter
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = db

            ' Each non-empty box appends one AND clause with its own parameter, so all the filters
            ' the user fills in must match together.
            Dim filtros As String = ""
            If txtCodCentro.Text.Trim <> "" Then
                filtros = filtros & " and centros.Codcentro = @CodCentro"
                cmd.Parameters.AddWithValue("@CodCentro", txtCodCentro.Text)
            End If
            If txtNombreAbonado.Text.Trim <> "" Then
                filtros = filtros & " and Abonados.NombreAbonado like '%' + @NombreAbonado + '%'"
                cmd.Parameters.AddWithValue("@NombreAbonado", txtNombreAbonado.Text)
            End If
            If txtCUPS.Text.Trim <> "" Then
                filtros = filtros & " and Abonados.cups like '%' + @CUPS + '%'"
                cmd.Parameters.AddWithValue("@CUPS", txtCUPS.Text)
            End If
            If txtCodAbonado.Text.Trim <> "" Then
                filtros = filtros & " and Abonados.codabonado = @CodAbonado"
                cmd.Parameters.AddWithValue("@CodAbonado", txtCodAbonado.Text)
            End If
            If txtNumero.Text.Trim <> "" Then
                filtros = filtros & " and Abonados.numdomicilio = @Numero"
                cmd.Parameters.AddWithValue("@Numero", txtNumero.Text)
            End If
            If txtDNI.Text.Trim <> "" Then
                filtros = filtros & " and Abonados.NIF like '%' + @DNI + '%'"
                cmd.Parameters.AddWithValue("@DNI", txtDNI.Text)
            End If
            If txtContador.Text.Trim <> "" Then
                filtros = filtros & " and Contadores.numero like '%' + @Contador + '%'"
                cmd.Parameters.AddWithValue("@Contador", txtContador.Text)
            End If
            If txtPoblacion.Text.Trim <> "" Then
                filtros = filtros & " and ciudades.[texto-ciudad] like '%' + @Poblacion + '%'"
                cmd.Parameters.AddWithValue("@Poblacion", txtPoblacion.Text)
            End If
            ' CDate reads the text with the current culture. Text that is not a valid date throws,
            ' and the search stops with the error message.
            If txtFechaDesde.Text.Trim <> "" Then
                filtros = filtros & " and Abonados.FechaAlta >= @FechaDesde"
                cmd.Parameters.AddWithValue("@FechaDesde", CDate(txtFechaDesde.Text))
            End If
            If txtFechaHasta.Text.Trim <> "" Then
                filtros = filtros & " and Abonados.FechaAlta <= @FechaHasta"
                cmd.Parameters.AddWithValue("@FechaHasta", CDate(txtFechaHasta.Text))
            End If
            ' The street name is upper-cased on both sides, so the match ignores case whatever the
            ' column's collation.
            If txtCalle.Text.Trim <> "" Then
                filtros = filtros & " and upper(domicilios.nombreCalle) like '%' + @Calle + '%'"
                cmd.Parameters.AddWithValue("@Calle", txtCalle.Text.ToUpper)
            End If

            ' The gismovimientos join is limited to pending PS rows, so Proceso is null unless the
            ' subscriber is queued. Because the contadores conditions are in the WHERE clause,
            ' subscribers without a meter of tipoaparato 1 and claseaparato 1 are dropped despite
            ' the left join.
            cmd.CommandText = "select CUPS, CodAbonado, NombreAbonado, contadores.numero, centros.NomCentro, Ciudades.[texto-ciudad] as Ciudad, Domicilios.nombreCalle, g.Proceso " & _
                " from abonados " & _
                " left join contadores on abonados.empresa = contadores.empresa and abonados.codabonado = contadores.abonado " & _
                " left join centros on abonados.empresa = centros.empresa and abonados.centrotransformacion = centros.codcentro " & _
                " left join Ciudades on abonados.empresa = Ciudades.empresa and abonados.ciudad = Ciudades.codigo " & _
                " left join Domicilios on abonados.empresa = Domicilios.empresa and abonados.ciudad = domicilios.ciudad and abonados.domicilio = DOMICILIOS.Codigo " & _
                " left join gismovimientos g on abonados.empresa = g.empresa and abonados.codabonado = g.identificador and g.elemento = 'PS' and g.Fecha is null " & _
                " where abonados.empresa = " & CodigoEmpresa & " and abonados.condabo <> 'baja' and contadores.tipoaparato = 1 and contadores.claseaparato = 1 " & filtros & _
                " order by codabonado "

            adapta = New SqlClient.SqlDataAdapter(cmd)
            adapta.Fill(dtblCabA)

            ' Both branches bind the table, so an empty result also clears the rows left from the
            ' previous search.
            If dtblCabA.Rows.Count <> 0 Then
                gridDatos.SetDataBinding(dtblCabA, "", True)
                lblResultados.Text = dtblCabA.Rows.Count & " resultados"
            Else
                gridDatos.SetDataBinding(dtblCabA, "", True)
                lblResultados.Text = "0 resultados"
            End If
            ' Resets the select-all box, since it referred to the rows that were just replaced.
            chkSeleccionarTodos.Checked = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub dtpFechaDesde_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaDesde.CloseUp
        ' Date drops the time part. The text then comes from the current culture's date format and
        ' is read back as a date when the search runs.
        txtFechaDesde.Text = dtpFechaDesde.Value.Date
    End Sub
    ''' <summary>
    ''' Fills the upper date bound in the same way as the lower one.
    ''' </summary>
    Private Sub dtpFechaHasta_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFechaHasta.CloseUp
        txtFechaHasta.Text = dtpFechaHasta.Value.Date
    End Sub
    Private Sub gridDatos_FetchRowStyle(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridDatos.FetchRowStyle
        Try
            ' e.Row is used as a position in the bound table. Rows with a pending Proceso are
            ' shown as queued.
            If gridDatos.DataSource.rows(e.Row).Item("Proceso").ToString <> "" Then
                e.CellStyle.BackColor = Color.PaleGreen
                ' Turning off the gradient lets the plain green background show.
                e.CellStyle.GradientMode = C1.Win.C1TrueDBGrid.GradientModeEnum.None
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Lists every queued PS subscriber of the company, whatever the search boxes contain.
    ''' </summary>
    Private Sub btnVerMarcados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerMarcados.Click
        Try

            pnlMarcados.Visible = True
            pnlMarcados.BringToFront()

            Dim dtblCabA As New DataTable
            Dim adapta As SqlClient.SqlDataAdapter
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = db

            ' Unlike the search, the Elemento test sits in the WHERE clause. That turns the
            ' movements join into a filter, so only subscribers with a pending PS movement appear.
            cmd.CommandText = "select CUPS, CodAbonado, NombreAbonado, contadores.numero, centros.NomCentro, Ciudades.[texto-ciudad] as Ciudad, Domicilios.nombreCalle, g.Proceso " & _
                " from abonados " & _
                " left join contadores on abonados.empresa = contadores.empresa and abonados.codabonado = contadores.abonado " & _
                " left join centros on abonados.empresa = centros.empresa and abonados.centrotransformacion = centros.codcentro " & _
                " left join Ciudades on abonados.empresa = Ciudades.empresa and abonados.ciudad = Ciudades.codigo " & _
                " left join Domicilios on abonados.empresa = Domicilios.empresa and abonados.ciudad = domicilios.ciudad and abonados.domicilio = DOMICILIOS.Codigo " & _
                " left join gismovimientos g on abonados.empresa = g.empresa and abonados.codabonado = g.identificador and g.Fecha is null " & _
                " where abonados.empresa = " & CodigoEmpresa & " and abonados.condabo <> 'baja' and g.Elemento = 'PS' and contadores.tipoaparato = 1 and contadores.claseaparato = 1 order by codabonado "

            adapta = New SqlClient.SqlDataAdapter(cmd)
            adapta.Fill(dtblCabA)

            ' Both branches bind the table, so an empty queue also clears any rows left from an
            ' earlier opening.
            If dtblCabA.Rows.Count <> 0 Then
                gridMarcados.SetDataBinding(dtblCabA, "", True)
                lblResultadosMarcados.Text = dtblCabA.Rows.Count & " resultados"
            Else
                gridMarcados.SetDataBinding(dtblCabA, "", True)
                lblResultadosMarcados.Text = "0 resultados"
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Only hides the panel. The list is queried again each time it is opened.
    ''' </summary>
    Private Sub btnCerrarPanelMarcados_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrarPanelMarcados.Click
        pnlMarcados.Visible = False
    End Sub
End Class
