Imports System.Data.SqlClient

''' <summary>
''' Log viewer for the invoice PDFs sent by e-mail: table LOGENVIOEMAILPDF (EMPRESA, USUARIO, FECHA,
''' EMAILORIGEN, EMAILDESTINO, DATOADJUNTO, FACTURA, CODABONADO, NOMBREABONADO, CCO), written by
''' the invoice control screens and worker 101. Their btnLog opens it. Built like frmVisuLogCurvas.
''' </summary>
Public Class frmVisuLog

    Private Sub frmVisuLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Filtrar()
    End Sub

    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Filtrar()
    End Sub

    Private Sub Filtrar()
        Try
            gridDatos.SetDataBinding(CargarLog("LOGENVIOEMAILPDF", "CODABONADO", txtFechaDesde.Text, txtFechaHasta.Text, txtCliente.Text), "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the company's rows of a send log, newest first. Each filter applies only when given;
    ''' the dates cover whole days, from 00:00 of the first to the end of the last.
    ''' </summary>
    Friend Shared Function CargarLog(ByVal Tabla As String, ByVal CampoCliente As String, ByVal Desde As String, ByVal Hasta As String, ByVal Cliente As String) As DataTable
        Dim sql As String = "SELECT * FROM " & Tabla & " WHERE EMPRESA=@EMPRESA"
        Dim cmd As New SqlCommand("", db)
        cmd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        If IsDate(Desde) Then
            sql &= " AND FECHA>=@DESDE"
            cmd.Parameters.Add("@DESDE", SqlDbType.DateTime).Value = CDate(Desde).Date
        End If
        If IsDate(Hasta) Then
            sql &= " AND FECHA<@HASTA"
            cmd.Parameters.Add("@HASTA", SqlDbType.DateTime).Value = CDate(Hasta).Date.AddDays(1)
        End If
        If IsNumeric(Cliente) Then
            sql &= " AND " & CampoCliente & "=@CLIENTE"
            cmd.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = CInt(Cliente)
        End If
        cmd.CommandText = sql & " ORDER BY FECHA DESC"
        Dim dt As New DataTable
        Dim da As New SqlDataAdapter(cmd)
        da.Fill(dt)
        Return dt
    End Function

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    Private Sub txtFechaDesde_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesde.KeyPress, txtFechaHasta.KeyPress, txtCliente.KeyPress
        ' Enter filters at once.
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            Filtrar()
        End If
    End Sub
End Class
