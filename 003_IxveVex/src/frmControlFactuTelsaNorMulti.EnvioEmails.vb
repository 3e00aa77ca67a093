' Reads per-company report settings from the empresa table, builds SMTP clients from the
' mail-account fields on the form, and runs the popup panels where those accounts are edited. Each
' settings reader queries one column of the row matching CodigoEmpresa and returns 0 when the row
' or value is missing. DameSMTP picks one of four account field groups by a type letter from A to
' D, while DameSMTPIndiv uses the single individual group. Both copy the resulting settings into a
' TransferenciaDTO that the caller passes in. The account panels are centered and toggled by their
' config buttons and hidden after a successful save, the grid colors each row by its
' VariosTipoReport letter, and the individual panel reloads when the report type combo changes.
Partial Public Class frmControlFactuTelsaNorMulti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the DosReport column of the current company's empresa row through db, with
    ''' CodigoEmpresa bound as a parameter. A missing row or a NULL value yields 0, and any other
    ''' value is converted to Long on return.
    ''' </summary>
    Public Function DosReport() As Long
        ' Any error shows its description and resumes at the next statement. If Fill fails, dt
        ' stays empty, Rows.Count is 0, and the function returns 0.
        On Error GoTo error1
        Dim dt As New DataTable
            Dim dtCmd As New SqlClient.SqlCommand("Select DosReport from empresa where codigoempresa=@codigoempresa", db)
            dtCmd.Parameters.AddWithValue("@codigoempresa", CodigoEmpresa)
            Dim dAdapt As New SqlClient.SqlDataAdapter(dtCmd)
            dAdapt.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If dt.Rows(0).Item("DosReport") IsNot DBNull.Value Then
                    Return (dt.Rows(0).Item("DosReport"))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
            Exit Function
error1:
            MsgBox(Err.Description)
            Resume Next
    End Function
    ''' <summary>
    ''' Same lookup as DosReport but reads DNIPDF. It gives 0 when the company row is missing or the
    ''' column is NULL.
    ''' </summary>
    Public Function NombreNIFparaPDF() As Long
        On Error GoTo error1
        Dim dt As New DataTable
            Dim dtCmd As New SqlClient.SqlCommand("Select DNIPDF from empresa where codigoempresa=@codigoempresa", db)
            dtCmd.Parameters.AddWithValue("@codigoempresa", CodigoEmpresa)
            Dim dAdapt As New SqlClient.SqlDataAdapter(dtCmd)
            dAdapt.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If dt.Rows(0).Item("DNIPDF") IsNot DBNull.Value Then
                    Return (dt.Rows(0).Item("DNIPDF"))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
            Exit Function
error1:
            MsgBox(Err.Description)
            Resume Next
    End Function
    ''' <summary>
    ''' Same lookup as DosReport but reads TresReport, with 0 for a missing row or a NULL value.
    ''' </summary>
    Public Function TresReport() As Long
        On Error GoTo error1
        Dim dt As New DataTable
            Dim dtCmd As New SqlClient.SqlCommand("Select TresReport from empresa where codigoempresa=@codigoempresa", db)
            dtCmd.Parameters.AddWithValue("@codigoempresa", CodigoEmpresa)
            Dim dAdapt As New SqlClient.SqlDataAdapter(dtCmd)
            dAdapt.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If dt.Rows(0).Item("TresReport") IsNot DBNull.Value Then
                    Return (dt.Rows(0).Item("TresReport"))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
            Exit Function
