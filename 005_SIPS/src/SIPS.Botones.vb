' Button, key and selection handlers for the SIPS form, which drive two parallel search screens,
' one plain and one suffixed V1, each with its own grid, filters and panels. Filter combos copy
' their choice into text boxes, Enter in a filter box clicks the matching search button, and page
' buttons step through the pages of toddo. Transfer buttons record in the shared
' traspasarSeleccionados field whether selected or all shown rows are meant, then show a panel
' whose buttons start a background transfer. Both screens share NResultados,
' traspasarSeleccionados and the arrancando flag, which blocks combo updates while it is True.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient
Partial Public Class SIPS
    Inherits System.Windows.Forms.Form

#Region "Variables Globales"


#End Region


#Region "Metodos"

    ''' <summary>
    ''' Reflects over the runtime type of Me, not the declared SIPS type, so a derived form's public
    ''' properties are included. FlattenHierarchy adds public static properties declared on base
    ''' classes, which Instance and Static alone would leave out.
    ''' </summary>
    Public Function GetProperties() As System.Reflection.PropertyInfo()
        Dim tipo As System.Type = Me.GetType()
        Return tipo.GetProperties(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.FlattenHierarchy)
    End Function

#End Region

#Region "Botones"
    ''' <summary>
    ''' Pages are zero-based, so the guard allows moving forward only while a later index exists.
    ''' With 3 pages and paginaMostrada = 1, the next index 2 passes the check and the label reads
    ''' "Página 3 de 3". At index 2 the check fails and nothing changes.
    ''' </summary>
    Private Sub btnSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSiguiente.Click
        If paginaMostrada + 1 < toddo.Paginas.Count Then
            paginaMostrada += 1
            cargarPagina(toddo, paginaMostrada, False)
            ' In VB, + binds tighter than &, so paginaMostrada + 1 is added before being joined
            ' into the text.
            lblPagina.Text = "Página " & paginaMostrada + 1 & " de " & toddo.Paginas.Count
        End If
    End Sub


    ''' <summary>
    ''' Stops at index 0. The reload and label update run only when the index actually moves, so the
    ''' label always matches the loaded page.
    ''' </summary>
    Private Sub btnAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnterior.Click
        If paginaMostrada > 0 Then
            paginaMostrada -= 1
            cargarPagina(toddo, CInt(paginaMostrada), False)
            lblPagina.Text = "Página " & paginaMostrada + 1 & " de " & toddo.Paginas.Count
        End If
    End Sub

    ''' <summary>
    ''' One handler serves the three filter boxes of the plain screen. Character code 13 is the
    ''' carriage return sent by Enter, and PerformClick runs the Buscar button's Click handlers as
    ''' if it had been pressed.
    ''' </summary>
    Private Sub txtBuscar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFiltroCUPS.KeyPress, txtFiltroCiudad.KeyPress, txtFiltroCP.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                Buscar.PerformClick()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Same Enter-to-search rule for the four V1 filter boxes, which include a name filter the
    ''' plain screen lacks. They trigger BuscarV1 instead.
    ''' </summary>
    Private Sub txtBuscarV1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtFiltroCUPSV1.KeyPress, txtFiltroCiudadV1.KeyPress, txtFiltroCPV1.KeyPress, txtFiltroNombreV1.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                BuscarV1.PerformClick()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub cmbFiltrocodigoEmpresaDistribuidora_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFiltroDistribuidora.SelectedIndexChanged

        ' While arrancando is True, selection changes leave the text box untouched, so filling the
        ' combo does not overwrite it.
        If arrancando Then
        Else
            ' This combo copies SelectedItem, while the tariff and province combos copy
            ' SelectedValue. Only a DBNull item clears the box, and any other item is converted to
            ' text by the assignment.
            If Not IsDBNull(cmbFiltroDistribuidora.SelectedItem) Then
                txtDis.Text = cmbFiltroDistribuidora.SelectedItem
            Else
                txtDis.Text = ""
            End If
        End If

    End Sub
    Private Sub cmbFiltrocodigoEmpresaDistribuidoraV1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFiltroDistribuidoraV1.SelectedIndexChanged
        If arrancando Then
        Else
            If Not IsDBNull(cmbFiltroDistribuidoraV1.SelectedItem) Then
                txtDisV1.Text = cmbFiltroDistribuidoraV1.SelectedItem
            Else
                txtDisV1.Text = ""
            End If
        End If
    End Sub

    Private Sub cmbFiltroTarifa_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFiltroTarifa.SelectedIndexChanged

        If arrancando Then
        Else
            ' SelectedValue is the bound value member rather than the displayed item, so the text
            ' box receives the tariff's value, not its caption.
            If Not IsDBNull(cmbFiltroTarifa.SelectedValue) Then
                txtTar.Text = cmbFiltroTarifa.SelectedValue
            Else
                txtTar.Text = ""
            End If
        End If

    End Sub
    Private Sub cmbFiltroTarifaV1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFiltroTarifaV1.SelectedIndexChanged
        If arrancando Then
        Else
            If Not IsDBNull(cmbFiltroTarifaV1.SelectedValue) Then
                txtTarifaV1.Text = cmbFiltroTarifaV1.SelectedValue
            Else
                txtTarifaV1.Text = ""
            End If
        End If
    End Sub

    Private Sub cmbFiltroFiltroProvincia_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFiltroProvincia.SelectedIndexChanged

        If arrancando Then
        Else
            ' Same pattern for the province: skipped while arrancando is set, cleared only on
            ' DBNull, otherwise the bound value is copied.
            If Not IsDBNull(cmbFiltroProvincia.SelectedValue) Then
                txtFiltroProvincia.Text = cmbFiltroProvincia.SelectedValue
            Else
                txtFiltroProvincia.Text = ""
            End If
        End If

    End Sub
    Private Sub cmbFiltroFiltroProvinciaV1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFiltroProvinciaV1.SelectedIndexChanged
        If arrancando Then
        Else
            If Not IsDBNull(cmbFiltroProvinciaV1.SelectedValue) Then
                txtFiltroProvinciaV1.Text = cmbFiltroProvinciaV1.SelectedValue
            Else
                txtFiltroProvinciaV1.Text = ""
            End If
        End If
    End Sub

    Private Sub txtFiltroCUPS_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFiltroCUPS.TextChanged
        Try
            ' "CUPS..." is treated like an empty box. Any other text disables the distributor,
            ' city, province, postcode and tariff filters, so only the CUPS filter stays editable.
            ' Emptying the box or restoring the placeholder re-enables all five.
            If txtFiltroCUPS.Text <> "" And txtFiltroCUPS.Text <> "CUPS..." Then
                cmbFiltroDistribuidora.Enabled = False
                txtFiltroCiudad.Enabled = False
                cmbFiltroProvincia.Enabled = False
                txtFiltroCP.Enabled = False
                cmbFiltroTarifa.Enabled = False
            Else
                cmbFiltroDistribuidora.Enabled = True
                txtFiltroCiudad.Enabled = True
                cmbFiltroProvincia.Enabled = True
                txtFiltroCP.Enabled = True
                cmbFiltroTarifa.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub btnTraspasarSeleccionadosBus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraspasarSeleccionadosBus.Click
        Try
            ' Selecting rows is required in this mode. An empty selection shows a notice and
            ' leaves the transfer panel hidden.
            If gridDatos.SelectedRows.Count = 0 Then
                MessageBox.Show("No hay ninguna fila seleccionada.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            pnlTraspasoBusqueda.Location = New Point(370, 140)
            pnlTraspasoBusqueda.Visible = True

            ' Read later by btnTraspasarPotencialesBus_Click to choose between the selected rows
            ' (True) and every row matching the filter (False).
            traspasarSeleccionados = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub btnTraspasarMostradosBus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraspasarMostradosBus.Click
        Try
            ' Needs only a bound grid, not a selection. With no DataSource it returns silently
            ' without a message.
            If gridDatos.DataSource Is Nothing Then Exit Sub

            pnlTraspasoBusqueda.Location = New Point(370, 140)
            pnlTraspasoBusqueda.Visible = True

            traspasarSeleccionados = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub btnTraspasarSeleccionadosBusV1_Click(sender As Object, e As EventArgs) Handles btnTraspasarSeleccionadosBusV1.Click
        Try
            If gridDatosV1.SelectedRows.Count = 0 Then
                MessageBox.Show("No hay ninguna fila seleccionada.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            pnlTraspasoBusquedaV1.Location = New Point(370, 140)
            pnlTraspasoBusquedaV1.Visible = True

            ' The V1 screen writes the same traspasarSeleccionados field as the plain screen, so
            ' whichever transfer button was clicked last decides the mode.
            traspasarSeleccionados = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub btnTraspasarMostradosBusV1_Click(sender As Object, e As EventArgs) Handles btnTraspasarMostradosBusV1.Click
        Try
            If gridDatosV1.DataSource Is Nothing Then Exit Sub

            pnlTraspasoBusquedaV1.Location = New Point(370, 140)
            pnlTraspasoBusquedaV1.Visible = True

            traspasarSeleccionados = False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    Private Sub btnCerrarPnlTraspasoBus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrarPnlTraspasoBus.Click
        pnlTraspasoBusqueda.Visible = False
    End Sub
      
    ''' <summary>
    ''' Hides the panel and sets potenciales before the confirmation prompt. A worker is started
    ''' only when the user answers OK.
    ''' </summary>
    Private Sub btnTraspasarPotencialesBus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraspasarPotencialesBus.Click
        Try
            pnlTraspasoBusqueda.Visible = False
            potenciales = True
            If traspasarSeleccionados Then
                ' The count shown is taken from gridDatos, the plain screen's grid.
                If MessageBox.Show("Se van a traspasar " & gridDatos.SelectedRows.Count & " CUPs. ¿Desea continuar?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub

                ' A fresh BackgroundWorker is created for each run. reemplazarExistentes is reset
                ' to 0 just before starting, and the Boolean passed to RunWorkerAsync reaches the
                ' DoWork handler as e.Argument to tell it which rows to process.
                TraspasarBG = New System.ComponentModel.BackgroundWorker
                TraspasarBG.WorkerSupportsCancellation = True

                reemplazarExistentes = 0
                TraspasarBG.RunWorkerAsync(True)
            Else
                If MessageBox.Show("Se van a traspasar todos los CUPs que coinciden con la información filtrada. ¿Desea continuar?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then Exit Sub

                TraspasarBG = New System.ComponentModel.BackgroundWorker
                TraspasarBG.WorkerSupportsCancellation = True

                reemplazarExistentes = 0
                TraspasarBG.RunWorkerAsync(False)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub btnTraspasarConsumosDetalleBus_Click(sender As Object, e As EventArgs) Handles btnTraspasarConsumosDetalleBus.Click
        Try

            If MessageBox.Show("¿Está seguro que desea traspasar los consumos del SIPS al Abonado en alta seleccionado?", "Welnerio", MessageBoxButtons.YesNo) <> vbYes Then Exit Sub

            Cursor.Current = Cursors.WaitCursor

            ' Finds abonados not in 'Baja' state whose first 20 CUPS characters match, joining the
            ' tariff table on company and tariff code to get the tariff text. Only rows for the
            ' current CodigoEmpresa are returned.
            Dim cmd As New SqlCommand("SELECT CUPS, CODABONADO, t.texto AS TARIFA, EMPPEAJE FROM ABONADOS A , tarifaspeajes t WHERE a.empresa = t.empresa and a.tarifapeaje = t.codigo and CONDABO <> 'Baja' and left(cups, 20) like @cups and A.EMPRESA = @empresa", dbSIGE)
            ' Substring(0, 20) throws when the trimmed text is shorter than 20 characters. The
            ' Catch below then restores the cursor and shows the error. The parameter has no
            ' wildcard, so LIKE matches the exact 20-character prefix, except that any % or _ in
            ' the text acts as a wildcard.
            cmd.Parameters.AddWithValue("@cups", txtCUPSDet.Text.Trim.Substring(0, 20))
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim adat As New SqlDataAdapter(cmd)
            ' dtLog is a form field, not a local, so each click replaces it with this query's
            ' result plus an empty RESULTADO column.
            dtLog = New DataTable
            adat.Fill(dtLog)
            dtLog.Columns.Add("RESULTADO")
            ' Only the first matching row is used. Further matches for the same 20-character
            ' prefix are ignored.
            If dtLog.Rows.Count > 0 Then

                If dtLog.Rows(0).Item("TARIFA").ToString.Trim = "" Then
                    MessageBox.Show("El CUPS " & dtLog.Rows(0).Item("CUPS").ToString & " no tiene tarifa asignada.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Else
                    ' The full text box value is passed, not the 20-character prefix. The tariff
                    ' text loses every "." and uppercase "A", so "2.0A" becomes "20", and the
                    ' abonado code must convert with CInt.
                    TraspasarCupsEnAltaUnico(txtCUPSDet.Text, CInt(dtLog.Rows(0).Item("CODABONADO")), dtLog.Rows(0).Item("TARIFA").ToString.Replace(".", "").Replace("A", ""), dtLog.Rows(0).Item("EMPPEAJE").ToString)

                    ' The outcome message depends on the traspasadoEste field as it stands after
                    ' the call returns.
                    If traspasadoEste Then
                        MessageBox.Show("Proceso Completado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        MessageBox.Show("No se ha traspasado el cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If
            Else
                MessageBox.Show("No se ha encontrado el abonado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If

            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub btnTraspasarConsumosDetalleBusV1_Click(sender As Object, e As EventArgs) Handles btnTraspasarConsumosDetalleBusV1.Click
        Try

            If MessageBox.Show("¿Está seguro que desea traspasar los consumos del SIPS al Abonado en alta seleccionado?", "Welnerio", MessageBoxButtons.YesNo) <> vbYes Then Exit Sub

            Cursor.Current = Cursors.WaitCursor

            Dim cmd As New SqlCommand("SELECT CUPS, CODABONADO, t.texto AS TARIFA, EMPPEAJE FROM ABONADOS A , tarifaspeajes t WHERE a.empresa = t.empresa and a.tarifapeaje = t.codigo and CONDABO <> 'Baja' and left(cups, 20) like @cups and A.EMPRESA = @empresa", dbSIGE)
            ' Same lookup and transfer as the plain-screen handler, driven by txtCUPSDetV1. The
            ' same 20-character minimum applies, and the result again replaces the shared dtLog.
            cmd.Parameters.AddWithValue("@cups", txtCUPSDetV1.Text.Trim.Substring(0, 20))
            cmd.Parameters.AddWithValue("@empresa", CodigoEmpresa)
            Dim adat As New SqlDataAdapter(cmd)
            dtLog = New DataTable
            adat.Fill(dtLog)
            dtLog.Columns.Add("RESULTADO")
            If dtLog.Rows.Count > 0 Then

                If dtLog.Rows(0).Item("TARIFA").ToString.Trim = "" Then
                    MessageBox.Show("El CUPS " & dtLog.Rows(0).Item("CUPS").ToString & " no tiene tarifa asignada.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Else
                    TraspasarCupsEnAltaUnico(txtCUPSDetV1.Text, CInt(dtLog.Rows(0).Item("CODABONADO")), dtLog.Rows(0).Item("TARIFA").ToString.Replace(".", "").Replace("A", ""), dtLog.Rows(0).Item("EMPPEAJE").ToString)

                    If traspasadoEste Then
                        MessageBox.Show("Proceso Completado.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    Else
                        MessageBox.Show("No se ha traspasado el cliente.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If
            Else
                MessageBox.Show("No se ha encontrado el abonado", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If

            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the import panel. When it opens, it is moved to a fixed position and brought in
    ''' front of the other controls, and a second click hides it.
    ''' </summary>
    Private Sub btnImportarExcelBus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportarExcelBus.Click
        If pnlImportarExcel.Visible = False Then
            pnlImportarExcel.Location = New Point(265, 60)
            pnlImportarExcel.BringToFront()
            pnlImportarExcel.Visible = True
        Else
            pnlImportarExcel.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Same toggle for the export panel, at its own fixed position.
    ''' </summary>
    Private Sub btnExportarBus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportarBus.Click
        If pnlExportar.Visible = False Then
            pnlExportar.Location = New Point(440, 128)
            pnlExportar.Visible = True
            pnlExportar.BringToFront()
        Else
            pnlExportar.Visible = False
        End If
    End Sub
    Private Sub btnImportarExcelBusV1_Click(sender As Object, e As EventArgs) Handles btnImportarExcelBusV1.Click
        If pnlImportarExcelV1.Visible = False Then
            pnlImportarExcelV1.Location = New Point(265, 60)
            pnlImportarExcelV1.BringToFront()
            pnlImportarExcelV1.Visible = True
        Else
            pnlImportarExcelV1.Visible = False
        End If
    End Sub
    Private Sub btnExportarBusV1_Click(sender As Object, e As EventArgs) Handles btnExportarBusV1.Click
        If pnlExportarV1.Visible = False Then
            pnlExportarV1.Location = New Point(440, 128)
            pnlExportarV1.Visible = True
            pnlExportarV1.BringToFront()
        Else
            pnlExportarV1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The plain and V1 screens each reset their own filters through separate methods.
    ''' </summary>
    Private Sub btnLimpiarBus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLimpiarBus.Click
        limpiarFiltros()
    End Sub
    Private Sub btnLimpiarBusV1_Click(sender As Object, e As EventArgs) Handles btnLimpiarBusV1.Click
        limpiarFiltrosV1()
    End Sub
    Private Sub Activar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        On Error GoTo L0

        Exit Sub

L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' CargarGridBG is used without a Nothing check, so it must already exist when this button is
    ''' clicked. ExportarInfoBG is checked first because it may be unset. CancelAsync only sets
    ''' CancellationPending, and the worker stops only if its DoWork code checks that flag.
    ''' </summary>
    Private Sub btnCancelarBusqueda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelarBusqueda.Click
        Try

            If CargarGridBG.IsBusy Then
                CargarGridBG.CancelAsync()
            End If


            If Not ExportarInfoBG Is Nothing Then
                If ExportarInfoBG.IsBusy Then
                    ExportarInfoBG.CancelAsync()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' V1 counterpart, cancelling the V1 grid-load and export workers under the same rules.
    ''' </summary>
    Private Sub btnCancelarBusquedaV1_Click(sender As Object, e As EventArgs) Handles btnCancelarBusquedaV1.Click
        Try

            If CargarGridBGV1.IsBusy Then
                CargarGridBGV1.CancelAsync()
            End If


            If Not ExportarInfoBGV1 Is Nothing Then
                If ExportarInfoBGV1.IsBusy Then
                    ExportarInfoBGV1.CancelAsync()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the box with the current NResultados each time the panel opens, so edits discarded
    ''' with the close button do not persist.
    ''' </summary>
    Private Sub btnConfigurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfigurar.Click
        pnlConfigurar.Location = New Point(424, 103)

        txtNResultados.Text = NResultados
        pnlConfigurar.Visible = True
        pnlConfigurar.BringToFront()
    End Sub
    Private Sub btnConfigurarV1_Click(sender As Object, e As EventArgs) Handles btnConfigurarV1.Click
        pnlConfigurarV1.Location = New Point(424, 103)

        ' Both configuration panels read and write the same NResultados field, so a limit saved on
        ' one screen also shows on the other.
        txtNResultadosV1.Text = NResultados
        pnlConfigurarV1.Visible = True
        pnlConfigurarV1.BringToFront()
    End Sub

    ''' <summary>
    ''' Closing only hides the panel, leaving NResultados unchanged.
    ''' </summary>
    Private Sub btnCerrarConfigurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCerrarConfigurar.Click
        pnlConfigurar.Visible = False
    End Sub
    Private Sub btnCerrarConfigurarV1_Click(sender As Object, e As EventArgs) Handles btnCerrarConfigurarV1.Click
        pnlConfigurarV1.Visible = False
    End Sub

    Private Sub btnGuardarConfigurar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuardarConfigurar.Click
        ' IsNumeric rejects empty or non-numeric text such as "abc" before CDbl, so the
        ' conversions below do not throw on it.
        If Not IsNumeric(txtNResultados.Text) Then
            MessageBox.Show("El parámetro no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        ElseIf Math.Round(CDbl(txtNResultados.Text)) <= 0 OrElse Math.Round(CDbl(txtNResultados.Text)) > Integer.MaxValue Then
            MessageBox.Show("El parámetro no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        ' CInt rounds to the nearest even number, so "2.5" stores 2 and "3.5" stores 4. A value
        ' that rounds to zero or beyond the Int32 range is rejected by the checks above.
        NResultados = CInt(txtNResultados.Text)

        pnlConfigurar.Visible = False

    End Sub
    Private Sub btnGuardarConfigurarV1_Click(sender As Object, e As EventArgs) Handles btnGuardarConfigurarV1.Click
        ' Same validation and storage as btnGuardarConfigurar_Click. For example, "100" stores 100
        ' and "-3" is rejected, after which the V1 panel closes.
        If Not IsNumeric(txtNResultadosV1.Text) Then
            MessageBox.Show("El parámetro no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        ElseIf Math.Round(CDbl(txtNResultadosV1.Text)) <= 0 OrElse Math.Round(CDbl(txtNResultadosV1.Text)) > Integer.MaxValue Then
            MessageBox.Show("El parámetro no es correcto", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        NResultados = CInt(txtNResultadosV1.Text)

        pnlConfigurarV1.Visible = False
    End Sub

#End Region

End Class
