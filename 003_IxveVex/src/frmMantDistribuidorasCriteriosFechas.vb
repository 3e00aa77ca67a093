Imports System.Data.SqlClient

''' <summary>
''' Per-distributor reading-date criteria: table DISTRIBUIDORASCRITERIOSFECHAS (EMPRESA,
''' DISTRIBUIDORA, FECHAINICIAL, FECHAFINAL). 'S' includes the previous (FECHAINICIAL) or the
''' current (FECHAFINAL) reading day in the consumption range; Liquidaciones,
''' clsCalculaIndexadoRentabilidad and PerfiladorEnVuelo read it. Built like frmMantActividades.
''' </summary>
Public Class frmMantDistribuidorasCriteriosFechas
    Dim dtDatos As DataTable
    ''' <summary>
    ''' True makes Guardar insert a new row; False makes it update the row of the chosen
    ''' distributor.
    ''' </summary>
    Dim alta As Boolean

    Private Sub frmMantDistribuidorasCriteriosFechas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo L0
        CargarDistribuidoras()
        mostrarDatos()
        Bloqueado(False)
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub CargarDistribuidoras()
        Dim cmd As New SqlCommand("SELECT Codigo, Nombre FROM EmpresasDistribuidoras WHERE Empresa=@EMPRESA ORDER BY Codigo", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        cmbDistribuidora.DataSource = dt
        cmbDistribuidora.DisplayMember = "Nombre"
        cmbDistribuidora.ValueMember = "Codigo"
    End Sub

    Private Sub mostrarDatos()
        Dim cmd As New SqlCommand("SELECT C.DISTRIBUIDORA, D.Nombre, C.FECHAINICIAL, C.FECHAFINAL FROM DISTRIBUIDORASCRITERIOSFECHAS C " &
                                  "LEFT JOIN EmpresasDistribuidoras D ON C.EMPRESA=D.Empresa AND C.DISTRIBUIDORA=D.Codigo " &
                                  "WHERE C.EMPRESA=@EMPRESA ORDER BY C.DISTRIBUIDORA", db)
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
        alta = True
        cmbDistribuidora.Enabled = True
        ' The defaults are the ones the readers use when a distributor has no row: the previous
        ' reading day included, the current one excluded.
        cmbFechaInicial.Text = "S"
        cmbFechaFinal.Text = "N"
        Bloqueado(True)
        cmbDistribuidora.Focus()
    End Sub

    Private Sub Modificar_Click(sender As Object, e As EventArgs) Handles Modificar.Click
        On Error GoTo L0
        If gridDatos.RowCount = 0 Then Exit Sub
        alta = False
        ' Column indexes follow the SELECT order in mostrarDatos.
        cmbDistribuidora.SelectedValue = Integer.Parse(gridDatos.Columns(0).Text)
        cmbFechaInicial.Text = gridDatos.Columns(2).Text.ToUpper
        cmbFechaFinal.Text = gridDatos.Columns(3).Text.ToUpper
        ' The distributor is the key of the UPDATE, so it cannot change here.
        cmbDistribuidora.Enabled = False
        Bloqueado(True)
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Eliminar_Click(sender As Object, e As EventArgs) Handles Eliminar.Click
        On Error GoTo L0
        If gridDatos.RowCount = 0 Then Exit Sub
        If MessageBox.Show("¿Está seguro que desea eliminar el registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        If db.State <> ConnectionState.Open Then db.Open()
        Dim delete As New SqlCommand("DELETE FROM DISTRIBUIDORASCRITERIOSFECHAS WHERE EMPRESA=@EMPRESA AND DISTRIBUIDORA=@DISTRI", db)
        delete.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        delete.Parameters.Add("@DISTRI", SqlDbType.Int).Value = Integer.Parse(gridDatos.Columns(0).Text)
        delete.ExecuteNonQuery()
        mostrarDatos()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        On Error GoTo L0
        If cmbDistribuidora.SelectedValue Is Nothing Then
            MessageBox.Show("Seleccione una distribuidora", "Welnerio")
            Exit Sub
        End If
        If db.State <> ConnectionState.Open Then db.Open()
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        cmd.Parameters.Add("@DISTRI", SqlDbType.Int).Value = cmbDistribuidora.SelectedValue
        cmd.Parameters.Add("@FECHAINICIAL", SqlDbType.NVarChar).Value = cmbFechaInicial.Text
        cmd.Parameters.Add("@FECHAFINAL", SqlDbType.NVarChar).Value = cmbFechaFinal.Text
        If alta Then
            ' One row per distributor: the readers take the criteria only when exactly one matches.
            cmd.CommandText = "SELECT COUNT(EMPRESA) FROM DISTRIBUIDORASCRITERIOSFECHAS WHERE EMPRESA=@EMPRESA AND DISTRIBUIDORA=@DISTRI"
            If cmd.ExecuteScalar <> 0 Then
                MessageBox.Show("La distribuidora ya tiene criterios. Modifique el registro existente", "Welnerio")
                Exit Sub
            End If
            cmd.CommandText = "INSERT INTO DISTRIBUIDORASCRITERIOSFECHAS (EMPRESA, DISTRIBUIDORA, FECHAINICIAL, FECHAFINAL) VALUES (@EMPRESA, @DISTRI, @FECHAINICIAL, @FECHAFINAL)"
        Else
            cmd.CommandText = "UPDATE DISTRIBUIDORASCRITERIOSFECHAS SET FECHAINICIAL=@FECHAINICIAL, FECHAFINAL=@FECHAFINAL WHERE EMPRESA=@EMPRESA AND DISTRIBUIDORA=@DISTRI"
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
End Class
