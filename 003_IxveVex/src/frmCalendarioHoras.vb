Imports System.Data.SqlClient

''' <summary>
''' View of the hourly tariff calendar of a month: table CalendarioHoras (EMPRESA, CALENDARIO, TARIFA,
''' AÑO, MES, DIA, HORA1...HORA25 = tariff period of each hour), which the profiling, settlement
''' and F1 invoice code read. How the periods are generated is not in the code, so this screen only
''' shows them.
''' </summary>
Public Class frmCalendarioHoras

    Private Sub frmCalendarioHoras_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtAño.Text = Now.Year
        txtMes.Text = Now.Month
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            If Not IsNumeric(txtAño.Text) Or Not IsNumeric(txtMes.Text) Then
                MessageBox.Show("Introduzca año y mes", "Welnerio")
                Exit Sub
            End If
            Dim cmd As New SqlCommand("SELECT * FROM CalendarioHoras WHERE Empresa=@Empresa AND Año=@Año AND Mes=@Mes ORDER BY Calendario, Tarifa, Dia", db)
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
