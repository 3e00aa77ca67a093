' Builds SMTP clients from per-client-type mail settings, reads single company settings from the
' empresa table, records F1 messages, signs XML files with an enveloped XML digital signature, and
' submits invoice XML through VerifactuAPI, logging each submission. FirmarF1 and EnvioVeriFactu
' both look up the certificate with FindCertificateBySubject and move the input file into a
' subfolder beside it. The shared state is the module-level connection db, which every query uses,
' and the company code CodigoEmpresa, which most queries filter by. Most methods show errors in a
' message box instead of raising them, so callers get Nothing, 0 or an empty string and must check
' the result. A semicolon-separated, fully quoted text writer and a small invoice data holder
' complete the module.
Imports System.ComponentModel
Imports ClosedXML.Excel
Imports C1.Win.C1TrueDBGrid
Imports Ionic.Zip
Imports System.Net.Mail
Imports System.IO
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports IxveVex.DataDis
Imports System.Math
Imports System.Xml.Serialization
Imports System.Security.Cryptography.Pkcs
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports System.Security.Cryptography.X509Certificates
Imports APIVerifactu


Partial Module Datos
#Region "Variables Generales"
#End Region
    ''' <summary>
    ''' Chooses one settings table by TipoCliente: "A", "B" and "C" each have their own table, and
    ''' "D" through "V" share dtDatosEmailMas. Only the first row is read. Any other type, an empty
    ''' table or an empty Puerto returns Nothing, so callers must test for Nothing before sending.
    ''' </summary>
    Private Function DameSMTP(ByVal TipoCliente As String, ByVal dtDatosEmail As DataTable, ByVal dtDatosEmailB As DataTable, ByVal dtDatosEmailC As DataTable, ByVal dtDatosEmailMas As DataTable) As SmtpClient
        Dim SmtpMail As SmtpClient = Nothing

        Try
            Dim Credentials As System.Net.NetworkCredential
            Dim SmtpUser As String
            Dim SmtpPassword As String

            ' Each branch below does the same steps on its own table: explicit credentials from
            ' Usuario and Password, host from SMTP, port parsed from Puerto, and SSL from the SSL
            ' column.
            If TipoCliente = "A" Then
                If dtDatosEmail.Rows.Count <> 0 Then

                    If dtDatosEmail.Rows(0).Item("Puerto").ToString <> "" Then

                        SmtpMail = New SmtpClient()

                        SmtpUser = dtDatosEmail.Rows(0).Item("Usuario").ToString
                        SmtpPassword = dtDatosEmail.Rows(0).Item("Password").ToString

                        Credentials = New System.Net.NetworkCredential(SmtpUser, SmtpPassword)

                        SmtpMail.UseDefaultCredentials = False
                        SmtpMail.Credentials = Credentials
                        SmtpMail.Host = dtDatosEmail.Rows(0).Item("SMTP").ToString
                        ' A Puerto that is not a whole number makes Integer.Parse throw, and the
                        ' Catch below then returns Nothing.
                        SmtpMail.Port = Integer.Parse(dtDatosEmail.Rows(0).Item("Puerto").ToString)
                        ' SSL is on only when the column equals 1; any other number, such as 0 or
                        ' 2, leaves it off.
                        SmtpMail.EnableSsl = IIf(dtDatosEmail.Rows(0).Item("SSL") = 1, True, False)
                    End If
                End If
            ElseIf TipoCliente = "B" Then
                If dtDatosEmailB.Rows.Count <> 0 Then
                    If dtDatosEmailB.Rows(0).Item("Puerto").ToString <> "" Then

                        SmtpMail = New SmtpClient()

                        SmtpUser = dtDatosEmailB.Rows(0).Item("Usuario").ToString
                        SmtpPassword = dtDatosEmailB.Rows(0).Item("Password").ToString

                        Credentials = New System.Net.NetworkCredential(SmtpUser, SmtpPassword)

                        SmtpMail.UseDefaultCredentials = False
                        SmtpMail.Credentials = Credentials
                        SmtpMail.Host = dtDatosEmailB.Rows(0).Item("SMTP").ToString
                        SmtpMail.Port = Integer.Parse(dtDatosEmailB.Rows(0).Item("Puerto").ToString)
                        SmtpMail.EnableSsl = IIf(dtDatosEmailB.Rows(0).Item("SSL") = 1, True, False)
                    End If
                End If
            ElseIf TipoCliente = "C" Then
                If dtDatosEmailC.Rows.Count <> 0 Then
                    If dtDatosEmailC.Rows(0).Item("Puerto").ToString <> "" Then
                        SmtpMail = New SmtpClient()

                        SmtpUser = dtDatosEmailC.Rows(0).Item("Usuario").ToString
                        SmtpPassword = dtDatosEmailC.Rows(0).Item("Password").ToString

                        Credentials = New System.Net.NetworkCredential(SmtpUser, SmtpPassword)

                        SmtpMail.UseDefaultCredentials = False
                        SmtpMail.Credentials = Credentials
                        SmtpMail.Host = dtDatosEmailC.Rows(0).Item("SMTP").ToString
                        SmtpMail.Port = Integer.Parse(dtDatosEmailC.Rows(0).Item("Puerto").ToString)
                        SmtpMail.EnableSsl = IIf(dtDatosEmailC.Rows(0).Item("SSL") = 1, True, False)
                    End If
                End If
            ElseIf TipoCliente = "D" Or TipoCliente = "E" Or TipoCliente = "F" Or TipoCliente = "G" Or TipoCliente = "H" Or TipoCliente = "I" Or TipoCliente = "J" Or TipoCliente = "K" Or TipoCliente = "L" Or TipoCliente = "M" Or TipoCliente = "N" Or TipoCliente = "O" Or TipoCliente = "P" Or TipoCliente = "Q" Or TipoCliente = "R" Or TipoCliente = "S" Or TipoCliente = "T" Or TipoCliente = "U" Or TipoCliente = "V" Then
                If dtDatosEmailMas.Rows.Count <> 0 Then
                    If dtDatosEmailMas.Rows(0).Item("Puerto").ToString <> "" Then
                        SmtpMail = New SmtpClient()

                        SmtpUser = dtDatosEmailMas.Rows(0).Item("Usuario").ToString
                        SmtpPassword = dtDatosEmailMas.Rows(0).Item("Password").ToString

                        Credentials = New System.Net.NetworkCredential(SmtpUser, SmtpPassword)

                        SmtpMail.UseDefaultCredentials = False
                        SmtpMail.Credentials = Credentials
                        SmtpMail.Host = dtDatosEmailMas.Rows(0).Item("SMTP").ToString
                        SmtpMail.Port = Integer.Parse(dtDatosEmailMas.Rows(0).Item("Puerto").ToString)
                        SmtpMail.EnableSsl = IIf(dtDatosEmailMas.Rows(0).Item("SSL") = 1, True, False)
                    End If
                End If

            End If


        Catch ex As Exception
            ' Any failure discards a partly built client, so the caller gets Nothing and never a
            ' half-configured one.
            SmtpMail = Nothing
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

        Return SmtpMail
    End Function
    ''' <summary>
    ''' Returns the company's VariosTipoReport value, or 0 when there is no row or the value is
    ''' null. With Resume Next, a failed Fill shows the message and continues with an empty table,
    ''' so the result becomes 0.
    ''' </summary>
    Public Function VariosTipoReport() As Long
        On Error GoTo Err_
        Dim dt As New DataTable
        Dim cm As New SqlClient.SqlCommand("Select VariosTipoReport from empresa where codigoempresa=@Empresa", db)
        cm.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
        Dim da As New SqlClient.SqlDataAdapter(cm)
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If Not dt.Rows(0).Item("VariosTipoReport") Is DBNull.Value Then
                VariosTipoReport = dt.Rows(0).Item("VariosTipoReport")
            Else
                VariosTipoReport = 0
            End If
        Else
            VariosTipoReport = 0
        End If
        Exit Function
