' Lets the user pick a year, month and two-month period, then imports every closing file whose
' name contains "S04" from a folder on a BackgroundWorker. The click handler validates input,
' stores the period and overwrite choice in form fields, and starts the worker. DoWork sends each
' file name to ProcesarS04, ProgressChanged shows the current file, and RunWorkerCompleted hides
' the loading panel and reports the end.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.IO
Imports MySql.Data.MySqlClient

Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form

    Private Sub btnSalir_Click(sender As System.Object, e As System.EventArgs) Handles btnSalir.Click
        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''' IMPORTACIÓN DE CIERRES MANUAL '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Private Sub btnImportar_Click(sender As System.Object, e As System.EventArgs) Handles btnImportar.Click
        Try

            If txtRuta.Text = "" Then
                MessageBox.Show("Debes seleccionar una ruta valida", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                txtRuta.Focus()
                Exit Sub
            End If


            'Comprobamos que los textbox esas introducidos correctamente
            If Not IsNumeric(txtanio.Text) Then
                MessageBox.Show("El año introducido no es válido", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            If Not IsNumeric(cmbMes.SelectedItem) Or Not IsNumeric(cmbBim.SelectedItem) Then
                MessageBox.Show("El periodo introducido no es válido", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            ' Both combos must be within 1 to 12. For example, a month of 13 or a period of 0 is
            ' rejected here. CInt is safe because the IsNumeric check above has already passed.
            If CInt(cmbMes.SelectedItem) < 1 Or CInt(cmbMes.SelectedItem) > 12 Or CInt(cmbBim.SelectedItem) < 1 Or CInt(cmbBim.SelectedItem) > 12 Then
                MessageBox.Show("El periodo introducido no es válido", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            año = CInt(txtanio.Text)
            mes = CInt(cmbMes.SelectedItem)
            mesBim = CInt(cmbBim.SelectedItem)

            If MessageBox.Show("Se procesarán todos los ficheros de cierres (S04) de la carpeta " & vbCrLf & "¿Desea continuar?", "Welnerio", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.OK Then
                ' The first overwrite option maps to 1 and any other option maps to 2.
                If cmbOverwrite.SelectedIndex = 0 Then
                    reemplazar = 1
                Else
                    reemplazar = 2
                End If




                ' A new worker is created on each run. Because the handlers use Handles, assigning
                ' to this field attaches them to the new instance.
                BGImportarManualCierres = New BackgroundWorker

                BGImportarManualCierres.WorkerReportsProgress = True
                BGImportarManualCierres.RunWorkerAsync()
                pnlCargandoAbonados.Visible = True
                pnlCargandoAbonados.BringToFront()
                lblCargando.Text = "...Importando ficheros..."

                ' Centres the label horizontally inside pnlCargaInt. For example, a panel 400 wide
                ' and a label 100 wide give X = 200 - 50 = 150.
                lblCargando.Location = New Point((pnlCargaInt.Width / 2) - (lblCargando.Width / 2), lblCargando.Location.Y)
            Else
                Exit Sub
            End If
        Catch ex As Exception


            MessageBox.Show("Error durante el proceso: " & ex.Message)


        End Try
    End Sub


    Private Sub BGImportarManualCierres_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BGImportarManualCierres.DoWork

        ' After an error, the message is shown and Resume Next continues from the statement after
        ' the one that failed. A failure inside ProcesarS04 therefore moves the loop on to the
        ' next file.
        On Error GoTo salir

        Dim esbi As Boolean = False
        IIf(chkReac.Checked, esbi, Not esbi)

        ' Only the top level of rutaImportarManual is scanned, and subfolders are ignored.
        For Each sFichero In My.Computer.FileSystem.GetFiles(rutaImportarManual, FileIO.SearchOption.SearchTopLevelOnly)

            ' The test is a case-sensitive match on the file name only, not on the folder path
            ' that GetFiles returns.
            If Path.GetFileName(sFichero).Contains("S04") Then
                Dim rutaImportarKWH1 As String = rutaImportarManual

                ' The file name is passed as UserState, and ProgressChanged shows it on the UI
                ' thread.
                BGImportarManualCierres.ReportProgress(0, Path.GetFileName(sFichero))

                ProcesarS04(sFichero)

            End If
        Next


        Exit Sub

salir:
        MessageBox.Show("Error durante BGde importacion ")

        Resume Next
    End Sub

    Private Sub BGImportarManualCierres_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BGImportarManualCierres.ProgressChanged
        lblFichero.Visible = True
        lblFichero.Text = "Importando fichero " & e.UserState & ""
        ' Restores the normal cursor once the first file is reported.
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub BGImportarManualCierres_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGImportarManualCierres.RunWorkerCompleted
        lblFichero.Visible = False
        pnlCargandoAbonados.Visible = False
        ' The completion message appears unless the worker's result equals "error". The loading
        ' panel is hidden in either case.
        If e.Result <> "error" Then


            MessageBox.Show("Fin del proceso.", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        End If

    End Sub

End Class
