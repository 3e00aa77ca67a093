' Toggling ChkMinimo simulates a click on Visualizar, but only when TxtDesde and TxtHasta both
' hold text; any error appears in a message box.
Partial Public Class frmConsulFacturasIE
    Inherits System.Windows.Forms.Form

    Private Sub ChkMinimo_CheckedChanged(sender As Object, e As EventArgs) Handles ChkMinimo.CheckedChanged
        Try
            If Me.TxtDesde.Text <> "" And Me.TxtHasta.Text <> "" Then
                Me.Visualizar.PerformClick()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