Err_:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Reads AplicarNuevasTArifas for the current company and follows the same rules: 0 when there
    ''' is no row or the value is null, and 0 after a failed query.
    ''' </summary>
    Public Function NuevasTarifasTD() As Long
        On Error GoTo Err_
        Dim dt As New DataTable
        Dim cm As New SqlClient.SqlCommand("Select AplicarNuevasTArifas from empresa where codigoempresa=@Empresa", db)
        cm.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
        Dim da As New SqlClient.SqlDataAdapter(cm)
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If Not dt.Rows(0).Item("AplicarNuevasTArifas") Is DBNull.Value Then
                NuevasTarifasTD = dt.Rows(0).Item("AplicarNuevasTArifas")
            Else
                NuevasTarifasTD = 0
            End If
        Else
            NuevasTarifasTD = 0
        End If
        Exit Function
Err_:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' RunWorkerCompleted is raised whether the background send ended normally or with an error, so
    ''' activo is cleared in both cases.
    ''' </summary>
    Private Sub bgEnviarEmail_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgEnviarEmail.RunWorkerCompleted
        Try

            activo = False

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Zero, null and a missing row all end up as 9. For example, a stored 3 returns 3, and a
    ''' stored 0 returns 9.
    ''' </summary>
    Public Function CanalTP() As Long
        On Error GoTo Err_
        Dim dt As New DataTable
        Dim cm As New SqlClient.SqlCommand("Select CanalTP from empresa where codigoempresa=@Empresa", db)
        cm.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
        Dim da As New SqlClient.SqlDataAdapter(cm)
        da.Fill(dt)
        If dt.Rows.Count <> 0 Then
            If Not dt.Rows(0).Item("CanalTP") Is DBNull.Value Then
                CanalTP = dt.Rows(0).Item("CanalTP")
            Else
                CanalTP = 0
            End If
        Else
            CanalTP = 0
        End If

        If CanalTP = 0 Then
            CanalTP = 9
        End If
        Exit Function
