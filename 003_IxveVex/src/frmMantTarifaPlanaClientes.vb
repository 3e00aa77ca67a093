Imports System.Data.SqlClient

''' <summary>
''' View of the clients on a flat rate: table TarifaPlanaClientes (Empresa, Cliente, Tipo, Periodo,
''' Aplicacion, Importe, CodigoTarifaPlana, FechaInicio, FechaFinal), which the flat-rate screens
''' read. The code lists for Tipo and Aplicacion are not in the code, so the rows are only shown.
''' </summary>
Public Class frmMantTarifaPlanaClientes

    Private Sub frmMantTarifaPlanaClientes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mostrarDatos()
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        mostrarDatos()
    End Sub

    Private Sub mostrarDatos()
        Try
            Dim sql As String = "SELECT * FROM TarifaPlanaClientes WHERE Empresa=@Empresa"
            Dim cmd As New SqlCommand("", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            If IsNumeric(txtCliente.Text) Then
                sql &= " AND Cliente=@Cliente"
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = CInt(txtCliente.Text)
            End If
            cmd.CommandText = sql & " ORDER BY Cliente, FechaInicio"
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

    Private Sub txtCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliente.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            mostrarDatos()
        ElseIf compruebaNumero(Asc(e.KeyChar)) = 0 Then
            e.Handled = True
        End If
    End Sub
End Class
