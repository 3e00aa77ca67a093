Imports System.Data.SqlClient

''' <summary>
''' View of the REE consumption profiles of a month: table PerfilesREE (Empresa, Año, Mes, Dia, Hora,
''' Epoca and the coefficient columns), which DatosModule.CargarPerfiles, PerfiladoTarificador and
''' PerfiladorEnVuelo read. Nothing in the code writes it. (FechaCoeficiente is a column of the other
''' profile table, PerfilHorarioSistema, which PerfiladoTarificador reads by Entorno.)
''' </summary>
Public Class frmMantPerfilesREE

    Private Sub frmMantPerfilesREE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtAño.Text = Now.Year
        txtMes.Text = Now.Month
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            If Not IsNumeric(txtAño.Text) Or Not IsNumeric(txtMes.Text) Then
                MessageBox.Show("Introduzca año y mes", "Welnerio")
                Exit Sub
            End If
            Dim cmd As New SqlCommand("SELECT * FROM PerfilesREE WHERE Empresa=@Empresa AND Año=@Año AND Mes=@Mes ORDER BY Dia, Hora", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            cmd.Parameters.Add("@Año", SqlDbType.Int).Value = CInt(txtAño.Text)
            cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = CInt(txtMes.Text)
            Dim dt As New DataTable
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            gridDatos.SetDataBinding(dt, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub txtAño_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtAño.KeyPress, txtMes.KeyPress
        If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub
End Class