Err_:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Adds one row to the shared dtMensajesF1 and saves it through daMensajesF1. Update also
    ''' writes any other pending changes in that table.
    ''' </summary>
    Public Sub GrabarTablaMensajes(ByVal Mensaje As String, ByVal NombreFichero As String, ByVal CUPS As String, ByVal Estado As String)
        Try
            Dim Fila As DataRow = dtMensajesF1.NewRow
            Fila("Empresa") = CodigoEmpresa
            Fila("Fecha") = Format(Now, "dd/MM/yyyy")
            Fila("Hora") = Format(Now, "HH:mm:ss")
            Dim dtOrden As New DataTable
            ' Orden numbers the messages saved for the same company, date and second. For example,
            ' two messages within one second get 1 and then 2.
            Dim cm As New SqlClient.SqlCommand("Select max(Orden) as Orden from FacturacionMensajesf1 where empresa=@Empresa and Fecha=@Fecha and Hora=@hora", db)
            cm.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
            cm.Parameters.Add("@Fecha", SqlDbType.DateTime).Value = Format(Now, "dd/MM/yyyy")
            cm.Parameters.Add("@Hora", SqlDbType.DateTime).Value = Format(Now, "HH:mm:ss")
            Dim daOrden As New SqlClient.SqlDataAdapter(cm)
            daOrden.Fill(dtOrden)
            ' A MAX query always returns one row, so an empty match arrives as DBNull, which the
            ' inner test handles.
            If dtOrden.Rows.Count = 0 Then
                Fila("Orden") = 1
            Else
                If Not dtOrden.Rows(0).Item("Orden") Is DBNull.Value Then
                    Fila("Orden") = dtOrden.Rows(0).Item("Orden") + 1
                Else
                    Fila("Orden") = 1
                End If
            End If

            Fila("Texto") = Mensaje
            Fila("Usuario") = CodigoUsuario
            Fila("Fichero") = NombreFichero
            Fila("CUPS") = CUPS
            Fila("Estado") = Estado
            dtMensajesF1.Rows.Add(Fila)
            daMensajesF1.Update(dtMensajesF1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Returns an empty string when the stored incidence is "Enviada", the stored text for any
    ''' other incidence, and a generic line when there is no row or the value is null. For example,
    ''' with no row for client 12 and invoice 345 it returns "Cliente 12. Factura: 345 Error en el
    ''' envío " followed by a newline.
    ''' </summary>
    Public Function ErrorEnvio(ByVal Cliente As Long, ByVal Factura As Long) As String
        ErrorEnvio = ""
        Try

            Dim dtTmpEr As New DataTable
            Dim cmTmpEr As New SqlClient.SqlCommand("Select Incidencia from TmpERroresenvio where  Cliente=@Cliente and Factura=@Factura", db)
            cmTmpEr.Parameters.Add("@Cliente", SqlDbType.Int).Value = Cliente
            cmTmpEr.Parameters.Add("@Factura", SqlDbType.Int).Value = Factura
            Dim daTmpEr As New SqlClient.SqlDataAdapter(cmTmpEr)
            daTmpEr.Fill(dtTmpEr)

            If dtTmpEr.Rows.Count = 0 Then
                ErrorEnvio = "Cliente " & Cliente & ". Factura: " & Factura & " Error en el envío " & vbNewLine
            Else
                If dtTmpEr.Rows(0).Item("Incidencia") Is DBNull.Value Then
                    ErrorEnvio = "Cliente " & Cliente & ". Factura: " & Factura & " Error en el envío " & vbNewLine
                Else
                    If dtTmpEr.Rows(0).Item("Incidencia") <> "Enviada" Then
                        ErrorEnvio = dtTmpEr.Rows(0).Item("Incidencia")
                    End If

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Function
    ''' <summary>
    ''' Moves the file into a NoFirmado subfolder, signs the moved copy, and saves the signed
    ''' document back at the original path. If no certificate matches aliasCErt, the method does
    ''' nothing and shows no message.
    ''' </summary>
    Public Sub FirmarF1(ByVal Ruta As String, ByVal aliasCErt As String)
        Dim Movido As Boolean = False
        Try
            Dim filename As String
            filename = Path.GetFileName(Ruta)
            Dim FicheroNoFirmado = Path.GetDirectoryName(Ruta) & "\NoFirmado"
            Dim RutaNoFirmado As String = Path.GetDirectoryName(Ruta) & "\NoFirmado\" & filename
            'Asignamos correctamente la ruta del certificado
            Dim rutaCarpetaTemporal As String = Path.GetDirectoryName(Ruta) & "\NoFirmado\"
            Dim certificado As X509Certificate2 = FindCertificateBySubject(aliasCert)
            If Not certificado Is Nothing Then
                'Creamos la carpeta temporal
                If Not IO.Directory.Exists(rutaCarpetaTemporal) Then
                    IO.Directory.CreateDirectory(rutaCarpetaTemporal)
                End If
                'Movemos el fichero a esa carpeta.
                File.Move(Ruta, RutaNoFirmado)
                ' Movido tells the Catch whether a moved file has to be put back.
                Movido = True


                Dim xmlDoc As New XmlDocument()
                ' Whitespace must be kept exactly as loaded, because the signature digest covers
                ' the document's exact content, and reformatting would make verification fail.
                xmlDoc.PreserveWhitespace = True
                xmlDoc.Load(RutaNoFirmado)
                'Creamos Objeto XML firmado
                Dim signedXml As New SignedXml(xmlDoc)
                'Asignamos la clave privada
                signedXml.SigningKey = certificado.PrivateKey
                'Añadimos al reference la raiz del documento
                Dim reference As New Reference()
                ' An empty Uri makes the reference cover the whole document.
                reference.Uri = ""
                'Obtenemos la firma ENVELOCED
                Dim transform As New XmlDsigEnvelopedSignatureTransform()
                ' The enveloped transform leaves the Signature element out of the digest, which is
                ' required because the signature is stored inside the document it signs.
                reference.AddTransform(transform)
                'Añadimos el Reference a la firma XML
                signedXml.AddReference(reference)
                'Generamos el KeyInfo a partir del certifica
                Dim keyInfo As New KeyInfo()
                ' The signing certificate is embedded in KeyInfo so that a verifier can check the
                ' signature without looking up the certificate separately.
                keyInfo.AddClause(New KeyInfoX509Data(certificado))
                signedXml.KeyInfo = keyInfo
                'Computamos la firma
                signedXml.ComputeSignature()
                'Obtenemos la representacion del XML en XML
                Dim xmlDigitalSignature As XmlElement = signedXml.GetXml()
                'Añadimos el nodo de firma al fichero
                xmlDoc.DocumentElement.AppendChild(xmlDoc.ImportNode(xmlDigitalSignature, True))
                'Guardamos el XML firmado
                xmlDoc.Save(Ruta)

                ' Dir returns an empty string when the path does not exist. If the signed file was
                ' not written, the unsigned copy is put back; otherwise the unsigned copy is
                ' deleted.
                If Dir(Ruta) = "" Then
                    System.IO.File.Copy(String.Format("{0}\{1}", FicheroNoFirmado, filename), Ruta)
                Else
                    System.IO.File.Delete(String.Format("{0}\{1}", FicheroNoFirmado, filename))
                End If

                ' Directory.Delete without the recursive flag fails on a folder that still has
                ' files, so the folder is removed only when it is empty, for example when no other
                ' file was left unsigned.
                Dim files() As String = Directory.GetFiles(rutaCarpetaTemporal)
                If files.Length = 0 Then
                    Directory.Delete(rutaCarpetaTemporal)
                End If
            End If


        Catch ex As Exception
            ' This rebuilds the NoFirmado path from Ruta, because the variables in the Try block
            ' are out of scope here.
            Dim RutaOriginal As String = Path.GetDirectoryName(Ruta) & "\NoFirmado\" & Path.GetFileName(Ruta)
            ' After a failure that happens after the move, the unsigned file is copied back over
            ' Ruta and its moved copy is removed, so the caller finds the file where it was.
            If Movido AndAlso File.Exists(RutaOriginal) Then
                File.Copy(RutaOriginal, Ruta, True)
                File.Delete(RutaOriginal)
            End If
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Searches the current user's personal store. FindBySubjectName matches any subject that
    ''' contains subjectName, and validOnly True keeps only certificates that pass validation. The
    ''' first match is returned.
    ''' </summary>
    Public Function FindCertificateBySubject(subjectName As String) As X509Certificate2
        ' Abrir almacén de certificados del usuario
        Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        store.Open(OpenFlags.ReadOnly)

        ' Buscar certificados por nombre de asunto (Subject Name)
        Dim certificates As X509Certificate2Collection = store.Certificates.Find(X509FindType.FindBySubjectName, subjectName, True)

        ' Cerrar almacén
        store.Close()

        ' Devolver el primer certificado encontrado o Nothing si no se encontró ninguno
        If certificates.Count > 0 Then
            Return certificates(0)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The algorithm name is case-insensitive, so "sha256" works; any name other than MD5, SHA1 or
    ''' SHA256 throws ArgumentException. The result has 32, 40 or 64 hex characters respectively.
    ''' </summary>
    Public Function CalculateHash(inputBytes As Byte(), algorithm As String) As String
        Dim hashBytes As Byte()
        Select Case algorithm.ToUpper()
            Case "MD5"
                Using md5Hash As MD5 = MD5.Create()
                    hashBytes = md5Hash.ComputeHash(inputBytes)
                End Using
            Case "SHA1"
                Using sha1Hash As SHA1 = SHA1.Create()
                    hashBytes = sha1Hash.ComputeHash(inputBytes)
                End Using
            Case "SHA256"
                Using sha256Hash As SHA256 = SHA256.Create()
                    hashBytes = sha256Hash.ComputeHash(inputBytes)
                End Using
            Case Else
                Throw New ArgumentException("Algoritmo de hash no soportado.")
        End Select

        ' Convertir el hash a una cadena hexadecimal en mayúsculas
        Return BitConverter.ToString(hashBytes).Replace("-", "").ToUpper()
    End Function
    ''' <summary>
    ''' Reads the file text before sending, because the file is moved away afterwards and that text
    ''' is logged and then parsed for invoice numbers. It writes one header row to
    ''' LogEnvioApiExterna and one detail row per invoice number. If no certificate is found, only a
    ''' message is shown and the file stays in place.
    ''' </summary>
    Public Sub EnvioVeriFactu(ByVal Ruta As String, ByVal aliasCErt As String, ByVal URL As String)

        Try
            Dim filename As String
            filename = Path.GetFileName(Ruta)
            Dim FicheroNoFirmado = Path.GetDirectoryName(Ruta) & "\VeriFactuEnviados"
            Dim sJson As String
            sJson = File.ReadAllText(Ruta)

            Dim RutaNoFirmado As String = Path.GetDirectoryName(Ruta) & "\VeriFactuEnviados\" & filename
            'Asignamos correctamente la ruta del certificado
            Dim rutaCarpetaTemporal As String = Path.GetDirectoryName(Ruta) & "\VeriFactuEnviados\"
            Dim certificado As X509Certificate2 = FindCertificateBySubject(aliasCert)
            If Not certificado Is Nothing Then
                'Creamos la carpeta temporal
                If Not IO.Directory.Exists(rutaCarpetaTemporal) Then
                    IO.Directory.CreateDirectory(rutaCarpetaTemporal)
                End If
                Dim api As VerifactuAPI = New VerifactuAPI("")



                Dim xmlDoc As New XmlDocument()
                xmlDoc.PreserveWhitespace = True
                xmlDoc.Load(Ruta)
                Dim cm As New SqlClient.SqlCommand("Select max(codigo) as Maximo from LogEnvioAPIExterna  where empresa=@Empresa ", db)
                cm.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                Dim da As New SqlClient.SqlDataAdapter(cm)
                Dim cb As New SqlClient.SqlCommandBuilder(da)
                Dim dt As New DataTable
                Dim Codigo As Long
                ' The next log code is the company's highest code plus one. For example, a maximum
                ' of 41 gives 42, and no rows or a null maximum gives 1.
                da.Fill(dt)
                If dt.Rows.Count > 0 Then
                    If dt.Rows(0).Item("Maximo") Is DBNull.Value Then
                        Codigo = 1
                    Else
                        Codigo = dt.Rows(0).Item("Maximo") + 1
                    End If
                Else
                    Codigo = 1
                End If
                Dim FechaEnvio As Date = Format(Now, "")
                ' SecurityProtocol is process-wide, so this also forces TLS 1.2 for every later
                ' connection made through ServicePointManager.
                System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

                Dim Respuesta As String = api.EnvioAEATFactura(xmlDoc, URL, certificado)
                ' The file is moved only once the send has an answer, so after a failed send it
                ' stays where it was and can be sent again.
                'Movemos el fichero a esa carpeta.
                File.Move(Ruta, RutaNoFirmado)
                ' FechaRespuesta is taken after the send returns, so the logged dates bracket the
                ' call.
                Dim FechaRespuesta As Date = Now

                Dim cm2 As New SqlClient.SqlCommand("insert into LogEnvioApiExterna (Empresa,Codigo,Clave,Fecha,URL,Peticion,Respuesta,FechaEnvio,FechaRespuesta) values (@Empresa,@Codigo,'Verifactu',@Fecha,@URL,@Peticion,@Respuesta,@FechaEnvio,@FechaRespuesta)", db)
                cm2.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                cm2.Parameters.AddWithValue("@Codigo", Codigo)
                cm2.Parameters.AddWithValue("@Fecha", CStr(Now))
                cm2.Parameters.AddWithValue("@URL", If(URL, ""))
                cm2.Parameters.AddWithValue("@Peticion", If(sJson, ""))
                cm2.Parameters.AddWithValue("@Respuesta", If(Respuesta, ""))
                cm2.Parameters.AddWithValue("@FechaEnvio", CStr(FechaEnvio))
                cm2.Parameters.AddWithValue("@FechaRespuesta", CStr(FechaRespuesta))
                ' Fill opens and closes the connection by itself, but ExecuteNonQuery needs it
                ' open, so it is opened here if needed. The detail inserts below rely on it
                ' staying open.
                If db.State <> ConnectionState.Open Then db.Open()
                cm2.ExecuteNonQuery()
                Dim xmlDoc2 As New XmlDocument()
                xmlDoc2.LoadXml(sJson)
                Dim numerosSerieFactura As New List(Of String)
                Dim nsmgr As New XmlNamespaceManager(xmlDoc2.NameTable)
                nsmgr.AddNamespace("sum1", "https://www2.agenciatributaria.gob.es/static_files/common/internet/dep/aplicaciones/es/aeat/tike/cont/ws/SuministroInformacion.xsd")

                ' GetElementsByTagName matches the literal name "sum1:IDFactura", so the request
                ' file must use that exact prefix. The child lookups go through nsmgr and match by
                ' namespace instead.
                Dim idFacturaNodes As XmlNodeList = xmlDoc2.GetElementsByTagName("sum1:IDFactura")

                ' Recorrer cada IDFactura y buscar los nodos NumSerieFactura y NumSerieFacturaAnulada
                For Each idFacturaNode As XmlNode In idFacturaNodes
                    ' Buscar el nodo NumSerieFactura
                    Dim numSerieFacturaNode As XmlNode = idFacturaNode.SelectSingleNode("sum1:NumSerieFactura", nsmgr)
                    If numSerieFacturaNode IsNot Nothing Then
                        numerosSerieFactura.Add(numSerieFacturaNode.InnerText)
                    End If

                    ' Buscar el nodo NumSerieFacturaAnulada
                    Dim numSerieFacturaAnuladaNode As XmlNode = idFacturaNode.SelectSingleNode("sum1:NumSerieFacturaAnulada", nsmgr)
                    If numSerieFacturaAnuladaNode IsNot Nothing Then
                        numerosSerieFactura.Add(numSerieFacturaAnuladaNode.InnerText)
                    End If
                Next

                ' Both NumSerieFactura and NumSerieFacturaAnulada values are collected, so a
                ' cancelled invoice is logged just like an issued one.
                For Each item In numerosSerieFactura
                    Dim Cadena As String = item
                    ' Values that start with "ENERGIA" are stored as series ENERGIA with the rest
                    ' as the number, for example "ENERGIA00123" gives "00123". Any other value is
                    ' stored as series VARIOS with the number taken from the seventh character on,
                    ' for example "VARIOS0456" gives "0456". A value shorter than seven characters
                    ' makes Substring throw, the Catch shows the message, and no detail rows are
                    ' written for the remaining values.
                    If Cadena.Substring(0, 7) = "ENERGIA" Then
                        cm2.Connection = db
                        cm2.CommandText = "insert into LogEnvioApiExternaDetalle (Empresa,Codigo,SerieFactura,NumeroFactura) values (@Empresa,@Codigo,'ENERGIA',@NumeroFactura)"
                        ' cm2 is reused for each row, so its old parameters are cleared first;
                        ' adding the same names again would otherwise fail.
                        cm2.Parameters.Clear()
                        cm2.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                        cm2.Parameters.AddWithValue("@Codigo", Codigo)
                        cm2.Parameters.AddWithValue("@NumeroFactura", Cadena.Substring(7))
                        cm2.ExecuteNonQuery()
                    Else
                        cm2.Connection = db
                        cm2.CommandText = "insert into LogEnvioApiExternaDetalle (Empresa,Codigo,SerieFactura,NumeroFactura) values (@Empresa,@Codigo,'VARIOS',@NumeroFactura)"
                        cm2.Parameters.Clear()
                        cm2.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
                        cm2.Parameters.AddWithValue("@Codigo", Codigo)
                        cm2.Parameters.AddWithValue("@NumeroFactura", Cadena.Substring(6))
                        cm2.ExecuteNonQuery()
                    End If
                Next

            Else
                MessageBox.Show("No Encuentra certificado")
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub
    ''' <summary>
    ''' Returns the oficio value of the company in CodigoEmpresa, or "R2-" when there is no row or
    ''' the value is null. After an error, Resume Next continues and the default "R2-" is kept.
    ''' </summary>
    Private Function CodigoEmpR2(ByVal Empresa) As String
        On Error GoTo Err_

        Dim dt1 As New SqlClient.SqlCommand("select oficio from empresa where CodigoEmpresa = @Empresa", db)
        dt1.Parameters.AddWithValue("@Empresa", CodigoEmpresa)
        Dim dataAdapter1 As New SqlClient.SqlDataAdapter(dt1)
        Dim dt As New DataTable
        dataAdapter1.Fill(dt)
        CodigoEmpR2 = "R2-"

        If dt.Rows.Count <> 0 Then
            If Not IsDBNull(dt.Rows(0).Item("oficio")) Then
                CodigoEmpR2 = dt.Rows(0).Item("oficio")
            End If
        End If

        Exit Function
Err_:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Writes a DataTable as semicolon-separated lines with every value quoted, header line
    ''' optional. Null database values become "" because DBNull converts to an empty string. The
    ''' writer is flushed but not closed; the caller owns it.
    ''' </summary>
    Public Class Rfc4180WriterCV
        Public Shared Sub WriteDataTable(ByVal sourceTable As DataTable, ByVal writer As TextWriter, ByVal includeHeaders As Boolean)
            If includeHeaders Then
                Dim headerValues As List(Of String) = New List(Of String)()
                For Each column As DataColumn In sourceTable.Columns
                    headerValues.Add(QuoteValue(column.ColumnName))
                Next
                writer.WriteLine(String.Join(";", headerValues.ToArray()))
            End If

            Dim items As String() = Nothing
            For Each row As DataRow In sourceTable.Rows
                ' Each column's value is converted with ToString, so dates and numbers follow the
                ' current culture's format.
                items = row.ItemArray.Select(Function(obj) QuoteValue(obj.ToString())).ToArray()
                writer.WriteLine(String.Join(";", items))
            Next

            writer.Flush()
        End Sub

        Private Shared Function QuoteValue(ByVal value As String) As String
            ' Doubles embedded quotes and wraps the value in quotes. For example, He said "hi"
            ' becomes "He said ""hi""", so semicolons and quotes inside a value cannot split a
            ' field.
            Return String.Concat(Chr(34), value.Replace(Chr(34), Chr(34) & Chr(34)), Chr(34))
        End Function
    End Class

    ''' <summary>
    ''' Holds client, invoice date, invoice number and retailer for one invoice. The fields are
    ''' Friend and are set only through the constructor.
    ''' </summary>
    Public Class DatosF5D
        Friend Cliente As Integer
        Friend FechaFactura As Date
        Friend NumeroFactura As String
        Friend Comercializadora As String
        Public Sub New(ByVal iCliente As Integer, ByVal iFechaFactura As Date, ByVal iNumeroFactura As String, ByVal iComercializadora As String)
            Cliente = iCliente
            FechaFactura = iFechaFactura
            NumeroFactura = iNumeroFactura
            Comercializadora = iComercializadora
        End Sub
    End Class
End Module
