' Drives the e-mail sending screen for client invoice PDFs. The sort, filter, date-range and
' client-range controls all call MostrarDatos to reload dtDatos and the grid, and every handler
' that acts on a selection uses the grid's selected row indexes directly as row indexes into
' dtDatos. Enviar_Click walks the selected rows, looks up each client's address and message
' language in Abonados, and sends the PDF through one SmtpClient built from the mail settings
' panel. It then writes a LOGENVIOEMAILPDF row and stamps the send date in FACTURASPDFCLIENTES.
' btnMarcar_Click sets or clears that same stamp without sending mail.
Imports System.Drawing.Printing
Imports C1.Win.C1TrueDBGrid.Util
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports System.IO

Partial Public Class frmControlFactuTelsaNor
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shared by the three sort options, so any sort click reloads the data. If an error occurs,
    ''' the message is shown and Resume Next carries on to Exit Sub.
    ''' </summary>
    Private Sub ordenCliente_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ordenFactura.Click, ordenFechaFactura.Click, ordenCliente.Click
        On Error GoTo L0

        MostrarDatos()

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Shared by every send-state and channel filter option; each click reloads through
    ''' MostrarDatos using the filter now chosen.
    ''' </summary>
    Private Sub filtroEmail_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles filtroEnviadas.Click, filtroPendientes.Click, filtroTodas.Click, filtroWeb.Click, filtroEmail.Click
        On Error GoTo L0

        MostrarDatos()


        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Sends each selected invoice PDF by e-mail, one message per row. Errors do not stop the loop,
    ''' because the L0 handler records them and resumes. At the end the run summary is written to
    ''' logEnvio.txt.
    ''' </summary>
    Private Sub Enviar_Click(sender As System.Object, e As System.EventArgs) Handles Enviar.Click
        On Error GoTo L0
        ' errorEnvio acts as a per-row "go ahead" flag. Enviado marks that the current row's send
        ' did not raise an error. hayFallo stays True for the rest of the run once any row fails,
        ' and it decides whether the log file is opened at the end.
        Dim errorEnvio As Boolean = False
        Dim Enviado As Boolean
        Dim hayFallo As Boolean = False
        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("Debe seleccionar algún Registro", "Welnerio")
            Exit Sub
        End If
        ' Collects failure lines and success lines alike; the whole text becomes the contents of
        ' logEnvio.txt.
        Dim strError As String = ""
        Dim strCorreEnvio As String = ""
        If MessageBox.Show("¿Desea enviar las Facturas Seleccionadas por E-mail?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub

        PanelEnvio.BringToFront()
        PanelEnvio.Visible = True
        ' One progress step per selected row, including rows that are later skipped.
        pbrEnvio.Maximum = gridDatos.SelectedRows.Count

        Dim SMTP As New System.Net.Mail.SmtpClient()

        ' Built once and reused for every sent row. Company, user, sender address and BCC stay
        ' fixed for the run, and the remaining parameters are filled in per row just before each
        ' insert.
        Dim comLogEmail As SqlCommand = New SqlCommand("INSERT INTO LOGENVIOEMAILPDF (EMPRESA,USUARIO,FECHA,EMAILORIGEN,EMAILDESTINO,DATOADJUNTO,FACTURA,CODABONADO,NOMBREABONADO,CCO) VALUES (@EMPRESA,@USUARIO,@FECHA,@EMAILORIGEN,@EMAILDESTINO,@DATOADJUNTO,@FACTURA,@CODABONADO,@NOMBREABONADO,@CCO)", db)
        comLogEmail.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
        comLogEmail.Parameters.Add("@USUARIO", SqlDbType.Int).Value = Datos.CodigoUsuario
        comLogEmail.Parameters.Add("@FECHA", SqlDbType.DateTime)
        comLogEmail.Parameters.Add("@EMAILORIGEN", SqlDbType.NVarChar).Value = txtDireccion.Text
        comLogEmail.Parameters.Add("@EMAILDESTINO", SqlDbType.NVarChar)
        comLogEmail.Parameters.Add("@DATOADJUNTO", SqlDbType.NVarChar)
        comLogEmail.Parameters.Add("@FACTURA", SqlDbType.NVarChar)
        comLogEmail.Parameters.Add("@CODABONADO", SqlDbType.Int)
        comLogEmail.Parameters.Add("@NOMBREABONADO", SqlDbType.NVarChar)
        comLogEmail.Parameters.Add("@CCO", SqlDbType.NVarChar).Value = txtCCO.Text

        ' The SMTP settings are read once from the account panel. A non-numeric port makes
        ' Integer.Parse raise an error, which L0 records in strError before execution resumes.
        SMTP.Credentials = New System.Net.NetworkCredential(txtUsuario.Text, txtPassword.Text)
        SMTP.Host = txtSMTP.Text
        SMTP.Port = Integer.Parse(txtPuertoSMTP.Text)
        SMTP.EnableSsl = chkSSL.Checked

        For i = 0 To gridDatos.SelectedRows.Count - 1
            ' Both flags are reset at the start of each row, so a failure on an earlier row does
            ' not suppress sending or logging for this one.
            Enviado = True
            errorEnvio = True
            pbrEnvio.Value = i + 1

            Label3.Refresh()

            Dim rowActual As Integer = i

            ' Rows without a PDF path are skipped silently and add no line to the log.
            If dtDatos.Rows(gridDatos.SelectedRows.Item(i))("NombrePDF") Is DBNull.Value Then
                Continue For
            End If

            Dim comEnvioMail As SqlCommand = New SqlCommand("Select EmailEnvio,EmailFactu,EmailTitular,[E-mail] from Abonados where empresa=@EMPRESA and CodAbonado=@CODABONADO", db)
            comEnvioMail.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
            comEnvioMail.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Cliente")
            Dim dapEmail As SqlDataAdapter = New SqlDataAdapter(comEnvioMail)
            Dim dtMail As DataTable = New DataTable
            dapEmail.Fill(dtMail)
            strCorreEnvio = ""
            If dtMail.Rows.Count <> 0 Then
                ' The first non-null, non-empty column in the order EmailEnvio, EmailFactu,
                ' EmailTitular, E-mail wins. For example, if EmailEnvio is NULL and EmailFactu
                ' holds an empty string, strCorreEnvio is still "" and EmailTitular is tried next.
                If strCorreEnvio = "" Then If Not dtMail.Rows(0)("EmailEnvio") Is DBNull.Value Then strCorreEnvio = dtMail.Rows(0)("EmailEnvio").ToString()
                If strCorreEnvio = "" Then If Not dtMail.Rows(0)("EmailFactu") Is DBNull.Value Then strCorreEnvio = dtMail.Rows(0)("EmailFactu").ToString()
                If strCorreEnvio = "" Then If Not dtMail.Rows(0)("EmailTitular") Is DBNull.Value Then strCorreEnvio = dtMail.Rows(0)("EmailTitular").ToString()
                If strCorreEnvio = "" Then If Not dtMail.Rows(0)("E-mail") Is DBNull.Value Then strCorreEnvio = dtMail.Rows(0)("E-mail").ToString()
            End If
            dtMail = Nothing
            ' If no address is found, the row gets a failure line, sending is skipped through
            ' errorEnvio, and hayFallo makes the log open at the end.
            If strCorreEnvio = "" Then
                strError &= "No se ha encontrado E-mail en el cliente " & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Cliente") & ". " & vbNewLine
                errorEnvio = False
                hayFallo = True
            End If

            If errorEnvio Then

                Dim PDFAadjuntar As String = dtDatos.Rows(gridDatos.SelectedRows.Item(i))("NombrePDF")


                Dim txtCliente As String = ""
                Dim idioma As String
                ' The text template is chosen by the value of the client's CORTE column.
                ' ExecuteScalar, unlike Fill, needs db to be open already.
                Dim comIdioma As SqlCommand = New SqlCommand("SELECT CORTE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                comIdioma.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                comIdioma.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Cliente")
                idioma = comIdioma.ExecuteScalar.ToString

                Dim comTextoMail As SqlCommand = New SqlCommand("SELECT TEXTO FROM TEXTOSEMAIL WHERE EMPRESA=@EMPRESA AND IDIOMA=@IDIOMA", db)
                comTextoMail.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                comTextoMail.Parameters.Add("@IDIOMA", SqlDbType.NVarChar).Value = idioma
                Dim dapTextoMail As SqlDataAdapter = New SqlDataAdapter(comTextoMail)
                Dim dtTextoMail As DataTable = New DataTable
                dapTextoMail.Fill(dtTextoMail)
                Dim Textel As String = ""
                If dtTextoMail.Rows.Count <> 0 Then
                    ' Only the first column of the first matching row is used as the template.
                    Textel = dtTextoMail.Rows(0)(0)
                End If
                If Textel <> "" Then
                    txtCliente = Textel
                End If

                ' With no template, a default Spanish text is built. With a template, a line like
                ' "Nº 1234 --- " followed by the invoice date in dd/MM/yyyy is appended after a
                ' blank line, and the signature follows immediately with no separator.
                If txtCliente = "" Then
                    txtCliente = "Estimado Cliente, " & vbNewLine & "De acuerdo con el servicio de envío de facturas en PDF a través de E-Mail, le adjuntamos la factura Nº " & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Factura") & " de Fecha " & Format(dtDatos.Rows(gridDatos.SelectedRows.Item(i))("FechaFactura"), "dd/MM/yyyy") & "." & vbNewLine & vbNewLine & txtFirma.Text
                Else
                    txtCliente &= vbNewLine & vbNewLine & "Nº " & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Factura") & " --- " & Format(dtDatos.Rows(gridDatos.SelectedRows.Item(i))("FechaFactura"), "dd/MM/yyyy") & txtFirma.Text
                End If

                Dim MensajeTexto As MailMessage = New MailMessage
                Dim mails() As String = strCorreEnvio.Split(";")
                For ii As Integer = 0 To mails.Length - 1
                    If mails(ii).Trim <> "" Then MensajeTexto.To.Add(mails(ii))
                Next

                If txtCCO.Text.Trim <> "" Then
                    ' Every piece of the BCC text, split on ";", is added to the message as it
                    ' stands.
                    Dim CC() As String = txtCCO.Text.Split(";")
                    For ii As Integer = 0 To CC.Length - 1
                        MensajeTexto.Bcc.Add(CC(ii))
                    Next
                End If

                MensajeTexto.From = New MailAddress(txtDireccion.Text, txtNombreMostrar.Text, System.Text.Encoding.UTF8)
                MensajeTexto.Subject = txtAsunto.Text.ToString()
                MensajeTexto.SubjectEncoding = System.Text.Encoding.UTF8
                MensajeTexto.Body = txtCliente
                MensajeTexto.BodyEncoding = System.Text.Encoding.UTF8
                MensajeTexto.Priority = System.Net.Mail.MailPriority.Normal
                MensajeTexto.IsBodyHtml = False

                ' The attachment is opened from the file path stored in NombrePDF.
                Dim adjunto As System.Net.Mail.Attachment = New System.Net.Mail.Attachment(PDFAadjuntar)
                MensajeTexto.Attachments.Add(adjunto)


                ' If Send raises an error, L0 sets Enviado to False and Resume Next continues at
                ' the If Enviado test. The database log, the send stamp and the success line are
                ' then skipped for that row.
                SMTP.Send(MensajeTexto)

                If Enviado Then

                    ' Per-row values for the shared log command. The destination records the full
                    ' address string, including any ";" separators.
                    comLogEmail.Parameters("@FECHA").Value = Now
                    comLogEmail.Parameters("@EMAILDESTINO").Value = strCorreEnvio
                    comLogEmail.Parameters("@DATOADJUNTO").Value = PDFAadjuntar
                    comLogEmail.Parameters("@FACTURA").Value = dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Factura").ToString()
                    comLogEmail.Parameters("@CODABONADO").Value = dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Cliente").ToString()
                    comLogEmail.Parameters("@NOMBREABONADO").Value = dtDatos.Rows(gridDatos.SelectedRows.Item(i))("NombreTitular").ToString()

                    If db.State <> ConnectionState.Open Then db.Open()
                    comLogEmail.ExecuteNonQuery()

                    ' Stamps the invoice as sent by this user now; this same stamp is what
                    ' btnMarcar_Click sets or clears.
                    Dim comSQL As SqlCommand = New SqlCommand("UPDATE FACTURASPDFCLIENTES SET FECHAENVIADO=@FECHAGEN, GESTORENVIADO=@GESTORGEN WHERE EMPRESA=@EMPRESA AND FACTURA=@FAC ", db)
                    comSQL.Parameters.Add("@FECHAGEN", SqlDbType.DateTime).Value = Now
                    comSQL.Parameters.Add("@GESTORGEN", SqlDbType.Int).Value = Datos.CodigoUsuario
                    comSQL.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                    comSQL.Parameters.Add("@FAC", SqlDbType.Int).Value = dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Factura")

                    If db.State <> ConnectionState.Open Then db.Open()
                    comSQL.ExecuteNonQuery()
                End If
                MensajeTexto.Dispose()
                ' Success lines go into the same strError text as failures, so the log file lists
                ' both.
                If Enviado Then strError &= "Cliente " & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Cliente") & ". " & "Factura: " & dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Factura") & " Enviada. Al E-Mail: " & strCorreEnvio & " ." & vbNewLine
            End If

        Next

        ' The log file is written once, after the loop, and replaces any earlier file with the
        ' same path.
        Dim logEnvio As StreamWriter = New IO.StreamWriter(AppPath(True) & "logEnvio.txt")
        logEnvio.WriteLine(strError)
        logEnvio.Flush()

        ' Reloads so that the new send stamps show up under the current filter.
        MostrarDatos()
        Me.Refresh()
        logEnvio.Dispose()
        logEnvio = Nothing
        PanelEnvio.Visible = False

        ' The summary message depends on whether any row failed during the loop.
        If Not hayFallo Then
            MessageBox.Show("Proceso Completado", "Welnerio")
        Else
            MessageBox.Show("Se produjo algún error durante el envío, a continuación se mostrará el log de errores de envío", "Welnerio")
            Process.Start(AppPath(True) & "logEnvio.txt")
        End If

        Exit Sub
' Any error raised in the method comes here. The current row is marked failed, the description is
' added to the log text, and Resume Next continues with the statement after the one that failed.
L0:
        errorEnvio = False
        Enviado = False
        hayFallo = True
        strError &= Err.Description & vbCrLf
        Resume Next

    End Sub

    ''' <summary>
    ''' Sets or clears the send stamp on each selected invoice without sending mail, depending on
    ''' rbEnviado.
    ''' </summary>
    Private Sub btnMarcar_Click(sender As System.Object, e As System.EventArgs) Handles btnMarcar.Click
        On Error GoTo L0
        If gridDatos.SelectedRows.Count = 0 Then Exit Sub
        If MessageBox.Show("¿Está seguro de que desea marcar como " & IIf(rbEnviado.Checked, "enviados", "no enviados") & " los registros seleccionados?", "Welnerio", MessageBoxButtons.YesNo) = DialogResult.Yes Then

            For i = 0 To gridDatos.SelectedRows.Count - 1
                Dim numFac As Integer = dtDatos.Rows(gridDatos.SelectedRows.Item(i))("Factura")

                Dim comMod As SqlCommand = New SqlCommand
                comMod.Connection = db
                comMod.CommandText = "UPDATE FACTURASPDFCLIENTES SET FECHAENVIADO=@ENVIO, GESTORENVIADO=@GESTOR WHERE EMPRESA=@EMPRESA AND FACTURA=@FACTURA"
                comMod.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                comMod.Parameters.Add("@FACTURA", SqlDbType.Int).Value = numFac
                ' Both values start as NULL, which is what "not sent" writes. They are replaced by
                ' the current time and user only when rbEnviado is checked.
                comMod.Parameters.Add("@ENVIO", SqlDbType.DateTime).Value = DBNull.Value
                comMod.Parameters.Add("@GESTOR", SqlDbType.Int).Value = DBNull.Value

                If rbEnviado.Checked Then
                    comMod.Parameters("@ENVIO").Value = Now
                    comMod.Parameters("@GESTOR").Value = Datos.CodigoUsuario
                End If

                If db.State <> ConnectionState.Open Then db.Open()
                comMod.ExecuteNonQuery()
            Next

            ' The selection is cleared before reloading, so old row indexes do not stay selected
            ' over the new data.
            gridDatos.SelectedRows.Clear()
            MostrarDatos()

        End If


        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' A click in the record-selector strip within the header height selects every displayed column
    ''' and every row, which acts as a select-all corner.
    ''' </summary>
    Private Sub gridDatos_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles gridDatos.MouseDown
        If e.X < gridDatos.Splits(0).RecordSelectorWidth Then
            Dim Y As Integer
            If gridDatos.Caption <> "" Then
                ' With a caption shown, the click height is halved before it is compared. For
                ' example, a click at y=30 is tested as 15 against ColumnCaptionHeight.
                Y = CInt(e.Y / 2)
            Else
                Y = e.Y
            End If

            If Y < gridDatos.Splits(0).ColumnCaptionHeight Then
                For i% = 0 To gridDatos.Splits(0).DisplayColumns.Count - 1
                    gridDatos.SelectedCols.Add(gridDatos.Columns(i))
                Next i
                For i% = 0 To gridDatos.Splits(0).Rows.Count - 1
                    gridDatos.SelectedRows.Add(i)
                Next i
            End If
        End If
    End Sub


    ''' <summary>
    ''' Opens the current row's PDF through Process.Start when the file exists at the stored path,
    ''' and otherwise reports that it was not found.
    ''' </summary>
    Private Sub gridDatos_ButtonClick(sender As System.Object, e As C1.Win.C1TrueDBGrid.ColEventArgs) Handles gridDatos.ButtonClick
        On Error GoTo L0

        If gridDatos.Columns("NombrePDF").Text.ToString.Trim = "" Then Exit Sub

        If File.Exists(gridDatos.Columns("NombrePDF").Text.ToString) Then
            Process.Start(gridDatos.Columns("NombrePDF").Text.ToString)
        Else
            MessageBox.Show("No se encontró la factura en esa ubicación, tal vez fue eliminada o movida", "Welnerio")
        End If

        Exit Sub
L0:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    Private Sub btnCancelMAIL_Click(sender As System.Object, e As System.EventArgs) Handles btnCancelMAIL.Click
        PanelCuentaCorreo.Visible = False
    End Sub

    Private Sub ConfigurarModo2_Click(sender As System.Object, e As System.EventArgs) Handles ConfigurarModo2.Click
        ' Centres the mail account panel on the form, then toggles whether it is shown.
        PanelCuentaCorreo.Location = New Point((Me.Width / 2) - (PanelCuentaCorreo.Width / 2), (Me.Height / 2) - (PanelCuentaCorreo.Height / 2))
        PanelCuentaCorreo.BringToFront()
        PanelCuentaCorreo.Visible = Not PanelCuentaCorreo.Visible
    End Sub

    Private Sub EnviarModo2_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub btnOKMail_Click(sender As System.Object, e As System.EventArgs) Handles btnOKMail.Click
        ' The panel closes only when GuardarDatosEmail completes without raising an exception; on
        ' failure it stays open and shows the message.
        Try
            GuardarDatosEmail()
            PanelCuentaCorreo.Visible = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub btnLog_Click(sender As System.Object, e As System.EventArgs) Handles btnLog.Click
        Try
            frmVisuLog.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    Private Sub txtFechaDesde_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaDesde.KeyPress
        Try
            ' Enter (code 13) is consumed and moves focus to the end date; the end date's handler
            ' sends it back, so Enter alternates between the two.
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaHasta.Focus()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtFechaHasta_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtFechaHasta.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtFechaDesde.Focus()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Blank text leaves the filter unchanged and skips the reload. A valid date is rewritten as
    ''' dd/MM/yyyy and copied to the picker. An invalid date shows a message and refocuses, but the
    ''' reload still runs.
    ''' </summary>
    Private Sub txtFechaDesde_LostFocus(sender As Object, e As System.EventArgs) Handles txtFechaDesde.LostFocus
        Try
            If txtFechaDesde.Text = "" Then Exit Sub
            If IsDate(txtFechaDesde.Text) Then
                Dim fecha As Date = DateTime.Parse(txtFechaDesde.Text)
                txtFechaDesde.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaDesde.Value = fecha
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaDesde.Focus()
            End If

            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Same handling as for the start date, applied to the end date and its picker.
    ''' </summary>
    Private Sub txtFechaHasta_LostFocus(sender As Object, e As System.EventArgs) Handles txtFechaHasta.LostFocus
        Try
            If txtFechaHasta.Text = "" Then Exit Sub
            If IsDate(txtFechaHasta.Text) Then
                Dim fecha As Date = DateTime.Parse(txtFechaHasta.Text)
                txtFechaHasta.Text = Format(fecha, "dd/MM/yyyy")
                dtpFechaHasta.Value = fecha
            Else
                MessageBox.Show("Introduzca una fecha válida", "Welnerio")
                txtFechaHasta.Focus()
            End If

            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpFechaDesde_CloseUp(sender As Object, e As System.EventArgs) Handles dtpFechaDesde.CloseUp
        Try
            ' Copies the picked date into the text box in dd/MM/yyyy form, then reloads with it.
            txtFechaDesde.Text = Format(DateTime.Parse(dtpFechaDesde.Value), "dd/MM/yyyy")
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub dtpFechaHasta_CloseUp(sender As Object, e As System.EventArgs) Handles dtpFechaHasta.CloseUp
        Try
            ' Same as for the start picker, applied to the end picker and its text box.
            txtFechaHasta.Text = Format(DateTime.Parse(dtpFechaHasta.Value), "dd/MM/yyyy")
            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtDesdeCliente_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtDesdeCliente.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtHastaCliente.Focus()
            ElseIf Asc(e.KeyChar) <> 8 AndAlso (Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub txtHastaCliente_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtHastaCliente.KeyPress
        Try
            If Asc(e.KeyChar) = 13 Then
                e.Handled = True
                txtDesdeCliente.Focus()
            ElseIf Asc(e.KeyChar) <> 8 AndAlso (Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the typed client code to a name in ABONADOS, then reloads. A code too large for
    ''' Integer.Parse raises an exception, which is caught and shown, and the reload is skipped.
    ''' </summary>
    Private Sub txtDesdeCliente_LostFocus(sender As Object, e As System.EventArgs) Handles txtDesdeCliente.LostFocus
        Try
            If txtDesdeCliente.Text = "" Then
                txtNomDesdeCliente.Text = ""
            Else
                Dim comCliente As SqlCommand = New SqlCommand("SELECT ISNULL(NOMBREABONADO,'') AS NOMBRE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                comCliente.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = Datos.CodigoEmpresa
                comCliente.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = Integer.Parse(txtDesdeCliente.Text)

                If db.State <> ConnectionState.Open Then db.Open()
                Dim dato As String = comCliente.ExecuteScalar
                ' An unknown client, or one whose name is blank, clears both the code and the
                ' name, so the filter does not keep a code that has no client behind it.
                If dato Is Nothing OrElse dato.Trim = "" Then
                    txtDesdeCliente.Text = ""
                    txtNomDesdeCliente.Text = ""
                Else
                    txtNomDesdeCliente.Text = dato
                End If
            End If

            MostrarDatos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

End Class
