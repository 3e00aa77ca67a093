' Maintains the IEActividades rows of the current company through a grid-backed form. mostrarDatos
' loads the rows into dtDatos and binds the grid, and the navigation buttons move filaSeleccionada
' and the grid bookmark together. Nuevo, Modificar and Eliminar start an insert, an edit or a
' delete. Bloqueado switches between browsing (False) and editing (True), and alta, set by Nuevo
' or Modificar, decides whether Guardar_Click, through guardarRegistro, runs an INSERT or an
' UPDATE before reloading and reselecting a row. Key handlers cap field lengths and pass focus
' along the fields on Enter.
Imports System.Data.SqlClient

Public Class frmMantActividades
    Dim cmd As SqlCommand
    Dim da As SqlDataAdapter
    ''' <summary>
    ''' Zero-based index of the current row in dtDatos, which the handlers also apply to the grid's
    ''' SelectedRows and Bookmark.
    ''' </summary>
    Dim filaSeleccionada As Integer


    ''' <summary>
    ''' Replaced by a new table on every mostrarDatos call, so an index taken before a reload may
    ''' name a different row afterwards.
    ''' </summary>
    Dim dtDatos As DataTable


    ''' <summary>
    ''' True while a new record is typed (set by Nuevo_Click), False while an existing one is edited
    ''' (set by Modificar_Click).
    ''' </summary>
    Dim alta As Boolean


    ''' <summary>
    ''' Set by guardarRegistro: False when the insert or update did not complete.
    ''' </summary>
    Dim guardado As Boolean


    Private Sub frmMantActividades_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any error shows its message, and Resume Next carries on with the following statement, so
        ' a failed load still leaves the form in browse mode.
        On Error GoTo L0
        mostrarDatos()

        Bloqueado(False)

        filaSeleccionada = 0
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub


    ''' <summary>
    ''' Reloads the company's activities into a fresh dtDatos. With no rows the grid is unbound and
    ''' the method returns before binding.
    ''' </summary>
    Private Sub mostrarDatos()
        On Error GoTo L0
        Dim strSQL As String = "SELECT Codigo, Descripcion, Abreviada,Porcentaje,Anexo " & _
                               "FROM IEActividades " & _
                               "WHERE Empresa=@EMPRESA"

        cmd = New SqlCommand(strSQL, db)

        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

        da = New SqlDataAdapter(cmd)

        dtDatos = New DataTable

        ' SqlDataAdapter.Fill opens a closed connection itself and closes it again afterwards.
        da.Fill(dtDatos)

        '' QUITAR PROBLEMA BARRA DE PROGRESO
        If dtDatos.Rows.Count = 0 Then
            gridDatos.DataSource = Nothing
            Exit Sub
        End If

        ' From here on, grid rows are addressed by the same index as dtDatos rows.
        gridDatos.SetDataBinding(dtDatos, "", True)
        gridDatos.AllowRowSelect = True


        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' True enters edit mode: the navigation, record, print and exit buttons are disabled, Guardar
    ''' and Cancelar are enabled, the edit panel is shown, and the code, name and abbreviation boxes
    ''' are enabled. False reverses each of these settings. txtPerc and cbAnexo are not changed
    ''' here.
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

        pnlEdicion.Visible = valor

        txtCodigo.Enabled = valor

        txtNombre.Enabled = valor
        txtAbr.Enabled = valor

    End Sub

    ''' <summary>
    ''' Clears the four text boxes but not cbAnexo, so a new record starts with the last annex text.
    ''' Errors silently end the method.
    ''' </summary>
    Private Sub limpiarCamposPantalla()
        On Error GoTo L0
        txtCodigo.Text = ""

        txtNombre.Text = ""
        txtAbr.Text = ""
        txtPerc.Text = ""
        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' Moves one row down. At index Count - 1 a message is shown instead; for example, with 5 rows
    ''' and filaSeleccionada at 4, nothing moves.
    ''' </summary>
    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click
        On Error GoTo L0
        '' QUITAR PROBLEMA BARRA DE PROGRESO
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If

        '' Situarnos en el registro siguiente
        If filaSeleccionada = dtDatos.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        filaSeleccionada += 1

        ' Clearing first leaves a single selected row, and Bookmark moves the grid's current row
        ' to the same index.
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Mirror of Siguiente_Click: it stops at index 0.
    ''' </summary>
    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click
        On Error GoTo L0
        '' QUITAR PROBLEMA BARRA DE PROGRESO
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If

        '' Situarnos en el registro anterior
        If filaSeleccionada = 0 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        End If
        filaSeleccionada -= 1

        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        On Error GoTo L0

        '' QUITAR PROBLEMA BARRA DE PROGRESO
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If


        '' Situarnos en el primer registro
        filaSeleccionada = 0

        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' On an empty table Count - 1 would be -1, which is why the row count is checked first.
    ''' </summary>
    Private Sub Ultimo_Click(sender As Object, e As EventArgs) Handles Ultimo.Click
        On Error GoTo L0
        '' QUITAR PROBLEMA BARRA DE PROGRESO
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If


        '' Situarnos en el último registro
        filaSeleccionada = dtDatos.Rows.Count - 1

        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Starts an insert. It sets alta, enters edit mode, proposes the next code and disables the
    ''' grid so the current row cannot change while typing.
    ''' </summary>
    Private Sub Nuevo_Click(sender As Object, e As EventArgs) Handles Nuevo.Click
        On Error GoTo L0
        alta = True
        Bloqueado(True)
        ''Obtengo el ultimo elemento para que esté seleccionado y no se produzca un error.
        filaSeleccionada = dtDatos.Rows.Count - 1

        '' Dar de alta un registro
        gridDatos.Bookmark = filaSeleccionada '' Es absolutamente necesario.
        txtCodigo.ReadOnly = False
        txtCodigo.BackColor = Color.White
        limpiarCamposPantalla()


        ' The proposed code is one more than the largest loaded Codigo. For example, codes 1, 2
        ' and 7 give 8, and an empty table gives 1. Gaps are not reused.
        If dtDatos.Rows.Count = 0 Then
            txtCodigo.Text = 1
        Else
            txtCodigo.Text = dtDatos.Compute("MAX(Codigo)", "") + 1
        End If
        txtNombre.Focus()
        gridDatos.SelectedRows.Clear()
        ' Cancelar_Click is the handler that turns the grid back on.
        gridDatos.Enabled = False

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Starts an edit of the grid's current row. Its five columns are copied in the SELECT's order:
    ''' Codigo, Descripcion, Abreviada, Porcentaje, Anexo.
    ''' </summary>
    Private Sub Modificar_Click(sender As Object, e As EventArgs) Handles Modificar.Click
        On Error GoTo L0

        '' QUITAR PROBLEMA BARRA DE PROGRESO
        If dtDatos.Rows.Count = 0 Then
            Exit Sub
        End If

        pnlEdicion.Visible = True

        txtCodigo.Text = gridDatos.Columns(0).Text
        txtNombre.Text = gridDatos.Columns(1).Text
        txtAbr.Text = gridDatos.Columns(2).Text

        txtPerc.Text = gridDatos.Columns(3).Text
        cbAnexo.Text = gridDatos.Columns(4).Text

        alta = False

        Bloqueado(True)

        ' The code is the key of the UPDATE, so it is read-only during an edit; Nuevo_Click makes
        ' it writable again.
        txtCodigo.ReadOnly = True
        txtCodigo.BackColor = Color.White
        txtNombre.Focus()

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Deletes the current grid row after a Yes answer, reloads, and then reselects the row that
    ''' took its place, or the new last row.
    ''' </summary>
    Private Sub Eliminar_Click(sender As Object, e As EventArgs) Handles Eliminar.Click
        Dim respuestado As DialogResult
        Dim posicion As Integer
        Dim delete As SqlCommand
        ' Here the error handler ends the method instead of resuming.
        On Error GoTo L0

        '' QUITAR PROBLEMA BARRA DE PROGRESO
        If gridDatos.RowCount = 0 Then
            Exit Sub
        End If
        respuestado = MessageBox.Show("¿Está seguro que desea eliminar el registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo)
        If respuestado <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        ' Bookmark holds the current row index before the reload.
        posicion = gridDatos.Bookmark

        delete = New SqlCommand("DELETE FROM IEActividades WHERE EMPRESA=@EMPRESA  AND CODIGO=@CODIGO", db)
        delete.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        delete.Parameters.Add("@CODIGO", SqlDbType.Int).Value = Integer.Parse(gridDatos.Columns(0).Text)
        delete.ExecuteNonQuery()

        mostrarDatos()

        ' Worked example: deleting row 4 of 5 leaves 4 rows, so posicion 4 becomes 3. Deleting the
        ' only row gives -1, and the method stops with filaSeleccionada at 0 and nothing selected.
        If posicion >= dtDatos.Rows.Count Then
            posicion = posicion - 1
        End If
        If posicion < 0 Then
            filaSeleccionada = 0
            Exit Sub
        End If
        filaSeleccionada = posicion

        gridDatos.SelectedRows.Clear()

        gridDatos.SelectedRows.Add(posicion)
        gridDatos.Bookmark = posicion

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        On Error GoTo L0
        Dim cuenta As String

        ' Only an insert checks for a duplicate code; an update keeps the read-only code it
        ' started with.
        If alta = True Then
            ' ExecuteScalar needs an open connection, unlike the adapter fill.
            If db.State <> ConnectionState.Open Then
                db.Open()
            End If

            Dim existe = New SqlCommand()
            existe.Connection = Datos.db
            existe.CommandText = "SELECT COUNT(Empresa) FROM IEActividades WHERE EMPRESA=@Empresa AND CODIGO=@Codigo"

            existe.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            existe.Parameters.Add("@Codigo", SqlDbType.Int).Value = txtCodigo.Text

            ' A non-zero count means the company already has this code. The code box is focused
            ' and fully selected so typing replaces it, and edit mode stays on.
            If existe.ExecuteScalar <> 0 Then
                MessageBox.Show("Codigo repetido. Introduzca otro distinto")

                txtCodigo.Focus()
                txtCodigo.SelectionStart = 0
                txtCodigo.SelectionLength = Len(txtCodigo.Text)
                Exit Sub
            End If
        End If

        cuenta = txtCodigo.Text ''cogemos este valor para que se situe en el siguiente registro

        ' guardarRegistro reports failure only through the guardado field, because its own handler
        ' shows the error and carries on.
        guardarRegistro()
        If Not guardado Then
            Exit Sub
        End If
        ' Reloading makes the saved row appear; the selection is first put back at the previous
        ' index.
        mostrarDatos()
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        ' After an insert the form stays in entry mode. Nuevo_Click clears the editors, proposes
        ' the next code from the reloaded table and selects the last row, ready for another
        ' record.
        If alta = True Then
            Nuevo_Click(sender, e) ' Damos de alta nuevo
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

            ' After an update, the edited row is found in the reloaded table by its code so that
            ' the selection follows it. If nothing matches, filaSeleccionada keeps its earlier
            ' value.
            For i = 0 To dtDatos.Rows.Count - 1
                If dtDatos.Rows(i)("CODIGO") = cuenta Then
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
    ''' Leaves edit mode without saving; alta keeps its value until Nuevo or Modificar sets it
    ''' again.
    ''' </summary>
    Private Sub Cancelar_Click(sender As Object, e As EventArgs) Handles Cancelar.Click

        limpiarCamposPantalla()

        Bloqueado(False)
        gridDatos.Enabled = True

    End Sub

    ''' <summary>
    ''' Writes the editor values with an INSERT when alta is True, or with an UPDATE keyed on
    ''' company and code otherwise. guardado starts True, and only the error handler sets it False.
    ''' </summary>
    Private Sub guardarRegistro()
        On Error GoTo L0
        guardado = True

        If db.State <> ConnectionState.Open Then
            db.Open()
        End If

        Dim cmd = New SqlCommand()
        cmd.Connection = Datos.db

        If alta = True Then
            ' The INSERT names no columns, so the values must follow the table's own column order:
            ' Empresa, Codigo, Descripcion, Abreviada, Porcentaje, Anexo.
            cmd.CommandText = "INSERT INTO IEActividades VALUES (@Empresa,@Codigo,@Descripcion,@Abreviada,@Porcentaje,@Anexo)"
        Else
            cmd.CommandText = "UPDATE IEActividades SET Descripcion=@Descripcion, Abreviada=@Abreviada, " & _
                              "Porcentaje=@Porcentaje,Anexo=@Anexo " & _
                              "where Empresa=@Empresa and Codigo=@Codigo "
        End If

        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = Integer.Parse(txtCodigo.Text)

        cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = txtNombre.Text


        ' Abbreviations longer than 6 characters are cut to their first 6; for example, ABCDEFGH
        ' is saved as ABCDEF. The editor itself accepts up to 10.
        If Not txtAbr.Text = "" AndAlso txtAbr.Text.Length > 6 Then
            cmd.Parameters.Add("@Abreviada", SqlDbType.NVarChar).Value = txtAbr.Text.Substring(0, 6)
        Else
            cmd.Parameters.Add("@Abreviada", SqlDbType.NVarChar).Value = txtAbr.Text
        End If

        ' Double.Parse uses the current culture, so the typed decimal separator must match it. An
        ' empty box fails to parse and leaves guardado False.
        cmd.Parameters.Add("@Porcentaje", SqlDbType.Float).Value = Double.Parse(txtPerc.Text)
        cmd.Parameters.Add("@Anexo", SqlDbType.NVarChar).Value = cbAnexo.Text

        cmd.ExecuteNonQuery()

        Exit Sub
L0:
        guardado = False
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Close()
    End Sub

    ''' <summary>
    ''' Display formatting for grid cells. Any value that is zero or not numeric is shown blank. In
    ''' the Porcentaje column (index 3), values are rounded to two decimals, half away from zero,
    ''' and shown with the N format. Results below 0.01 are shown as 0.01: 0.004 rounds to 0 and
    ''' shows 0.01, while 2.345 shows 2.35.
    ''' </summary>
    Private Sub gridDatos_FormatText(sender As Object, e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles gridDatos.FormatText
        Dim valor As Double = 0
        If IsNumeric(e.Value) Then
            valor = Double.Parse(e.Value)
        End If
        If valor = 0 Then
            e.Value = ""
            Exit Sub
        End If

        valor = CType(Decimal.Round(valor, 2, MidpointRounding.AwayFromZero), Double)
        ''COLUMNA Porcentaje. 
        If e.ColIndex = 3 Then
            If valor < 0.01 Then
                valor = 0.01
            End If
            e.Value = valor.ToString("N")
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Enter moves focus to cbAnexo. Comma and point return before any check, so neither
    ''' compruebaNumero nor the 6-character limit applies to them. Other keys are refused when
    ''' compruebaNumero returns 0 for their code or when the box already holds 6 characters.
    ''' </summary>
    Private Sub txtPerc_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPerc.KeyPress
        Try
            '' Códigos Ascii
            ''08 retroceso
            ''13 Enter
            ''48 al 57 numero
            ''44 coma
            ''46 punto
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                cbAnexo.Focus()
                Exit Sub
            End If

            If e.KeyChar = "," Or e.KeyChar = "." Then
                Exit Sub
            End If

            '' compruebo que SOLO puedo teclar numeros mas los controles

            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
            If txtPerc.Text.Length >= 6 Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    ''' <summary>
    ''' Enter moves focus to txtAbr. Printable keys are refused once 50 characters are present,
    ''' while control keys such as Backspace still pass.
    ''' </summary>
    Private Sub txtNombre_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNombre.KeyPress
        Try
            '' Códigos Ascii
            ''08 retroceso
            ''13 Enter
            ''48 al 57 numero
            ''44 coma
            ''46 punto
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtAbr.Focus()
                Exit Sub
            End If
            If txtNombre.Text.Length >= 50 AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus to txtPerc. Printable input stops at 10 characters, although
    ''' guardarRegistro saves only the first 6.
    ''' </summary>
    Private Sub txtAbr_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAbr.KeyPress
        Try
            '' Códigos Ascii
            ''08 retroceso
            ''13 Enter
            ''48 al 57 numero
            ''44 coma
            ''46 punto
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtPerc.Focus()
                Exit Sub
            End If


            If txtAbr.Text.Length >= 10 AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus to txtNombre. Keys are filtered through compruebaNumero, and printable
    ''' ones stop at 6 characters.
    ''' </summary>
    Private Sub txtCodigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigo.KeyPress
        Try
            '' Códigos Ascii
            ''08 retroceso
            ''13 Enter
            ''48 al 57 numero
            ''44 coma
            ''46 punto
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtNombre.Focus()
                Exit Sub
            End If

            '' compruebo que SOLO puedo teclar numeros mas los controles

            If compruebaNumero(Asc(e.KeyChar)) = 0 Then
                e.Handled = True
            End If
            If txtCodigo.Text.Length >= 6 AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtPerc_TextChanged(sender As Object, e As EventArgs) Handles txtPerc.TextChanged

    End Sub

    ''' <summary>
    ''' Enter ends the chain of fields, code, name, abbreviation, percentage and annex, by focusing
    ''' the toolbar and selecting Guardar, without saving.
    ''' </summary>
    Private Sub cbAnexo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbAnexo.KeyPress
        Try
            '' Códigos Ascii
            ''08 retroceso
            ''13 Enter
            ''48 al 57 numero
            ''44 coma
            ''46 punto
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                ToolBar.Focus()
                Guardar.Select()
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