error1:
            MsgBox(Err.Description)
            Resume Next
    End Function
    ''' <summary>
    ''' Same lookup as DosReport but reads CuatroReport, with 0 for a missing row or a NULL value.
    ''' </summary>
    Public Function CuatroReport() As Long
        On Error GoTo error1
        Dim dt As New DataTable
            Dim dtCmd As New SqlClient.SqlCommand("Select CuatroReport from empresa where codigoempresa=@codigoempresa", db)
            dtCmd.Parameters.AddWithValue("@codigoempresa", CodigoEmpresa)
            Dim dAdapt As New SqlClient.SqlDataAdapter(dtCmd)
            dAdapt.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If dt.Rows(0).Item("CuatroReport") IsNot DBNull.Value Then
                    Return (dt.Rows(0).Item("CuatroReport"))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
            Exit Function
error1:
            MsgBox(Err.Description)
            Resume Next
    End Function

#Region "SMTP"
    ''' <summary>
    ''' Builds an SMTP client from the field group chosen by TipoCliente and mirrors its settings
    ''' into objTransfer. objTransfer is passed ByRef so the caller's variable receives them.
    ''' </summary>
    Private Function DameSMTP(TipoCliente As String, ByRef objTransfer As TransferenciaDTO) As System.Net.Mail.SmtpClient
        Dim sTMP As System.Net.Mail.SmtpClient = Nothing
        Try


            ' Only the letters A, B, C and D are handled. Any other value leaves sTMP as Nothing
            ' and objTransfer unchanged.
            If TipoCliente = "A" Then
                ' Both port and user must be filled in. If either is empty, no client is created
                ' and Nothing is returned for this type.
                If txtPuertoSMTP.Text <> "" And txtUsuario.Text <> "" Then
                    sTMP = New System.Net.Mail.SmtpClient()
                    ' The password box may be empty. The credential is still built with an empty
                    ' password.
                    Dim nc As New System.Net.NetworkCredential(txtUsuario.Text, txtPassword.Text)
                    ' UseDefaultCredentials is set to False before Credentials is assigned,
                    ' because setting it to False clears Credentials on SmtpClient. Reversing the
                    ' two lines would drop the account login.
                    sTMP.UseDefaultCredentials = False
                    sTMP.Credentials = nc
                    sTMP.Host = txtSMTP.Text
                    ' Non-numeric port text makes Integer.Parse throw after sTMP exists. The catch
                    ' shows the message, and the partly built client is still returned without its
                    ' port, SSL flag or objTransfer updates.
                    sTMP.Port = Integer.Parse(txtPuertoSMTP.Text)
                    sTMP.EnableSsl = chkSSL.Checked

                    If txtUsuario.Text <> "" Then objTransfer.user = txtUsuario.Text
                    ' An empty password leaves objTransfer.passw holding whatever value it had
                    ' before.
                    If txtPassword.Text <> "" Then objTransfer.passw = txtPassword.Text

                    ' objTransfer receives the same values that were just set on the client, so
                    ' both describe one account.
                    objTransfer.UseDefaultCredentials = sTMP.UseDefaultCredentials
                    objTransfer.Host = sTMP.Host
                    objTransfer.Port = sTMP.Port
                    objTransfer.EnableSsl = sTMP.EnableSsl

                End If

            ElseIf TipoCliente = "B" Then

                ' Same construction as type A, using the B account fields and chkSSLB.
                If txtPuertoSMTPB.Text <> "" And txtUsuarioB.Text <> "" Then
                    sTMP = New System.Net.Mail.SmtpClient()
                    Dim nc As New System.Net.NetworkCredential(txtUsuarioB.Text, txtPasswordB.Text)
                    sTMP.UseDefaultCredentials = False
                    sTMP.Credentials = nc
                    sTMP.Host = txtSMTPB.Text
                    sTMP.Port = Integer.Parse(txtPuertoSMTPB.Text)
                    sTMP.EnableSsl = chkSSLB.Checked


                    If txtUsuarioB.Text <> "" Then objTransfer.user = txtUsuarioB.Text
                    If txtPasswordB.Text <> "" Then objTransfer.passw = txtPasswordB.Text
                    objTransfer.UseDefaultCredentials = sTMP.UseDefaultCredentials
                    objTransfer.Host = sTMP.Host
                    objTransfer.Port = sTMP.Port
                    objTransfer.EnableSsl = sTMP.EnableSsl

                End If

            ElseIf TipoCliente = "C" Then
                ' Same construction as type A, using the C account fields and chkSSLc.
                If txtPuertoSMTPc.Text <> "" And txtUsuarioC.Text <> "" Then
                    sTMP = New System.Net.Mail.SmtpClient()
                    Dim nc As New System.Net.NetworkCredential(txtUsuarioC.Text, txtPasswordC.Text)
                    sTMP.UseDefaultCredentials = False
                    sTMP.Credentials = nc
                    sTMP.Host = txtSMTPc.Text
                    sTMP.Port = Integer.Parse(txtPuertoSMTPc.Text)
                    sTMP.EnableSsl = chkSSLc.Checked


                    If txtUsuarioC.Text <> "" Then objTransfer.user = txtUsuarioC.Text
                    If txtPasswordC.Text <> "" Then objTransfer.passw = txtPasswordC.Text
                    objTransfer.UseDefaultCredentials = sTMP.UseDefaultCredentials
                    objTransfer.Host = sTMP.Host
                    objTransfer.Port = sTMP.Port
                    objTransfer.EnableSsl = sTMP.EnableSsl
                End If

            ElseIf TipoCliente = "D" Then
                ' Same construction as type A, using the D account fields and chkSSLD.
                If txtPuertoSMTPD.Text <> "" And txtUsuarioD.Text <> "" Then
                    sTMP = New System.Net.Mail.SmtpClient()
                    Dim nc As New System.Net.NetworkCredential(txtUsuarioD.Text, txtPasswordD.Text)
                    sTMP.UseDefaultCredentials = False
                    sTMP.Credentials = nc
                    sTMP.Host = txtSMTPD.Text
                    sTMP.Port = Integer.Parse(txtPuertoSMTPD.Text)
                    sTMP.EnableSsl = chkSSLD.Checked

                    If txtUsuarioD.Text <> "" Then objTransfer.user = txtUsuarioD.Text
                    If txtPasswordD.Text <> "" Then objTransfer.passw = txtPasswordD.Text
                    objTransfer.UseDefaultCredentials = sTMP.UseDefaultCredentials
                    objTransfer.Host = sTMP.Host
                    objTransfer.Port = sTMP.Port
                    objTransfer.EnableSsl = sTMP.EnableSsl
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


        ' The caller gets Nothing for an unknown letter or an incomplete field group, so the
        ' result must be checked before sending.
        Return sTMP
    End Function
    ''' <summary>
    ''' Builds the client from the single individual account fields, whatever TipoCliente holds.
    ''' </summary>
    Private Function DameSMTPIndiv(TipoCliente As String, ByRef objTRansfer As TransferenciaDTO) As System.Net.Mail.SmtpClient
        Dim sTMP As System.Net.Mail.SmtpClient = Nothing
        Try



            ' Only the port is required here. The user may be empty and the client is still
            ' created.
            If txtPuertoSMTPIndiv.Text <> "" Then
                sTMP = New System.Net.Mail.SmtpClient()
                Dim nc As New System.Net.NetworkCredential(txtUsuarioIndiv.Text, txtPasswordIndiv.Text)
                sTMP.UseDefaultCredentials = False
                sTMP.Credentials = nc
                sTMP.Host = txtSMTPIndiv.Text
                ' A non-numeric port throws here and the partly configured client is returned, as
                ' in DameSMTP.
                sTMP.Port = Integer.Parse(txtPuertoSMTPIndiv.Text)
                sTMP.EnableSsl = chkSSLIndiv.Checked


                ' User and password are copied unconditionally, so empty boxes overwrite
                ' objTRansfer's earlier values with empty strings.
                objTRansfer.user = txtUsuarioIndiv.Text
                objTRansfer.passw = txtPasswordIndiv.Text
                objTRansfer.UseDefaultCredentials = sTMP.UseDefaultCredentials
                objTRansfer.Host = sTMP.Host
                objTRansfer.Port = sTMP.Port
                objTRansfer.EnableSsl = sTMP.EnableSsl

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


        Return sTMP
    End Function
