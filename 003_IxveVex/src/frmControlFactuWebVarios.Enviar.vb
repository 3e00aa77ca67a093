' Sends the invoices of the grid's selected rows by e-mail as PDF attachments, one row at a time.
' For each row it picks a message type letter, which selects the signature, sender, subject and
' blind-copy list from the form's fields, unless the individual fields are filled. The send itself
' is handed to an external helper process, which receives Datos.objTransfer serialized as its
' arguments. Datos.ErrorEnvio then decides whether the row failed. Successful rows are recorded in
' LOGENVIOEMAILPDF and stamped in FacturasPDFClientesVarios, and every outcome goes into a text
' log that is written to logEnvio.txt at the end.
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports ClosedXML.Excel
Imports System.Net.Mail
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Threading

Partial Public Class frmControlFactuWebVarios
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns early when no row is selected or the user answers No. Nothing is written and no log
    ''' file is produced in either case.
    ''' </summary>
    Private Sub Enviar_Click(sender As Object, e As EventArgs) Handles Enviar.Click
        Dim EMails As String = ""
        Dim enable As Boolean = False
        ' Starts True and is cleared by any row that fails: no address, an error reported after
        ' the send, or an exception. It decides which final message is shown and whether the log
        ' is opened.
        Dim Todosenviados As Boolean = True

        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("Debe seleccionar algún Registro", "Welnerio", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' Collects one line per processed row, for both successes and failures. It is written to
        ' disk once, after the loop.
        Dim Log As String = ""
        Dim email As String = ""

        If MessageBox.Show("¿Desea enviar las Facturas Seleccionadas por E-mail?", "Welnerio", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If

        Me.PanelEnvio.BringToFront()
        Me.PanelEnvio.Visible = True
        ' The bar's maximum is the number of selected rows. Each row sets the value to elemento +
        ' 1, so the last row fills it exactly.
        Me.pbrEnvio.Maximum = gridDatos.SelectedRows.Count

        ' One command is reused for every sent row. The per-row parameters, @EMAILORIGEN and @CCO
        ' included, are set again before each insert.
        Dim comando As New SqlCommand("INSERT INTO LOGENVIOEMAILPDF (EMPRESA,USUARIO,FECHA,EMAILORIGEN,EMAILDESTINO,DATOADJUNTO,FACTURA,CODABONADO,NOMBREABONADO,CCO) VALUES (@EMPRESA,@USUARIO,@FECHA,@EMAILORIGEN,@EMAILDESTINO,@DATOADJUNTO,@FACTURA,@CODABONADO,@NOMBREABONADO,@CCO)", Datos.db)
        ' EMPRESA and USUARIO stay fixed for the whole run. The remaining parameters get their
        ' values per row, just before the insert.
        comando.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = Datos.CodigoEmpresa
        comando.Parameters.Add("@USUARIO", SqlDbType.BigInt).Value = Datos.CodigoUsuario
        comando.Parameters.Add("@FECHA", SqlDbType.DateTime)
        comando.Parameters.Add("@EMAILORIGEN", SqlDbType.VarChar).Value = Me.txtDireccion.Text
        comando.Parameters.Add("@EMAILDESTINO", SqlDbType.VarChar)
        comando.Parameters.Add("@DATOADJUNTO", SqlDbType.VarChar)
        comando.Parameters.Add("@FACTURA", SqlDbType.VarChar)
        comando.Parameters.Add("@CODABONADO", SqlDbType.BigInt)
        comando.Parameters.Add("@NOMBREABONADO", SqlDbType.VarChar)
        comando.Parameters.Add("@CCO", SqlDbType.VarChar).Value = Me.txtCCO.Text
        Dim SMTP As System.Net.Mail.SmtpClient = Nothing
        Dim SMTPB As System.Net.Mail.SmtpClient = Nothing
        Dim SMTPC As System.Net.Mail.SmtpClient = Nothing
        Dim SMTPD As System.Net.Mail.SmtpClient = Nothing
        Dim SMTPCopia As System.Net.Mail.SmtpClient = Nothing

        ' DameSMTP is called for type A always, and for B, C and D only when VariosTipoReport()
        ' returns 1. Each row calls it again later for its own type.
        SMTP = DameSMTP("A", Datos.objTransfer)

        If VariosTipoReport() = 1 Then
            SMTPB = DameSMTP("B", Datos.objTransfer)
            SMTPC = DameSMTP("C", Datos.objTransfer)
            SMTPD = DameSMTP("D", Datos.objTransfer)
        End If

        Dim firma As String = ""
        Dim enviado As Boolean

        ' The temporary error table is created when absent and emptied when present, so each run
        ' starts from an empty table.
        If Not Datos.ExisteTabla("TmpErroresEnvio") Then
            CrearTablaErroresEnvio()
        Else
            VaciarTablaErroresEnvio()
        End If

        Dim elemento As Integer

        ' Each row runs inside its own Try. An exception only marks that row as failed and logs
        ' it, and the loop moves on to the next row.
        For elemento = 0 To gridDatos.SelectedRows.Count - 1
            Try
                firma = ""
                Dim Tipo_Mensaje As String = "A"

                If VariosTipoReport() = 1 Then
                    ' The type defaults to "A". It is taken from the row's VariosTipoReport column
                    ' only when VariosTipoReport() returns 1 and the column is not empty.
                    If dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("VariosTipoReport") <> "" Then
                        Tipo_Mensaje = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("VariosTipoReport")
                    End If
                End If
                ' Only A, B and C have their own signature box. Every other letter, for example
                ' "D" or "V", shares txtFirmaMas.
                Select Case Tipo_Mensaje
                    Case "A"
                        firma = txtFirma.Text
                    Case "B"
                        firma = txtFirmaB.Text
                    Case "C"
                        firma = txtFirmaC.Text
                    Case Else
                        firma = txtFirmaMas.Text
                End Select
                ' B to R map to indexes 1 to 17. There is no case for "S", so an "S" row gets
                ' index 0, the same as "A" or an unknown letter. T, U and V therefore map to 18,
                ' 19 and 20, not 19, 20 and 21.
                Select Case Tipo_Mensaje
                    Case "B"
                        Me.cbTipo.SelectedIndex = 1
                    Case "C"
                        Me.cbTipo.SelectedIndex = 2
                    Case "D"
                        Me.cbTipo.SelectedIndex = 3
                    Case "E"
                        Me.cbTipo.SelectedIndex = 4
                    Case "F"
                        Me.cbTipo.SelectedIndex = 5
                    Case "G"
                        Me.cbTipo.SelectedIndex = 6
                    Case "H"
                        Me.cbTipo.SelectedIndex = 7
                    Case "I"
                        Me.cbTipo.SelectedIndex = 8
                    Case "J"
                        Me.cbTipo.SelectedIndex = 9
                    Case "K"
                        Me.cbTipo.SelectedIndex = 10
                    Case "L"
                        Me.cbTipo.SelectedIndex = 11
                    Case "M"
                        Me.cbTipo.SelectedIndex = 12
                    Case "N"
                        Me.cbTipo.SelectedIndex = 13
                    Case "O"
                        Me.cbTipo.SelectedIndex = 14
                    Case "P"
                        Me.cbTipo.SelectedIndex = 15
                    Case "Q"
                        Me.cbTipo.SelectedIndex = 16
                    Case "R"
                        Me.cbTipo.SelectedIndex = 17
                    Case "T"
                        Me.cbTipo.SelectedIndex = 18
                    Case "U"
                        Me.cbTipo.SelectedIndex = 19
                    Case "V"
                        Me.cbTipo.SelectedIndex = 20
                    Case Else
                        Me.cbTipo.SelectedIndex = 0
                End Select
                ' A non-empty individual signature overrides the type's signature and uses
                ' DameSMTPIndiv. Otherwise the type picks DameSMTP, and every letter after C is
                ' stored in SMTPD.
                If Me.txtFirmaIndiv.Text <> "" Then
                    SMTPCopia = DameSMTPIndiv(Tipo_Mensaje, Datos.objTransfer)
                    firma = Me.txtFirmaIndiv.Text
                Else
                    If Tipo_Mensaje = "A" Then
                        SMTP = DameSMTP("A", Datos.objTransfer)
                    ElseIf Tipo_Mensaje = "B" Then
                        SMTPB = DameSMTP("B", Datos.objTransfer)
                    ElseIf Tipo_Mensaje = "C" Then
                        SMTPC = DameSMTP("C", Datos.objTransfer)
                    Else
                        SMTPD = DameSMTP(Tipo_Mensaje, Datos.objTransfer)
                    End If
                End If

                ' Both flags are reset for every row. They are cleared below by a missing address
                ' or a reported error.
                enviado = True
                enable = True

                Me.pbrEnvio.Value = elemento + 1
                Me.Label3.Refresh()
                Dim Reg As Integer = elemento

                If dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("NombrePDF") Is DBNull.Value Then
                Else
                    ' Picks the address in order: EmailEnvio, then cli-email, then emailfactu. A
                    ' column counts only when it is not null or empty. Example: EmailEnvio '' and
                    ' cli-email 'x@y' gives 'x@y'.
                    Dim adapter21 As New System.Data.SqlClient.SqlDataAdapter(New System.Data.SqlClient.SqlCommand("Select (case isnull(tablaclientes.EmailEnvio,'') when '' then (case isnull(tablaclientes.[cli-email],'') when '' then	tablaclientes.emailfactu else tablaclientes.[cli-email] end) else tablaclientes.EmailEnvio end ) as email from TablaClientes where [cli-emp]=@Empresa and [cli-cli]=@Abonado", Datos.db))
                    adapter21.SelectCommand.Parameters.Add("@Empresa", SqlDbType.BigInt).Value = Datos.CodigoEmpresa
                    adapter21.SelectCommand.Parameters.Add("@Abonado", SqlDbType.BigInt).Value = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Cliente")
                    Dim d21 As New DataTable
                    adapter21.Fill(d21)

                    email = ""

                    ' The row count is used as a Boolean, so any non-zero count is true. Only the
                    ' first row is read, and a null result leaves email empty.
                    If d21.Rows.Count Then
                        If email = "" Then
                            If Not d21.Rows(0)("email") Is DBNull.Value Then
                                email = d21.Rows(0)("Email").ToString
                            End If
                        End If
                    End If

                    d21 = Nothing
                    ' With no address the row is logged as failed, and enable = False skips the
                    ' whole send block.
                    If email = "" Then
                        Log = Log & "No se ha encontrado E-mail en el cliente " & dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Cliente") & ". " & vbCrLf
                        enable = False
                        Todosenviados = False
                    End If
                    If enable Then
                        Dim path_file As String = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("NombrePDF")
                        Dim Cuerpo As String = ""

                        ' The body holds a greeting, the invoice number, the invoice date
                        ' formatted dd/MM/yyyy, a blank line and the chosen signature.
                        If Cuerpo = "" Then
                            Cuerpo = "Estimado Cliente, " & vbCrLf & "De acuerdo con el servicio de envío de facturas en PDF a través de E-Mail, le adjuntamos la factura Nº " &
                                                    dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Factura") & " de Fecha " & Format(dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("FechaFactura"), "dd/MM/yyyy") & "." & vbCrLf & vbCrLf & firma
                        Else
                            Cuerpo = Cuerpo & vbCrLf & vbCrLf & "Nº " & dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Factura") & " --- " & Format(dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("FechaFactura"), "dd/MM/yyyy") & firma
                        End If
                        Dim mensage As New MailMessage
                        ' Recipients are split on ";". An empty part, as left by a trailing ";",
                        ' is skipped because Add rejects it with an exception.
                        Dim array_email As String() = email.Split(";")
                        For i As Integer = 0 To array_email.Length - 1
                            If array_email(i).Trim <> "" Then mensage.[To].Add(array_email(i))
                        Next
                        ' The raw address string, semicolons included, is passed on to the helper.
                        Datos.objTransfer.correos = email
                        Dim arrayCCo As String() = Nothing
                        ' Both copy fields are cleared for every row, so copies from a previous
                        ' row are not passed to the helper again.
                        Datos.objTransfer.correosCCO = ""
                        Datos.objTransfer.correosBCO = ""
                        ' The individual path is chosen by txtDireccionIndiv, not by
                        ' txtFirmaIndiv. On that path, blind copies come only from txtCCOIndiv and
                        ' go to correosBCO. Otherwise the type's list goes to correosCCO.
                        If Me.txtDireccionIndiv.Text <> "" Then
                            If Me.txtCCOIndiv.Text <> "" Then
                                arrayCCo = Me.txtCCOIndiv.Text.Split(";")
                                For i As Integer = 0 To arrayCCo.Length - 1
                                    mensage.Bcc.Add(arrayCCo(i))
                                Next
                                Datos.objTransfer.correosBCO = Me.txtCCOIndiv.Text
                            End If
                        Else
                            ' Types A, B and C use their own box when it is filled. Any other
                            ' case, including an A, B or C row whose own box is blank, uses
                            ' txtCCOMas when that box is filled. Example: type "A" with txtCCO
                            ' empty takes txtCCOMas.
                            If Tipo_Mensaje = "A" And Me.txtCCO.Text.Trim <> "" Then
                                arrayCCo = Me.txtCCO.Text.Split(";")
                                For i As Integer = 0 To arrayCCo.Length - 1
                                    mensage.Bcc.Add(arrayCCo(i))
                                Next
                                ' Joining the split parts with ";" rebuilds the text exactly as
                                ' typed.
                                Datos.objTransfer.correosCCO = String.Join(";", arrayCCo)
                            ElseIf Tipo_Mensaje = "B" And Me.txtCCOB.Text.Trim <> "" Then
                                arrayCCo = Me.txtCCOB.Text.Split(";")
                                For i As Integer = 0 To arrayCCo.Length - 1
                                    mensage.Bcc.Add(arrayCCo(i))
                                Next
                                Datos.objTransfer.correosCCO = String.Join(";", arrayCCo)
                            ElseIf Tipo_Mensaje = "C" And Me.txtCCOc.Text.Trim <> "" Then
                                arrayCCo = Me.txtCCOc.Text.Split(";")
                                For i As Integer = 0 To arrayCCo.Length - 1
                                    mensage.Bcc.Add(arrayCCo(i))
                                Next
                                Datos.objTransfer.correosCCO = String.Join(";", arrayCCo)
                            ElseIf Me.txtCCOMas.Text.Trim <> "" Then
                                arrayCCo = Me.txtCCOMas.Text.Split(";")
                                For i As Integer = 0 To arrayCCo.Length - 1
                                    mensage.Bcc.Add(arrayCCo(i))
                                Next
                                Datos.objTransfer.correosCCO = String.Join(";", arrayCCo)
                            End If
                        End If

                        ' Sender, display name and subject follow the same choice: the individual
                        ' fields first, then A, B or C, then the "Mas" fields for D to V. A letter
                        ' outside A to V leaves From and Subject unset.
                        If Me.txtDireccionIndiv.Text <> "" Then
                            mensage.From = New System.Net.Mail.MailAddress(Me.txtDireccionIndiv.Text, Me.txtNombreMostrarIndiv.Text, System.Text.Encoding.UTF8)
                            Datos.objTransfer.address = Me.txtDireccionIndiv.Text
                            Datos.objTransfer.displayName = Me.txtNombreMostrarIndiv.Text
                            mensage.Subject = Me.txtAsuntoIndiv.Text.ToString
                        Else
                            If Tipo_Mensaje = "A" Then
                                mensage.From = New System.Net.Mail.MailAddress(Me.txtDireccion.Text, Me.txtNombreMostrar.Text, System.Text.Encoding.UTF8)
                                Datos.objTransfer.address = Me.txtDireccion.Text
                                Datos.objTransfer.displayName = Me.txtNombreMostrar.Text
                                mensage.Subject = Me.txtAsunto.Text.ToString
                            ElseIf Tipo_Mensaje = "B" Then
                                mensage.From = New System.Net.Mail.MailAddress(Me.txtDireccionB.Text, Me.txtNombreMostrarB.Text, System.Text.Encoding.UTF8)
                                Datos.objTransfer.address = Me.txtDireccionB.Text
                                Datos.objTransfer.displayName = Me.txtNombreMostrarB.Text
                                mensage.Subject = Me.txtAsuntoB.Text.ToString
                            ElseIf Tipo_Mensaje = "C" Then
                                mensage.From = New System.Net.Mail.MailAddress(Me.txtDireccionC.Text, Me.txtNombreMostrarC.Text, System.Text.Encoding.UTF8)
                                Datos.objTransfer.address = Me.txtDireccionC.Text
                                Datos.objTransfer.displayName = Me.txtNombreMostrarC.Text
                                mensage.Subject = Me.txtAsuntoC.Text.ToString
                            ElseIf Tipo_Mensaje = "D" Or Tipo_Mensaje = "E" Or Tipo_Mensaje = "F" Or Tipo_Mensaje = "G" Or Tipo_Mensaje = "H" Or Tipo_Mensaje = "I" _
                                     Or Tipo_Mensaje = "J" Or Tipo_Mensaje = "K" Or Tipo_Mensaje = "L" Or Tipo_Mensaje = "M" Or Tipo_Mensaje = "N" Or Tipo_Mensaje = "O" _
                                      Or Tipo_Mensaje = "P" Or Tipo_Mensaje = "Q" Or Tipo_Mensaje = "R" Or Tipo_Mensaje = "S" Or Tipo_Mensaje = "T" Or Tipo_Mensaje = "U" Or Tipo_Mensaje = "V" Then
                                mensage.From = New System.Net.Mail.MailAddress(Me.txtDireccionMas.Text, Me.txtNombreMostrarMas.Text, System.Text.Encoding.UTF8)
                                Datos.objTransfer.address = Me.txtDireccionMas.Text
                                Datos.objTransfer.displayName = Me.txtNombreMostrarMas.Text
                                mensage.Subject = Me.txtAsuntoMas.Text.ToString
                            End If
                        End If

                        ' objTransfer mirrors the subject and body, because the helper only
                        ' receives what objTransfer carries.
                        Datos.objTransfer.Subject = mensage.Subject
                        mensage.SubjectEncoding = System.Text.Encoding.UTF8
                        mensage.Body = Cuerpo
                        Datos.objTransfer.textomostrar = Cuerpo
                        mensage.BodyEncoding = System.Text.Encoding.UTF8
                        mensage.Priority = MailPriority.Normal
                        mensage.IsBodyHtml = False
                        ' Creating the Attachment opens the PDF. A missing or locked file throws,
                        ' and the Catch records that row as failed.
                        Dim data As New Attachment(path_file)
                        Datos.objTransfer.Ruta = path_file
                        mensage.Attachments.Add(data)

                        Datos.objTransfer.AdjuntoExtra = False
                        Datos.objTransfer.FicheroAdjuntar = ""

                        Dim procesEnvio As New ProcessStartInfo

                        ' The helper executable is expected in the folder returned by
                        ' Datos.AppPath(True).
                        procesEnvio.FileName = $"{Datos.AppPath(True)}EnvioTLS.exe"

                        Datos.objTransfer.Cliente = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Cliente").ToString
                        Datos.objTransfer.Factura = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Factura").ToString
                        ' The helper is given a connection string for the same server and
                        ' database, using integrated security.
                        Datos.objTransfer.Conexion = "Data Source=" + Datos.server + ";Initial Catalog=" + Datos.nombreBD + ";Integrated Security=SSPI" + ";Connection Timeout=0;MultipleActiveResultSets=True"

                        ' The arguments are objTransfer.ToString(), so every objTransfer field for
                        ' this row must be assigned before this line.
                        procesEnvio.Arguments = Datos.objTransfer.ToString
                        procesEnvio.CreateNoWindow = True
                        procesEnvio.RedirectStandardOutput = True
                        procesEnvio.UseShellExecute = False
                        procesEnvio.WindowStyle = ProcessWindowStyle.Hidden

                        Dim proces As Process = Process.Start(procesEnvio)
                        ' Waits at most 3,600,000 ms, which is one hour. Execution continues
                        ' whether or not the process has exited.
                        proces.WaitForExit(3600000)
                        proces.Dispose()

                        ' The outcome of the send is read back by client and invoice. A non-empty
                        ' text marks the row failed and is appended to the log.
                        Dim errorEn As String = Datos.ErrorEnvio(dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Cliente"), dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Factura"))

                        If errorEn <> "" Then
                            enable = False
                            enviado = False
                            Todosenviados = False
                            Log &= errorEn
                        End If

                        ' Disposing the message also disposes its attachment, which releases the
                        ' PDF file.
                        mensage.Dispose()
                        mensage = Nothing

                        If enviado Then

                            ' @EMAILORIGEN is set to the sender actually used for this row. @CCO
                            ' gets the joined blind-copy list, or "" when no list was chosen.
                            comando.Parameters("@FECHA").Value = Now
                            comando.Parameters("@EMAILORIGEN").Value = Datos.objTransfer.address
                            comando.Parameters("@CCO").Value = If(arrayCCo Is Nothing, "", String.Join(";", arrayCCo))
                            comando.Parameters("@EMAILDESTINO").Value = email
                            comando.Parameters("@DATOADJUNTO").Value = path_file
                            comando.Parameters("@FACTURA").Value = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Factura").ToString
                            comando.Parameters("@CODABONADO").Value = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Cliente").ToString
                            comando.Parameters("@NOMBREABONADO").Value = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("NombreTitular").ToString
                            ' The shared connection is opened only when needed and is left open
                            ' afterwards.
                            If Datos.db.State <> ConnectionState.Open Then
                                Datos.db.Open()
                            End If
                            comando.ExecuteNonQuery()
                            System.Threading.Thread.Sleep(100)

                            ' A new command is built for every sent row. It marks the invoice with
                            ' the send date and the current user.
                            Dim comando1 As New SqlCommand("UPDATE FacturasPDFClientesVarios SET FECHAENVIADO=@FECHAENVIADO, GESTORENVIADO=@GESTORENVIADO" &
                                                              " WHERE EMPRESA=@EMPRESA AND FACTURA=@FACTURA ", Datos.db)
                            ' The date is stored as text in dd/MM/yyyy form, not as a date value.
                            comando1.Parameters.Add("@FECHAENVIADO", SqlDbType.VarChar).Value = Format(DateTime.Parse(Now), "dd/MM/yyyy")
                            comando1.Parameters.Add("@GESTORENVIADO", SqlDbType.BigInt).Value = Datos.CodigoUsuario
                            comando1.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = Datos.CodigoEmpresa
                            comando1.Parameters.Add("@FACTURA", SqlDbType.BigInt).Value = dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Factura")

                            If Datos.db.State <> ConnectionState.Open Then
                                Datos.db.Open()
                            End If
                            comando1.ExecuteNonQuery()

                            ' Only rows that reached this point produce a success line, which
                            ' includes the destination address.
                            Log = Log & "Cliente " & dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Cliente") & ". Factura: " & dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Factura") & " Enviada. Al E-Mail: " & email & " ." & vbCrLf

                        End If

                    End If

                End If
            Catch ex As Exception
                ' Any exception in the row lands here. It is logged with the client, the invoice
                ' and Err.Description.
                enable = False
                enviado = False
                Todosenviados = False
                Log = Log & "Cliente " & dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Cliente") & ". Factura: " & dtdatos.Rows(gridDatos.SelectedRows.Item(elemento)).Item("Factura") & " " & Err.Description & vbCrLf

            End Try
        Next

        ' The writer is created without append, so each run replaces the previous log file.
        Dim historico As New System.IO.StreamWriter(Datos.AppPath(True) & "logEnvio.txt")

        historico.WriteLine(Log)
        historico.Flush()

        ' The grid is reloaded once all rows are processed, so the updated send stamps become
        ' visible.
        MostrarDatos()
        Me.Refresh()

        historico.Dispose()
        historico = Nothing

        Me.PanelEnvio.Visible = False
        ' On failure the log file is opened with the program associated with .txt files.
        If Todosenviados Then
            MessageBox.Show("Proceso Completado", "Welnerio", MessageBoxButtons.OK)
        Else
            MessageBox.Show("Se produjo algún error durante el envío, a continuación se mostrará el log de errores de envío", "Welnerio", MessageBoxButtons.OK)
            System.Diagnostics.Process.Start(Datos.AppPath(True) & "logEnvio.txt")
        End If
    End Sub

End Class
