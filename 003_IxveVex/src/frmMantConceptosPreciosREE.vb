' Maintains the per-company list of price concepts in PoolConceptosPreciosREE, with a grid that
' lists them along with their family name and an edit panel for adding, changing or deleting one.
' On load, mostrarDatos fills dtUsuarios, which backs the grid, and CargarFamilias fills the
' family combo. The navigation buttons and the grid's RowColChange event keep filaSeleccionada in
' step with the grid bookmark. Nuevo and Modificar set alta and lock the toolbar through
' Bloqueado. Guardar then validates, calls guardarRegistro to INSERT or UPDATE according to alta,
' and reloads and reselects only if registroGuardado came back true. Every query is filtered by
' CodigoEmpresa and runs on the shared connection db.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid

Public Class frmMantConceptosPreciosREE

    ''' <summary>
    ''' Rows shown in the grid; their row indexes are used directly as grid bookmarks by navigation,
    ''' save and delete.
    ''' </summary>
    Dim dtUsuarios As DataTable
    Dim cmd As SqlClient.SqlCommand
    Dim da As SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Index into dtUsuarios of the current row; the navigation buttons keep it within 0 to
    ''' Rows.Count - 1.
    ''' </summary>
    Dim filaSeleccionada As Integer
    ''' <summary>
    ''' True after Nuevo_Click and False after Modificar_Click; it decides between INSERT and UPDATE
    ''' and whether the duplicate-code check runs.
    ''' </summary>
    Dim alta As Boolean
    ''' <summary>
    ''' Written by guardarRegistro so Guardar_Click can tell whether the database write succeeded.
    ''' </summary>
    Dim registroGuardado As Boolean

    ''' <summary>
    ''' The grid is loaded before the family combo, and then the form opens in browse mode. With
    ''' Resume Next, a failing step shows its message and loading carries on with the next
    ''' statement.
    ''' </summary>
    Private Sub frmMantSegmentos_Load(sender As Object, e As EventArgs) Handles Me.Load

        On Error GoTo Err_Errores

        'Inicializamos las variables
        mostrarDatos()
        CargarFamilias()

        Bloqueado(False)
        filaSeleccionada = 0

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    Private Sub CargarFamilias()

        Try

            Dim cmd As SqlClient.SqlCommand
            Dim da As SqlClient.SqlDataAdapter

            cmd = New SqlClient.SqlCommand("SELECT * FROM PoolFamiliasConceptos WHERE EMPRESA=@EMPRESA", db)
            cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa

            da = New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)

            ' A blank row with a null Codigo is placed first so the combo can express "no family";
            ' setting SelectedValue to DBNull.Value selects it.
            Dim fila As DataRow = dt.NewRow
            fila("Codigo") = DBNull.Value
            fila("descripcion") = ""
            dt.Rows.InsertAt(fila, 0)

            cmbFamilias.DataSource = dt
            cmbFamilias.DisplayMember = "Descripcion"
            cmbFamilias.ValueMember = "Codigo"

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub

    Private Sub mostrarDatos()

        On Error GoTo Err_Errores


        ' The LEFT JOIN keeps concepts whose family is null or missing, leaving NombreFamilia
        ' null. CAPGAS is never listed. Column order matters, because Modificar_Click reads grid
        ' columns 0, 1, 2, 3 and 5 by position.
        Dim sql As String = "SELECT Concepto, C.Descripcion, CodigoAPI, Familia, F.Descripcion as NombreFamilia, Territorio FROM PoolConceptosPreciosREE C " & _
                            "LEFT JOIN PoolFamiliasConceptos F on C.Empresa=F.Empresa and C.Familia=F.Codigo " & _
                            "WHERE C.Empresa=@EMPRESA AND CONCEPTO <> 'CAPGAS'"
        cmd = New SqlClient.SqlCommand(sql, db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        da = New SqlClient.SqlDataAdapter(cmd)
        dtUsuarios = New DataTable()
        da.Fill(dtUsuarios)

        ' With no rows the grid is unbound, and the navigation and edit handlers return early on
        ' Rows.Count = 0.
        If dtUsuarios.Rows.Count = 0 Then
            gridDatos.DataSource = Nothing
            Exit Sub
        End If

        gridDatos.SetDataBinding(dtUsuarios, "", True)

        gridDatos.AllowRowSelect = True

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        On Error GoTo Err_Errores

        Me.Close()

        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' True enters edit mode: browsing, Nuevo, Modificar, Eliminar and Salir are disabled, Guardar
    ''' and Cancelar are enabled and the edit panel is shown. False reverses all of this.
    ''' </summary>
    Private Sub Bloqueado(valor As Boolean)
        Primero.Enabled = Not valor
        Anterior.Enabled = Not valor
        Siguiente.Enabled = Not valor
        Ultimo.Enabled = Not valor
        Nuevo.Enabled = Not valor
        Modificar.Enabled = Not valor
        Eliminar.Enabled = Not valor
        Guardar.Enabled = valor
        Cancelar.Enabled = valor
        Salir.Enabled = Not valor
        pnlEdicion.Visible = valor
    End Sub

    Private Sub gridDatos_RowColChange(sender As Object, e As RowColChangeEventArgs) Handles gridDatos.RowColChange

        On Error GoTo Err_Errores

        ' The grid's current bookmark becomes the row index that the navigation buttons step from.
        filaSeleccionada = gridDatos.Bookmark

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies the fields of the given dtUsuarios row into the edit controls. The parameter shadows
    ''' the field of the same name, so the field is neither read nor changed here.
    ''' </summary>
    Private Sub cargaFilaSeleccionada(filaSeleccionada As Object)

        On Error GoTo Err_Errores

        If dtUsuarios.Rows.Count = 0 Then
            Exit Sub
        End If

        txtCodigo.Text = dtUsuarios.Rows(filaSeleccionada).Item("Concepto")
        txtNombre.Text = dtUsuarios.Rows(filaSeleccionada).Item("Descripcion")

        txtCodigoAPI.Text = dtUsuarios.Rows(filaSeleccionada).Item("CodigoAPI")
        cmbFamilias.SelectedValue = dtUsuarios.Rows(filaSeleccionada).Item("Familia")
        cmbTerritorio.Text = dtUsuarios.Rows(filaSeleccionada)("TErritorio")

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Siguiente_Click(sender As Object, e As EventArgs) Handles Siguiente.Click


        On Error GoTo Err_Errores

        If dtUsuarios.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Stops at the last row. For example, with 5 rows index 4 is last, so Siguiente from 4
        ' only shows the message.
        If filaSeleccionada = dtUsuarios.Rows.Count - 1 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        Else
            filaSeleccionada = filaSeleccionada + 1
        End If


        ' Clearing before adding leaves exactly one selected row, and setting Bookmark moves the
        ' grid's current row to the same index.
        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Anterior_Click(sender As Object, e As EventArgs) Handles Anterior.Click

        On Error GoTo Err_Errores

        If dtUsuarios.Rows.Count = 0 Then
            Exit Sub
        End If


        If filaSeleccionada = 0 Then
            MessageBox.Show("No hay mas registros")
            Exit Sub
        Else
            filaSeleccionada = filaSeleccionada - 1
        End If


        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada


        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Primero_Click(sender As Object, e As EventArgs) Handles Primero.Click
        On Error GoTo Err_Errores

        If dtUsuarios.Rows.Count = 0 Then
            Exit Sub
        End If


        filaSeleccionada = 0

        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Ultimo_Click(sender As Object, e As EventArgs) Handles Ultimo.Click
        On Error GoTo Err_Errores

        If dtUsuarios.Rows.Count = 0 Then
            Exit Sub
        End If

        filaSeleccionada = dtUsuarios.Rows.Count - 1

        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Nuevo_Click(sender As Object, e As EventArgs) Handles Nuevo.Click

        On Error GoTo Err_Errores

        alta = True

        Bloqueado(True)
        ' Points at the last row and then disables the grid, so clicking the grid cannot change
        ' the current row while a new concept is typed.
        filaSeleccionada = dtUsuarios.Rows.Count - 1
        gridDatos.Bookmark = filaSeleccionada
        txtCodigo.ReadOnly = False
        txtCodigo.BackColor = Color.White
        limpiarCamposPantalla()
        txtCodigo.Focus()
        gridDatos.SelectedRows.Clear()
        gridDatos.Enabled = False


        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Discards the panel contents without touching the database. alta stays as it was until the
    ''' next Nuevo or Modificar sets it again.
    ''' </summary>
    Private Sub Cancelar_Click(sender As Object, e As EventArgs) Handles Cancelar.Click
        limpiarCamposPantalla()

        Bloqueado(False)

        gridDatos.Enabled = True
    End Sub

    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click

        On Error GoTo Err_Errores

        ' Code and name are both required; validarCampos repeats the check to show the message and
        ' focus the code box.
        If txtCodigo.Text = "" Or txtNombre.Text = "" Then
            validarCampos()
            Exit Sub
        End If

        If alta Then
            ' The comparison uses ToUpper, so "capgas" or "CapGas" is also rejected. This matches
            ' the exclusion in mostrarDatos.
            If txtCodigo.Text.ToUpper = "CAPGAS" Then
                MessageBox.Show("Concepto CAPGAS reservado, utilice otro", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                ' The shared connection is opened on demand and left open for later commands.
                If db.State <> ConnectionState.Open Then
                    db.Open()
                End If

                Dim cmd As New SqlCommand
                cmd.Connection = db
                cmd.CommandText = "SELECT COUNT(Empresa) FROM PoolConceptosPreciosREE WHERE EMPRESA=@Empresa AND Concepto=@Codigo"
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cmd.Parameters.Add("@Codigo", SqlDbType.NVarChar).Value = txtCodigo.Text
                ' Only new records are checked for a duplicate code. In an update the code box is
                ' read-only, so the key cannot change.
                If cmd.ExecuteScalar <> 0 Then
                    MessageBox.Show("Codigo repetido. Introduzca otro distinto")
                    txtCodigo.Focus()
                    txtCodigo.SelectionStart = 0
                    txtCodigo.SelectionLength = Len(txtCodigo.Text)
                    Exit Sub
                End If
            End If
        End If

        ' Un poco de sucio hacking por el deficiente juego de eventos de carga de datos de un TrueDBGrid,
        ' almaceno el código de fila que he borrado y vuelto a cargar, para volver a encontrar su nueva posición, idéntica a la
        ' anterior, puesto que se ordena por código, para dejarlo seleccionado como dios manda 

        Dim Fila As String = txtCodigo.Text

        ' guardarRegistro reports its own errors; the list is reloaded only when the write
        ' succeeded.
        guardarRegistro()
        ' Without this early exit, a failed write would still reload the grid and leave edit mode
        ' as if the record had been saved.
        If Not registroGuardado Then Exit Sub

        ' Reloads from the database so the grid shows the saved values, then reselects the
        ' previous index.
        MostrarDatos()

        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(filaSeleccionada)
        gridDatos.Bookmark = filaSeleccionada

        ' After an insert, Nuevo_Click runs again to clear the panel and keep edit mode and the
        ' disabled grid, so another concept can be entered straight away. filaSeleccionada then
        ' points at the last row.
        If alta Then
            Nuevo_Click(sender, e)

            txtNombre.Focus()
            txtNombre.SelectionStart = 0
            txtNombre.SelectionLength = Len(txtNombre.Text)

            txtNombre.Text = ""

            Nuevo_Click(sender, e)
            filaSeleccionada = dtUsuarios.Rows.Count - 1

        Else
            gridDatos.Focus()
            pnlEdicion.Visible = False
            Bloqueado(False)

            ' Finds the edited code's index in the reloaded table. For example, editing B among A,
            ' B and C yields 1. If the code is not found, the previous index is kept.
            For a As Integer = 0 To dtUsuarios.Rows.Count - 1
                If dtUsuarios.Rows(a)("CONCEPTO") = Fila Then filaSeleccionada = a
            Next

            gridDatos.SelectedRows.Clear()
            gridDatos.SelectedRows.Add(filaSeleccionada)
            gridDatos.Bookmark = filaSeleccionada
            limpiarCamposPantalla()

        End If

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub txtCodigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigo.KeyPress

        On Error GoTo Err_Errores

        ' Enter (13) moves focus along code, name, API code, family, territory and finally the
        ' Save button, giving a keyboard path through the panel.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            txtNombre.Focus()
            txtNombre.SelectionStart = 0
            txtNombre.SelectionLength = Len(txtNombre.Text)
        End If

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub limpiarCamposPantalla()

        On Error GoTo Err_Errores

        txtCodigo.Text = ""
        txtNombre.Text = ""
        txtCodigoAPI.Text = ""
        ' DBNull.Value selects the blank family entry added by CargarFamilias, and the territory
        ' goes back to its first item.
        cmbFamilias.SelectedValue = DBNull.Value
        cmbTerritorio.SelectedIndex = 0

        Exit Sub

' The handler has no statements, so an error ends the clearing silently at the failing control.
Err_Errores:

    End Sub
    Private Sub txtNombre_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNombre.KeyPress
        On Error GoTo Err_Errores

        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            txtCodigoAPI.Focus()
        End If

        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub validarCampos()
        On Error GoTo Err_Errores

        If txtCodigo.Text = "" Or txtNombre.Text = "" Then
            MessageBox.Show("Introduzca los campos obligatorios")
            txtCodigo.Focus()
            txtCodigo.SelectionStart = 0
            txtCodigo.SelectionLength = Len(txtCodigo.Text)
            Exit Sub
        End If

        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds an INSERT or an UPDATE from the panel, depending on alta. The flag is reset first and
    ''' set only after ExecuteNonQuery. The handler exits instead of resuming, so a failed write
    ''' always leaves registroGuardado False.
    ''' </summary>
    Private Sub guardarRegistro()

        On Error GoTo Err_Errores
        registroGuardado = False

        If db.State <> ConnectionState.Open Then
            db.Open()
        End If

        Dim cmd As New SqlCommand
        cmd.Connection = db
        If alta = True Then
            cmd.CommandText = "INSERT INTO PoolConceptosPreciosREE (Empresa,Concepto,Descripcion,CodigoAPI,Familia,Territorio) VALUES (@Empresa,@Codigo,@Nombre,@CodigoAPI,@Familia,@Territorio)"
        Else
            cmd.CommandText = "UPDATE PoolConceptosPreciosREE SET Descripcion=@Nombre, CodigoAPI=@CodigoAPI, Familia=@Familia, Territorio=@Territorio where Empresa=@Empresa and Concepto=@Codigo"
        End If

        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Codigo", SqlDbType.NVarChar).Value = txtCodigo.Text
        cmd.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = txtNombre.Text
        ' An empty API code is stored as NULL; otherwise the text is parsed as an integer, so
        ' "123" becomes 123. Text that fails to parse goes to the error handler, and nothing is
        ' written.
        If txtCodigoAPI.Text <> "" Then
            cmd.Parameters.Add("@CodigoAPI", SqlDbType.Int).Value = Integer.Parse(txtCodigoAPI.Text)
        Else
            cmd.Parameters.Add("@CodigoAPI", SqlDbType.Int).Value = DBNull.Value
        End If

        ' The blank family entry yields DBNull.Value, which stores a NULL family.
        cmd.Parameters.Add("@Familia", SqlDbType.Int).Value = cmbFamilias.SelectedValue
        cmd.Parameters.Add("@Territorio", SqlDbType.NVarChar).Value = cmbTerritorio.Text

        cmd.ExecuteNonQuery()
        registroGuardado = True

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Exit Sub
    End Sub

    Private Sub Modificar_Click(sender As Object, e As EventArgs) Handles Modificar.Click
        On Error GoTo Err_Errores


        If dtUsuarios.Rows.Count = 0 Then
            Exit Sub
        End If

        ' Fills the panel from the grid's current row by column position, not from dtUsuarios.
        pnlEdicion.Visible = True
        txtCodigo.Text = gridDatos.Columns(0).Text
        txtNombre.Text = gridDatos.Columns(1).Text
        txtCodigoAPI.Text = gridDatos.Columns(2).Text
        ' An empty family cell means the concept has no family, so the blank combo entry is
        ' chosen.
        If gridDatos.Columns(3).Text.Trim = "" Then
            cmbFamilias.SelectedValue = DBNull.Value
        Else
            cmbFamilias.SelectedValue = gridDatos.Columns(3).Value
        End If
        cmbTerritorio.Text = gridDatos.Columns(5).Text
        alta = False
        ' The code is locked because the UPDATE uses it together with Empresa as the key.
        txtCodigo.ReadOnly = True
        Bloqueado(True)
        txtNombre.Focus()

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub Eliminar_Click(sender As Object, e As EventArgs) Handles Eliminar.Click


        On Error GoTo Err_Errores

        If gridDatos.RowCount = 0 Then
            Exit Sub
        End If


        Dim resp As DialogResult
        Dim Fila As Integer

        resp = MessageBox.Show("¿Está seguro que desea eliminar el concepto seleccionado?", "Welnerio", MessageBoxButtons.YesNo)

        If resp = DialogResult.No Then
            Exit Sub
        End If
        ' The bookmark is remembered before the reload so that a neighbouring row can be selected
        ' afterwards.
        Fila = gridDatos.Bookmark


        ' Deletes the concept whose code is in column 0 of the grid's current row.
        Dim cmd As New SqlClient.SqlCommand("DELETE FROM PoolConceptosPreciosREE WHERE EMPRESA=@EMPRESA  AND Concepto=@CODIGO", db)

        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@CODIGO", SqlDbType.NVarChar).Value = gridDatos.Columns(0).Text

        cmd.ExecuteNonQuery()

        mostrarDatos()

        ' For example, with 3 rows, deleting index 2 leaves 2 rows, so Fila becomes 1. Deleting
        ' the only row gives -1, and the method returns without selecting anything.
        If Fila >= dtUsuarios.Rows.Count Then
            Fila = Fila - 1
        End If
        If Fila < 0 Then Exit Sub

        gridDatos.SelectedRows.Clear()
        gridDatos.SelectedRows.Add(Fila)
        gridDatos.Bookmark = Fila

        Exit Sub

Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub txtCodigoAPI_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigoAPI.KeyPress
        On Error GoTo Err_Errores

        ' Enter moves on to the family combo and backspace (8) is allowed. Any other key outside
        ' '0' to '9' (48 to 57) is discarded, so the box accepts only digits.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            cmbFamilias.Focus()
        ElseIf Asc(e.KeyChar) <> 8 Then
            If Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57 Then
                e.Handled = True
            End If
        End If

        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub cmbFamilias_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbFamilias.KeyPress
        On Error GoTo Err_Errores

        ' Enter moves focus to the territory combo, continuing the keyboard path.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            cmbTerritorio.Focus()
        End If

        Exit Sub
Err_Errores:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub cmbTerritorio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cmbTerritorio.KeyPress
        Try

            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                ' Enter focuses the toolbar and selects its Guardar item as the last step of the
                ' keyboard path.
                ToolBar.Focus()
                ToolBar.Items("Guardar").Select()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
End Class
