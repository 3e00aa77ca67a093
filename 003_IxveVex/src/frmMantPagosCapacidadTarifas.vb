''' <summary>
''' Maintains the per-company capacity-payment rates stored in PoolPagosCapacidadTarifas, one row
''' per tariff, period and date range, inside a form that browses toll tariffs one at a time. The
''' header fields txtCodTarifa/txtNomTarifa pick the current tariff, either by the
''' first/previous/next/last buttons walking dtTarifas or by the pop-up search grid, and Filtrar
''' narrows the grid's DataView to that tariff. Nuevo and Modificar fill the edit panel and switch
''' the form into edit mode through Bloqueado(True); Guardar validates, calls guardarRegistro to
''' INSERT or UPDATE, then reloads and refilters. The alta flag decides between insert and update,
''' and errorGuardar tells Guardar to stop. Most handlers show any error in a message box and resume
''' at the next statement.
''' </summary>
Public Class frmMantPagosCapacidadTarifas

    ''' <summary>
    ''' Position in dtTarifas of the tariff shown in the header; the navigation buttons keep it
    ''' between 0 and Rows.Count - 1, and Filtrar moves it to match a code typed or picked by
    ''' search.
    ''' </summary>
    Dim iTarifas As Integer ' índice de registro de tarifa actual
    ''' <summary>
    ''' Code and text of every toll tariff of the current company, ordered by code; this is the list
    ''' the navigation buttons walk through.
    ''' </summary>
    Dim dtTarifas As DataTable

    ''' <summary>
    ''' All rate rows of the company, joined with the tariff description; rebuilt from the database
    ''' on every mostrarDatos call.
    ''' </summary>
    Dim dtDatos As DataTable
    ''' <summary>
    ''' Filtered view over dtDatos that the grid is bound to; Filtrar sets its RowFilter, so grid
    ''' positions and bookmarks refer to this view, not to dtDatos.
    ''' </summary>
    Dim dvDatos As DataView

    ''' <summary>
    ''' Form-level command and adapter used only by mostrarDatos; Guardar and guardarRegistro
    ''' declare their own local cmd.
    ''' </summary>
    Dim cmd As SqlClient.SqlCommand
    Dim da As SqlClient.SqlDataAdapter

    ''' <summary>
    ''' Grid row to reselect after saving or reloading; updated whenever the grid's current row
    ''' changes.
    ''' </summary>
    Dim filaSeleccionada As Integer

    ' Indica si se está realizando un alta o no
    Dim alta As Boolean
    ' Indica si guardarRegistro no ha podido guardar el registro
    Dim errorGuardar As Boolean
    ''' <summary>
    ''' Result of the last search opened from any of the six search buttons; set to Nothing when the
    ''' search grid is toggled closed.
    ''' </summary>
    Dim dtBusquedas As DataTable

    ''' <summary>
    ''' Loads the tariff list for the company, then clicks Primero so the first tariff is shown in
    ''' the header and the grid is filtered to it.
    ''' </summary>
    Private Sub CargarTarifas()
        On Error GoTo L0
        Dim cmdTarifas As New SqlClient.SqlCommand("SELECT CODIGO, TEXTO  FROM tarifaspeajes WHERE EMPRESA=@EMPRESA ORDER BY CODIGO", Datos.db)
        cmdTarifas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa

        Dim daTarifas As New SqlClient.SqlDataAdapter(cmdTarifas)
        dtTarifas = New DataTable

        daTarifas.Fill(dtTarifas)

        ' Mostramos primera fila
        Primero.PerformClick()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Order matters: mostrarDatos must create dvDatos before CargarTarifas triggers Filtrar,
    ''' otherwise Filtrar finds dvDatos Nothing and the first tariff's filter is not applied.
    ''' </summary>
    Private Sub frmMantBarrasCentral_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        ' Mostramos toda la información en el grid
        mostrarDatos()

        ' cargamos las tarifas de peaje
        CargarTarifas()

        ' Bloqueamos los botones correspondientes
        Bloqueado(False)

        ' establecemos la primera fila como la seleccionada
        filaSeleccionada = 0
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds dtDatos and dvDatos from the database and rebinds the grid; a new view has no
    ''' RowFilter, so callers run Filtrar again afterwards.
    ''' </summary>
    Private Sub mostrarDatos()
        On Error GoTo L0
        Dim sql As String
        sql = "SELECT P.Tarifa, E.texto as Descripcion, P.FechaDesde, P.FechaHasta, P.Periodo, P.Valor " &
            "FROM PoolPagosCapacidadTarifas P left join tarifaspeajes E on P.empresa=e.empresa and P.tarifa=e.codigo " &
            "WHERE P.Empresa=@EMPRESA"

        cmd = New SqlClient.SqlCommand(sql, Datos.db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa

        da = New SqlClient.SqlDataAdapter(cmd)
        dtDatos = New DataTable

        da.Fill(dtDatos)

        dvDatos = New DataView(dtDatos)

        ' With no rows the grid is unbound instead of bound to an empty view.
        If dtDatos.Rows.Count = 0 Then
            gridDatos.DataSource = Nothing
        Else
            gridDatos.SetDataBinding(dvDatos, "", True)
            ' Para que se puedan seleccionar registros
            gridDatos.AllowRowSelect = True
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub


    Private Sub Salir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Salir.Click
        On Error GoTo L0
        Me.Close()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Switches between browse mode (False) and edit mode (True): in edit mode navigation, new,
    ''' modify, delete, print, exit and the header search buttons are disabled, Save and Cancel are
    ''' enabled, and the edit group box is shown.
    ''' </summary>
    Private Sub Bloqueado(ByVal valor As Boolean)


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

        gbEditar.Visible = valor
        ' In edit mode the header tariff is read-only, so the tariff filter cannot change while a
        ' row is being edited; the white BackColor keeps the read-only look the same as the
        ' editable one.
        txtCodTarifa.ReadOnly = valor
        txtCodTarifa.BackColor = Drawing.Color.White

        txtNomTarifa.ReadOnly = valor
        txtNomTarifa.BackColor = Drawing.Color.White

        btnTarifa1.Enabled = Not valor
        btnTarifa2.Enabled = Not valor
        btnTarifa3.Enabled = Not valor
    End Sub


    ''' <summary>
    ''' Tracks the grid's current row so later code can reselect it after a reload.
    ''' </summary>
    Private Sub gridDatos_RowColChange(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.RowColChangeEventArgs) Handles gridDatos.RowColChange
        On Error GoTo L0
        ' Guardamos la fila seleccionada en el grid
        filaSeleccionada = gridDatos.Bookmark
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Moves to the next tariff; at the end it shows a message but still rewrites the header and
    ''' refilters with the unchanged index.
    ''' </summary>
    Private Sub Siguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Siguiente.Click
        On Error GoTo L0
        If dtTarifas.Rows.Count = 0 Then Exit Sub

        If iTarifas < dtTarifas.Rows.Count - 1 Then
            iTarifas += 1
        Else
            MessageBox.Show("Ya ha llegado al último registro")
        End If

        txtCodTarifa.Text = dtTarifas.Rows(iTarifas).Item("codigo").ToString
        txtNomTarifa.Text = dtTarifas.Rows(iTarifas).Item("texto").ToString
        Filtrar()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Mirror of Siguiente_Click: steps back one tariff, stopping at index 0 with a message.
    ''' </summary>
    Private Sub Anterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Anterior.Click
        On Error GoTo L0
        If dtTarifas.Rows.Count = 0 Then Exit Sub

        If iTarifas > 0 Then
            iTarifas -= 1
        Else
            MessageBox.Show("Ya ha llegado al primer registro")
        End If

        txtCodTarifa.Text = dtTarifas.Rows(iTarifas).Item("codigo").ToString
        txtNomTarifa.Text = dtTarifas.Rows(iTarifas).Item("texto").ToString
        Filtrar()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to the first tariff; also the entry point used by CargarTarifas when the form loads.
    ''' </summary>
    Private Sub Primero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Primero.Click
        On Error GoTo L0
        If dtTarifas.Rows.Count = 0 Then Exit Sub

        iTarifas = 0
        txtCodTarifa.Text = dtTarifas.Rows(iTarifas).Item("codigo").ToString
        txtNomTarifa.Text = dtTarifas.Rows(iTarifas).Item("texto").ToString
        Filtrar()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Jumps to the last tariff, index Rows.Count - 1.
    ''' </summary>
    Private Sub Ultimo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ultimo.Click
        On Error GoTo L0
        If dtTarifas.Rows.Count = 0 Then Exit Sub

        iTarifas = dtTarifas.Rows.Count - 1
        txtCodTarifa.Text = dtTarifas.Rows(iTarifas).Item("codigo").ToString
        txtNomTarifa.Text = dtTarifas.Rows(iTarifas).Item("texto").ToString
        Filtrar()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Starts an insert: sets alta, enters edit mode and copies the header tariff into the edit
    ''' panel so the new rate belongs to the tariff being browsed.
    ''' </summary>
    Private Sub Nuevo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nuevo.Click
        On Error GoTo L0
        alta = True

        Bloqueado(True)

        ' Points the selection at the last row of dtDatos; Guardar repeats this after each insert
        ' to keep the position at the end.
        filaSeleccionada = dtDatos.Rows.Count - 1
        gridDatos.Bookmark = filaSeleccionada

        txtCodTarifa2.ReadOnly = False
        txtCodTarifa2.BackColor = Drawing.Color.White

        ' limpiamos los campos para insertar el nuevo registro
        limpiarCamposPantalla()
        txtCodTarifa2.Text = txtCodTarifa.Text
        txtNomTarifa2.Text = txtNomTarifa.Text
        ' Index 0 is the one Guardar rejects, so the user must choose a real period before saving.
        cmbPeriodos.SelectedIndex = 0
        txtValor.Text = ""

        ' Nos situamos en el primer campo del formulario
        cmbPeriodos.Focus()

        ' The grid is cleared of selection and disabled so a row click cannot change the current
        ' row while the new row is being entered.
        gridDatos.SelectedRows.Clear()
        gridDatos.Enabled = False
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Abandons the insert or edit without touching the database and returns to browse mode.
    ''' </summary>
    Private Sub Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancelar.Click
        limpiarCamposPantalla()
        Bloqueado(False)
        gridDatos.Enabled = True
    End Sub


    ''' <summary>
    ''' Validates and saves the edit panel, then reloads the grid and repositions on the saved row;
    ''' in insert mode it immediately starts another insert so several rates can be entered in a
    ''' row.
    ''' </summary>
    Private Sub Guardar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Guardar.Click
        On Error GoTo L0
        ' el periodo es obligatorio
        If cmbPeriodos.SelectedIndex <= 0 Then
            MessageBox.Show("Introduzca los campos obligatorios")
            cmbPeriodos.Focus()
            Exit Sub
        End If
        ' validamos los campos llave
        If alta Then
            ' código no repetido
            If Datos.db.State = ConnectionState.Open = False Then
                Datos.db.Open()
            End If

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = Datos.db

            ' A rate is treated as a duplicate when company, tariff, period, from date and to date
            ' all match an existing row.
            cmd.CommandText = "SELECT COUNT(Empresa) FROM PoolPagosCapacidadTarifas " &
                            "WHERE EMPRESA=@Empresa AND tarifa=@tarifa and Periodo=@Periodo " &
                            "and fechaDesde=@Desde and fechaHasta=@Hasta"

            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@tarifa", SqlDbType.Int).Value = txtCodTarifa2.Text
            cmd.Parameters.Add("@Periodo", SqlDbType.Int).Value = cmbPeriodos.SelectedIndex
            cmd.Parameters.Add("@Desde", SqlDbType.DateTime).Value = DateTime.Parse(txtDesde.Text)
            cmd.Parameters.Add("@Hasta", SqlDbType.DateTime).Value = DateTime.Parse(txtHasta.Text)

            ' ExecuteScalar returns the COUNT; any value other than 0 means the key already exists
            ' and nothing is saved.
            If cmd.ExecuteScalar() <> 0 Then
                MessageBox.Show("Codigo repetido. Introduzca otro distinto")
                txtCodTarifa2.Focus()
                txtCodTarifa2.SelectionStart = 0
                txtCodTarifa2.SelectionLength = Len(txtCodTarifa2.Text)
                Exit Sub
            End If
        End If
        ' Remembers the tariff code before saving, because the non-insert branch searches the
        ' reloaded view for it.
        Dim antTarifa As String
        antTarifa = txtCodTarifa2.Text
        ' Ejecutamos el proceso para guardar el registro
        guardarRegistro()
        ' guardarRegistro sets errorGuardar in its error handler; stopping here keeps the edit
        ' panel as typed so the user can correct it.
        If errorGuardar Then Exit Sub
        ' Actualizamos los datos
        mostrarDatos()
        Filtrar()
        ' Mostramos el registro
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        ' After an insert, Nuevo.PerformClick re-enters edit mode with blank period and value, and
        ' the selection moves to the last row of the reloaded table.
        If alta Then
            Nuevo.PerformClick()
            cmbPeriodos.Focus()
            cmbPeriodos.SelectedIndex = 0
            txtValor.Text = ""
            filaSeleccionada = dtDatos.Rows.Count - 1
        Else
            ' Nos situamos en el grid
            gridDatos.Enabled = True
            gridDatos.Focus()
            Bloqueado(False)
            Dim i As Integer
            ' The loop does not exit on a match, so the last view row with the saved tariff code
            ' wins; with a tariff filter active every row matches, giving the last row of the
            ' view.
            For i = 0 To dvDatos.Count - 1
                If dvDatos(i)("tarifa") = antTarifa Then
                    filaSeleccionada = i
                End If
            Next
            gridDatos.SelectedRows.Clear()
            gridDatos.SelectedRows.Add(filaSeleccionada)
            gridDatos.Bookmark = filaSeleccionada
            limpiarCamposPantalla()
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Clears the edit panel; any error here is ignored without a message.
    ''' </summary>
    Private Sub limpiarCamposPantalla()
        On Error GoTo L0
        txtCodTarifa2.Text = ""
        txtNomTarifa2.Text = ""
        txtValor.Text = ""
        cmbPeriodos.Text = ""
        Exit Sub
L0:
        ' no hay que mostrar errores
    End Sub

    ''' <summary>
    ''' Checks that code, period and value are filled, showing a message and selecting the code
    ''' field if not.
    ''' </summary>
    Private Sub validarCampos()
        On Error GoTo L0
        If txtCodTarifa2.Text = "" Or cmbPeriodos.Text = "" Or txtValor.Text = "" Then
            MessageBox.Show("Introduzca los campos obligatorios")
            txtCodTarifa2.Focus()
            txtCodTarifa2.SelectionStart = 0
            txtCodTarifa2.SelectionLength = Len(txtCodTarifa2.Text)
            Exit Sub
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Writes the edit panel to PoolPagosCapacidadTarifas: INSERT when alta is True, otherwise
    ''' UPDATE. Sets errorGuardar to True only when a step fails.
    ''' </summary>
    Private Sub guardarRegistro()
        On Error GoTo L0
        errorGuardar = False
        ' abrimos conexión
        If Datos.db.State = ConnectionState.Open = False Then
            Datos.db.Open()
        End If

        Dim cmd As New SqlClient.SqlCommand
        cmd.Connection = Datos.db

        If alta Then
            ' Positional INSERT: values follow the table's column order of company, from date, to
            ' date, tariff, period and value.
            cmd.CommandText = "INSERT INTO PoolPagosCapacidadTarifas VALUES " &
                                "(@Empresa, @FechaDesde,@FechaHasta,@Tarifa,@Periodo,@Valor)"

            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@FechaDesde", SqlDbType.DateTime).Value = DateTime.Parse(txtDesde.Text)
            cmd.Parameters.Add("@FechaHasta", SqlDbType.DateTime).Value = DateTime.Parse(txtHasta.Text)
            cmd.Parameters.Add("@Tarifa", SqlDbType.Int).Value = Integer.Parse(txtCodTarifa2.Text)
            cmd.Parameters.Add("@Periodo", SqlDbType.Int).Value = cmbPeriodos.SelectedIndex
            cmd.Parameters.Add("@Valor", SqlDbType.Float).Value = Double.Parse(txtValor.Text)
        Else
            ' The WHERE parameters identify the row as it was before editing, read from the grid's
            ' current row, while the SET parameters carry the new values from the edit panel, so
            ' tariff, dates and period can all be changed.
            cmd.CommandText = "UPDATE PoolPagosCapacidadTarifas " & _
                              "SET Valor=@Valor, FechaDesde=@Desde, FechaHasta=@Hasta, Tarifa=@NuevaTarifa, Periodo=@NuevoPeriodo " & _
                              "where Empresa=@Empresa and FechaDesde=@FechaDesde and FechaHasta=@FechaHasta and Tarifa=@Tarifa and Periodo=@Periodo"

            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Tarifa", SqlDbType.Int).Value = gridDatos.Columns(0).Text
            cmd.Parameters.Add("@FechaDesde", SqlDbType.DateTime).Value = DateTime.Parse(gridDatos.Columns(1).Text)
            cmd.Parameters.Add("@FechaHasta", SqlDbType.DateTime).Value = DateTime.Parse(gridDatos.Columns(2).Text)
            ' Column 4 holds the period label written by FormatText; the character at index 1 is
            ' the period digit, e.g. "P2 Llana" gives "2".
            cmd.Parameters.Add("@Periodo", SqlDbType.Int).Value = gridDatos.Columns(4).Text.Substring(1, 1)
            cmd.Parameters.Add("@Valor", SqlDbType.Float).Value = Double.Parse(txtValor.Text)
            cmd.Parameters.Add("@Desde", SqlDbType.DateTime).Value = DateTime.Parse(txtDesde.Text)
            cmd.Parameters.Add("@Hasta", SqlDbType.DateTime).Value = DateTime.Parse(txtHasta.Text)
            cmd.Parameters.Add("@NuevaTarifa", SqlDbType.Int).Value = Integer.Parse(txtCodTarifa2.Text)
            cmd.Parameters.Add("@NuevoPeriodo", SqlDbType.Int).Value = cmbPeriodos.SelectedIndex


        End If

        ' On failure the handler shows the error, sets errorGuardar and resumes after this call,
        ' so the caller still regains control.
        cmd.ExecuteNonQuery()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        errorGuardar = True
        Resume Next
    End Sub

    ''' <summary>
    ''' Starts an edit: copies the grid's current row into the edit panel, clears alta, and locks
    ''' the grid so the row that guardarRegistro's UPDATE reads its key from stays current.
    ''' </summary>
    Private Sub Modificar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Modificar.Click
        On Error GoTo L0
        If dvDatos.ToTable.Rows.Count = 0 Then Exit Sub

        txtCodTarifa2.Text = gridDatos.Columns(0).Text
        txtDesde.Text = DateTime.Parse(gridDatos.Columns(1).Text)
        txtHasta.Text = DateTime.Parse(gridDatos.Columns(2).Text)
        txtNomTarifa2.Text = gridDatos.Columns(3).Text
        ' Recovers the period number from its label, e.g. "P3 Valle" gives Substring(1, 1) = "3",
        ' so SelectedIndex becomes 3.
        cmbPeriodos.SelectedIndex = Integer.Parse(gridDatos.Columns(4).Text.Substring(1, 1))
        txtValor.Text = gridDatos.Columns(5).Text

        ' indicamos que no es un alta
        alta = False

        Bloqueado(True)
        gridDatos.Enabled = False
        ' Nos situamos en los datos
        cmbPeriodos.Focus()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Deletes the grid's current rate after confirmation, matching it by company, tariff, both
    ''' dates and period, then reloads and reselects a nearby row.
    ''' </summary>
    Private Sub Eliminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Eliminar.Click
        Dim fila As Integer
        On Error GoTo L0
        If gridDatos.RowCount = 0 Then Exit Sub

        If MessageBox.Show("¿Está seguro que desea eliminar el registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            ' guardamos la fila del registro que se está eliminando
            fila = gridDatos.Bookmark

            Dim cmdEliminar As New SqlClient.SqlCommand("DELETE FROM PoolPagosCapacidadTarifas WHERE EMPRESA=@EMPRESA AND FechaDesde=@FechaDesde and FechaHasta=@FechaHasta and Tarifa=@Tarifa and Periodo=@Periodo", Datos.db)

            cmdEliminar.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmdEliminar.Parameters.Add("@Tarifa", SqlDbType.Int).Value = gridDatos.Columns(0).Text
            cmdEliminar.Parameters.Add("@FechaDesde", SqlDbType.DateTime).Value = gridDatos.Columns(1).Text
            cmdEliminar.Parameters.Add("@FechaHasta", SqlDbType.DateTime).Value = gridDatos.Columns(2).Text
            cmdEliminar.Parameters.Add("@Periodo", SqlDbType.Int).Value = gridDatos.Columns(4).Text.Substring(1, 1)

            cmdEliminar.ExecuteNonQuery()

            ' After this reload the view has no filter until Filtrar runs at the end.
            mostrarDatos()

            ' Deleting the last row leaves the bookmark past the end, so it steps back one: with 3
            ' rows and fila = 2, 2 rows remain and fila becomes 1. If the table is now empty fila
            ' becomes -1 and nothing is reselected.
            If fila >= dtDatos.Rows.Count Then
                fila -= 1
            End If
            If fila < 0 Then Exit Sub

            gridDatos.SelectedRows.Clear()
            gridDatos.SelectedRows.Add(fila)
            gridDatos.Bookmark = fila
            Filtrar()
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Shared handler for the three header search buttons: opens the search grid listing the
    ''' company's tariffs, or closes it when the same button is clicked while it is open.
    ''' </summary>
    Private Sub btnTarifa_Click(sender As Object, e As EventArgs) Handles btnTarifa3.Click, btnTarifa2.Click, btnTarifa1.Click
        Dim NumBoton As Integer
        Dim ClickMismoBoton As Boolean
        On Error GoTo L0
        If sender.Name = "btnTarifa1" Then
            NumBoton = 0
        ElseIf sender.Name = "btnTarifa2" Then
            NumBoton = 1
        ElseIf sender.Name = "btnTarifa3" Then
            NumBoton = 2
        End If

        Dim mstrSQL As String
        mstrSQL = ""
        Dim cmdBusquedas As New SqlClient.SqlCommand
        Dim daBusquedas As New SqlClient.SqlDataAdapter
        cmdBusquedas.Connection = Datos.db

        'Visualizamos el grid de busquedas, debajo del boton
        If gridBusquedas.Visible = True Then
            If NumBoton = 0 Then
                ' The grid's position records which button opened it: X 109, 110 or 111 for
                ' buttons 1, 2 or 3, and Y 133 for the header row. Matching the position means the
                ' same button was clicked again.
                If gridBusquedas.Location = New Point(109, 133) Then 'Si se ha clickado por el mismo boton se limpia la rejilla
                    ClickMismoBoton = True
                End If
            ElseIf NumBoton = 1 Then
                If gridBusquedas.Location = New Point(110, 133) Then 'Si se ha clickado por el mismo boton se limpia la rejilla
                    ClickMismoBoton = True
                End If
            ElseIf NumBoton = 2 Then
                If gridBusquedas.Location = New Point(111, 133) Then 'Si se ha clickado por el mismo boton se limpia la rejilla
                    ClickMismoBoton = True
                End If
            End If

            If ClickMismoBoton = True Then
                dtBusquedas = Nothing
                gridBusquedas.Visible = False
                Exit Sub
            End If
        End If


        'Orden de los botones de búsqueda
        If NumBoton = 0 Then
            mstrSQL = "select distinct codigo, texto from tarifaspeajes where empresa=@empresa order by codigo"
        ElseIf NumBoton = 1 Then
            ' Button 2 searches by name, using the header name field as a contains filter when it
            ' has text; buttons 1 and 3 list every tariff, ordered by code or by text.
            If txtNomTarifa.Text.Trim = "" Then
                mstrSQL = "select distinct codigo, texto from tarifaspeajes where empresa=@empresa order by texto"
            Else
                mstrSQL = "select distinct codigo, texto from tarifaspeajes where empresa=@empresa and texto like '%' + @texto + '%' order by texto"
                cmdBusquedas.Parameters.Add("@texto", SqlDbType.NVarChar).Value = txtNomTarifa.Text
            End If
        ElseIf NumBoton = 2 Then
            mstrSQL = "select distinct codigo, texto from tarifaspeajes where empresa=@empresa order by texto"
        End If

        cmdBusquedas.CommandText = mstrSQL

        cmdBusquedas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa

        daBusquedas.SelectCommand = cmdBusquedas

        dtBusquedas = Nothing
        dtBusquedas = New DataTable
        daBusquedas.Fill(dtBusquedas)

        gridBusquedas.Columns(0).DataField = "codigo"
        gridBusquedas.Columns(1).DataField = "texto"
        gridBusquedas.SetDataBinding(dtBusquedas, "", True)

        ' Para que se puedan seleccionar registros
        gridBusquedas.AllowRowSelect = True

        gridBusquedas.Refresh()

        'Posición del grid de busqueda 
        If NumBoton = 0 Then 'Botón1
            gridBusquedas.Location = New Point(109, 133)
        ElseIf NumBoton = 1 Then
            gridBusquedas.Location = New Point(110, 133)
        ElseIf NumBoton = 2 Then
            gridBusquedas.Location = New Point(111, 133)
        End If

        gridBusquedas.Visible = True
        gridBusquedas.BringToFront()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Same search logic for the three buttons of the edit panel, but it filters by txtNomTarifa2
    ''' and places the grid at Y 368, which routes the double-clicked choice into the edit fields.
    ''' </summary>
    Private Sub btnBuscarTarifa4_Click(sender As Object, e As EventArgs) Handles btnBuscarTarifa4.Click, btnBuscarTarifa5.Click, btnBuscarTarifa6.Click
        Dim NumBoton As Integer
        Dim ClickMismoBoton As Boolean
        On Error GoTo L0
        If sender.Name = "btnBuscarTarifa4" Then
            NumBoton = 0
        ElseIf sender.Name = "btnBuscarTarifa5" Then
            NumBoton = 1
        ElseIf sender.Name = "btnBuscarTarifa6" Then
            NumBoton = 2
        End If

        Dim mstrSQL As String
        mstrSQL = ""
        Dim cmdBusquedas As New SqlClient.SqlCommand
        Dim daBusquedas As New SqlClient.SqlDataAdapter
        cmdBusquedas.Connection = Datos.db

        'Visualizamos el grid de busquedas, debajo del boton
        If gridBusquedas.Visible = True Then
            If NumBoton = 0 Then
                If gridBusquedas.Location = New Point(109, 368) Then 'Si se ha clickado por el mismo boton se limpia la rejilla
                    ClickMismoBoton = True
                End If
            ElseIf NumBoton = 1 Then
                If gridBusquedas.Location = New Point(110, 368) Then 'Si se ha clickado por el mismo boton se limpia la rejilla
                    ClickMismoBoton = True
                End If
            ElseIf NumBoton = 2 Then
                If gridBusquedas.Location = New Point(111, 368) Then 'Si se ha clickado por el mismo boton se limpia la rejilla
                    ClickMismoBoton = True
                End If
            End If

            If ClickMismoBoton = True Then
                dtBusquedas = Nothing
                gridBusquedas.Visible = False
                Exit Sub
            End If
        End If

        'Orden de los botones de búsqueda

        If NumBoton = 0 Then
            mstrSQL = "select distinct codigo, texto from tarifaspeajes where empresa=@empresa order by codigo"
        ElseIf NumBoton = 1 Then
            If txtNomTarifa2.Text.Trim = "" Then
                mstrSQL = "select distinct codigo, texto from tarifaspeajes where empresa=@empresa order by texto"
            Else
                mstrSQL = "select distinct codigo, texto from tarifaspeajes where empresa=@empresa and texto like '%' + @texto + '%' order by texto"
                cmdBusquedas.Parameters.Add("@texto", SqlDbType.NVarChar).Value = txtNomTarifa2.Text
            End If
        ElseIf NumBoton = 2 Then
            mstrSQL = "select distinct codigo, texto from tarifaspeajes where empresa=@empresa order by texto"
        End If

        cmdBusquedas.CommandText = mstrSQL

        cmdBusquedas.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa

        daBusquedas.SelectCommand = cmdBusquedas

        dtBusquedas = Nothing
        dtBusquedas = New DataTable
        daBusquedas.Fill(dtBusquedas)

        gridBusquedas.Columns(0).DataField = "codigo"
        gridBusquedas.Columns(1).DataField = "texto"
        gridBusquedas.SetDataBinding(dtBusquedas, "", True)

        ' Para que se puedan seleccionar registros
        gridBusquedas.AllowRowSelect = True

        gridBusquedas.Refresh()

        'Posición del grid de busqueda 
        If NumBoton = 0 Then 'Botón4
            gridBusquedas.Location = New Point(109, 368)
        ElseIf NumBoton = 1 Then
            gridBusquedas.Location = New Point(110, 368)
        ElseIf NumBoton = 2 Then
            gridBusquedas.Location = New Point(111, 368)
        End If


        gridBusquedas.Visible = True
        gridBusquedas.BringToFront()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Enter moves to the name field; otherwise only the digits 0 to 9 (codes 48 to 57) and
    ''' Backspace are accepted, so Integer.Parse in the Leave handler gets numeric text from typing.
    ''' </summary>
    Private Sub txtCodTarifa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodTarifa.KeyPress
        On Error GoTo L0
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            txtNomTarifa.Focus()
        ElseIf Asc(e.KeyChar) <> Keys.Back Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Requires a header tariff code, looks up its name for the company, and clears both fields
    ''' when the code does not exist; then refilters the grid.
    ''' </summary>
    Private Sub txtCodTarifa_Leave(sender As Object, e As EventArgs) Handles txtCodTarifa.Leave
        On Error GoTo L0
        Dim mstrSQL As String
        If txtCodTarifa.Text.Trim = "" Then
            MessageBox.Show("La tarifa es obligatoria", "Welnerio")
            txtCodTarifa.Focus()
        Else
            mstrSQL = "select texto from tarifaspeajes where empresa=@empresa and codigo=@codigo"
            Dim cmdLeave As New SqlClient.SqlCommand(mstrSQL, Datos.db)

            cmdLeave.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmdLeave.Parameters.Add("@codigo", SqlDbType.Int).Value = Integer.Parse(txtCodTarifa.Text)

            ' Convert.ToString turns a missing row (Nothing) into an empty string, so "not found"
            ' and an empty name take the same branch.
            Dim resultado As String = Convert.ToString(cmdLeave.ExecuteScalar)

            If resultado <> "" Then
                txtNomTarifa.Text = resultado
            Else
                txtCodTarifa.Text = ""
                txtNomTarifa.Text = ""
            End If
        End If
        Filtrar()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Limits the grid to the header tariff with a RowFilter such as "tarifa=5", and moves iTarifas
    ''' to that tariff's position so navigation continues from it. An empty code clears the filter
    ''' and shows every rate.
    ''' </summary>
    Private Sub Filtrar()
        On Error GoTo L0
        ' dvDatos is Nothing until mostrarDatos has run once.
        If dvDatos Is Nothing Then Exit Sub

        Dim filtro As String = ""
        If txtCodTarifa.Text <> "" Then
            For i = 0 To dtTarifas.Rows.Count - 1
                If Integer.Parse(txtCodTarifa.Text) = dtTarifas.Rows(i).Item("codigo") Then
                    iTarifas = i
                    Exit For
                End If
            Next
            filtro = "tarifa=" & txtCodTarifa.Text & ""
        End If

        'Filtramos porque si no se busca por clickado en la lupa.
        'Si se busca y se hace clik en la tabla de datos no necesita filtrar de nuevo 

        dvDatos.RowFilter = filtro
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Same digit-only input rule as the header code field, with Enter moving on to the period
    ''' combo.
    ''' </summary>
    Private Sub txtCodTarifa2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodTarifa2.KeyPress
        On Error GoTo L0
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            cmbPeriodos.Focus()
        ElseIf Asc(e.KeyChar) <> Keys.Back Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Fills the edit panel's tariff name from its code; an unknown code clears both fields, and an
    ''' empty code just clears the name.
    ''' </summary>
    Private Sub txtCodTarifa2_Leave(sender As Object, e As EventArgs) Handles txtCodTarifa2.Leave
        On Error GoTo L0
        Dim mstrSQL As String
        If txtCodTarifa2.Text.Trim = "" Then
            txtNomTarifa2.Text = ""
            Exit Sub
        End If
        mstrSQL = "select texto from tarifaspeajes where empresa=@empresa and codigo=@codigo"
        Dim cmdLeave As New SqlClient.SqlCommand(mstrSQL, Datos.db)

        cmdLeave.Parameters.Add("@empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
        cmdLeave.Parameters.Add("@codigo", SqlDbType.Int).Value = Integer.Parse(txtCodTarifa2.Text)

        Dim resultado As String = Convert.ToString(cmdLeave.ExecuteScalar)

        If resultado <> "" Then
            txtNomTarifa2.Text = resultado
        Else
            txtCodTarifa2.Text = ""
            txtNomTarifa2.Text = ""
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Enter in the period combo moves focus to the value field.
    ''' </summary>
    Private Sub cmbPeriodos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbPeriodos.KeyPress
        On Error GoTo L0
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            txtValor.Focus()
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Value entry: Enter moves focus to the Save button; a period or comma key inserts a comma as
    ''' decimal separator at the caret, and only one comma is allowed; otherwise only digits and
    ''' Backspace pass.
    ''' </summary>
    Private Sub txtValor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtValor.KeyPress
        On Error GoTo L1
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            ToolBar.Focus()
            ToolBar.Items.Item("Guardar").Select()
        ElseIf (Asc(e.KeyChar) = 46) Or (Asc(e.KeyChar) = 44) Then
            e.Handled = True
            If Len(CType(sender, TextBox).Text) = 0 Then
                ' On an empty field a separator key becomes "0," with the caret after the comma,
                ' e.g. typing "." then "5" gives "0,5".
                CType(sender, TextBox).Text += "0,"
                CType(sender, TextBox).SelectionStart = 2
            Else
                If InStr(txtValor.Text, ",") = 0 Then
                    ' Comprobamos la posición de la coma (miles de millones)
                    If InStr(txtValor.Text, ",") = 0 Then
                        Dim ubicacion = txtValor.SelectionStart
                        If ubicacion = txtValor.Text.Length Then
                            txtValor.Text += ","
                            txtValor.SelectionStart = Len(txtValor.Text)
                        Else
                            ' With the caret inside the number the comma is inserted there: "1234"
                            ' with the caret at 2 becomes "12,34" and the caret moves to 3.
                            txtValor.Text = txtValor.Text.Insert(ubicacion, ",")
                            txtValor.SelectionStart = ubicacion + 1
                        End If
                    End If
                Else
                    e.Handled = True
                End If
            End If
        ElseIf (Asc(e.KeyChar) <> Keys.Back) Then
            If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If
        Exit Sub
L1:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies the chosen tariff into the fields of whichever area opened the search grid, using its
    ''' Y position: 133 targets the header and refilters, any other value targets the edit panel;
    ''' then hides the grid.
    ''' </summary>
    Private Sub gridBusquedas_DoubleClick(sender As Object, e As EventArgs) Handles gridBusquedas.DoubleClick
        On Error GoTo L0
        'Si el array está acabado. no hay fila sobre la que hacer doubleclick
        If dtBusquedas.Rows.Count = 0 Then
            gridBusquedas.Visible = False
            Exit Sub
        End If

        If gridBusquedas.Location.Y = 133 Then
            txtCodTarifa.Text = gridBusquedas.Columns(0).Text
            txtNomTarifa.Text = gridBusquedas.Columns(1).Text
            Filtrar()
        Else
            txtCodTarifa2.Text = gridBusquedas.Columns(0).Text
            txtNomTarifa2.Text = gridBusquedas.Columns(1).Text
        End If
        'Cerramos la rejilla
        gridBusquedas.Visible = False
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Display-only formatting of grid cells: the period number in column 4 becomes its label, and
    ''' the value in column 5 gets thousands grouping and two decimals, e.g. 1234.5 shows as
    ''' 1,234.50 with the current culture's separators. The underlying data is not changed, but
    ''' Modificar and Eliminar parse these labels back.
    ''' </summary>
    Private Sub gridDatos_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText
        On Error GoTo L0
        If e.ColIndex = 4 Then
            Select Case e.Value
                Case 1
                    e.Value = "P1 Punta"
                Case 2
                    e.Value = "P2 Llana"
                Case 3
                    e.Value = "P3 Valle"
                Case 4
                    e.Value = "P4"
                Case 5
                    e.Value = "P5"
                Case 6
                    e.Value = "P6"
            End Select
        ElseIf e.ColIndex = 5 Then
            If e.Value <> "" Then
                e.Value = Format(CType(e.Value, Double), "###,##0.00")
            End If
        End If
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Enter in the from-date field moves focus to the to-date field and selects its text.
    ''' </summary>
    Private Sub txtDesdeCoefi_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDesde.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtHasta.Focus()
                txtHasta.SelectionStart = 0
                txtHasta.SelectionLength = txtHasta.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Enter in the to-date field returns focus to the from-date field with its text selected.
    ''' </summary>
    Private Sub txtHastaCoefi_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHasta.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtDesde.Focus()
                txtDesde.SelectionStart = 0
                txtDesde.SelectionLength = txtDesde.Text.Length
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Accepts any text IsDate recognises, rewrites it as dd/MM/yyyy and syncs the date picker;
    ''' invalid text shows a message and keeps focus here. Filtrar only uses the tariff code, so the
    ''' date does not change the grid filter.
    ''' </summary>
    Private Sub txtDesde_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDesde.LostFocus
        Try
            If txtDesde.Text = "" Then
                Exit Sub
            End If
            If IsDate(txtDesde.Text) = False Then
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtDesde.Focus()
            Else
                Dim fecha As Date = DateTime.Parse(txtDesde.Text)
                txtDesde.Text = Format(fecha, "dd/MM/yyyy")
                dtpDesde.Value = fecha
                Filtrar()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Same validation and normalisation for the to-date field and its picker.
    ''' </summary>
    Private Sub txtHasta_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHasta.LostFocus
        Try
            If txtHasta.Text = "" Then
                Exit Sub
            End If
            If IsDate(txtHasta.Text) = False Then
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtHasta.Focus()
            Else
                Dim fecha As Date = DateTime.Parse(txtHasta.Text)
                txtHasta.Text = Format(fecha, "dd/MM/yyyy")
                dtpHasta.Value = fecha
                Filtrar()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Choosing a date in the picker writes it back into the text field as dd/MM/yyyy, the value
    ''' guardarRegistro later parses.
    ''' </summary>
    Private Sub dtpDesdeCoefi_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDesde.CloseUp
        Try
            txtDesde.Text = Format(dtpDesde.Value, "dd/MM/yyyy")
            Filtrar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Picker counterpart for the to-date field.
    ''' </summary>
    Private Sub dtpHastaCoefi_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpHasta.CloseUp
        Try
            txtHasta.Text = Format(dtpHasta.Value, "dd/MM/yyyy")
            Filtrar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
