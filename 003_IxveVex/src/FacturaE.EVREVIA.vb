Partial Public Class FacturaE
    ''' <summary>
    ''' True when the customer is named EVREVIA-CALRITOR (Abonados.NombreAbonado, by company and
    ''' customer code), as its caller says. Any error is shown and leaves False.
    ''' </summary>
    Private Function EVREVIA(cliente As Long) As Boolean
        Try
            EVREVIA = False
            Dim cmd As New SqlClient.SqlCommand("Select NombreAbonado from abonados where empresa=@Empresa and codabonado=@cliente and NombreAbonado=@Nombre ", db)
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa
            cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = cliente
            cmd.Parameters.Add("@Nombre", SqlDbType.NVarChar).Value = "EVREVIA-CALRITOR"
            Dim DA As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            DA.Fill(dt)
            If dt.Rows.Count <> 0 Then
                EVREVIA = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Function

    ''' <summary>
    ''' Twin of ContinuarIESA: hands the invoice XML to the same platform upload, for the
    ''' customer EVREVIA names.
    ''' </summary>
    Private Sub ContinuarEVREVIA(XML As String)
        ContinuarIESA(XML)
    End Sub
End Class
