Imports System.Data.SqlClient

''' <summary>
''' Query of the additional invoice lines: table FacturasMLLineasAdicionales (Empresa, Cliente,
''' AñoAFacturar, MesAFacturar, Linea, ...), which the flat-rate screens and frmCapturaDiscoBanco
''' write for the next billing. Client, year and month filter only when given.
''' </summary>
Public Class frmConsultaLineasAdiFactu

    ''' <summary>
    ''' Each filter box adds its clause and its typed parameter together, so the SQL text and the
    ''' parameter list always match, and the command text is set only once all the filters are
    ''' known.
    ''' </summary>
    Private Sub Visualizar_Click(sender As Object, e As EventArgs) Handles Visualizar.Click
        Try
            Dim sql As String = "SELECT * FROM FacturasMLLineasAdicionales WHERE Empresa=@Empresa"
            Dim cmd As New SqlCommand("", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            ' IsNumeric is False for a blank box, so that filter is dropped. For example, client
            ' "123" with year and month blank gives Empresa=@Empresa AND Cliente=@Cliente. A value
            ' too large for CInt throws, and the Catch below shows the message.
            If IsNumeric(txtCliente.Text) Then
                sql &= " AND Cliente=@Cliente"
                cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = CInt(txtCliente.Text)
            End If
            If IsNumeric(txtAño.Text) Then
                sql &= " AND AñoAFacturar=@Año"
                cmd.Parameters.Add("@Año", SqlDbType.Int).Value = CInt(txtAño.Text)
            End If
            If IsNumeric(txtMes.Text) Then
                sql &= " AND MesAFacturar=@Mes"
                cmd.Parameters.Add("@Mes", SqlDbType.Int).Value = CInt(txtMes.Text)
            End If
            cmd.CommandText = sql & " ORDER BY Cliente, AñoAFacturar, MesAFacturar, Linea"
            Dim dt As New DataTable
            Dim da As New SqlDataAdapter(cmd)
            da.Fill(dt)
            ' Each click binds a new table, replacing the previous result.
            gridDatos.SetDataBinding(dt, "", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub Salir_Click(sender As Object, e As EventArgs) Handles Salir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' All three filter boxes share this handler. A key is discarded whenever compruebaNumero
    ''' returns 0 for its character code.
    ''' </summary>
    Private Sub txtCliente_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCliente.KeyPress, txtAño.KeyPress, txtMes.KeyPress
        If compruebaNumero(Asc(e.KeyChar)) = 0 Then e.Handled = True
    End Sub
End Class
