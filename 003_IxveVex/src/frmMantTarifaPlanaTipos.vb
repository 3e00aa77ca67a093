Imports System.Data.SqlClient

''' <summary>
''' View of the flat-rate plan types: table TarifaPlanaTipos (Empresa, CodigoTarifaPlana,
''' kwhControl, ...), which the flat-rate control screens (91, 93) join from TarifaPlanaClientes.
''' Only those columns are known from the code, so the rows are shown as the table holds them.
''' </summary>
Public Class frmMantTarifaPlanaTipos

    Private Sub frmMantTarifaPlanaTipos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mostrarDatos()
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        mostrarDatos()
    End Sub

    Private Sub mostrarDatos()
        Try
            Dim cmd As New SqlCommand("SELECT * FROM TarifaPlanaTipos WHERE Empresa=@Empresa ORDER BY CodigoTarifaPlana", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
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
End Class
