Imports System.Data.SqlClient

''' <summary>
''' Regions of the electricity tax (I.E.) for CodigoEmpresa: table IEComunidades (Empresa, Codigo,
''' Descripcion), which frmConsulFacturasIE lists and joins. Built like frmMantActividades.
''' </summary>
Public Class frmMantComunidades
    Dim dtDatos As DataTable
    ''' <summary>
    ''' True makes Guardar insert a new row; False makes it update the row with the same Empresa and
    ''' Codigo.
    ''' </summary>
    Dim alta As Boolean

    Private Sub frmMantComunidades_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo L0
        mostrarDatos()
        Bloqueado(False)
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub mostrarDatos()
        Dim cmd As New SqlCommand("SELECT Codigo, Descripcion FROM IEComunidades WHERE Empresa=@EMPRESA ORDER BY Codigo", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim da As New SqlDataAdapter(cmd)
        dtDatos = New DataTable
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
        On Error GoTo L0
        alta = True
        ' The new code is the highest loaded Codigo plus one, or 1 for a company with no rows.
        If dtDatos.Rows.Count = 0 Then
            txtCodigo.Text = 1
        Else
            txtCodigo.Text = dtDatos.Compute("MAX(Codigo)", "") + 1
        End If
        txtNombre.Text = ""
        txtCodigo.ReadOnly = False
        Bloqueado(True)
        txtNombre.Focus()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Modificar_Click(sender As Object, e As EventArgs) Handles Modificar.Click
        If gridDatos.RowCount = 0 Then Exit Sub
        alta = False
        ' Column indexes follow the SELECT order in mostrarDatos: Codigo, Descripcion.
        txtCodigo.Text = gridDatos.Columns(0).Text
        txtNombre.Text = gridDatos.Columns(1).Text
        ' Codigo is the key of the UPDATE, so it cannot change here.
        txtCodigo.ReadOnly = True
        Bloqueado(True)
        txtNombre.Focus()
    End Sub

    Private Sub Eliminar_Click(sender As Object, e As EventArgs) Handles Eliminar.Click
        On Error GoTo L0
        If gridDatos.RowCount = 0 Then Exit Sub
        If MessageBox.Show("¿Está seguro que desea eliminar el registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        If db.State <> ConnectionState.Open Then db.Open()
        Dim delete As New SqlCommand("DELETE FROM IEComunidades WHERE EMPRESA=@EMPRESA AND CODIGO=@CODIGO", db)
        delete.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        delete.Parameters.Add("@CODIGO", SqlDbType.Int).Value = Integer.Parse(gridDatos.Columns(0).Text)
        delete.ExecuteNonQuery()
        mostrarDatos()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        On Error GoTo L0
        If db.State <> ConnectionState.Open Then db.Open()
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@Codigo", SqlDbType.Int).Value = Integer.Parse(txtCodigo.Text)
        cmd.Parameters.Add("@Descripcion", SqlDbType.NVarChar).Value = txtNombre.Text
        If alta Then
            ' The duplicate check runs only for inserts; updates keep the code.
            cmd.CommandText = "SELECT COUNT(Empresa) FROM IEComunidades WHERE EMPRESA=@Empresa AND CODIGO=@Codigo"
            If cmd.ExecuteScalar <> 0 Then
                MessageBox.Show("Codigo repetido. Introduzca otro distinto")
                txtCodigo.Focus()
                Exit Sub
            End If
            cmd.CommandText = "INSERT INTO IEComunidades (Empresa, Codigo, Descripcion) VALUES (@Empresa, @Codigo, @Descripcion)"
        Else
            cmd.CommandText = "UPDATE IEComunidades SET Descripcion=@Descripcion WHERE Empresa=@Empresa AND Codigo=@Codigo"
        End If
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

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Close()
    End Sub

    Private Sub txtCodigo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCodigo.KeyPress
        ' Only digits and the control keys reach the code box.
        If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub
End Class
