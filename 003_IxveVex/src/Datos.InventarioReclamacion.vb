' Reads per-company settings and subscriber data from SQL Server for the company in CodigoEmpresa,
' and e-mails the current Reclamacion to its subscriber. Every query runs on the shared connection
' db with the company code bound as an Int parameter, and most load their result into a DataTable
' through a data adapter. EnviaReclamacion gets its SMTP client from DameSMTPReclamacion and reads
' the sender, subject, signature and blind copies from ConfiguracionEmailReclamaciones. It then
' logs each sent mail in LOGENVIORECLAMACION and writes failures to a text file. The setting
' readers yield 0 when the company row or the value is missing, and report errors in a message box
' or, for the F1 readers when OcultarMensajesF1 is set, through GrabarTablaMensajes.
Partial Module Datos

    ''' <summary>
    ''' Builds one row per subscriber of the company and passes the whole table to CSVLineasAbonados
    ''' with 1 as its second argument.
    ''' </summary>
    Private Sub GeneraInventario()
        Try
            ' Every non-aggregated column is repeated in the GROUP BY, so the Lecturas and
            ' Impagados joins collapse to one row per subscriber. FechaUltimaLectura is the latest
            ' reading date as yyyy-mm-dd. ContratoCortado is 1 if any Impagados row matched. The
            ' Impagados condition, together with the company equality, only matches rows whose
            ' Estado_Impagado is 'O': for company 5 it compares '5O' with '5' + Estado_Impagado.
            ' Powers have commas swapped for dots. Comercializadora pads emppeaje to four digits,
            ' so 12 gives '000012' and then '0012'. FechaBoletin is empty unless fecha is a valid
            ' date.
            Dim dbc As New SqlClient.SqlCommand("Select 0 as IdAbonado,Abonados.CodAbonado,Abonados.Cups,Abonados.condabo,Abonados.nif,replace(Abonados.Pot1,',','.') as P1, " &
    "    replace(Abonados.Pot2,',','.') as P2,replace(Abonados.Pot3,',','.') as P3,replace(Abonados.Pot4,',','.') as P4,replace(Abonados.Pot5,',','.') as P5,replace(Abonados.Pot6,',','.') as P6,replace(Abonados.pckw_ab,',','.') as pckw_ab, " &
    "     replace(Abonados.PotenciaMaxima,',','.') as PotenciaMaxima,TensionSuministro.Descripcion as Tension,convert(nvarchar(10),max(fechalectura),120) as FechaUltimaLectura," &
    "TarifasAccesoCNE.TarifaXML as TarifaATRXML, " &
    "     isnull(Abonados.AcFactura,1) as AcFactura,max (case isnull(Impagados.codigo_empresa,0) when 0 then 0 else 1 end) as ContratoCortado, " &
    "    right('0000'+ convert(varchar(4),emppeaje),4) as Comercializadora,TablaProvincias.[prov-nom] as Provincia,Ciudades.[texto-ciudad] as Poblacion, " &
    "     TipoVia.Texto1 as TipoVia,Domicilios.NombreCalle as Direccion,Abonados.NumDomicilio as Numero,left(isnull(Abonados.extnumerodomici1,''),2) as Letra, " &
    "     convert(nvarchar(10),Abonados.FechaAlta,120) as FechaAlta,  (case isdate(isnull(fecha,'')) when 1 then convert(nvarchar(10),convert(datetime,fecha),120) else '' end) as FechaBoletin, isnull(Abonados.Vulnerabilidad,0) as Vulnerabilidad " &
    " from abonados left join Lecturas on Abonados.empresa=Lecturas.empresa and Abonados.CodAbonado=Lecturas.CodAbonado " &
    " left join TablaProvincias on Abonados.empresa=TablaProvincias.[prov-emp] and Abonados.ProvinciaSum=TablaProvincias.[prov-cod] " &
    " left join Ciudades on Abonados.empresa=Ciudades.empresa and Abonados.ciudad=Ciudades.Codigo " &
    " left join TipoVia on Abonados.empresa=TipoVia.empresa and Abonados.TipoViaSuministro=TipoVia.TipoVia " &
    " left join Domicilios on Abonados.empresa=Domicilios.empresa and Abonados.ciudad=Domicilios.ciudad and Abonados.Calle=Domicilios.Codigo " &
    " left join TarifasAccesoCNE on Abonados.empresa=TarifasAccesoCNE.empresa and Abonados.TarifaPeaje=TarifasAccesoCNE.Codigo " &
    " left join Impagados on Abonados.empresa=Impagados.Codigo_Empresa and Abonados.CodAbonado=Impagados.codigo_cliente and convert(nvarchar(10),Abonados.empresa) + 'O'=convert(nvarchar(10),Impagados.codigo_empresa) + Impagados.Estado_Impagado " &
    " left join TensionSuministro on Abonados.empresa=TensionSuministro.empresa and Abonados.Tensión=TensionSuministro.Codigo " &
    " where Abonados.empresa=@Empresa group by Abonados.CodAbonado,Abonados.EmpPeaje,Abonados.Cups,replace(Abonados.PotenciaMaxima,',','.'),TensionSuministro.Descripcion,Abonados.condabo,Abonados.nif,replace(Abonados.Pot1,',','.'),replace(Abonados.Pot2,',','.'),replace(Abonados.Pot3,',','.'),replace(Abonados.Pot4,',','.'),replace(Abonados.Pot5,',','.'),replace(Abonados.Pot6,',','.'),replace(Abonados.pckw_ab,',','.'),TarifasAccesoCNE.TarifaXML,isnull(Abonados.AcFactura,1) ,TablaProvincias.[prov-nom],Ciudades.[texto-ciudad],TipoVia.Texto1 ,Domicilios.NombreCalle ,Abonados.NumDomicilio ,left(isnull(Abonados.extnumerodomici1,''),2),convert(nvarchar(10),Abonados.FechaAlta,120) ,(case isdate(isnull(fecha,'')) when 1 then convert(nvarchar(10),convert(datetime,fecha),120) else '' end), Abonados.Vulnerabilidad  " &
    " order by Abonados.CodAbonado", db)
            ' A timeout of 0 lets the query run with no time limit, which matters because it scans
            ' all of the company's subscribers and readings.
            dbc.CommandTimeout = 0
            ' CodigoEmpresa is a string here, converted to an integer when the command runs.
            dbc.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            Dim AdaptadorCOD As New SqlClient.SqlDataAdapter(dbc)
            Dim dtCOD As New DataTable
            AdaptadorCOD.Fill(dtCOD)
            CSVLineasAbonados(dtCOD, 1)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the company's NuevosFormatosXML value as a number, or 0 when the company has no row
    ''' or the value is null.
    ''' </summary>
    Public Function NuevosFormatosXML() As Long
        Try
            Dim dbc As New SqlClient.SqlCommand("Select NuevosFormatosXML from Empresa where codigoEmpresa = @Empresa and NuevosFormatosXML is not null", db)
            dbc.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            Dim AdaptadorCOD As New SqlClient.SqlDataAdapter(dbc)
            Dim dtCOD As New DataTable
            AdaptadorCOD.Fill(dtCOD)
            If dtCOD.Rows.Count > 0 Then
                ' The value goes through ToString and is converted to Long on return. A
                ' non-numeric value fails that conversion inside the Try, so the caller gets 0.
                Return dtCOD.Rows(0).Item(0).ToString()
            Else
                Return "0"
            End If
        Catch ex As Exception
            ' The string "0" converts to 0, so failures are silent and look like an unset value.
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Returns the company's DireccionSuministroSEPA setting, with 0 for a missing row or a null
    ''' value.
    ''' </summary>
    Public Function DireccionSuministroSEPA() As Long
        Try
            Dim dbc As New SqlClient.SqlCommand("Select DireccionSuministroSEPA from empresa where codigoempresa=@Empresa", db)
            dbc.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            Dim dad As New SqlClient.SqlDataAdapter(dbc)
            Dim dta As New DataTable
            dad.Fill(dta)
            If dta.Rows.Count <> 0 Then
                If dta.Rows(0).Item("DireccionSuministroSEPA") IsNot DBNull.Value Then
                    Return dta.Rows(0).Item("DireccionSuministroSEPA")
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            ' After showing the error, "0" is converted to the Long result 0.
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Reads the company's RecalcularRegularizadoras setting. FicheroActual and Cups are only used
    ''' to file an error message against the file and supply point being processed.
    ''' </summary>
    Public Function RecalcularRegularizadoras(ByVal FicheroActual As String, ByVal Cups As String) As Long
        Try
            Dim dbc As New SqlClient.SqlCommand("Select RecalcularRegularizadoras from empresa where codigoempresa=@Empresa", db)
            dbc.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            Dim dad As New SqlClient.SqlDataAdapter(dbc)
            Dim dta As New DataTable
            dad.Fill(dta)
            If dta.Rows.Count <> 0 Then
                If dta.Rows(0).Item("RecalcularRegularizadoras") IsNot DBNull.Value Then
                    Return dta.Rows(0).Item("RecalcularRegularizadoras")
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            ' When messages are hidden, the error is stored through GrabarTablaMensajes with code
            ' "CE". No Return runs on that path, so the function yields the Long default of 0.
            If OcultarMensajesF1 Then
                GrabarTablaMensajes(ex.Message, FicheroActual, Cups.ToString, "CE")
            Else
                MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Return "0"
            End If
        End Try

    End Function

    ''' <summary>
    ''' Same lookup pattern for TextoExtraF1. Unlike RecalcularRegularizadoras, both error paths
    ''' reach the explicit Return below.
    ''' </summary>
    Public Function TextoExtraF1(ByVal FicheroActual As String, ByVal Cups As String) As Long
        Try
            Dim dbc As New SqlClient.SqlCommand("Select TextoExtraF1 from empresa where codigoempresa=@Empresa", db)
            dbc.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            Dim dad As New SqlClient.SqlDataAdapter(dbc)
            Dim dta As New DataTable
            dad.Fill(dta)
            If dta.Rows.Count <> 0 Then
                If dta.Rows(0).Item("TextoExtraF1") IsNot DBNull.Value Then
                    Return dta.Rows(0).Item("TextoExtraF1")
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            If OcultarMensajesF1 Then
                GrabarTablaMensajes(ex.Message, FicheroActual, Cups.ToString, "CE")
            Else
                MessageBox.Show(ex.Message, "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Sends the template e-mail for Reclamacion to subscriber ClienteReclamacion, logs the send,
    ''' and reports the outcome in a message box.
    ''' </summary>
    Sub EnviaReclamacion()
        ' Unstructured handling: any failing statement jumps to L0, which records the error,
        ' clears bEnviado and resumes at the following statement. The method therefore always runs
        ' to the log file and the final message instead of stopping at the first error.
        On Error GoTo L0

        Dim EmailDestinatarioLog As String = ""
        Dim Correcto As Boolean = False
        Dim LogErrores As String = ""

        ' The insert is prepared up front with the fixed values. The address fields are filled
        ' just before it runs, once the mail has been sent.
        Dim Insertar As New SqlClient.SqlCommand("INSERT INTO LOGENVIORECLAMACION (EMPRESA,USUARIO,FECHA,RECLAMACION,CodAbonado,NombreAbonado,EMAILORIGEN,EMAILDESTINO,DATOADJUNTO,CCO) VALUES (@EMPRESA,@USUARIO,@FECHA,@RECLAMACION,@CLIENTE,@NombreAbonado,@EMAILORIGEN,@EMAILDESTINO,@DATOADJUNTO,@CCO)", db)
        Insertar.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
        Insertar.Parameters.Add("@USUARIO", SqlDbType.Int).Value = CodigoUsuario
        Insertar.Parameters.Add("@FECHA", SqlDbType.DateTime).Value = Now
        Insertar.Parameters.Add("@RECLAMACION", SqlDbType.Int).Value = Reclamacion
        Insertar.Parameters.Add("@CLIENTE", SqlDbType.Int).Value = ClienteReclamacion
        Insertar.Parameters.Add("@NombreAbonado", SqlDbType.NVarChar).Value = NombreClienteReclamacion
        Insertar.Parameters.Add("@EMAILORIGEN", SqlDbType.NVarChar)
        Insertar.Parameters.Add("@EMAILDESTINO", SqlDbType.NVarChar)
        Insertar.Parameters.Add("@DATOADJUNTO", SqlDbType.NVarChar).Value = ""
        Insertar.Parameters.Add("@CCO", SqlDbType.NVarChar)

        Dim SmtpBushido As Net.Mail.SmtpClient = Nothing
        ' Nothing comes back when the SMTP configuration is missing or unreadable. The later Send
        ' then raises an error, which the handler records as a failed send.
        SmtpBushido = DameSMTPReclamacion()

        Dim bEnviado As Boolean
        Dim EMailFirma As String = ""

        EMailFirma = ""
        Dim dbc As New SqlClient.SqlCommand("Select isnull(Firma,'') as Firma,isnull(CCO,'') as CCO,isnull(DireccionEmail,'') as Direccion,isnull(NombreMostrar,'') as NombreMostrar,isnull(Asunto,'') as Asunto from ConfiguracionEmailReclamaciones where empresa=@Empresa ", db)
        dbc.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        Dim AdaptadorCOD As New SqlClient.SqlDataAdapter(dbc)
        Dim dtCOD As New DataTable
        AdaptadorCOD.Fill(dtCOD)
        ' Assumes a ConfiguracionEmailReclamaciones row exists for the company. With none, Rows(0)
        ' raises an error and goes to the handler.
        EMailFirma = dtCOD.Rows(0).Item("Firma")

        bEnviado = True
        Correcto = True

        Dim dbcEmail As New SqlClient.SqlCommand("Select EmailEnvio,EmailFactu,EmailTitular,[E-mail] from Abonados where empresa=@Empresa and CodAbonado=@Abonado", db)
        dbcEmail.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
        dbcEmail.Parameters.Add("@Abonado", SqlDbType.Int).Value = ClienteReclamacion
        Dim adpEmail As New SqlClient.SqlDataAdapter(dbcEmail)
        Dim dtEmail As New DataTable
        adpEmail.Fill(dtEmail)

        Dim EmailDestinatario As String = ""

        EmailDestinatario = ""
        ' The first column that is neither null nor empty wins, in the order EmailEnvio,
        ' EmailFactu, EmailTitular, E-mail. An empty-string column falls through to the next one.
        If dtEmail.Rows.Count <> 0 Then
            If EmailDestinatario = "" Then
                If dtEmail.Rows(0).Item("EmailEnvio") IsNot DBNull.Value Then
                    EmailDestinatario = dtEmail.Rows(0).Item("EmailEnvio").ToString
                End If
            End If
            If EmailDestinatario = "" Then
                If dtEmail.Rows(0).Item("EmailFactu") IsNot DBNull.Value Then
                    EmailDestinatario = dtEmail.Rows(0).Item("EmailFactu").ToString
                End If
            End If
            If EmailDestinatario = "" Then
                If dtEmail.Rows(0).Item("EmailTitular") IsNot DBNull.Value Then
                    EmailDestinatario = dtEmail.Rows(0).Item("EmailTitular").ToString
                End If
            End If
            If EmailDestinatario = "" Then
                If dtEmail.Rows(0).Item("E-mail") IsNot DBNull.Value Then
                    EmailDestinatario = dtEmail.Rows(0).Item("E-mail").ToString
                End If
            End If
        End If
        dtEmail = Nothing

        ' With no address found, nothing is sent and no log row is written, and the send is
        ' reported as failed with the reason in the error log.
        If EmailDestinatario <> "" Then

            Dim Mensaje As String = ""

            Dim IdiomaCliente As String
            Dim SQLCMD As New SqlClient.SqlCommand("SELECT CORTE FROM ABONADOS WHERE EMPRESA=@EMPRESA AND CODABONADO=@CODABONADO", db)
            SQLCMD.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            SQLCMD.Parameters.Add("@CODABONADO", SqlDbType.Int).Value = ClienteReclamacion
            If db.State <> ConnectionState.Open Then db.Open()
            ' The language code comes from the subscriber's CORTE column. An empty value defaults
            ' to "E" and selects the TextosEMailReclamaciones row for that language.
            IdiomaCliente = SQLCMD.ExecuteScalar.ToString
            If IdiomaCliente = "" Then IdiomaCliente = "E"

            SQLCMD = New SqlClient.SqlCommand("SELECT TEXTO FROM TextosEMailReclamaciones WHERE EMPRESA=@EMPRESA AND IDIOMA=@IDIOMA", db)
            SQLCMD.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
            SQLCMD.Parameters.Add("@IDIOMA", SqlDbType.NVarChar).Value = IdiomaCliente
            Dim AdaptadorTextoReclamacion As New SqlClient.SqlDataAdapter(SQLCMD)
            Dim dtTextoReclamacion As New DataTable
            AdaptadorTextoReclamacion.Fill(dtTextoReclamacion)

            Dim TextoReclamacion As String = ""
            If dtTextoReclamacion.Rows.Count <> 0 Then
                ' Only the first template row is used when several match. With none, the body will
                ' hold just the signature.
                TextoReclamacion = dtTextoReclamacion.Rows(0).Item(0)
            End If

            ' ToUpper is applied before each replacement, so the placeholders match whatever case
            ' the template uses. The whole text ends up upper case, including values inserted
            ' earlier. For example, "Reclamación {numero}" with number 123 becomes "RECLAMACIÓN
            ' 123". TelefonoEmpresa, inserted last, keeps its own case.
            TextoReclamacion = TextoReclamacion.ToUpper.Replace("{NUMERO}", Reclamacion)
            TextoReclamacion = TextoReclamacion.ToUpper.Replace("{FECHA}", FechaReclamacion)
            TextoReclamacion = TextoReclamacion.ToUpper.Replace("{NOMBREEMPRESA}", NombreEmpresa)
            TextoReclamacion = TextoReclamacion.ToUpper.Replace("{TELEFONO}", TelefonoEmpresa)

            If TextoReclamacion <> "" Then Mensaje = TextoReclamacion

            ' The signature always follows a line break. With no template text, the body starts
            ' with an empty line.
            Mensaje = Mensaje & ControlChars.CrLf & EMailFirma

            Dim AsuntoADMIN As String = dtCOD.Rows(0).Item("Asunto")
            Dim Remitente As String = dtCOD.Rows(0).Item("Direccion").ToString
            Dim NombreRemitente As String = dtCOD.Rows(0).Item("NombreMostrar").ToString

            Dim Mail As New Net.Mail.MailMessage

            ' The chosen column may hold several addresses separated by ';', and each one becomes
            ' its own To recipient.
            Dim MultiDest As String() = EmailDestinatario.Split(";")

            For NumeroDestinatarios As Integer = 0 To MultiDest.Length - 1
                ' An empty piece, as left by a trailing ';', is skipped because Add rejects it. A
                ' malformed address makes Add raise an error. The handler logs it and marks the
                ' send as failed, while the loop goes on with the next address.
                If MultiDest(NumeroDestinatarios).Trim <> "" Then Mail.To.Add(MultiDest(NumeroDestinatarios))
            Next

            Dim MultiCCo As String()
            ' Blind-copy addresses come from the configuration's CCO column, also split on ';'.
            ' Because the query wraps CCO in isnull, this value is never DBNull.
            If dtCOD.Rows(0).Item("CCo") IsNot DBNull.Value Then
                If dtCOD.Rows(0).Item("CCo") <> "" Then
                    MultiCCo = dtCOD.Rows(0).Item("CCo").Split(";")

                    If MultiCCo.ToString.Trim <> "" Then
                        For NumeroDestinatarios As Integer = 0 To MultiCCo.Length - 1
                            If MultiCCo(NumeroDestinatarios).Trim <> "" Then Mail.Bcc.Add(MultiCCo(NumeroDestinatarios))
                        Next
                    End If
                End If
            End If
            ' The display name and the subject and body text are sent as UTF-8, so accented
            ' characters survive.
            Mail.From = New Net.Mail.MailAddress(Remitente, NombreRemitente, Text.Encoding.UTF8)
            Mail.Subject = AsuntoADMIN
            Mail.SubjectEncoding = Text.Encoding.UTF8
            Mail.Body = Mensaje
            Mail.BodyEncoding = Text.Encoding.UTF8
            Mail.Priority = Net.Mail.MailPriority.Normal
            Mail.IsBodyHtml = False

            ' Synchronous send. If it fails, the handler resumes at the next statement, and the
            ' log row is skipped because bEnviado is now False.
            SmtpBushido.Send(Mail)

            Mail.Dispose()
            Mail = Nothing

            ' A row is inserted only when no earlier step failed. @FECHA is refreshed so that it
            ' records the time of sending rather than the time of preparation.
            If bEnviado Then
                Insertar.Parameters("@FECHA").Value = Now
                Insertar.Parameters("@EMAILDESTINO").Value = EmailDestinatario
                Insertar.Parameters("@Reclamacion").Value = Reclamacion
                Insertar.Parameters("@Cliente").Value = ClienteReclamacion
                Insertar.Parameters("@EmailOrigen").Value = dtCOD.Rows(0).Item("Direccion").ToString
                Insertar.Parameters("@EmailDestino").Value = EmailDestinatario
                Insertar.Parameters("@CCo").Value = dtCOD.Rows(0).Item("CCo").ToString
                If db.State <> ConnectionState.Open Then db.Open()
                Insertar.ExecuteNonQuery()
            End If

        Else
            ' With no address found, nothing is sent and no log row is written. The reason is
            ' added to the error log.
            bEnviado = False
            LogErrores = LogErrores & "El abonado " & ClienteReclamacion & " no tiene dirección de e-mail" & ControlChars.CrLf
        End If

        ' The client comes from DameSMTPReclamacion, and this method is its only user here, so it
        ' is disposed once the sending is over.
        If SmtpBushido IsNot Nothing Then SmtpBushido.Dispose()
        SmtpBushido = Nothing

        ' The StreamWriter overwrites the file on every run, so the log only ever holds the latest
        ' send's errors. When the send succeeded, it holds an empty line.
        Dim Fichero As New System.IO.StreamWriter(AppPath(True) & "logEnvioReclamacion.txt")
        Fichero.WriteLine(LogErrores)
        Fichero.Flush()
        Fichero.Dispose()
        Fichero = Nothing

        If bEnviado Then
            MessageBox.Show("Envío Completado", "Welnerio")
        Else
            MessageBox.Show("Se produjo algún error durante el envío, a continuación se mostrará el log de errores de envío", "Welnerio")
            ' Opens the error log through the system's file association so the user can read why
            ' the send failed.
            System.Diagnostics.Process.Start(AppPath(True) & "logEnvioReclamacion.txt")
        End If

        Exit Sub
' Error handler: appends the error description to the log and marks the send as failed.
L0:
        Correcto = False
        bEnviado = False
        LogErrores = LogErrores & Err.Description & ControlChars.CrLf
        ' Resume Next continues with the statement after the one that failed, which lets a bad
        ' recipient address skip only that address.
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds an SmtpClient from the company's ConfiguracionEmailReclamaciones row. It returns
    ''' Nothing when the row is missing, the port is null, or any step raises an error, because the
    ''' Catch swallows the error and the function ends with no Return.
    ''' </summary>
    Function DameSMTPReclamacion() As Net.Mail.SmtpClient
        Try
            Dim dbc As New SqlClient.SqlCommand("Select Puerto,isnull(usuario,'') as Usuario,isnull(Password,'') as Password,isnull(SMTP,'') as SMTP,isnull(SSL,0) as SSL from ConfiguracionEmailReclamaciones where empresa=@Empresa ", db)
            dbc.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim AdaptadorCOD As New SqlClient.SqlDataAdapter(dbc)
            Dim dtCOD As New DataTable
            AdaptadorCOD.Fill(dtCOD)
            If dtCOD.Rows.Count <> 0 Then
                If dtCOD.Rows(0).Item("Puerto") IsNot DBNull.Value Then
                    Dim objSMTP As Net.Mail.SmtpClient = Nothing
                    objSMTP = New Net.Mail.SmtpClient
                    ' Explicit credentials are set, and default credentials are turned off, so the
                    ' configured user and password (empty if null) are the ones sent to the
                    ' server.
                    Dim objCred As Net.NetworkCredential = New Net.NetworkCredential(dtCOD.Rows(0).Item("Usuario").ToString, dtCOD.Rows(0).Item("Password").ToString)
                    objSMTP.UseDefaultCredentials = False
                    objSMTP.Credentials = objCred
                    objSMTP.Host = dtCOD.Rows(0).Item("SMTP")
                    ' Integer.Parse needs the port as text holding a whole number. A value that
                    ' fails to parse ends in the Catch, and the function returns Nothing.
                    objSMTP.Port = Integer.Parse(dtCOD.Rows(0).Item("Puerto"))
                    ' The isnull in the query turns a null SSL column into 0, so SSL defaults to
                    ' off.
                    objSMTP.EnableSsl = dtCOD.Rows(0).Item("SSL")
                    Return objSMTP
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

End Module