#End Region

    Private Sub btnConfigMailB_Click(sender As Object, e As EventArgs) Handles btnConfigMailB.Click
        ' Centers the panel on the form's outer size. For example, form width 1001 and panel width
        ' 300 give 500.5 - 150 = 350.5, and the conversion to Integer rounds this to 350.
        PanelCuentaCorreoB.Location = New System.Drawing.Point((Me.Width / 2) - (PanelCuentaCorreoB.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoB.Height / 2))
        PanelCuentaCorreoB.BringToFront()
        ' Toggles visibility, so clicking the config button again closes the panel without saving.
        PanelCuentaCorreoB.Visible = Not PanelCuentaCorreoB.Visible
    End Sub

    Private Sub btnCancelMAilB_Click(sender As Object, e As EventArgs) Handles btnCancelMAilB.Click
        PanelCuentaCorreoB.Visible = False
    End Sub

    Private Sub btnOKMailB_Click(sender As Object, e As EventArgs) Handles btnOKMailB.Click

        Try
            ' If the save throws, control jumps to the catch before the next line, so the panel
            ' stays open with the entered data.
            GuardarDatosEmailB()
            PanelCuentaCorreoB.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub btnConfigMailD_Click(sender As Object, e As EventArgs) Handles btnConfigMailD.Click
        ' Same centering and toggling as the B panel, applied to the D account panel.
        PanelCuentaCorreoD.Location = New System.Drawing.Point((Me.Width / 2) - (PanelCuentaCorreoD.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoD.Height / 2))
        PanelCuentaCorreoD.BringToFront()
        PanelCuentaCorreoD.Visible = Not PanelCuentaCorreoD.Visible
    End Sub

    Private Sub btnCancelMAilD_Click(sender As Object, e As EventArgs) Handles btnCancelMAilD.Click
        PanelCuentaCorreoD.Visible = False
    End Sub

    Private Sub btnOKMailD_Click(sender As Object, e As EventArgs) Handles btnGuardarEmailD.Click
        Try
            ' The panel is hidden only after GuardarDatosEmailD returns without an exception.
            GuardarDatosEmailD()
            PanelCuentaCorreoD.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnGuardarEmailC_Click(sender As Object, e As EventArgs) Handles btnGuardarEmailC.Click
        Try
            ' The panel is hidden only after GuardarDatosEmailC returns without an exception.
            GuardarDatosEmailC()
            PanelCuentaCorreoC.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnCancelEmailC_Click(sender As Object, e As EventArgs) Handles btnCancelEmailC.Click
        PanelCuentaCorreoC.Visible = False
    End Sub

    Private Sub btnConfigMailC_Click(sender As Object, e As EventArgs) Handles btnConfigMailC.Click
        ' Same centering and toggling as the B panel, applied to the C account panel.
        PanelCuentaCorreoC.Location = New System.Drawing.Point((Me.Width / 2) - (PanelCuentaCorreoC.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoC.Height / 2))
        PanelCuentaCorreoC.BringToFront()
        PanelCuentaCorreoC.Visible = Not PanelCuentaCorreoC.Visible

    End Sub


    ''' <summary>
    ''' Chooses each row's colors from the displayed text of its VariosTipoReport cell. The letters
    ''' B to V each get a background, and the text is always black.
    ''' </summary>
    Private Sub gridDatos_FetchRowStyle(sender As Object, e As C1.Win.C1TrueDBGrid.FetchRowStyleEventArgs) Handles gridDatos.FetchRowStyle
        Try
            ' The comparison uses the cell's display text and is case-sensitive, so a lowercase
            ' "b" falls through to the white default.
            If gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "B" Then
                e.CellStyle.BackColor = Color.PaleGreen
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "C" Then
                e.CellStyle.BackColor = Color.FromArgb(255, 221, 221)
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "D" Then
                e.CellStyle.BackColor = Color.SkyBlue
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "E" Then
                e.CellStyle.BackColor = Color.Khaki
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "F" Then
                e.CellStyle.BackColor = Color.DarkGray
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "G" Then
                e.CellStyle.BackColor = Color.IndianRed
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "H" Then
                e.CellStyle.BackColor = Color.FromArgb(249, 200, 125)
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "I" Then
                e.CellStyle.BackColor = Color.Olive
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "J" Then
                e.CellStyle.BackColor = Color.Sienna
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "K" Then
                e.CellStyle.BackColor = Color.RoyalBlue
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "L" Then
                e.CellStyle.BackColor = Color.DarkOrchid
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "M" Then
                e.CellStyle.BackColor = Color.Red
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "N" Then
                e.CellStyle.BackColor = Color.DarkOrange
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "O" Then
                e.CellStyle.BackColor = Color.Plum
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "P" Then
                e.CellStyle.BackColor = Color.Chartreuse
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "Q" Then
                e.CellStyle.BackColor = Color.DeepPink
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "R" Then
                e.CellStyle.BackColor = Color.Yellow
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "S" Then
                e.CellStyle.BackColor = Color.Tan
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "T" Then
                e.CellStyle.BackColor = Color.Crimson
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "U" Then
                e.CellStyle.BackColor = Color.ForestGreen
                e.CellStyle.ForeColor = Color.Black
            ElseIf gridDatos.Columns.Item("VariosTipoReport").CellText(e.Row).ToString = "V" Then
                e.CellStyle.BackColor = Color.Indigo
                e.CellStyle.ForeColor = Color.Black
            Else
                ' Any other text, including "A" or an empty cell, gets a white background.
                e.CellStyle.BackColor = Color.White
                e.CellStyle.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnInfoColores_Click(sender As Object, e As EventArgs) Handles btnInfoColores.Click
        ' Toggles the color legend panel and brings it to the front so it is not hidden behind
        ' other panels.
        PanelInfoColores.Visible = Not PanelInfoColores.Visible
        PanelInfoColores.BringToFront()
    End Sub

    Private Sub btnAdjuntar_Click(sender As Object, e As EventArgs) Handles btnAdjuntar.Click
        Try
            ' Only OK and Cancel are handled. Any other dialog result leaves the label and
            ' AdjuntoExtra as they were.
            Select Case Examinador.ShowDialog()
                Case DialogResult.OK
                    lblFicheroAdjuntar.Text = Examinador.FileName
                    ' AdjuntoExtra records that an extra file was chosen. Its path is kept in
                    ' lblFicheroAdjuntar.Text.
                    AdjuntoExtra = True
                Case DialogResult.Cancel
                    lblFicheroAdjuntar.Text = "Sin Archivos Adjuntos"
                    AdjuntoExtra = False
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub filtroTodas_CheckedChanged(sender As Object, e As EventArgs) Handles filtroTodas.CheckedChanged

    End Sub

    Private Sub filtroEnviadas_CheckedChanged(sender As Object, e As EventArgs) Handles filtroEnviadas.CheckedChanged

    End Sub

    Private Sub btnExcel_Click(sender As Object, e As EventArgs) Handles btnExcel.Click
        Try
            ' Exports the grid's current data source to a file under AppPath(True). The name
            ' carries a yyyyMMdd_HHmmss timestamp, so exports made in different seconds do not
            ' overwrite each other.
            ExcelDataTable(gridDatos.DataSource, AppPath(True) & "ListadoEmailFacturasGas_" & Format(Date.Parse(Now), "yyyyMMdd_HHmmss") & ".xlsx", True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same lookup as DosReport but reads the company's VariosTipoReport column. This is the column
    ''' name the grid colors rows by, and a missing row or NULL gives 0.
    ''' </summary>
    Public Function VariosTipoReport() As Long
        On Error GoTo error1
        Dim dt As New DataTable
            Dim dtCmd As New SqlClient.SqlCommand("Select VariosTipoReport from empresa where codigoempresa=@codigoempresa", db)
            dtCmd.Parameters.AddWithValue("@codigoempresa", CodigoEmpresa)
            Dim dAdapt As New SqlClient.SqlDataAdapter(dtCmd)
            dAdapt.Fill(dt)
            If dt.Rows.Count <> 0 Then
                If dt.Rows(0).Item("VariosTipoReport") IsNot DBNull.Value Then
                    Return (dt.Rows(0).Item("VariosTipoReport"))
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
            Exit Function
error1:
            MsgBox(Err.Description)
            Resume Next
    End Function

    Private Sub btnConfigMailIndiv_Click(sender As Object, e As EventArgs) Handles btnConfigMailIndiv.Click
        ' Centers and toggles the individual account panel using the same arithmetic as the B
        ' panel.
        PanelCuentaCorreoIndiv.Location = New System.Drawing.Point((Me.Width / 2) - (PanelCuentaCorreoIndiv.Width / 2), (Me.Height / 2) - (PanelCuentaCorreoIndiv.Height / 2))
        PanelCuentaCorreoIndiv.BringToFront()
        PanelCuentaCorreoIndiv.Visible = Not PanelCuentaCorreoIndiv.Visible
    End Sub

    Private Sub btnCancelMAilIndiv_Click(sender As Object, e As EventArgs) Handles btnCancelMAilIndiv.Click
        PanelCuentaCorreoIndiv.Visible = False
    End Sub

    Private Sub btnOKMailIndiv_Click(sender As Object, e As EventArgs) Handles btnOKMailIndiv.Click
        Try
            ' A report type must be chosen first. Otherwise the message is shown and the panel
            ' stays open with nothing saved.
            If cbTipo.Text = "" Then
                MessageBox.Show("Debe seleccionar Tipo de Report")
                Exit Sub
            End If
            GuardarDatosEmailIndiv()
            PanelCuentaCorreoIndiv.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub cbTipo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTipo.SelectedIndexChanged
        ' Runs on every change of SelectedIndex, including changes made in code.
        ' CargarDatosEmailIndiv is called first and MostrarDatosEmailIndiv after it.
        CargarDatosEmailIndiv()
        MostrarDatosEmailIndiv()
    End Sub

End Class
