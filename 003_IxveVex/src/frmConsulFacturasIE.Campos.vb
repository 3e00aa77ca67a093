' Handles Enter-key navigation between the entry fields and a few toolbar actions on this form.
' Pressing Enter moves focus from txtPer to cbCom, then txtNRC, then btnGrabar. Changing the
' exemption checkbox re-runs the Visualizar click, and toolbar buttons show or hide the CSV panel
' or export the grid's data to an .xlsx file. Most handlers show errors in a message box instead
' of raising them.
Partial Public Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    Private Sub txtPer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPer.KeyPress
        ' After the message box, Resume Next continues at the statement following the one that
        ' failed.
        On Error GoTo Controlar
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            cbCom.Focus()
        End If
        Exit Sub
Controlar:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub txtNRC_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNRC.KeyPress
        On Error GoTo Controlar
        If Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            btnGrabar.Focus()
        Else
            ' Delete (127) and Backspace always pass, so a full field can still be shortened.
            If Asc(e.KeyChar) = 127 Or Asc(e.KeyChar) = Keys.Back Then
                e.Handled = False
            ElseIf txtNRC.Text.Length < 30 Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
        Exit Sub
Controlar:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub cbCom_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cbCom.KeyPress
        Try
            If Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                txtNRC.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub chExencion_CheckedChanged(sender As Object, e As EventArgs) Handles chExencion.CheckedChanged
        Try
            ' The refresh only runs once both date boxes hold text.
            If Not TxtDesde.Text = "" And Not TxtHasta.Text = "" Then
                Visualizar.PerformClick()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtPer_TextChanged(sender As Object, e As EventArgs) Handles txtPer.TextChanged

    End Sub

    Private Sub T560_Click(sender As Object, e As EventArgs) Handles T560.Click
        Try
            If PanelCsv.Visible = False Then
                ' Each opening resets the panel size and re-checks TbTodos.
                PanelCsv.Size = New Size(374, 158)
                PanelCsv.Visible = True
                TbTodos.Checked = True
                PanelCsv.BringToFront()
            Else
                PanelCsv.Visible = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try
            ' The 14-digit timestamp gives exports made in different seconds distinct file names
            ' in the application folder.
            ExcelDataTable(GridDatos.DataSource, AppPath(True) & "ExportacionExcelIE_" & Format(Date.Parse(Now), "yyyyMMddHHmmss") & ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        PanelCsv.Visible = False
    End Sub
End Class
