Imports System.Data.SqlClient

''' <summary>
''' Concepts of the pool purchase and sale invoices: table PoolCompraEnergiaConceptos (Empresa,
''' Concepto, Descripcion, Orden, CodigoContable, ISP, IE, TipoFactura 'C'/'V'/'L'/'F'), which
''' FrmFactuCompraPool and FrmConsulFactuCompraEnergia read. Built like frmMantConceptosPreciosREE.
''' A concept has a row per type, so Empresa, Concepto and TipoFactura identify a row.
''' </summary>
Public Class FrmConceptosFactuCompra
    ''' <summary>
    ''' Holds the rows shown in gridDatos; mostrarDatos replaces it with a new table on each reload,
    ''' so any edits made in the grid are not kept.
    ''' </summary>
    Dim dtDatos As DataTable
    ''' <summary>
    ''' True means Guardar inserts and False means it updates. Nuevo and Modificar set it.
    ''' </summary>
    Dim alta As Boolean

    Private Sub FrmConceptosFactuCompra_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With Resume Next, an error in mostrarDatos shows its message and then continues, so
        ' Bloqueado(False) still runs and the buttons are set up even if the load failed.
        On Error GoTo L0
        mostrarDatos()
        Bloqueado(False)
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Loads every concept of the current company, of all invoice types, sorted by Orden and then
    ''' Concepto. Guardar and Eliminar call it after writing so the grid shows the table as stored.
    ''' </summary>
    Private Sub mostrarDatos()
        Dim cmd As New SqlCommand("SELECT Concepto, Descripcion, Orden, CodigoContable, ISP, IE, TipoFactura FROM PoolCompraEnergiaConceptos " &
                                  "WHERE Empresa=@EMPRESA ORDER BY Orden, Concepto", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim da As New SqlDataAdapter(cmd)
        dtDatos = New DataTable
        ' SqlDataAdapter.Fill opens the connection itself if it is closed and closes it again
        ' afterwards.
        da.Fill(dtDatos)
        gridDatos.SetDataBinding(dtDatos, "", True)
    End Sub

    ''' <summary>
    ''' True puts the form in edit mode, with only Guardar and Cancelar enabled and the panel shown.
    ''' </summary>
    Private Sub Bloqueado(ByVal valor As Boolean)
        Nuevo.Enabled = Not valor
        Modificar.Enabled = Not valor
        Eliminar.Enabled = Not valor
        Guardar.Enabled = valor
        Cancelar.Enabled = valor
        Salir.Enabled = Not valor
        pnlEdicion.Visible = valor
        gridDatos.Enabled = Not valor
    End Sub

    Private Sub Nuevo_Click(sender As Object, e As EventArgs) Handles Nuevo.Click
        ' Clears the panel and sets the type to "C". It also unlocks Concepto and TipoFactura,
        ' which Modificar leaves locked.
        alta = True
        txtCodigo.Text = ""
        txtNombre.Text = ""
        txtOrden.Text = ""
        txtCodigoContable.Text = ""
        chkISP.Checked = False
        chkIE.Checked = False
        cmbTipoFactura.Text = "C"
        cmbTipoFactura.Enabled = True
        txtCodigo.ReadOnly = False
        Bloqueado(True)
        txtCodigo.Focus()
    End Sub

    Private Sub Modificar_Click(sender As Object, e As EventArgs) Handles Modificar.Click
        On Error GoTo L0
        ' With an empty grid there is no row to edit, so the form stays in browse mode.
        If gridDatos.RowCount = 0 Then Exit Sub
        alta = False
        ' Column indexes follow the SELECT order in mostrarDatos.
        txtCodigo.Text = gridDatos.Columns(0).Text
        txtNombre.Text = gridDatos.Columns(1).Text
        txtOrden.Text = gridDatos.Columns(2).Text
        txtCodigoContable.Text = gridDatos.Columns(3).Text
        chkISP.Checked = EsMarcado(gridDatos.Columns(4).Text)
        chkIE.Checked = EsMarcado(gridDatos.Columns(5).Text)
        cmbTipoFactura.Text = gridDatos.Columns(6).Text
        ' Concepto and TipoFactura are the key of the UPDATE, so they cannot change here.
        txtCodigo.ReadOnly = True
        cmbTipoFactura.Enabled = False
        Bloqueado(True)
        txtNombre.Focus()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    ''' <summary>
    ''' A bit column shows as "True"/"False" or "1"/"0" depending on the binding.
    ''' </summary>
    Private Function EsMarcado(ByVal texto As String) As Boolean
        ' Only "1" and "true" in any letter case count as marked, so "0", "False" or an empty cell
        ' leave the box unchecked.
        Return texto = "1" OrElse texto.ToUpper = "TRUE"
    End Function

    Private Sub Eliminar_Click(sender As Object, e As EventArgs) Handles Eliminar.Click
        On Error GoTo L0
        If gridDatos.RowCount = 0 Then Exit Sub
        ' Any answer other than Yes stops here and nothing is deleted.
        If MessageBox.Show("¿Está seguro que desea eliminar el registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        ' The connection is opened only when needed and is not closed afterwards.
        If db.State <> ConnectionState.Open Then db.Open()
        ' Deletes only the selected row's invoice type. If the same Concepto also has a row for
        ' another type, that row stays. For example, deleting X/C leaves X/V.
        Dim delete As New SqlCommand("DELETE FROM PoolCompraEnergiaConceptos WHERE EMPRESA=@EMPRESA AND CONCEPTO=@CONCEPTO AND TIPOFACTURA=@TIPOFACTURA", db)
        delete.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        delete.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar).Value = gridDatos.Columns(0).Text
        delete.Parameters.Add("@TIPOFACTURA", SqlDbType.NVarChar).Value = gridDatos.Columns(6).Text
        delete.ExecuteNonQuery()
        mostrarDatos()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        On Error GoTo L0
        ' A blank code stops the save without a message. The cursor goes back to the code box and
        ' the form stays in edit mode.
        If txtCodigo.Text.Trim = "" Then
            txtCodigo.Focus()
            Exit Sub
        End If
        If db.State <> ConnectionState.Open Then db.Open()
        ' One command carries all the parameters. Only its CommandText changes, first to the
        ' duplicate check and then to the insert or update.
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@CONCEPTO", SqlDbType.NVarChar).Value = txtCodigo.Text.Trim
        cmd.Parameters.Add("@DESCRIPCION", SqlDbType.NVarChar).Value = txtNombre.Text
        ' Text that is not numeric is stored as NULL. For example, "5" stores 5, while "" or "abc"
        ' stores NULL.
        cmd.Parameters.Add("@ORDEN", SqlDbType.Int).Value = IIf(IsNumeric(txtOrden.Text), Val(txtOrden.Text), DBNull.Value)
        cmd.Parameters.Add("@CODIGOCONTABLE", SqlDbType.NVarChar).Value = txtCodigoContable.Text
        cmd.Parameters.Add("@ISP", SqlDbType.Bit).Value = chkISP.Checked
        cmd.Parameters.Add("@IE", SqlDbType.Bit).Value = chkIE.Checked
        cmd.Parameters.Add("@TIPOFACTURA", SqlDbType.NVarChar).Value = cmbTipoFactura.Text
        If alta Then
            cmd.CommandText = "SELECT COUNT(EMPRESA) FROM PoolCompraEnergiaConceptos WHERE EMPRESA=@EMPRESA AND CONCEPTO=@CONCEPTO AND TIPOFACTURA=@TIPOFACTURA"
            ' A nonzero count means this company already has this Concepto with this TipoFactura.
            ' Adding X as "V" is allowed when X exists only as "C".
            If cmd.ExecuteScalar <> 0 Then
                MessageBox.Show("Codigo repetido. Introduzca otro distinto")
                txtCodigo.Focus()
                Exit Sub
            End If
            cmd.CommandText = "INSERT INTO PoolCompraEnergiaConceptos (Empresa, Concepto, Descripcion, Orden, CodigoContable, ISP, IE, TipoFactura) " &
                              "VALUES (@EMPRESA, @CONCEPTO, @DESCRIPCION, @ORDEN, @CODIGOCONTABLE, @ISP, @IE, @TIPOFACTURA)"
        Else
            ' Concepto and TipoFactura come from the locked fields, so the WHERE clause finds the
            ' same row that Modificar loaded.
            cmd.CommandText = "UPDATE PoolCompraEnergiaConceptos SET Descripcion=@DESCRIPCION, Orden=@ORDEN, CodigoContable=@CODIGOCONTABLE, " &
                              "ISP=@ISP, IE=@IE WHERE Empresa=@EMPRESA AND Concepto=@CONCEPTO AND TipoFactura=@TIPOFACTURA"
        End If
        ' If this or any earlier step fails, control jumps to L0. mostrarDatos and
        ' Bloqueado(False) are then skipped, and the form stays in edit mode with the typed
        ' values.
        cmd.ExecuteNonQuery()
        mostrarDatos()
        Bloqueado(False)
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Cancelar_Click(sender As Object, e As EventArgs) Handles Cancelar.Click
        ' Discards the edit without touching the database. The panel values stay until the next
        ' Nuevo or Modificar overwrites them.
        Bloqueado(False)
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Close()
    End Sub

    Private Sub txtOrden_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtOrden.KeyPress
        ' Any key for which compruebaNumero returns 0 is marked handled, so it never reaches the
        ' text box.
        If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub
End Class
