' Loads a form's settings from the database and runs its data generation on request. On load it
' reads the current company's row to set a four-digit distributor code, which defaults to "0000",
' then sets up the grid, fills the calendar combo from TIPO_CALENDARIO and sets year and month to
' today. The generate button asks for confirmation, then shows data for the chosen display mode.
' When the transfer box is ticked and the mode index is 1 or 2, it also copies consumptions.
Partial Public Class frmConsutalFacturasMLPerfiladasNuevo
    Inherits System.Windows.Forms.Form

    Private Sub frmConsutalFacturasMLPerfiladasNuevo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Resume Next shows each error and then carries on with the next statement, so later setup
        ' steps still run.
        On Error GoTo Err_Renamed

        CodigoDistribuidoraREE = "0000"
        Dim cmd As New SqlClient.SqlCommand("select * from Empresa where CodigoEmpresa=@CodigoEmpresa", db)
        cmd.Parameters.AddWithValue("@CodigoEmpresa", CodigoEmpresa)
        Dim Da As New SqlClient.SqlDataAdapter(cmd)
        Dim Dt As New DataTable
        Da.Fill(Dt)
        ' Any nonzero row count counts as true.
        If Dt.Rows.Count Then
            If Not IsDBNull(Dt.Rows(0).Item("NumEmpUniversal")) Then
                ' The number is padded to four digits; 12 becomes "0012".
                CodigoDistribuidoraREE = Format$(Dt.Rows(0).Item("NumEmpUniversal"), "0000")
            End If
        End If

        ConfigurarGrid()
        ComboCalendario()
        Me.txtAño.Text = Year(Now)
        Me.cmbMes.Text = Month(Now)

        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub ComboCalendario()
        Try
            Dim cmd As New SqlClient.SqlCommand("SELECT * FROM TIPO_CALENDARIO", db)
            Dim Da As New SqlClient.SqlDataAdapter(cmd)
            Dim Dt As New DataTable
            Da.Fill(Dt)
            ' With no rows the combo stays empty.
            If Dt.Rows.Count = 0 Then
                MessageBox.Show("No estan creados los tipos de calendarios", "Welnerio")
                Exit Sub
            End If
            For i As Integer = 0 To Dt.Rows.Count - 1
                cmbCalendario.Items.Add(Dt.Rows(i).Item("Descripcion"))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnMostrarDatos_Click(sender As Object, e As EventArgs) Handles btnGenerarDatos.Click
        On Error GoTo Err_Renamed
        If MessageBox.Show("El proceso puede tardar unos minutos. ¿Desea continuar?", "Welnerio", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.Yes Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        ' The index is shifted to start at 1; index 2 is passed as 3.
        MostrarDatosSeleccionados(cmbModoVisualizacion.SelectedIndex + 1)

        If chkTraspasarBD.Checked Then
            ' Index 0 transfers nothing.
            If cmbModoVisualizacion.SelectedIndex = 2 Then
                TraspasoConsumosPerfilados()
            ElseIf cmbModoVisualizacion.SelectedIndex = 1 Then
                TraspasoConsumosClientesPorPeriodos()
            End If
        End If
        Me.Cursor = Cursors.Arrow
        MessageBox.Show("Proceso Completado", "Welnerio")
        Exit Sub
Err_Renamed:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

End Class
