' Emails the invoice PDFs queued in FacturasPDFClientesErrores for the current company, running as
' a background worker's job. It loads four sender configurations (types A, B, C, and a shared
' table for D and later letters) and gets the SMTP clients from DameSMTP. For each queued row it
' resolves the customer's address, builds the body from TEXTOSEMAIL or a default text plus the
' type's signature, attaches the PDF and an optional extra file, and sends through the client for
' the row's type. Each successful send is logged in LOGENVIOEMAILPDF, stamped on
' FACTURASPDFCLIENTES and deleted from the queue, so skipped or failed rows stay queued for a
' later run. One On Error handler records each failure and continues; the collected messages go to
' logEnvio.txt, which is opened when any error occurred.
Imports System.Text
Imports System.Security
Imports System.Security.Cryptography
Imports System.IO
Imports System.ComponentModel
Imports C1.Win.C1TrueDBGrid
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports ClosedXML.Excel
Imports System.Data.SqlClient
Imports WinSCP
Imports Ionic.Zip
Imports CrystalDecisions.ReportSource
Imports SybeVio
Imports SybeVio.RestApi.ClaseMensajes
Imports System.Net.Mail
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports DataDis
Imports APIVerifactu


Partial Module Datos

    ''' <summary>
    ''' Handles bgEnviarEmail.DoWork, so it runs off the UI thread. State shared across rows:
    ''' error_Renamed collects both error and success lines; correcto turns False at the first error
    ''' and never goes back; geren and gestrepresent are reset for each row and cleared by the
    ''' handler at fin.
    ''' </summary>
    Private Sub bgEnviarEmail_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgEnviarEmail.DoWork
        ' Every runtime error jumps to fin, which records Err.Description and resumes at the
        ' statement after the failing one. A failure inside one row therefore does not stop the
        ' loop, and the flags the handler clears decide whether that row is sent and logged.
        On Error GoTo fin
        Dim empresa As String = ""
        Dim correcto As Boolean = True
        Dim geren As Boolean = False
        Dim error_Renamed As String = ""
        Dim gestorg As String = ""
        ' Configuration for type A, the default sender. Row 0 is read unconditionally further down
        ' for the origin address, CCO and signature, so the company is expected to have a row
        ' here.
        Dim cn As New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIO WHERE EMPRESA=@EMPRESA", db)
        Dim a As DataTable
        cn.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim adapter As New SqlDataAdapter(cn)
        Dim cb As New SqlCommandBuilder(adapter)
        adapter.UpdateCommand = cb.GetUpdateCommand()
        adapter.InsertCommand = cb.GetInsertCommand()
        a = New DataTable
        adapter.Fill(a)
        ' The B, C and Mas tables hold the sender settings for types B, C, and D onward. All three
        ' are loaded whether or not VariosTipoReport() enables several types.
        Dim cn3mba As New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOB WHERE EMPRESA=@EMPRESA", db)
        Dim a3mba As DataTable
        cn3mba.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim adapter3mba As New SqlDataAdapter(cn3mba)
        Dim cb3mba As New SqlCommandBuilder(adapter3mba)
        adapter3mba.UpdateCommand = cb3mba.GetUpdateCommand()
        adapter3mba.InsertCommand = cb3mba.GetInsertCommand()
        a3mba = New DataTable
        adapter3mba.Fill(a3mba)
        Dim cn3mbc As New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOC WHERE EMPRESA=@EMPRESA", db)
        Dim a3mbc As DataTable
        cn3mbc.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim adapter3mbc As New SqlDataAdapter(cn3mbc)
        Dim cb3mbc As New SqlCommandBuilder(adapter3mbc)
        adapter3mbc.UpdateCommand = cb3mbc.GetUpdateCommand()
        adapter3mbc.InsertCommand = cb3mbc.GetInsertCommand()
        a3mbc = New DataTable
        adapter3mbc.Fill(a3mbc)
        Dim a3mbd As DataTable
        Dim cn3mbd As New SqlCommand("SELECT * FROM CONFIGURACIONEMAILPROPIOMas WHERE EMPRESA=@EMPRESA", db)
        cn3mbd.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Dim adapter3mbd As New SqlDataAdapter(cn3mbd)
        Dim cb3mbd As New SqlCommandBuilder(adapter3mbd)
        adapter3mbd.UpdateCommand = cb3mbd.GetUpdateCommand()
        adapter3mbd.InsertCommand = cb3mbd.GetInsertCommand()
        a3mbd = New DataTable
        adapter3mbd.Fill(a3mbd)
        ' One insert command is reused for every sent email. Company, user, origin and CCO are
        ' fixed here; date, destination, attachment, invoice, customer code and name are
        ' overwritten before each ExecuteNonQuery.
        Dim cominsert As New SqlCommand("INSERT INTO LOGENVIOEMAILPDF (EMPRESA,USUARIO,FECHA,EMAILORIGEN,EMAILDESTINO,DATOADJUNTO,FACTURA,CODABONADO,NOMBREABONADO,CCO) VALUES (@EMPRESA,@USUARIO,@FECHA,@EMAILORIGEN,@EMAILDESTINO,@DATOADJUNTO,@FACTURA,@CODABONADO,@NOMBREABONADO,@CCO)", db)
        cominsert.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        cominsert.Parameters.Add("@USUARIO", SqlDbType.Int).Value = CodigoUsuario
        cominsert.Parameters.Add("@FECHA", SqlDbType.DateTime)
        ' The logged origin and CCO always come from the type A configuration, even when the
        ' message goes out with the B, C or D sender.
        cominsert.Parameters.Add("@EMAILORIGEN", SqlDbType.NVarChar).Value = a.Rows(0).Item("DireccionEmail").ToString
        cominsert.Parameters.Add("@EMAILDESTINO", SqlDbType.NVarChar)
        cominsert.Parameters.Add("@DATOADJUNTO", SqlDbType.NVarChar)
        cominsert.Parameters.Add("@FACTURA", SqlDbType.NVarChar)
        cominsert.Parameters.Add("@CODABONADO", SqlDbType.Int)
        cominsert.Parameters.Add("@NOMBREABONADO", SqlDbType.NVarChar)
        cominsert.Parameters.Add("@CCO", SqlDbType.NVarChar).Value = a.Rows(0).Item("CCO").ToString()
        Dim SmtpClienta As SmtpClient = Nothing
        Dim SmtpClientb As SmtpClient = Nothing
        Dim SmtpClientc As SmtpClient = Nothing
        Dim SmtpClientd As SmtpClient = Nothing
        ' DameSMTP gets a type letter and the four tables and returns the client for that type.
        ' When VariosTipoReport() is not 1, only the A client exists; that matches the loop, where
        ' tipor then stays "A" for every row.
        SmtpClienta = DameSMTP("A", a, a3mba, a3mbc, a3mbd)
        If VariosTipoReport() = 1 Then
            SmtpClientb = DameSMTP("B", a, a3mba, a3mbc, a3mbd)
            SmtpClientc = DameSMTP("C", a, a3mba, a3mbc, a3mbd)
            SmtpClientd = DameSMTP("D", a, a3mba, a3mbc, a3mbd)
        End If

        Dim d As DataTable
        d = New DataTable

        Dim cm11 As New SqlCommand
        Dim da11 As SqlDataAdapter
        cm11.Connection = db
        ' Reads the pending queue for the company. The left joins keep queue rows whose customer
        ' or users are missing, with nulls in those columns. The computed Mail column follows the
        ' same address order the loop uses, but the loop looks the address up again for each
        ' customer.
        cm11.CommandText = "Select FacturasPDFClientesErrores.*, Abonados.AltaTension, (case isnull(FacturasPDFClientesErrores.nombrepdf,'') when '' then 0 else 1 end) as Boton, Abonados.NombreTitular, Abonados.NIF, Abonados.ImpresionFactura, ug.nomusuario as nomgen, ue.nomusuario as nomenv, " &
            " ISNULL(VariosTipoReport,'') as VariosTipoReport, " &
            "  (case isnull(Abonados.EmailEnvio,'') when '' then (case isnull(Abonados.EmailFactu,'') when '' then (case isnull(Abonados.EmailTitular,'')  when '' then Abonados.[E-mail] " &
            "else Abonados.EmailTitular end) else Abonados.EmailFactu end) else Abonados.EmailEnvio end ) as Mail " &
            " from FacturasPDFClientesErrores " &
            "left join Abonados on FacturasPDFClientesErrores.empresa=Abonados.empresa and FacturasPDFClientesErrores.Cliente=Abonados.CodAbonado" &
            " left join usuarios ug on FacturasPDFClientesErrores.empresa=ug.empresa and FacturasPDFClientesErrores.gestorgenerado=ug.codusuario" &
            " left join usuarios ue on FacturasPDFClientesErrores.empresa=ue.empresa and FacturasPDFClientesErrores.gestorenviado=ue.codusuario " &
            " where FacturasPDFClientesErrores.empresa=@EMPRESA "
        cm11.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        da11 = New SqlDataAdapter(cm11)
        d = New DataTable
        da11.Fill(d)
        Dim gestrepresent As Boolean
        Dim gestoremp As String = ""
        Dim objWriter11 As StreamWriter
        Dim rutalog As String
        ' One pass per queued invoice. The queue is read into d once before the loop, so the
        ' deletes issued inside it do not change the rows being walked.
        For i11par = 0 To d.Rows.Count - 1
            'registros de tabla  FacturasPDFClientesErrores

            'tipo report del abonado
            gestoremp = ""
            ' The row's own type applies only when several report types are enabled and the row's
            ' VariosTipoReport is non-empty; otherwise it is "A". Example: with VariosTipoReport()
            ' = 1 and a row value of "F", tipor is "F", which uses the D configuration below.
            Dim tipor As String = "A"
            If VariosTipoReport() = 1 Then
                If d.Rows(i11par).Item("VariosTipoReport") <> "" Then
                    tipor = d.Rows(i11par).Item("VariosTipoReport")
                End If
            End If

            ' The signature added to the body comes from the configuration for the row's type.
            ' Anything other than A, B or C takes the D signature, including letters that later
            ' match no sender.
            Select Case tipor
                Case "A"
                    gestoremp = a.Rows(0).Item("Firma").ToString
                Case "B"
                    gestoremp = a3mba.Rows(0).Item("Firma").ToString
                Case "C"
                    gestoremp = a3mbc.Rows(0).Item("Firma").ToString
                Case Else
                    gestoremp = a3mbd.Rows(0).Item("Firma").ToString
            End Select

            ' Both flags start True for each row. geren drops when no address is found or the
            ' handler runs; gestrepresent guards the send and the logging after it.
            gestrepresent = True
            geren = True
            Dim conta As Integer
            conta = i11par
            ' Rows without a PDF name are skipped silently: nothing is added to the log text and
            ' the row stays queued.
            If Not d.Rows(i11par).Item("NombrePDF") Is DBNull.Value Then

                ' obtengo mail
                Dim cn2 As New SqlCommand("Select EmailEnvio,EmailFactu,EmailTitular,[E-mail] from Abonados where empresa=@Empresa and CodAbonado=@Abonado", db)
                cn2.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
                cn2.Parameters.Add("@Abonado", SqlDbType.Int).Value = d.Rows(i11par).Item("Cliente")
                Dim da2 = New SqlDataAdapter(cn2)
                Dim ds2 = New DataTable
                da2.Fill(ds2)
                ' The first non-empty address wins, in the order EmailEnvio, EmailFactu,
                ' EmailTitular, E-mail. A null column and an empty string both fall through to the
                ' next. Example: EmailEnvio empty and EmailFactu filled gives EmailFactu. If the
                ' customer row does not exist, maila stays empty.
                Dim maila As String = ""
                If ds2.Rows.Count <> 0 Then
                    If maila = "" Then
                        If Not ds2.Rows(0).Item("EmailEnvio") Is DBNull.Value Then
                            maila = ds2.Rows(0).Item("EmailEnvio").ToString
                        End If
                    End If
                    If maila = "" Then
                        If Not ds2.Rows(0).Item("EmailFactu") Is DBNull.Value Then
                            maila = ds2.Rows(0).Item("EmailFactu").ToString
                        End If
                    End If
                    If maila = "" Then
                        If Not ds2.Rows(0).Item("EmailTitular") Is DBNull.Value Then
                            maila = ds2.Rows(0).Item("EmailTitular").ToString
                        End If
                    End If
                    If maila = "" Then
                        If Not ds2.Rows(0).Item("E-mail") Is DBNull.Value Then
                            maila = ds2.Rows(0).Item("E-mail").ToString
                        End If
                    End If
                End If
                ds2 = Nothing
                ' A missing address is noted in the log text and the row stays queued. correcto is
                ' not changed, so this alone does not make the log open at the end.
                If maila = "" Then
                    error_Renamed = error_Renamed & "No se ha encontrado E-mail en el cliente " & d.Rows(i11par).Item("Cliente") & ". " & vbCrLf
                    geren = False
                End If
                ' fin obtengo mail
                If geren Then
                    Dim nomdocumento As String = d.Rows(i11par).Item("NombrePDF")
                    Dim textoemail As String = ""

                    ' The customer's CORTE value is used as the language key for TEXTOSEMAIL.
                    Dim cn3mb As New SqlCommand("SELECT CORTE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
                    cn3mb.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cn3mb.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = d.Rows(i11par).Item("Cliente")
                    Dim registroidioma As String = cn3mb.ExecuteScalar.ToString

                    ' Only the first text found for the company and language is used. When there
                    ' is none, or it is empty, the default Spanish body below is built instead.
                    Dim cn4mba As New SqlCommand("SELECT TEXTO FROM TEXTOSEMAIL WHERE EMPRESA=@EMPRESA AND IDIOMA=@IDIOMA", db)
                    cn4mba.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    cn4mba.Parameters.Add("@IDIOMA", SqlDbType.NVarChar).Value = registroidioma
                    Dim adapter4mba As New SqlDataAdapter(cn4mba)
                    Dim da4mba As DataTable
                    da4mba = New DataTable
                    adapter4mba.Fill(da4mba)
                    Dim registroRenting As String = ""
                    If da4mba.Rows.Count <> 0 Then
                        registroRenting = da4mba.Rows(0).Item(0)
                    End If

                    If registroRenting <> "" Then
                        textoemail = registroRenting
                    End If

                    ' The default body is a greeting, a sentence with the invoice number and its
                    ' date as dd/MM/yyyy, a blank line and the signature.
                    If textoemail = "" Then

                        textoemail = "Estimado cliente, " & vbCrLf
                        textoemail = textoemail & vbCrLf
                        textoemail = textoemail & "De acuerdo con el servicio de envío de facturas en PDF a través de E-Mail, le adjuntamos la factura Nº " & d.Rows(i11par).Item("Factura") & " de Fecha " & Format(d.Rows(i11par).Item("FechaFactura"), "dd/MM/yyyy") & "." & vbCrLf
                        textoemail = textoemail & vbCrLf
                        textoemail = textoemail & gestoremp
                    Else
                        ' A custom text gets two line breaks and then a short reference, "Nº
                        ' <invoice> --- <date>". The signature follows the date with no line break
                        ' of its own, so any separation must come from the Firma text. Example:
                        ' invoice 1234 gives "Nº 1234 --- " followed by the date and then the
                        ' signature.
                        textoemail = textoemail & vbCrLf
                        textoemail = textoemail & vbCrLf
                        textoemail = textoemail & "Nº " & d.Rows(i11par).Item("Factura") & " --- " & Format(d.Rows(i11par).Item("FechaFactura"), "dd/MM/yyyy")
                        textoemail = textoemail & gestoremp
                    End If
                    Dim mensajeemail As New MailMessage
                    ' Several recipients are separated by ';'. An empty piece, as a trailing ';'
                    ' leaves, is skipped.
                    Dim correosarray() As String = maila.Split(";")
                    For j11par As Integer = 0 To correosarray.Length - 1
                        If correosarray(j11par).Trim <> "" Then mensajeemail.To.Add(correosarray(j11par))
                    Next
                    ' BCC addresses come from the CCO field of the configuration for tipor, split
                    ' on ";". Unlike the To list, the pieces are added as they are, without
                    ' trimming.
                    Dim correosarrayCCO() As String = Nothing
                    ' The last branch runs only for types other than A, B or C, and it needs a D
                    ' row to exist.
                    If tipor = "A" And a.Rows(0).Item("CCO").ToString.Trim <> "" Then
                        correosarrayCCO = a.Rows(0).Item("CCO").ToString.Split(";")
                        For j11parCCO As Integer = 0 To correosarrayCCO.Length - 1
                            mensajeemail.Bcc.Add(correosarrayCCO(j11parCCO))
                        Next
                    Else
                        If tipor = "B" And (a3mba.Rows.Count <> 0 AndAlso a3mba.Rows(0).Item("CCO").ToString.Trim <> "") Then
                            correosarrayCCO = a3mba.Rows(0).Item("CCO").ToString.Split(";")
                            For j11parCCO As Integer = 0 To correosarrayCCO.Length - 1
                                mensajeemail.Bcc.Add(correosarrayCCO(j11parCCO))
                            Next
                        Else
                            If tipor = "C" And (a3mbc.Rows.Count <> 0 AndAlso a3mbc.Rows(0).Item("CCO").ToString.Trim <> "") Then
                                correosarrayCCO = a3mbc.Rows(0).Item("CCO").ToString.Split(";")
                                For j11parCCO As Integer = 0 To correosarrayCCO.Length - 1
                                    mensajeemail.Bcc.Add(correosarrayCCO(j11parCCO))
                                Next
                            Else
                                If tipor <> "A" AndAlso tipor <> "B" AndAlso tipor <> "C" AndAlso a3mbd.Rows(0).Item("CCO").ToString.Trim <> "" Then
                                    correosarrayCCO = a3mbd.Rows(0).Item("CCO").ToString.Split(";")
                                    For j11parCCO As Integer = 0 To correosarrayCCO.Length - 1
                                        mensajeemail.Bcc.Add(correosarrayCCO(j11parCCO))
                                    Next
                                End If
                            End If
                        End If
                    End If
                    ' Sender address, display name and subject follow the same type mapping. A
                    ' type outside A to V matches no case and leaves From and Subject unset.
                    Select Case tipor
                        Case "A"
                            mensajeemail.From = New System.Net.Mail.MailAddress(a.Rows(0).Item("DireccionEmail").ToString, a.Rows(0).Item("NombreMostrar").ToString, System.Text.Encoding.UTF8)
                            mensajeemail.Subject = a.Rows(0).Item("Asunto").ToString
                        Case "B"
                            mensajeemail.From = New System.Net.Mail.MailAddress(a3mba.Rows(0).Item("DireccionEmail").ToString, a3mba.Rows(0).Item("NombreMostrar").ToString, System.Text.Encoding.UTF8)
                            mensajeemail.Subject = a3mba.Rows(0).Item("Asunto").ToString
                        Case "C"
                            mensajeemail.From = New System.Net.Mail.MailAddress(a3mbc.Rows(0).Item("DireccionEmail").ToString, a3mbc.Rows(0).Item("NombreMostrar").ToString, System.Text.Encoding.UTF8)
                            mensajeemail.Subject = a3mbc.Rows(0).Item("Asunto").ToString
                        ' Letters D through V all share the single row of
                        ' CONFIGURACIONEMAILPROPIOMas.
                        Case "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V"
                            mensajeemail.From = New System.Net.Mail.MailAddress(a3mbd.Rows(0).Item("DireccionEmail").ToString, a3mbd.Rows(0).Item("NombreMostrar").ToString, System.Text.Encoding.UTF8)
                            mensajeemail.Subject = a3mbd.Rows(0).Item("Asunto").ToString
                    End Select
                    ' Subject and body go out as UTF-8 plain text, which keeps the accented
                    ' characters of the texts intact.
                    mensajeemail.SubjectEncoding = System.Text.Encoding.UTF8
                    mensajeemail.Body = textoemail
                    mensajeemail.BodyEncoding = System.Text.Encoding.UTF8
                    mensajeemail.Priority = MailPriority.Normal
                    mensajeemail.IsBodyHtml = False
                    Dim AttachmentSign As Attachment
                    ' The PDF is attached by file path, so the file must exist where NombrePDF
                    ' points. If it is missing, the constructor fails and the handler clears
                    ' gestrepresent; the Add that follows fails again; the message is then not
                    ' sent and the row stays queued.
                    AttachmentSign = New Attachment(nomdocumento)
                    mensajeemail.Attachments.Add(AttachmentSign)
                    ' AdjuntoExtra is an optional second file path, attached only when non-empty.
                    If d.Rows(i11par).Item("AdjuntoExtra").ToString <> "" Then
                        Dim AttachmentSignadj As Attachment
                        AttachmentSignadj = New Attachment(d.Rows(i11par).Item("AdjuntoExtra").ToString)
                        mensajeemail.Attachments.Add(AttachmentSignadj)
                    End If

                    ' Sending is skipped when the handler has already run during this row, for
                    ' example because an attachment could not be opened, so a partly built message
                    ' is not sent.
                    If gestrepresent Then
                    Select Case tipor
                        Case "A"
                            SmtpClienta.Send(mensajeemail)
                        Case "B"
                            SmtpClientb.Send(mensajeemail)
                        Case "C"
                            SmtpClientc.Send(mensajeemail)
                        Case "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V"
                            SmtpClientd.Send(mensajeemail)
                        ' A type outside A to V has no SMTP client. Clearing gestrepresent keeps
                        ' the row out of the log table and in the queue, and no message is added
                        ' to the log text.
                        Case Else
                            gestrepresent = False
                    End Select
                    End If
                    ' Disposing the message also disposes its attachments, so the PDF files are
                    ' not left open.
                    mensajeemail.Dispose()
                    mensajeemail = Nothing

                    ' False if the error handler ran since this row started, for example when
                    ' Send failed, or when no SMTP client matched the type.
                    If gestrepresent = True Then
                        'registrar envio de email y actualizar registro de tabla resumen
                        cominsert.Parameters.Item("@FECHA").Value = Now
                        ' Stores the whole resolved address string, including every ';'-separated
                        ' recipient.
                        cominsert.Parameters.Item("@EMAILDESTINO").Value = maila
                        cominsert.Parameters.Item("@DATOADJUNTO").Value = nomdocumento
                        cominsert.Parameters.Item("@FACTURA").Value = d.Rows(i11par).Item("Factura").ToString
                        cominsert.Parameters.Item("@CODABONADO").Value = d.Rows(i11par).Item("Cliente").ToString
                        cominsert.Parameters.Item("@NOMBREABONADO").Value = d.Rows(i11par).Item("NombreTitular").ToString

                        ' SqlDataAdapter.Fill opens and closes a closed connection by itself, but
                        ' ExecuteNonQuery needs it already open. The same check therefore comes
                        ' before each of the three writes.
                        If db.State <> ConnectionState.Open Then
                            db.Open()
                        End If
                        cominsert.ExecuteNonQuery()

                        Dim cm13 As SqlCommand
                        ' Marks the invoice as sent, with the current time and user, in
                        ' FACTURASPDFCLIENTES. Here the invoice number is passed as Int, while the
                        ' log insert stores it as text, so Factura must convert to an integer.
                        Dim gens As String = "UPDATE FACTURASPDFCLIENTES SET FECHAENVIADO=@FECHAGEN, GESTORENVIADO=@GESTORGEN WHERE EMPRESA=@EMPRESA AND FACTURA=@FAC "
                        cm13 = New SqlCommand(gens, db)
                        cm13.Parameters.Add("@FECHAGEN", SqlDbType.DateTime).Value = Now
                        cm13.Parameters.Add("@GESTORGEN", SqlDbType.Int).Value = CodigoUsuario
                        cm13.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                        cm13.Parameters.Add("@FAC", SqlDbType.Int).Value = d.Rows(i11par).Item("Factura")
                        If db.State <> ConnectionState.Open Then
                            db.Open()
                        End If
                        cm13.ExecuteNonQuery()

                        Dim cm14 As SqlCommand
                        ' Removes the invoice from the queue once the email has gone out and the
                        ' two writes above have been issued. A later run therefore does not send
                        ' it again.
                        Dim gens2 As String = "delete from FACTURASPDFCLIENTESErrores  WHERE EMPRESA=@EMPRESA AND FACTURA=@FAC "
                        cm14 = New SqlCommand(gens2, db)
                        cm14.Parameters.Add("@FECHAGEN", SqlDbType.DateTime).Value = Now
                        cm14.Parameters.Add("@GESTORGEN", SqlDbType.Int).Value = CodigoUsuario
                        cm14.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                        cm14.Parameters.Add("@FAC", SqlDbType.Int).Value = d.Rows(i11par).Item("Factura")
                        If db.State <> ConnectionState.Open Then
                            db.Open()
                        End If
                        cm14.ExecuteNonQuery()
                        ' Success lines share the log text with error lines, so logEnvio.txt lists
                        ' each invoice sent, with its customer and address.
                        error_Renamed = error_Renamed & "Cliente " & d.Rows(i11par).Item("Cliente") & ". Factura: " & d.Rows(i11par).Item("Factura") & " Enviada. Al E-Mail: " & maila & " ." & vbCrLf
                    End If
                End If
            End If
        Next
        ' The file is recreated on each run, replacing the previous log. The error handler stays
        ' active here too.
        objWriter11 = New StreamWriter(AppPath(True) & "logEnvio.txt")
        rutalog = error_Renamed
        objWriter11.WriteLine(rutalog)
        objWriter11.Flush()
        objWriter11.Dispose()
        objWriter11 = Nothing

        ' The log opens in the default program for .txt files only when the handler ran at least
        ' once. A run whose only problems were missing addresses leaves it closed.
        If correcto = False Then
            Process.Start(AppPath(True) & "logEnvio.txt")
        End If
        ' Keeps a normal run from falling into the handler code below.
        Exit Sub
' Besides recording the message, clears the flags so the current row is neither sent nor logged if
' it has not reached those steps. It also marks the run as failed for the final check.
fin:
        geren = False
        gestrepresent = False
        correcto = False
        error_Renamed = error_Renamed & Err.Description & vbCrLf
        ' Execution continues at the statement after the failing one, often still inside the
        ' current row. Only the send and logging steps guarded by the cleared flags are then
        ' skipped.
        Resume Next
    End Sub
End Module
