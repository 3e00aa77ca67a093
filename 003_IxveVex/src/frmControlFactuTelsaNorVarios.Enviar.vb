' Sends the selected invoice PDFs by e-mail, one grid row at a time. For each row it picks a
' sender profile, looks up the client's address and fills the shared objTransfer with the message
' data. It then runs an external program that gets that data on its command line and waits for it
' to exit. Next it checks for a recorded error, and on success it logs the send and stamps the
' invoice. The outcome of every row goes into a text log, which is opened at the end if anything
' failed.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Data
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports C1.Win.C1TrueDBGrid
Imports System.Security.Cryptography.X509Certificates

Imports System.Net.Security
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Newtonsoft.Json.JsonConvert
Imports System.IO
Imports System.IO.Compression
Imports ClosedXML
Imports ClosedXML.Excel
Imports System.Text
Imports System.Security.Cryptography.Xml
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip
Imports WinSCP
Imports IxveVex.RecepcionFicherosAFacturar

Partial Public Class frmControlFactuTelsaNorVarios
    Inherits System.Windows.Forms.Form

#Region "Declaraciones"


#End Region

#Region "SubsFunciones"

    ''' <summary>
    ''' Click handler that does the whole batch send. correcto becomes False on any failed row and
    ''' decides the final message. enviado and blnDatosEnviados are reset for each row and decide
    ''' whether that row gets past each stage. strFichero collects one log line per row.
    ''' </summary>
    Private Sub Enviar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Enviar.Click
        Dim nombrepdf As String = ""
        Dim correcto As Boolean = True
        Dim enviado As Boolean = False

        ' With nothing selected the method leaves before the confirmation prompt and before the
        ' panel or log table is touched.
        If gridDatos.SelectedRows.Count = 0 Then
            MessageBox.Show("Debe seleccionar algún Registro", "Welnerio")
            Exit Sub
        End If

        Dim strFichero As String = ""
        Dim strEmailDestino As String = ""

        Dim SQLExportarTodo As String = ""
        Dim cmdExportarTodo As SqlCommand

        Dim smtpA As System.Net.Mail.SmtpClient = Nothing
        Dim smtpB As System.Net.Mail.SmtpClient = Nothing
        Dim smtpC As System.Net.Mail.SmtpClient = Nothing
        Dim smtpD As System.Net.Mail.SmtpClient = Nothing
        Dim smtpMas As System.Net.Mail.SmtpClient = Nothing
        Dim blnDatosEnviados As Boolean
        Dim strFirmaIndiv As String
        Dim tipoEnvio As String

        ' Answering No returns before any state changes, so no log rows, progress display or error
        ' table are created.
        If MessageBox.Show("¿Desea enviar las Facturas Seleccionadas por E-mail?", "Welnerio", MessageBoxButtons.YesNo) = DialogResult.No Then Return

        PanelEnvio.BringToFront()
        PanelEnvio.Visible = True
        ' The maximum equals the selection count and Value is set to I + 1 for each row, so the
        ' bar is full after the last row.
        pbrEnvio.Maximum = gridDatos.SelectedRows.Count

        ' One insert command is reused for every row. EMPRESA and USUARIO are set once here, and
        ' EMAILORIGEN and CCO are set again for each row from the profile that row uses.
        cmdExportarTodo = New SqlCommand("INSERT INTO LOGENVIOEMAILPDF (EMPRESA,USUARIO,FECHA,EMAILORIGEN,EMAILDESTINO,DATOADJUNTO,FACTURA,CODABONADO,NOMBREABONADO,CCO) VALUES (@EMPRESA,@USUARIO,@FECHA,@EMAILORIGEN,@EMAILDESTINO,@DATOADJUNTO,@FACTURA,@CODABONADO,@NOMBREABONADO,@CCO)", Datos.db)
        cmdExportarTodo.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = Datos.CodigoEmpresa
        cmdExportarTodo.Parameters.Add("@USUARIO", SqlDbType.BigInt).Value = Datos.CodigoUsuario
        ' These parameters get no value here. They are filled for each successful row just before
        ' ExecuteNonQuery.
        cmdExportarTodo.Parameters.Add("@FECHA", SqlDbType.DateTime)
        cmdExportarTodo.Parameters.Add("@EMAILORIGEN", SqlDbType.VarChar).Value = txtDireccion.Text
        cmdExportarTodo.Parameters.Add("@EMAILDESTINO", SqlDbType.VarChar)
        cmdExportarTodo.Parameters.Add("@DATOADJUNTO", SqlDbType.VarChar)
        cmdExportarTodo.Parameters.Add("@FACTURA", SqlDbType.VarChar)
        cmdExportarTodo.Parameters.Add("@CODABONADO", SqlDbType.BigInt)
        cmdExportarTodo.Parameters.Add("@NOMBREABONADO", SqlDbType.VarChar)
        cmdExportarTodo.Parameters.Add("@CCO", SqlDbType.VarChar).Value = txtCCO.Text

        ' Profile A is always loaded. B, C and D are only loaded when VariosTipoReport() returns
        ' 1, the same switch that enables the per-row type column below.
        smtpA = DameSMTP("A", objTransfer)
        If VariosTipoReport() = 1 Then
            smtpB = DameSMTP("B", objTransfer)
            smtpC = DameSMTP("C", objTransfer)
            smtpD = DameSMTP("D", objTransfer)
        End If

        strFirmaIndiv = ""

        ' The error table is created on first use and emptied on later runs, so rows left from an
        ' earlier batch are removed before this one starts.
        If Not ExisteTabla("TmpErroresEnvio") Then
            CrearTablaErroresEnvio()
        Else
            VaciarTablaErroresEnvio()
        End If

        ' Each row has its own Try, so a failure on one invoice is logged and the loop goes on
        ' with the next selected row.
        For I As Integer = 0 To gridDatos.SelectedRows.Count - 1
            Try
                strFirmaIndiv = ""
                tipoEnvio = "A"
                ' The type defaults to "A" and is only replaced by the row's VariosTipoReport
                ' column when the global switch is 1 and the cell is not empty. For example, a
                ' cell holding "C" gives tipoEnvio "C".
                If VariosTipoReport() = 1 Then
                    If dtdatos.Rows(gridDatos.SelectedRows(I)).Item("VariosTipoReport") <> "" Then
                        tipoEnvio = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("VariosTipoReport")
                    End If
                End If

                strFirmaIndiv = txtFirma.Text

                ' Maps the type letter to a combo index: B to R give 1 to 17 and T to V give 18 to
                ' 20. Any other value, including "A" and "S", selects index 0.
                Select Case tipoEnvio
                    Case "B"
                        cbTipo.SelectedIndex = 1
                    Case "C"
                        cbTipo.SelectedIndex = 2
                    Case "D"
                        cbTipo.SelectedIndex = 3
                    Case "E"
                        cbTipo.SelectedIndex = 4
                    Case "F"
                        cbTipo.SelectedIndex = 5
                    Case "G"
                        cbTipo.SelectedIndex = 6
                    Case "H"
                        cbTipo.SelectedIndex = 7
                    Case "I"
                        cbTipo.SelectedIndex = 8
                    Case "J"
                        cbTipo.SelectedIndex = 9
                    Case "K"
                        cbTipo.SelectedIndex = 10
                    Case "L"
                        cbTipo.SelectedIndex = 11
                    Case "M"
                        cbTipo.SelectedIndex = 12
                    Case "N"
                        cbTipo.SelectedIndex = 13
                    Case "O"
                        cbTipo.SelectedIndex = 14
                    Case "P"
                        cbTipo.SelectedIndex = 15
                    Case "Q"
                        cbTipo.SelectedIndex = 16
                    Case "R"
                        cbTipo.SelectedIndex = 17
                    Case "T"
                        cbTipo.SelectedIndex = 18
                    Case "U"
                        cbTipo.SelectedIndex = 19
                    Case "V"
                        cbTipo.SelectedIndex = 20
                    Case Else
                        cbTipo.SelectedIndex = 0
                End Select

                ' A filled individual signature switches to the individual profile for this type.
                ' Otherwise the profile is reloaded for the letter: A, B or C use their own, and
                ' every other letter uses D.
                If txtFirmaIndiv.Text <> "" Then
                    smtpMas = DameSMTPIndiv(tipoEnvio, objTransfer)
                    strFirmaIndiv = txtFirmaIndiv.Text
                Else
                    If tipoEnvio = "A" Then
                        smtpA = DameSMTP("A", objTransfer)
                    ElseIf tipoEnvio = "B" Then
                        smtpB = DameSMTP("B", objTransfer)
                    ElseIf tipoEnvio = "C" Then
                        smtpC = DameSMTP("C", objTransfer)
                    Else
                        smtpD = DameSMTP("D", objTransfer)
                    End If
                End If

                ' Both flags are set for every row, so a failure on an earlier row does not block
                ' this one.
                blnDatosEnviados = True

                enviado = True
                ' The progress bar advances even when the row is later skipped or fails.
                pbrEnvio.Value = I + 1
                Label3.Refresh()

                Dim indice As Integer = I
                ' A row with no PDF name is passed over with no mail, no log line and no change to
                ' correcto.
                If dtdatos.Rows(gridDatos.SelectedRows(I)).Item("NombrePDF") Is DBNull.Value Then
                Else

                    ' Picks the first non-empty address from EmailEnvio, then cli-email, then
                    ' emailfactu. For example, if EmailEnvio is NULL and cli-email is an empty
                    ' string, the result is emailfactu.
                    Dim cmdCli As New SqlCommand("Select (case isnull(tablaclientes.EmailEnvio,'') when '' then (case isnull(tablaclientes.[cli-email],'') when '' then	tablaclientes.emailfactu else tablaclientes.[cli-email] end) else tablaclientes.EmailEnvio end ) as email from TablaClientes where [cli-emp]=@Empresa and [cli-cli]=@Abonado", db)

                    cmdCli.Parameters.Add("@Empresa", SqlDbType.BigInt).Value = CodigoEmpresa
                    cmdCli.Parameters.Add("@Abonado", SqlDbType.BigInt).Value = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente")


                    Dim adpt As SqlDataAdapter
                    adpt = New SqlDataAdapter(cmdCli)
                    Dim dt As DataTable
                    dt = New DataTable()
                    adpt.Fill(dt)


                    strEmailDestino = ""

                    ' Only the first returned row is read. A missing client or a NULL result
                    ' leaves the address empty.
                    If dt.Rows.Count <> 0 Then
                        If strEmailDestino = "" Then
                            If Not dt.Rows(0).Item("email") Is DBNull.Value Then
                                strEmailDestino = dt.Rows(0).Item("Email").ToString
                            End If
                        End If
                    End If

                    dt = Nothing

                    ' With no address the row is marked failed. Clearing enviado skips the rest of
                    ' this row's work.
                    If strEmailDestino = "" Then
                        strFichero = strFichero & "No se ha encontrado E-mail en el cliente " & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente") & ". " & vbCrLf
                        enviado = False
                        correcto = False
                    End If

                    If enviado = True Then
                        Dim pdfFactura As String = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("NombrePDF")
                        Dim Texto As String = ""

                        If Texto = "" Then

                            ' The body holds the invoice number, its date formatted as
                            ' day/month/year with two-digit day and month, and the signature
                            ' chosen above.
                            Texto = "Estimado Cliente, " & vbCrLf & "De acuerdo con el servicio de envío de facturas en PDF a través de E-Mail, le adjuntamos la factura Nº " & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura") & " de Fecha " & Format(dtdatos.Rows(gridDatos.SelectedRows(I)).Item("FechaFactura"), "dd/MM/yyyy") & "." & vbCrLf & vbCrLf & strFirmaIndiv

                        Else
                            Texto = Texto & vbCrLf & vbCrLf &
                             "Nº " & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura") & " --- " & Format(dtdatos.Rows(gridDatos.SelectedRows(I)).Item("FechaFactura"), "dd/MM/yyyy") & strFirmaIndiv
                        End If


                        Dim Nuevo_Mail As New System.Net.Mail.MailMessage
                        ' The address field may hold several addresses separated by ";". A
                        ' trailing ";" leaves an empty entry, which is skipped because To.Add
                        ' rejects it with an exception.
                        Dim destinatarios As String() = strEmailDestino.Split(";")
                        For j As Integer = 0 To destinatarios.Length - 1
                            If destinatarios(j).Trim <> "" Then Nuevo_Mail.To.Add(destinatarios(j))
                        Next

                        ' The external program receives the address text unsplit, with its ";"
                        ' separators still in it.
                        objTransfer.correos = strEmailDestino

                        ' correosCC is cleared for each row. It stays Nothing when no BCC list
                        ' applies, and the log then stores an empty CCO.
                        Dim correosCC() As String = Nothing
                        objTransfer.correosCCO = ""
                        objTransfer.correosBCO = ""

                        ' The individual route is chosen by the individual sender address, not the
                        ' signature, and its BCC list goes to correosBCO instead of correosCCO.
                        If txtDireccionIndiv.Text <> "" Then
                            If txtCCOIndiv.Text <> "" Then
                                correosCC = txtCCOIndiv.Text.Split(";")
                                For j As Integer = 0 To correosCC.Length - 1
                                    Nuevo_Mail.Bcc.Add(correosCC(j))
                                Next
                                objTransfer.correosBCO = txtCCOIndiv.Text
                            End If
                        Else
                            ' A profile's BCC list is used only when the type matches and its box
                            ' is not blank. For example, type "A" with an empty txtCCO falls
                            ' through to txtCCOMas when that box has text.
                            If tipoEnvio = "A" And txtCCO.Text.Trim <> "" Then
                                correosCC = txtCCO.Text.Split(";")
                                For j As Integer = 0 To correosCC.Length - 1
                                    Nuevo_Mail.Bcc.Add(correosCC(j))
                                Next
                                ' Split and Join use the same separator, so correosCCO ends up
                                ' with the same text as the box.
                                objTransfer.correosCCO = String.Join(";", correosCC)
                            ElseIf tipoEnvio = "B" And txtCCOB.Text.Trim <> "" Then
                                correosCC = txtCCOB.Text.Split(";")
                                For j As Integer = 0 To correosCC.Length - 1
                                    Nuevo_Mail.Bcc.Add(correosCC(j))
                                Next
                                objTransfer.correosCCO = String.Join(";", correosCC)
                            ElseIf tipoEnvio = "C" And txtCCOc.Text.Trim <> "" Then
                                correosCC = txtCCOc.Text.Split(";")
                                For j As Integer = 0 To correosCC.Length - 1
                                    Nuevo_Mail.Bcc.Add(correosCC(j))
                                Next
                                objTransfer.correosCCO = String.Join(";", correosCC)
                            ElseIf txtCCOMas.Text.Trim <> "" Then
                                correosCC = txtCCOMas.Text.Split(";")
                                For j As Integer = 0 To correosCC.Length - 1
                                    Nuevo_Mail.Bcc.Add(correosCC(j))
                                Next
                                objTransfer.correosCCO = String.Join(";", correosCC)
                            End If
                        End If


                        ' Sender, display name and subject come from the individual fields when an
                        ' individual address is set. Otherwise they come from the A, B or C
                        ' profile, and letters D to V use the shared "Mas" profile.
                        If txtDireccionIndiv.Text <> "" Then
                            Nuevo_Mail.From = New System.Net.Mail.MailAddress(txtDireccionIndiv.Text, txtNombreMostrarIndiv.Text, System.Text.Encoding.UTF8)
                            objTransfer.address = txtDireccionIndiv.Text
                            objTransfer.displayName = txtNombreMostrarIndiv.Text
                            Nuevo_Mail.Subject = txtAsuntoIndiv.Text.ToString
                        Else
                            If tipoEnvio = "A" Then
                                Nuevo_Mail.From = New System.Net.Mail.MailAddress(txtDireccion.Text, txtNombreMostrar.Text, System.Text.Encoding.UTF8)
                                objTransfer.address = txtDireccion.Text
                                objTransfer.displayName = txtNombreMostrar.Text
                                Nuevo_Mail.Subject = txtAsunto.Text.ToString
                            ElseIf tipoEnvio = "B" Then
                                Nuevo_Mail.From = New System.Net.Mail.MailAddress(txtDireccionB.Text, txtNombreMostrarB.Text, System.Text.Encoding.UTF8)
                                objTransfer.address = txtDireccionB.Text
                                objTransfer.displayName = txtNombreMostrarB.Text
                                Nuevo_Mail.Subject = txtAsuntoB.Text.ToString
                            ElseIf tipoEnvio = "C" Then
                                Nuevo_Mail.From = New System.Net.Mail.MailAddress(txtDireccionC.Text, txtNombreMostrarC.Text, System.Text.Encoding.UTF8)
                                objTransfer.address = txtDireccionC.Text
                                objTransfer.displayName = txtNombreMostrarC.Text
                                Nuevo_Mail.Subject = txtAsuntoC.Text.ToString
                            ElseIf tipoEnvio = "D" Or tipoEnvio = "E" Or tipoEnvio = "F" Or tipoEnvio = "G" Or tipoEnvio = "H" Or tipoEnvio = "I" Or
                                   tipoEnvio = "J" Or tipoEnvio = "K" Or tipoEnvio = "L" Or tipoEnvio = "M" Or tipoEnvio = "N" Or tipoEnvio = "O" Or
                                   tipoEnvio = "P" Or tipoEnvio = "Q" Or tipoEnvio = "R" Or tipoEnvio = "S" Or tipoEnvio = "T" Or tipoEnvio = "U" Or tipoEnvio = "V" Then
                                Nuevo_Mail.From = New System.Net.Mail.MailAddress(txtDireccionMas.Text, txtNombreMostrarMas.Text, System.Text.Encoding.UTF8)
                                objTransfer.address = txtDireccionMas.Text
                                objTransfer.displayName = txtNombreMostrarMas.Text
                                Nuevo_Mail.Subject = txtAsuntoMas.Text.ToString
                            End If
                        End If

                        ' The subject is copied only after a branch has chosen it, so objTransfer
                        ' matches the message.
                        objTransfer.Subject = Nuevo_Mail.Subject

                        Nuevo_Mail.SubjectEncoding = System.Text.Encoding.UTF8
                        Nuevo_Mail.Body = Texto
                        objTransfer.textomostrar = Texto

                        Nuevo_Mail.BodyEncoding = System.Text.Encoding.UTF8
                        Nuevo_Mail.Priority = System.Net.Mail.MailPriority.Normal
                        Nuevo_Mail.IsBodyHtml = False
                        ' The Attachment constructor opens the file at this path. A missing or
                        ' locked PDF throws here and the row is logged by the Catch.
                        Dim att_file As New System.Net.Mail.Attachment(pdfFactura)
                        Nuevo_Mail.Attachments.Add(att_file)
                        objTransfer.Ruta = pdfFactura

                        Dim startInfo As New ProcessStartInfo()
                        ' The program name is appended straight to AppPath(True), so it runs from
                        ' the folder that path returns.
                        startInfo.FileName = String.Format("{0}EnvioTLS.exe", AppPath(True))

                        ' Cliente and Factura go through ToString and CLng. A cell that is not a
                        ' whole number throws and sends the row to the Catch.
                        objTransfer.Cliente = CLng(dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente").ToString)
                        objTransfer.Factura = CLng(dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura").ToString)
                        ' No extra attachment is sent with invoice mails.
                        objTransfer.AdjuntoExtra = False
                        objTransfer.FicheroAdjuntar = ""
                        ' The external program is given a connection to the same server and
                        ' database, using Windows integrated security and no connect timeout.
                        objTransfer.Conexion = "Data Source=" & server & ";Initial Catalog=" & nombreBD & ";Integrated Security=SSPI;Connection Timeout=0;MultipleActiveResultSets=True"

                        ' All the message data reaches the external program as this single
                        ' argument string, in whatever format objTransfer.ToString produces.
                        startInfo.Arguments = objTransfer.ToString()
                        startInfo.CreateNoWindow = True
                        startInfo.RedirectStandardOutput = True
                        startInfo.UseShellExecute = False
                        startInfo.WindowStyle = ProcessWindowStyle.Hidden

                        ' The sender runs with no window and no shell, so nothing shows while each
                        ' row is processed.
                        Dim p2 = Process.Start(startInfo)
                        ' The wait lasts at most 3,600,000 ms, which is one hour. After that the
                        ' loop goes on even if the process is still running, and Dispose only
                        ' releases the handle without ending it.
                        p2.WaitForExit(3600000)
                        p2.Dispose()

                        ' The result is checked only after the process ends. A non-empty string
                        ' from ErrorEnvio for this client and invoice counts as a failure, and its
                        ' text goes into the log.
                        Dim errorOK As String = ErrorEnvio(dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente"), dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura"))

                        If errorOK <> "" Then
                            enviado = False
                            blnDatosEnviados = False
                            correcto = False
                            strFichero = strFichero & errorOK
                        End If

                        Nuevo_Mail.Dispose()
                        Nuevo_Mail = Nothing


                        ' Only a row with an address, no exception and no recorded error is logged
                        ' and marked as sent.
                        If blnDatosEnviados Then

                            ' FECHA stores the full current date and time, while the invoice stamp
                            ' below stores only day/month/year text.
                            cmdExportarTodo.Parameters("@FECHA").Value = Now
                            ' The origin and CCO are rewritten for each row because the profile,
                            ' and so the sender and BCC list, can change from row to row.
                            cmdExportarTodo.Parameters("@EMAILORIGEN").Value = objTransfer.address
                            cmdExportarTodo.Parameters("@CCO").Value = If(correosCC Is Nothing, "", String.Join(";", correosCC))
                            cmdExportarTodo.Parameters("@EMAILDESTINO").Value = strEmailDestino
                            cmdExportarTodo.Parameters("@DATOADJUNTO").Value = pdfFactura
                            cmdExportarTodo.Parameters("@FACTURA").Value = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura").ToString
                            ' The client code is passed as text to a BigInt parameter, and ADO.NET
                            ' converts it when the command runs.
                            cmdExportarTodo.Parameters("@CODABONADO").Value = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente").ToString
                            cmdExportarTodo.Parameters("@NOMBREABONADO").Value = dtdatos.Rows(gridDatos.SelectedRows(I)).Item("NombreTitular").ToString
                            ' The shared connection is opened only if it is not already open. It
                            ' is left open afterwards.
                            If db.State = ConnectionState.Open Then Else db.Open()
                            cmdExportarTodo.ExecuteNonQuery()
                            ' Waits 100 ms between the log insert and the invoice update.
                            Thread.Sleep(100)

                            Dim cmdMarcar As New SqlCommand("UPDATE FacturasPDFClientesVarios SET FECHAENVIADO=@FECHAENVIADO, GESTORENVIADO=@GESTORENVIADO WHERE EMPRESA=@EMPRESA AND FACTURA=@FACTURA ", db)
                            ' The sent date is stored as dd/MM/yyyy text in a VarChar parameter,
                            ' not as a date value.
                            cmdMarcar.Parameters.Add("@FECHAENVIADO", SqlDbType.VarChar).Value = Format(Date.Parse(Now), "dd/MM/yyyy")
                            cmdMarcar.Parameters.Add("@GESTORENVIADO", SqlDbType.BigInt).Value = CodigoUsuario
                            cmdMarcar.Parameters.Add("@EMPRESA", SqlDbType.BigInt).Value = CodigoEmpresa
                            ' AddWithValue takes the parameter type from the grid cell's value,
                            ' unlike the explicitly typed parameters above.
                            cmdMarcar.Parameters.AddWithValue("@FACTURA", dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura"))
                            If db.State = ConnectionState.Open Then Else db.Open()
                            cmdMarcar.ExecuteNonQuery()

                            ' The success line names the client, the invoice and the full address
                            ' text used.
                            strFichero = strFichero & "Cliente " & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente") & ". Factura: " & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura") & " Enviada. Al E-Mail: " & strEmailDestino & " ." & vbCrLf
                        End If

                    End If
                End If
            Catch oError As System.Exception
                ' Inside the Catch, Err.Description holds the message of the caught exception, so
                ' the log line shows why this invoice failed.
                enviado = False
                blnDatosEnviados = False
                correcto = False
                strFichero = strFichero & "Cliente " & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Cliente") & ". " & "Factura: " & dtdatos.Rows(gridDatos.SelectedRows(I)).Item("Factura") & " " & Err.Description & vbCrLf
            End Try

        Next

        ' Opening the log with the default StreamWriter overwrites logEnvio.txt, so it only holds
        ' the lines from this run.
        Dim writer As New System.IO.StreamWriter(AppPath(True) & "logEnvio.txt")
        Dim Linea As String = ""
        Linea = strFichero
        writer.WriteLine(Linea)
        writer.Flush()

        ' Reloads the grid so the sent dates stamped above show up.
        MostrarDatos()
        Me.Refresh()
        writer.Dispose()
        writer = Nothing

        PanelEnvio.Visible = False
        ' One failed row is enough for the error message. The log is then opened with the program
        ' the system associates with .txt files.
        If correcto = True Then
            MessageBox.Show("Proceso Completado", "Welnerio")
        Else
            MessageBox.Show("Se produjo algún error durante el envío, a continuación se mostrará el log de errores de envío", "Welnerio")
            System.Diagnostics.Process.Start(AppPath(True) & "logEnvio.txt")
        End If


    End Sub


#End Region


End Class
