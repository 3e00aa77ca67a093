' Shows and edits the current company's flat-rate client rows through a grid and an edit panel.
' mostrarDatos reloads the grid, optionally for one client. Nuevo clears the panel and Modificar
' fills it from the selected row; each sets alta before Guardar inserts or updates. Eliminar
' deletes the selected row, and every write finds its row through Clave. Bloqueado switches
' between browsing and editing, so only Guardar or Cancelar leaves edit mode. Numero and Fecha
' store empty boxes as NULL, which is why Clave matches FechaInicio with a NULL-aware test.
Imports System.Data.SqlClient

''' <summary>
''' Maintenance of the clients on a flat rate: table TarifaPlanaClientes (Empresa, Cliente, Tipo, Periodo,
''' Aplicacion, Importe, CodigoTarifaPlana, FechaInicio, FechaFinal, kWhControl), which the flat-rate
''' screens read. The codes they use: Aplicacion BI (the flat amount is the taxable base), RE (it is
''' the receipt) or SR (receipts without invoice, option 81); Tipo RF (regular receipts, options 68/69,
''' left out of the apply screens); Periodo S (weekly, option 84). A client has a row per period of
''' validity, so Empresa, Cliente and FechaInicio identify a row. Built like frmMantActividades.
''' </summary>
Public Class frmMantTarifaPlanaClientes
    ''' <summary>
    ''' Set by Nuevo (True) and Modificar (False) and read only by Guardar, so it always reflects
    ''' the last of those two buttons pressed.
    ''' </summary>
    Dim alta As Boolean
    ''' <summary>
    ''' The row of Empresa, Cliente and FechaInicio (NULL matching NULL).
    ''' </summary>
    Const Clave As String = " WHERE Empresa=@Empresa AND Cliente=@Cliente AND (FechaInicio=@FechaInicio OR (FechaInicio IS NULL AND @FechaInicio IS NULL))"

    Private Sub frmMantTarifaPlanaClientes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mostrarDatos()
        Bloqueado(False)
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        mostrarDatos()
    End Sub

    ''' <summary>
    ''' The grid is re-bound to a fresh table on each call; on a query error the message is shown
    ''' and the grid keeps its previous rows.
    ''' </summary>
    Private Sub mostrarDatos()
        Try
            Dim sql As String = "SELECT * FROM TarifaPlanaClientes WHERE Empresa=@Empresa"
            Dim cmd As New SqlCommand("", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' A number such as "12" limits the list to that client, while "" or "abc" lists every
            ' client of the company; the order by Cliente and FechaInicio keeps a client's periods
            ' together.
            If IsNumeric(txtCliente.Text) Then
                sql &= " AND Cliente=@Cliente"
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = CInt(txtCliente.Text)
            End If
            cmd.CommandText = sql & " ORDER BY Cliente, FechaInicio"
            Dim dt As New DataTable
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            gridDatos.SetDataBinding(dt, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' True puts the form in edit mode, with only Guardar and Cancelar enabled and the panel shown.
    ''' </summary>
    Private Sub Bloqueado(ByVal valor As Boolean)
        Visualizar.Enabled = Not valor
        Nuevo.Enabled = Not valor
        Modificar.Enabled = Not valor
        Eliminar.Enabled = Not valor
        Guardar.Enabled = valor
        Cancelar.Enabled = valor
        Salir.Enabled = Not valor
        pnlEdicion.Visible = valor
        gridDatos.Enabled = Not valor
    End Sub

    ''' <summary>
    ''' Every box is cleared so nothing of a row opened earlier with Modificar is saved into the new
    ''' one; Aplicacion starts as BI.
    ''' </summary>
    Private Sub Nuevo_Click(sender As Object, e As EventArgs) Handles Nuevo.Click
        alta = True
        txtCodCliente.Text = ""
        cmbTipo.Text = ""
        cmbPeriodo.Text = ""
        cmbAplicacion.Text = "BI"
        txtImporte.Text = ""
        txtCodigoTarifa.Text = ""
        txtFechaInicio.Text = ""
        txtFechaFinal.Text = ""
        txtKwhControl.Text = ""
        ' Modificar leaves both key boxes read-only, so a new row must unlock them before a client
        ' and start date can be typed.
        txtCodCliente.ReadOnly = False
        txtFechaInicio.ReadOnly = False
        Bloqueado(True)
        txtCodCliente.Focus()
    End Sub

    Private Sub Modificar_Click(sender As Object, e As EventArgs) Handles Modificar.Click
        ' On an error the panel is not opened, because Bloqueado(True) is never reached.
        On Error GoTo L0
        If gridDatos.RowCount = 0 Then Exit Sub
        alta = False
        ' Columns are read by name, so the order of SELECT * in mostrarDatos does not matter here.
        txtCodCliente.Text = gridDatos.Columns("Cliente").Text
        cmbTipo.Text = gridDatos.Columns("Tipo").Text
        cmbPeriodo.Text = gridDatos.Columns("Periodo").Text
        cmbAplicacion.Text = gridDatos.Columns("Aplicacion").Text
        txtImporte.Text = gridDatos.Columns("Importe").Text
        txtCodigoTarifa.Text = gridDatos.Columns("CodigoTarifaPlana").Text
        ' A NULL start date shows as "" in the grid, becomes "" here, and Fecha turns it back into
        ' NULL on save, so Clave's IS NULL branch still finds the row.
        txtFechaInicio.Text = TextoFecha(gridDatos.Columns("FechaInicio").Text)
        txtFechaFinal.Text = TextoFecha(gridDatos.Columns("FechaFinal").Text)
        txtKwhControl.Text = gridDatos.Columns("kWhControl").Text
        ' Cliente and FechaInicio are the key of the UPDATE, so they cannot change here.
        txtCodCliente.ReadOnly = True
        txtFechaInicio.ReadOnly = True
        Bloqueado(True)
        cmbTipo.Focus()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Eliminar_Click(sender As Object, e As EventArgs) Handles Eliminar.Click
        On Error GoTo L0
        If gridDatos.RowCount = 0 Then Exit Sub
        If MessageBox.Show("¿Está seguro que desea eliminar el registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        If db.State <> ConnectionState.Open Then db.Open()
        Dim delete As New SqlCommand("DELETE FROM TarifaPlanaClientes" & Clave, db)
        delete.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        delete.Parameters.Add("@Cliente", SqlDbType.Int).Value = CInt(gridDatos.Columns("Cliente").Text)
        ' Same NULL path as in Modificar: an empty start date becomes DBNull and Clave matches the
        ' row whose FechaInicio IS NULL.
        delete.Parameters.Add("@FechaInicio", SqlDbType.DateTime).Value = Fecha(gridDatos.Columns("FechaInicio").Text)
        delete.ExecuteNonQuery()
        mostrarDatos()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    ''' <summary>
    ''' Without a numeric client the box is just refocused, with no message.
    ''' </summary>
    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        On Error GoTo L0
        If Not IsNumeric(txtCodCliente.Text) Then
            txtCodCliente.Focus()
            Exit Sub
        End If
        If db.State <> ConnectionState.Open Then db.Open()
        ' One command holds every parameter and is reused for the count and then the insert or
        ' update; each statement uses only the parameters it names.
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = CInt(txtCodCliente.Text)
        cmd.Parameters.Add("@Tipo", SqlDbType.NVarChar).Value = cmbTipo.Text
        cmd.Parameters.Add("@Periodo", SqlDbType.NVarChar).Value = cmbPeriodo.Text
        cmd.Parameters.Add("@Aplicacion", SqlDbType.NVarChar).Value = cmbAplicacion.Text
        cmd.Parameters.Add("@Importe", SqlDbType.Float).Value = Numero(txtImporte.Text)
        ' An empty plan code is stored as NULL, not as an empty string.
        cmd.Parameters.Add("@CodigoTarifaPlana", SqlDbType.NVarChar).Value = IIf(txtCodigoTarifa.Text = "", DBNull.Value, txtCodigoTarifa.Text)
        cmd.Parameters.Add("@FechaInicio", SqlDbType.DateTime).Value = Fecha(txtFechaInicio.Text)
        cmd.Parameters.Add("@FechaFinal", SqlDbType.DateTime).Value = Fecha(txtFechaFinal.Text)
        cmd.Parameters.Add("@kWhControl", SqlDbType.Float).Value = Numero(txtKwhControl.Text)
        If alta Then
            cmd.CommandText = "SELECT COUNT(Empresa) FROM TarifaPlanaClientes" & Clave
            ' A nonzero count means the key is taken; the panel stays open with the typed values
            ' so the start date can be changed. With an empty start date, a second row for the
            ' same client is refused too, since Clave matches NULL with NULL.
            If cmd.ExecuteScalar <> 0 Then
                MessageBox.Show("El cliente ya tiene tarifa plana con esa fecha de inicio")
                txtFechaInicio.Focus()
                Exit Sub
            End If
            cmd.CommandText = "INSERT INTO TarifaPlanaClientes (Empresa, Cliente, Tipo, Periodo, Aplicacion, Importe, CodigoTarifaPlana, FechaInicio, FechaFinal, kWhControl) " &
                              "VALUES (@Empresa, @Cliente, @Tipo, @Periodo, @Aplicacion, @Importe, @CodigoTarifaPlana, @FechaInicio, @FechaFinal, @kWhControl)"
        Else
            cmd.CommandText = "UPDATE TarifaPlanaClientes SET Tipo=@Tipo, Periodo=@Periodo, Aplicacion=@Aplicacion, Importe=@Importe, " &
                              "CodigoTarifaPlana=@CodigoTarifaPlana, FechaFinal=@FechaFinal, kWhControl=@kWhControl" & Clave
        End If
        ' Only after a successful write is the grid reloaded and the form returned to browsing; on
        ' an error L0 shows the message and edit mode stays.
        cmd.ExecuteNonQuery()
        mostrarDatos()
        Bloqueado(False)
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Cancelar_Click(sender As Object, e As EventArgs) Handles Cancelar.Click
        Bloqueado(False)
    End Sub

    ''' <summary>
    ''' An empty or wrong box is stored as NULL: an open date, no amount.
    ''' </summary>
    Private Function Numero(ByVal texto As String) As Object
        If IsNumeric(texto) Then Return CDbl(texto)
        Return DBNull.Value
    End Function

    Private Function Fecha(ByVal texto As String) As Object
        ' IsDate and CDate read the text under the current culture; returning Object lets DBNull
        ' go straight into the DateTime parameters.
        If IsDate(texto) Then Return CDate(texto)
        Return DBNull.Value
    End Function

    Private Function TextoFecha(ByVal texto As String) As String
        ' Any non-date, including "" from a NULL column, gives an empty box, which Fecha later
        ' stores as NULL.
        If IsDate(texto) Then Return Format(CDate(texto), "dd/MM/yyyy")
        Return ""
    End Function

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub txtCodCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodCliente.KeyPress
        ' The key is dropped when compruebaNumero returns 0.
        If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub

    Private Sub txtCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliente.KeyPress
        ' Enter (13) is consumed and reloads the grid at once with the typed client; other keys
        ' pass the same check as txtCodCliente.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            mostrarDatos()
        ElseIf compruebaNumero(Asc(e.KeyChar)) = 0 Then
            e.Handled = True
        End If
    End Sub
End Class
