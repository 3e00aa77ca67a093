Imports System.Data.SqlClient

''' <summary>
''' Province to region map of the electricity tax: table IEComunidadesProvincias (CodigoProvincia,
''' CodigoComunidad), which frmTraspasoFacturasIE reads whole (a province missing from it goes to
''' region 1). Provinces come from TablaProvincias and regions from IEComunidades (option 28).
''' Built like frmMantActividades.
''' </summary>
Public Class frmMantProvincias
    ''' <summary>
    ''' Rebuilt by every mostrarDatos call and bound to gridDatos, so the grid's Columns(0) and
    ''' Columns(2) always read the current row of this table.
    ''' </summary>
    Dim dtDatos As DataTable
    ''' <summary>
    ''' True makes Guardar insert a new row; False makes it update the row of the chosen province.
    ''' </summary>
    Dim alta As Boolean

    Private Sub frmMantProvincias_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With Resume Next, a failure in one step shows its message and execution goes on to the
        ' next step, so a failed list load still loads the grid and sets the buttons.
        On Error GoTo L0
        CargarCombos()
        mostrarDatos()
        Bloqueado(False)
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' ValueMember is Codigo in both lists, so SelectedValue is the code that Guardar writes and
    ''' that Modificar assigns.
    ''' </summary>
    Private Sub CargarCombos()
        Dim cmd As New SqlCommand("SELECT [prov-cod] AS Codigo, [prov-nom] AS Nombre FROM TablaProvincias WHERE [prov-emp]=@EMPRESA ORDER BY [prov-cod]", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim dtProv As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dtProv)
        cmbProvincia.DataSource = dtProv
        cmbProvincia.DisplayMember = "Nombre"
        cmbProvincia.ValueMember = "Codigo"

        cmd = New SqlCommand("SELECT Codigo, Descripcion FROM IEComunidades WHERE Empresa=@EMPRESA ORDER BY Codigo", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim dtCom As New DataTable
        da = New SqlDataAdapter(cmd)
        da.Fill(dtCom)
        cmbComunidad.DataSource = dtCom
        cmbComunidad.DisplayMember = "Descripcion"
        cmbComunidad.ValueMember = "Codigo"
    End Sub

    Private Sub mostrarDatos()
        Dim cmd As New SqlCommand("SELECT P.CodigoProvincia, TP.[prov-nom] AS Provincia, P.CodigoComunidad, C.Descripcion AS Comunidad " &
                                  "FROM IEComunidadesProvincias P " &
                                  "LEFT JOIN TablaProvincias TP ON TP.[prov-emp]=@EMPRESA AND TP.[prov-cod]=P.CodigoProvincia " &
                                  "LEFT JOIN IEComunidades C ON C.Empresa=@EMPRESA AND C.Codigo=P.CodigoComunidad " &
                                  "ORDER BY P.CodigoProvincia", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim da As New SqlDataAdapter(cmd)
        ' A new table on each call replaces the binding instead of adding rows to the old one.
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
        ' Modificar disables the province list, so it is enabled again here. Both lists keep their
        ' last selection.
        cmbProvincia.Enabled = True
        Bloqueado(True)
        cmbProvincia.Focus()
    End Sub

    Private Sub Modificar_Click(sender As Object, e As EventArgs) Handles Modificar.Click
        On Error GoTo L0
        ' With an empty grid there is no row to edit, and the form stays in browse mode.
        If gridDatos.RowCount = 0 Then Exit Sub
        alta = False
        ' Column indexes follow the SELECT order in mostrarDatos.
        cmbProvincia.SelectedValue = Integer.Parse(gridDatos.Columns(0).Text)
        cmbComunidad.SelectedValue = Integer.Parse(gridDatos.Columns(2).Text)
        ' The province is the key of the UPDATE, so it cannot change here.
        cmbProvincia.Enabled = False
        Bloqueado(True)
        Exit Sub
L0:
        ' Reached when a code cell is not a whole number, such as an empty region code.
        ' Bloqueado(True) has not run, so the form stays in browse mode.
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Eliminar_Click(sender As Object, e As EventArgs) Handles Eliminar.Click
        On Error GoTo L0
        If gridDatos.RowCount = 0 Then Exit Sub
        If MessageBox.Show("¿Está seguro que desea eliminar el registro seleccionado?", "Welnerio", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        ' The shared connection is opened only when it is closed and is left open afterwards.
        If db.State <> ConnectionState.Open Then db.Open()
        ' This removes every row of the province. Guardar keeps one row per province, so that is
        ' the selected one.
        Dim delete As New SqlCommand("DELETE FROM IEComunidadesProvincias WHERE CodigoProvincia=@PROVINCIA", db)
        delete.Parameters.Add("@PROVINCIA", SqlDbType.Int).Value = Integer.Parse(gridDatos.Columns(0).Text)
        delete.ExecuteNonQuery()
        mostrarDatos()
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Guardar_Click(sender As Object, e As EventArgs) Handles Guardar.Click
        On Error GoTo L0
        ' Or evaluates both sides. SelectedValue is Nothing when a list is empty or has no
        ' selection.
        If cmbProvincia.SelectedValue Is Nothing Or cmbComunidad.SelectedValue Is Nothing Then
            MessageBox.Show("Seleccione provincia y comunidad", "Welnerio")
            Exit Sub
        End If
        If db.State <> ConnectionState.Open Then db.Open()
        ' The same command and parameters serve the duplicate count and then the INSERT or UPDATE,
        ' so the parameters are added only once.
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@PROVINCIA", SqlDbType.Int).Value = cmbProvincia.SelectedValue
        cmd.Parameters.Add("@COMUNIDAD", SqlDbType.Int).Value = cmbComunidad.SelectedValue
        If alta Then
            ' frmTraspasoFacturasIE takes the first row of a province, so each province has one.
            cmd.CommandText = "SELECT COUNT(CodigoProvincia) FROM IEComunidadesProvincias WHERE CodigoProvincia=@PROVINCIA"
            ' The count comes back as an Object and is converted for the comparison. A count of 1
            ' refuses the insert and keeps edit mode so that another province can be chosen.
            If cmd.ExecuteScalar <> 0 Then
                MessageBox.Show("La provincia ya está asignada. Modifique el registro existente", "Welnerio")
                Exit Sub
            End If
            cmd.CommandText = "INSERT INTO IEComunidadesProvincias (CodigoProvincia, CodigoComunidad) VALUES (@PROVINCIA, @COMUNIDAD)"
        Else
            cmd.CommandText = "UPDATE IEComunidadesProvincias SET CodigoComunidad=@COMUNIDAD WHERE CodigoProvincia=@PROVINCIA"
        End If
        ' Only on success does the form reload the grid and return to browse mode. On an error, L0
        ' shows the message and the panel stays open.
        cmd.ExecuteNonQuery()
        mostrarDatos()
        Bloqueado(False)
        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
    End Sub

    Private Sub Cancelar_Click(sender As Object, e As EventArgs) Handles Cancelar.Click
        ' Nothing has been written at this point, so leaving edit mode is enough to discard the
        ' edit.
        Bloqueado(False)
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Close()
    End Sub
End Class
