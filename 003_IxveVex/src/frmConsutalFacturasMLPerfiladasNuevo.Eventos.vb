' Handles the events of a form that shows consumption and invoice data for one company, year and
' month, and lets the user export it to Excel, save it to the database or load it back. The combo
' `cmbModoVisualizacion` picks one of three display modes. Each mode decides which grid is visible
' and whether the database controls appear. Save and load then branch on that same index. The
' handlers rely on shared state kept elsewhere in the class: the `db` connection, `CodigoEmpresa`
' and the `dv` view that export reads. Pressing Enter moves focus from the year box to the month
' box and then to the generate button, and most errors are shown in a message box.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient 'libreria para conectar SQL
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class frmConsutalFacturasMLPerfiladasNuevo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes the form. With On Error, any error is shown to the user and execution resumes at the
    ''' following statement.
    ''' </summary>
    Private Sub Salir_Click(sender As System.Object, e As System.EventArgs) Handles Salir.Click
        On Error GoTo vacio

        Close()
        Exit Sub

vacio:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Blanks grid cells whose formatted value is "0", so zero cells appear empty. Any other value,
    ''' such as "0.5", is left unchanged.
    ''' </summary>
    Private Sub grid_FormatText(ByVal sender As Object, ByVal e As C1.Win.C1TrueDBGrid.FormatTextEventArgs) Handles grid.FormatText
        On Error GoTo vacio

        If e.Value = "0" Then e.Value = ""
        Exit Sub

vacio:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub
    ''' <summary>
    ''' Enter (character code 13) is marked as handled so the text box does no further processing of
    ''' it, and focus moves to the month selector.
    ''' </summary>
    Private Sub txtAño_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAño.KeyPress
        On Error GoTo vacio

        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            Me.cmbMes.Focus()
        End If
        Exit Sub

vacio:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub txtAño_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAño.TextChanged

    End Sub
    ''' <summary>
    ''' Enter on the month selector moves focus to the generate button, which ends the keyboard-only
    ''' path year → month → generate.
    ''' </summary>
    Private Sub cmbMes_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbMes.KeyPress
        On Error GoTo vacio

        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            btnGenerarDatos.Focus()
        End If
        Exit Sub

