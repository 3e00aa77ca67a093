''' <summary>
''' Log viewer for the claims sent by e-mail: table LOGENVIORECLAMACION (EMPRESA, USUARIO, FECHA,
''' RECLAMACION, CodAbonado, NombreAbonado, EMAILORIGEN, EMAILDESTINO, DATOADJUNTO, CCO), written by
''' EnviaReclamacion (option 99). Reads it as frmVisuLog reads LOGENVIOEMAILPDF.
''' </summary>
Public Class frmVisuLogReclama

    Private Sub frmVisuLogReclama_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Filtrar()
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Filtrar()
    End Sub

    Private Sub Filtrar()
        Try
            gridDatos.SetDataBinding(frmVisuLog.CargarLog("LOGENVIORECLAMACION", "CodAbonado", txtFechaDesde.Text, txtFechaHasta.Text, txtCliente.Text), "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub txtFechaDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesde.KeyPress, txtFechaHasta.KeyPress, txtCliente.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            Filtrar()
        End If
    End Sub
End Class
