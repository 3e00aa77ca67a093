' On form load, fills the year box with the current year and selects the first entry of cmbBim,
' cmbMes and cmbOverwrite.
Imports C1.Win.C1TrueDBGrid
Imports MySql.Data.MySqlClient

Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form

    Private Sub frmImportarCierres_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            txtanio.Text = Now.Year
            ' Setting index 0 on an empty list throws, which the Catch turns into a message box.
            cmbBim.SelectedIndex = 0
            cmbMes.SelectedIndex = 0
            cmbOverwrite.SelectedIndex = 0

        Catch ex As Exception
            MessageBox.Show(Err.Description, "Welnerio")
        End Try
    End Sub
End Class