vacio:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Does nothing until `dv` has been set, so there is nothing to export before data has been
    ''' generated.
    ''' </summary>
    Private Sub Exportar_Click(sender As System.Object, e As System.EventArgs) Handles Exportar.Click
        On Error GoTo vacio

        If Me.dv Is Nothing Then Exit Sub

        ' Converting the view to a table exports what `dv` currently exposes, including any filter
        ' or sort applied to it.
        Dim aux As DataTable = dv.ToTable
        ' The ExcelTmp folder under `AppPath(True)` is created on first use so the file write
        ' below has a target directory.
        If Not System.IO.Directory.Exists(AppPath(True) + "ExcelTmp\") Then
            System.IO.Directory.CreateDirectory(AppPath(True) + "ExcelTmp\")
        End If
        ' The yyyyMMdd_HHmmss timestamp gives each export a separate file name, unless two exports
        ' fall within the same second.
        ExcelDataTable(aux, AppPath(True) + "ExcelTmp\" + "ConsultaFacturasPerfiladas_" & Format(DateTime.Parse(Now), "yyyyMMdd_HHmmss") & ".xlsx", True)
        Exit Sub

vacio:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Index 2 shows `grid` and `lblHoras`, hides the calendar and offers the database buttons.
    ''' Index 0 shows `gridTarifa` with the calendar and hides every database control. Index 1 shows
    ''' `gridClientes` with the calendar plus the database controls. Any other index leaves the
    ''' layout unchanged.
    ''' </summary>
    Private Sub cmbAgrupacion_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModoVisualizacion.SelectedIndexChanged
        Try
            If cmbModoVisualizacion.SelectedIndex = 2 Then
                Me.lblCalendario.Visible = False
                Me.cmbCalendario.Visible = False
                Me.chkTraspasarBD.Visible = True
                ' Setting Checked here can raise `chkTraspasarBD_CheckedChanged`, which keeps
                ' `chkSobreescribir` in step with it.
                Me.chkTraspasarBD.Checked = True
                Me.btnGuardarBaseDatos.Visible = True
                Me.btnCargarDesdeBD.Visible = True

                Me.grid.Visible = True
                lblHoras.Visible = True


                Me.gridClientes.Visible = False
                Me.gridTarifa.Visible = False

            ElseIf cmbModoVisualizacion.SelectedIndex = 0 Then
                Me.lblCalendario.Visible = True
                Me.cmbCalendario.Visible = True
                ' The calendar choice is reset to its first entry every time modes 0 or 1 are
                ' selected.
                Me.cmbCalendario.SelectedIndex = 0
                Me.chkTraspasarBD.Visible = False
                Me.chkTraspasarBD.Checked = False
                Me.btnGuardarBaseDatos.Visible = False
                Me.btnCargarDesdeBD.Visible = False
                Me.lblHoras.Visible = False
                Me.grid.Visible = False
                Me.gridClientes.Visible = False
                Me.gridTarifa.Visible = True
            ElseIf cmbModoVisualizacion.SelectedIndex = 1 Then
                Me.lblCalendario.Visible = True
                Me.cmbCalendario.Visible = True
                Me.cmbCalendario.SelectedIndex = 0
                Me.chkTraspasarBD.Visible = True
                Me.chkTraspasarBD.Checked = True
                Me.btnGuardarBaseDatos.Visible = True
                Me.btnCargarDesdeBD.Visible = True
                Me.lblHoras.Visible = False
                Me.grid.Visible = False
                Me.gridClientes.Visible = True
                Me.gridTarifa.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' `chkSobreescribir` is only visible while `chkTraspasarBD` is checked.
    ''' </summary>
    Private Sub chkTraspasarBD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTraspasarBD.CheckedChanged
        Me.chkSobreescribir.Visible = Me.chkTraspasarBD.Checked
    End Sub
    ''' <summary>
    ''' Saving only runs after a Yes answer. Mode 2 saves profiled consumption and mode 1 saves
    ''' client consumption by period. The button is only made visible in those two modes.
    ''' </summary>
    Private Sub btnBaseDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGuardarBaseDatos.Click

        Try
            If MessageBox.Show("¿Desea guardar la información visualizada en base de datos?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.Yes Then
                Exit Sub
            End If

            If Me.cmbModoVisualizacion.SelectedIndex = 2 Then
                TraspasoConsumosPerfilados()
            ElseIf Me.cmbModoVisualizacion.SelectedIndex = 1 Then
                TraspasoConsumosClientesPorPeriodos()

            End If

            MessageBox.Show("Datos guardados", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Reloads saved rows for `CodigoEmpresa` and the year and month typed on the form, choosing
    ''' the query and target grid by display mode. The parameters are typed Int, so the year and
    ''' month text are converted when the command runs. Text that cannot be converted raises an
    ''' error that the Catch block shows.
    ''' </summary>
    Private Sub btnCargarDesdeBD_Click(sender As Object, e As EventArgs) Handles btnCargarDesdeBD.Click
        Try

            If Me.cmbModoVisualizacion.SelectedIndex = 1 Then
                ' Mode 1 renames several columns with aliases, such as FechaLecturaAnt to
                ' FechaDesde and Telegestion to Telegestionado.
                Dim cins As New SqlCommand("SELECT [Empresa],[Cliente],[Factura],[Año],[Mes],[AñoLectura],[BimLectura],[FechaLecturaAnt] as FechaDesde,[FechaLectura] as FechaHasta,[FechaFactura] ,[ActivaP1],[ActivaP2],[ActivaP3],[ActivaP4],[ActivaP5],[ActivaP6],[ReactivaP1],[ReactivaP2],[ReactivaP3],[ReactivaP4],[ReactivaP5],[ReactivaP6] ,[Tarifa] as CodigoTarifa,[NombreTarifa] as Tarifa,[Potencia],[AcFactura],[NivelTension],[Comercializadora],[AM],[CUPS],[Agregacion],[CurvaCargaTM] ,[ImportePotencia],[ImporteEnergia],[ImporteReactiva],[ImporteExcesos],[ImporteTotal],[NumFactura],[Telegestion] as Telegestionado FROM CONSUMOSCLIENTESREE WHERE EMPRESA=@EMPRESA AND AÑO=@AÑO AND MES=@MES", db)
                cins.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cins.Parameters.Add("@AÑO", SqlDbType.Int).Value = Me.txtAño.Text
                cins.Parameters.Add("@MES", SqlDbType.Int).Value = Me.cmbMes.Text
                Dim das As New SqlDataAdapter(cins)
                Dim dts As New DataTable
                das.Fill(dts)
                Me.gridClientes.SetDataBinding(dts, "", True)
                ' Columns from index 10 onward get thousands separators and no decimals. The
                ' indexes follow the column order of the SELECT above, so reordering that SELECT
                ' changes which columns are formatted.
                For i = 10 To Me.gridClientes.Columns.Count - 1
                    If i > 9 Then Me.gridClientes.Columns(i).NumberFormat = "###,##0"
                Next
                ' Each display column is autosized after binding so its width fits the loaded
                ' data.
                For i = 0 To Me.gridClientes.Columns.Count - 1
                    Me.gridClientes.Splits(0).DisplayColumns(i).AutoSize()
                Next

            ElseIf Me.cmbModoVisualizacion.SelectedIndex = 2 Then
                ' Mode 2 returns 25 hourly columns plus a Total. ISNULL counts a missing hour as
                ' 0: if hours 1–24 hold 10 each and hour 25 is NULL, Total is 240. Rows are
                ' ordered by aggregation code, then day.
                Dim cms As New SqlCommand("SELECT Dia, Codigo as Agregacion, " &
                                             "       CC_Activa01, CC_Activa02, CC_Activa03, CC_Activa04, CC_Activa05, CC_Activa06, CC_Activa07, CC_Activa08, CC_Activa09, CC_Activa10, CC_Activa11, CC_Activa12, CC_Activa13, CC_Activa14, CC_Activa15, CC_Activa16, CC_Activa17, CC_Activa18, CC_Activa19, CC_Activa20, CC_Activa21, CC_Activa22, CC_Activa23, CC_Activa24, CC_Activa25, " &
                                             "ISNULL(CC_Activa01 ,0)+ISNULL(CC_Activa02 ,0)+ISNULL(CC_Activa03 ,0)+ISNULL(CC_Activa04,0)+ISNULL(CC_Activa05,0)+ ISNULL(CC_Activa06 ,0)+ISNULL(CC_Activa07 ,0)+ISNULL(CC_Activa08 ,0)+ISNULL(CC_Activa09,0)+ISNULL(CC_Activa10,0)+  ISNULL(CC_Activa11,0) +ISNULL(CC_Activa12,0) +ISNULL(CC_Activa13 ,0)+ISNULL(CC_Activa14,0)+ISNULL(CC_Activa15,0)+ ISNULL(CC_Activa16,0) +ISNULL(CC_Activa17,0) +ISNULL(CC_Activa18 ,0)+ISNULL(CC_Activa19,0)+ISNULL(CC_Activa20,0)+ ISNULL(CC_Activa21,0) +ISNULL(CC_Activa22,0) +ISNULL(CC_Activa23 ,0)+ISNULL(CC_Activa24,0)+ISNULL(CC_Activa25,0) AS Total " &
                                              "FROM ConsumosPerfiladosREE WHERE EMPRESA=@EMPRESA AND AÑO=@AÑO AND MES=@MES order by Codigo, Dia", db)

                cms.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cms.Parameters.Add("@AÑO", SqlDbType.Int).Value = Me.txtAño.Text
                cms.Parameters.Add("@MES", SqlDbType.Int).Value = Me.cmbMes.Text
                Dim dams As New SqlDataAdapter(cms)
                Dim dtms As New DataTable
                dams.Fill(dtms)
                Me.grid.SetDataBinding(dtms, "", True)

            Else
                ' Any other mode loads every column of the client consumption table into `grid`.
                Dim cs As New SqlCommand("SELECT * FROM CONSUMOSCLIENTESREE WHERE EMPRESA=@EMPRESA AND AÑO=@AÑO AND MES=@MES", db)
                cs.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cs.Parameters.Add("@AÑO", SqlDbType.Int).Value = Me.txtAño.Text
                cs.Parameters.Add("@MES", SqlDbType.Int).Value = Me.cmbMes.Text
                Dim das As New SqlDataAdapter(cs)
                Dim dts As New DataTable
                das.Fill(dts)
                Me.grid.SetDataBinding(dts, "", True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

End Class
