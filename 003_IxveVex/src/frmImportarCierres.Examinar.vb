' Lets the user pick a folder, then shows the chosen path in txtRuta and stores it in
' rutaImportarManual. It also looks up a meter's subscriber by serial number, limited to the
' current company and to subscribers whose CondaBo is not 'Baja'.
Imports IxveVex.ArchivosManagementCierres
Imports Globales.ParameterSCADA
Imports Globales.ParameterSCADA.Exhortos
Imports WinSCP

Partial Public Class frmImportarCierres
    Inherits System.Windows.Forms.Form


    Private Sub btnExaminar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExaminar.Click
        ' After any error, the message is shown and Resume Next carries on at the statement after
        ' the one that failed.
        On Error GoTo err_Renamed

        If Examinador.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            txtRuta.Text = Examinador.SelectedPath
            rutaImportarManual = txtRuta.Text
        End If
        Exit Sub
err_Renamed:
        MessageBox.Show(Err.Description, Application.ProductName)
        Resume Next


    End Sub

    Function AbonadoContador(ByVal numeroSerie As String) As Long
        Dim comando As New SqlClient.SqlCommand("SELECT ABONADO FROM CONTADORES c left join abonados a on c.ABONADO = a.codabonado  " &
                                                         " WHERE a.EMPRESA=" & CodigoEmpresa & " AND c.NumeroSerie=@numeroSerie and CondaBo <> 'Baja'", db)
        ' A Nothing serial number is sent as an empty string.
        comando.Parameters.AddWithValue("@numeroSerie", If(numeroSerie, ""))
        Dim da As New SqlClient.SqlDataAdapter(comando)
        Dim tabla As New DataTable
        da.Fill(tabla)
        ' The result stays -1 when no row matches or ABONADO is NULL; only the first row is read.
        Dim res As Long = -1
        If tabla.Rows.Count <> 0 Then
            If tabla.Rows(0).Item(0) Is DBNull.Value Then

            Else
                res = CLng(tabla.Rows(0).Item(0))
            End If
        End If

        Return res
    End Function
End Class
