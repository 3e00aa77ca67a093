' Generates invoice PDFs with Crystal Reports for every row of the work table named by TablaPdf,
' and for some operation types uploads them by SFTP, lists them in two request CSVs and calls a
' PHP endpoint. Loading the form starts a BackgroundWorker whose DoWork picks CrearPdf or
' CrearPdfVarios by TipoOperacion and then calls SubirFicheros for types 1, 3 and 5. The PDF
' routines write each file's name or path back to the database, and SubirFicheros reads those
' values to find the files to send. Global state such as TipoOperacion, UrlFTP, UsuarioFTP,
' PasswordFTP, RutaRemota and RutaLocal is shared with frmFTP and with the rest of the program.
' The transfer helpers also depend on the sesionSFTP field being opened first. When the worker
' finishes, the work table is dropped and the form closes, so every step must be done before
' completion.
Imports System.IO
Imports System.Threading
Imports System.Net.Sockets
Imports System.Net
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports WinSCP
Imports System.Net.WebClient
Public Class FrmPDFBloque
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Single WinSCP session reused by enviarFichero, recibirFichero and EliminarFichero; each of
    ''' those assumes the caller has already opened it, and the callers dispose it when their batch
    ''' ends.
    ''' </summary>
    Dim sesionSFTP As Session
    ''' <summary>
    ''' Declared WithEvents so that assigning a new BackgroundWorker in Load attaches the DoWork and
    ''' RunWorkerCompleted handlers below.
    ''' </summary>
    Friend WithEvents bg As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Set at the start of each loop pass in the PDF routines so the L0 error handlers can name the
    ''' client and invoice in the log line.
    ''' </summary>
    Dim ClienteActual As Long
    Dim FactuActual As Long

    ''' <summary>
    ''' Full local paths of the step CSV and the request CSV; set in SubirFicheros and read again by
    ''' SubirCSV to build the remote names.
    ''' </summary>
    Dim RutaCSVStep As String
    Dim RutaCSV As String
    ''' <summary>
    ''' Untyped holders for the line being written to each CSV: first the header, then one data line
    ''' per uploaded PDF.
    ''' </summary>
    Dim LineaCSVStep
    Dim LineaCSV
    ''' <summary>
    ''' Writers opened in SubirFicheros; they are closed after the loop, or in its Catch block if
    ''' something throws.
    ''' </summary>
    Dim oSWCSVStep As StreamWriter
    Dim oSWCSV As StreamWriter

    ''' <summary>
    ''' Only starts the background work; all PDF generation and upload run on the worker thread, and
    ''' the form closes itself in bg_RunWorkerCompleted.
    ''' </summary>
    Private Sub frmDescargaFTP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' The WithEvents assignment has to come before RunWorkerAsync, otherwise DoWork would
            ' have no handler attached when the worker starts.
            bg = New System.ComponentModel.BackgroundWorker
            Me.bg.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show("Error : " & ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Uploads the generated PDFs under GUID names, writes one line per successful upload to each
    ''' CSV, uploads both CSVs through SubirCSV and then calls the PHP update URL. Nothing is sent
    ''' when the company has no RutaFtp.
    ''' </summary>
    Private Sub SubirFicheros()
        Try
            Dim cmd As SqlClient.SqlCommand
            ' For type 1 the PDF name comes from ControlclientesCPlanning.PDFGeneradoNombre, which
            ' CrearPdf fills; the rows are matched on company, client, retailer, year, period and
            ' series.
            If TipoOperacion = 1 Then
                cmd = New SqlClient.SqlCommand("Select ControlclientesCPlanning.*," & TablaPdf & ".Ruta from " & TablaPdf & " inner join ControlclientesCPlanning on " & TablaPdf & ".empresa=ControlclientesCPlanning.empresa and " & TablaPdf & ".cliente=ControlclientesCPlanning.cliente and " & TablaPdf & ".comercializadora=ControlclientesCPlanning.comercializadora and  " & TablaPdf & ".año=ControlclientesCPlanning.año and " & TablaPdf & ".periodo=ControlclientesCPlanning.periodo and " & TablaPdf & ".serie=ControlclientesCPlanning.serie", db)
            Else
                ' For the other types the full path that CrearPdfVarios stored in RutaPdf is
                ' aliased as PdfGeneradoNombre, so the loop's empty-name test works for both
                ' queries; a null retailer becomes 0.
                cmd = New SqlClient.SqlCommand("Select isnull(Facturas_cabecera.empcualificadopeaje,0) as comercializadora," & TablaPdf & ".*," & TablaPdf & ".RutaPdf as PdfGeneradoNombre from " & TablaPdf & " inner join  facturas_cabecera on " & TablaPdf & ".empresa=FActuras_cabecera.fac_empresa and " & TablaPdf & ".fac_numero=Facturas_cabecera.fac_numero ", db)
            End If
            Dim da As New SqlClient.SqlDataAdapter(cmd)
            Dim dt As New DataTable
            da.Fill(dt)


            ' Reads the SFTP and web settings of the current company; these values feed the
            ' session options, the remote folder and the final HTTP call.
            cmd = New SqlClient.SqlCommand("Select RutaFtp,ServidorFtp,UsuarioFtp,PasswordFTP,UrlFtp from empresa where codigoempresa=@Empresa", db)
            ' CodigoEmpresa is a string trimmed and sent as an Int parameter, so it must hold a
            ' number or the fill throws and the Catch below reports it.
            cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
            Dim DAEmpresa As New SqlClient.SqlDataAdapter(cmd)
            Dim dt_Empresa As New DataTable
            DAEmpresa.Fill(dt_Empresa)
            Dim DireccionServidor As String
            Dim RutaServidor As String

            ' Each null column becomes an empty string, and a missing company row empties all of
            ' them; an empty RutaServidor then skips the whole upload block.
            If dt_Empresa.Rows.Count <> 0 Then
                If dt_Empresa.Rows(0).Item("RutaFtp") IsNot DBNull.Value Then
                    RutaServidor = dt_Empresa.Rows(0).Item("RutaFtp")
                Else
                    RutaServidor = ""
                End If
                If dt_Empresa.Rows(0).Item("ServidorFtp") IsNot DBNull.Value Then
                    DireccionServidor = dt_Empresa.Rows(0).Item("ServidorFtp")
                Else
                    DireccionServidor = ""
                End If

                If dt_Empresa.Rows(0).Item("Usuarioftp") IsNot DBNull.Value Then
                    UsuarioFTP = dt_Empresa.Rows(0).Item("Usuarioftp")
                Else
                    UsuarioFTP = ""
                End If
                If dt_Empresa.Rows(0).Item("PasswordFTP") IsNot DBNull.Value Then
                    PasswordFTP = dt_Empresa.Rows(0).Item("PasswordFTP")
                Else
                    PasswordFTP = ""
                End If
                If dt_Empresa.Rows(0).Item("UrlFtp") IsNot DBNull.Value Then
                    UrlFTP = dt_Empresa.Rows(0).Item("UrlFtp")
                    UrlFTP = UrlFTP + "/actualizardatos/actualizar.php"

                Else
                    UrlFTP = ""
                End If
            Else
                RutaServidor = ""
                UrlFTP = ""
                UsuarioFTP = ""
                PasswordFTP = ""
                UrlFTP = ""
                DireccionServidor = ""
            End If

            ' With no remote folder configured, no CSV is written, no file is sent and the PHP
            ' script is not called; only the adapters are disposed.
            If RutaServidor <> "" Then
                ' Both CSVs live in the application folder and keep fixed names, which is the name
                ' SubirCSV later uses on the server.
                RutaCSVStep = AppPath(False) & "\solicitudstepPDF.csv"
                RutaCSV = AppPath(False) & "\solicitudPDF.csv"
                'En algunos casos no le parece la eliminación y el fichero se queda con datos "viejos"
                If Dir(RutaCSVStep) <> "" Then
                    Kill(RutaCSVStep)
                End If
                If Dir(RutaCSV) <> "" Then
                    Kill(RutaCSV)
                End If

                ' A StreamWriter on a path creates or overwrites the file, so each run starts from
                ' just the header lines.
                oSWCSVStep = New StreamWriter(RutaCSVStep)
                oSWCSV = New StreamWriter(RutaCSV)

                ' Semicolon-separated headers: 13 columns for the step file and 9 for the request
                ' file. The data lines built in the loop must keep the same field count and order.
                LineaCSVStep = "idSolicitudStep" & ";" & "idSolicitud" & ";" & "FechaUploadSolicitudStep" & ";" & "CodigoREEEmpresaEmisora" & ";" & "CodigoREEEmpresaDestino" & ";" & "CodigoDelProceso" & ";" & "CodigoDePaso" & ";" & "SecuencialDeSolicitud" & ";" & "FechaUltimaDescarga" & ";" & "UsuarioDeDescarga" & ";" & "NombreFichero" & ";" & "MensajeXML" & ";" & "Incidencias"
                LineaCSV = "idSolicitud" & ";" & "CodigoDeSolicitud" & ";" & "FechaSolicitud" & ";" & "Codigo" & ";" & "CodSituacion" & ";" & "Situacion" & ";" & "FechaDeUpload" & ";" & "UsuarioDeUpload" & ";" & "Estado"

                oSWCSVStep.WriteLine(LineaCSVStep)
                oSWCSV.WriteLine(LineaCSV)

                ' The SFTP session is opened only when there are rows, so with an empty table the
                ' CSVs hold only their headers but are still uploaded.
                If dt.Rows.Count > 0 Then
                    Dim Opt As WinSCP.SessionOptions
                    Opt = New WinSCP.SessionOptions
                    With Opt
                        .Protocol = WinSCP.Protocol.Sftp 'sftp
                        ' ServidorFtp may carry a port after a colon: "server:2222" gives host
                        ' "server" and port 2222. Without a colon the port stays 0, which WinSCP
                        ' takes as the protocol's default port.
                        Dim strProv As String = DireccionServidor.Split(":")(0)
                        Dim lPort As Integer = 0
                        If DireccionServidor.Split(":").Length > 1 Then
                            lPort = DireccionServidor.Split(":")(1)
                        End If
                        .PortNumber = lPort
                        .HostName = strProv
                        .UserName = UsuarioFTP
                        .Password = PasswordFTP
                    End With


                    sesionSFTP = New Session()
                    ' Ten-minute timeout per WinSCP operation; the version check of the WinSCP
                    ' executable is turned off before opening.
                    sesionSFTP.Timeout = New TimeSpan(0, 10, 0)
                    sesionSFTP.DisableVersionCheck = True
                    sesionSFTP.Open(Opt)
                    Dim RutaLocal As String
                    Dim RutaPdf As String

                    Dim Comercializadora As String
                    Dim FacturaNumero As String
                    Dim FechaGeneracion As String
                    Dim Cups As String
                    Dim CodSituacion As String
                    Dim Situacion As String
                    Dim Actualizacion As String
                    Dim Gestor As String
                    Dim Estado As String

                    For f As Integer = 0 To dt.Rows.Count - 1

                        ' Rows with a null or empty PDF name are skipped entirely: nothing is
                        ' uploaded and nothing is written to either CSV.
                        If Not dt.Rows(f).Item("PdfGeneradoNombre") Is DBNull.Value Then
                            If dt.Rows(f).Item("PdfGeneradoNombre") <> "" Then
                                ' The retailer code is padded to four digits, e.g. 7 becomes
                                ' "0007", and names the remote subfolder.
                                Comercializadora = Format(dt.Rows(f).Item("Comercializadora"), "0000")

                                RutaLocal = RutaServidor
                                ' A fresh GUID per row becomes the remote file name and is also
                                ' written into the step CSV, which is what ties the CSV line to
                                ' the uploaded file.
                                Dim myuuid As Guid = Guid.NewGuid()
                                Console.WriteLine(myuuid)
                                If TipoOperacion = 1 Then
                                    ' Both branches build the same remote path, e.g.
                                    ' RutaServidor/0007/Facturas/<guid>.pdf; only the local source
                                    ' differs.
                                    RutaLocal = RutaLocal & "/" & Comercializadora & "/Facturas/" & myuuid.ToString() & ".pdf"
                                    ' For type 1 the local file is the row's folder joined with
                                    ' the stored file name; otherwise RutaPdf already holds the
                                    ' full path.
                                    RutaPdf = dt.Rows(f).Item("Ruta") & "\" & dt.Rows(f).Item("PDFGeneradoNombre")
                                Else
                                    RutaLocal = RutaLocal & "/" & Comercializadora & "/Facturas/" & myuuid.ToString() & ".pdf"
                                    RutaPdf = dt.Rows(f).Item("RutaPdf")
                                End If

                                ' RutaLocal holds the remote target here and RutaPdf the local
                                ' file, matching enviarFichero's rutaRemota and rutaLocal order. A
                                ' failed upload skips the row, so it appears in neither CSV.
                                If Not enviarFichero(UrlFTP, RutaLocal, RutaPdf, UsuarioFTP, PasswordFTP, 0) Then Continue For
                                If TipoOperacion = 1 Then
                                    If dt.Rows(f).Item("FacturaNumero") IsNot DBNull.Value Then
                                        ' The request code is "2009" plus eight digits. A value of
                                        ' 123 gives "200900000123", and 1234567890 keeps its last
                                        ' eight characters, giving "200934567890".
                                        If Len(dt.Rows(f).Item("FacturaNumero").ToString) > 8 Then
                                            FacturaNumero = "2009" & dt.Rows(f).Item("FacturaNumero").ToString.Substring(dt.Rows(f).Item("FacturaNumero").ToString.Length - 8) & ""
                                        Else
                                            FacturaNumero = "2009" & dt.Rows(f).Item("FacturaNumero").ToString.PadLeft(8, "0") & ""
                                        End If
                                    Else
                                        ' A null invoice number falls back to the fixed code
                                        ' "200900000001", so several such rows would share one
                                        ' code.
                                        FacturaNumero = "200900000001"
                                    End If
                                Else
                                    If dt.Rows(f).Item("fac_numero") IsNot DBNull.Value Then
                                        If Len(dt.Rows(f).Item("fac_numero").ToString) > 8 Then
                                            FacturaNumero = "2009" & dt.Rows(f).Item("fac_numero").ToString.Substring(dt.Rows(f).Item("fac_numero").ToString.Length - 8) & ""
                                        Else
                                            FacturaNumero = "2009" & dt.Rows(f).Item("fac_numero").ToString.PadLeft(8, "0") & ""
                                        End If
                                    Else
                                        FacturaNumero = "200900000001"
                                    End If

                                End If

                                If TipoOperacion = 1 Then
                                    ' Type 1 uses the day the XML was generated, or the current
                                    ' time when it is null; the other types always use the current
                                    ' time, formatted as yyyy-MM-dd HH:mm:ss.
                                    If dt.Rows(f).Item("XMLGeneradoDia") IsNot DBNull.Value Then
                                        FechaGeneracion = Format(dt.Rows(f).Item("XMLGeneradoDia"), "yyyy-MM-dd HH:mm:ss")
                                    Else
                                        FechaGeneracion = Format(Now, "yyyy-MM-dd HH:mm:ss")
                                    End If
                                Else
                                    FechaGeneracion = Format(Now, "yyyy-MM-dd HH:mm:ss")
                                End If
                                ' Looks up the supply point for the row's client in Abonados; the
                                ' client column is Cliente for type 1 and fac_cliente otherwise.
                                cmd = New SqlClient.SqlCommand("Select Cups from Abonados where empresa=@Empresa and CodAbonado=@Cliente", db)
                                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                If TipoOperacion = 1 Then
                                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = dt.Rows(f).Item("Cliente")
                                Else
                                    cmd.Parameters.Add("@Cliente", SqlDbType.Int).Value = dt.Rows(f).Item("fac_cliente")
                                End If

                                DAEmpresa = New SqlClient.SqlDataAdapter(cmd)
                                dt_Empresa = New DataTable
                                DAEmpresa.Fill(dt_Empresa)
                                ' Only the first matching row is used, and no match leaves the
                                ' CUPS field empty in the CSV line.
                                If dt_Empresa.Rows.Count <> 0 Then
                                    Cups = dt_Empresa.Rows(0).Item("Cups")
                                Else
                                    Cups = ""
                                End If
                                ' Every written line carries the fixed situation code "a" with
                                ' text "Aceptada", and the current time as the update time.
                                CodSituacion = "a"
                                Situacion = "Aceptada"
                                Actualizacion = Format(Now, "yyyy-MM-dd HH:mm:ss")

                                ' The company's distributor code is padded to four digits; with no
                                ' match it is "0000".
                                cmd = New SqlClient.SqlCommand("Select Codigo from EmpresasDistribuidoras where CodigoInterno=@Empresa", db)
                                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                                ' A CommandTimeout of 0 lets the query wait without limit.
                                cmd.CommandTimeout = 0
                                DAEmpresa = New SqlClient.SqlDataAdapter(cmd)
                                dt_Empresa = New DataTable
                                DAEmpresa.Fill(dt_Empresa)
                                If dt_Empresa.Rows.Count <> 0 Then
                                    Gestor = Format(dt_Empresa.Rows(0).Item("Codigo"), "0000")
                                Else
                                    Gestor = "0000"
                                End If

                                Estado = "c"
                                '07/03/2022
                                LineaCSV = ";" & FacturaNumero & ";" & FechaGeneracion & ";" & Cups & ";" & CodSituacion & ";" & Situacion & ";" & Actualizacion & ";" & Gestor & ";" & Estado & ""
                                ' The line starts with an empty idSolicitud field, then the
                                ' request code, date, CUPS, situation code and text, update time,
                                ' Gestor and state: nine fields, matching the header.
                                oSWCSV.WriteLine(LineaCSV)

                                Dim EmpresaDestino As String = Gestor

                                ' Re-reads the retailer with a null check, giving "0000" for null,
                                ' so this value can differ from the folder code padded before the
                                ' upload.
                                If Not dt.Rows(f).Item("Comercializadora") Is DBNull.Value Then
                                    Comercializadora = Format(dt.Rows(f).Item("Comercializadora"), "0000")
                                Else
                                    Comercializadora = "0000"
                                End If
                                Dim CodProceso As String

                                ' Inside this method TipoOperacion is 1, 3 or 5, so type 1 gives
                                ' process "PD" and types 3 and 5 give "PV".
                                If TipoOperacion <> 3 And TipoOperacion <> 5 Then
                                    CodProceso = "PD"
                                Else
                                    CodProceso = "PV"
                                End If
                                Dim CodPaso As String = "01"
                                Dim SecucuencialSoli As String = "01"
                                ' Field order against the header: empty step id, the request code,
                                ' empty upload date, Gestor in the issuer column, the retailer in
                                ' the destination column, process, step "01", sequence "01", two
                                ' empty fields, the PDF's file name, the GUID and an empty
                                ' incidents field.
                                LineaCSVStep = ";" & FacturaNumero & ";;" & EmpresaDestino & ";" & Comercializadora & ";" & CodProceso & ";" & CodPaso & ";" & SecucuencialSoli & ";;;" & Dir(RutaPdf) & ";" & myuuid.ToString() & ";"
                                oSWCSVStep.WriteLine(LineaCSVStep)

                            End If
                        End If

                    Next
                End If

                ' Both writers must be closed before SubirCSV so that their contents are flushed
                ' and the files can be read for upload.
                oSWCSVStep.Close()
                oSWCSV.Close()
                ' SubirCSV replaces UrlFTP with the server address and changes TipoOperacion,
                ' RutaRemota and RutaLocal.
                SubirCSV(DireccionServidor)
                ' The URL is read again because SubirCSV has overwritten UrlFTP; without this the
                ' request would go to the SFTP server address.
                cmd = New SqlClient.SqlCommand("Select urlFtp from empresa where codigoempresa=@Empresa", db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa.Trim
                cmd.CommandTimeout = 0
                DAEmpresa = New SqlClient.SqlDataAdapter(cmd)
                dt_Empresa = New DataTable

                DAEmpresa.Fill(dt_Empresa)

                If dt_Empresa.Rows.Count <> 0 Then
                    If Not dt_Empresa.Rows(0).Item("UrlFtp") Is DBNull.Value Then
                        UrlFTP = dt_Empresa.Rows(0).Item("UrlFtp")
                        UrlFTP = UrlFTP + "/actualizardatos/actualizar.php"

                    Else
                        UrlFTP = ""
                    End If
                Else
                    UrlFTP = ""
                End If
                Dim Request As System.Net.HttpWebRequest
                'Pasar control a PHP
                Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
                Request = HttpWebRequest.Create(UrlFTP)
                ' 80,000,000 ms is about 22.2 hours, so the call waits almost without limit for
                ' the PHP script to finish.
                Request.Timeout = 80000000
                ' GetResponse sends a GET request and throws on an error status, and an empty
                ' UrlFTP already makes Create throw; either case ends in the Catch below.
                Request.GetResponse().Close()

                ' The session opened for the PDF uploads is released only here, after the CSV
                ' upload and the HTTP call.
                If sesionSFTP IsNot Nothing Then sesionSFTP.Dispose()
            End If

            ' Runs whether or not a remote folder was configured.
            da.Dispose()
            dt.Dispose()

            'DESCARGAR Y SUBIR PDF ENERGÍA REACTIVO Formula33

        Catch ex As Exception
            ' Cleanup on any failure: open writers are closed and the session is disposed, so a
            ' rerun can delete and rewrite the CSVs.
            If oSWCSVStep IsNot Nothing Then oSWCSVStep.Close()
            If oSWCSV IsNot Nothing Then oSWCSV.Close()
            If sesionSFTP IsNot Nothing Then sesionSFTP.Dispose()
            MessageBox.Show("Error subiendo ficheros: " & ex.Message, "Welnerio")
        End Try
    End Sub

    ''' <summary>
    ''' Opens its own session from the globals and downloads RutaRemota into RutaLocal, keeping
    ''' copies according to RutaCopias; the session is disposed only when the download runs without
    ''' throwing.
    ''' </summary>
    Private Sub DescargarFicheros()
        Try

            Dim Opt As WinSCP.SessionOptions
            Opt = New WinSCP.SessionOptions
            With Opt
                .Protocol = WinSCP.Protocol.Sftp 'sftp
                ' Host and port are parsed from UrlFTP in the form "host" or "host:port", so the
                ' caller must set UrlFTP to the server address, not the PHP URL.
                Dim strProv As String = UrlFTP.Split(":")(0)
                Dim lPort As Integer = 0
                If UrlFTP.Split(":").Length > 1 Then
                    lPort = UrlFTP.Split(":")(1)
                End If
                .PortNumber = lPort
                .HostName = strProv
                .UserName = UsuarioFTP
                .Password = PasswordFTP
            End With


            sesionSFTP = New Session()

            sesionSFTP.DisableVersionCheck = True
            sesionSFTP.Open(Opt)

            ' The result of recibirFichero is ignored here; a failed transfer shows no message
            ' from this path.
            recibirFichero(UrlFTP, RutaRemota, RutaLocal, UsuarioFTP, PasswordFTP, 0, RutaCopias)
            sesionSFTP.Dispose()

        Catch ex As Exception
            MessageBox.Show("Error subiendo ficheros: " & ex.Message, "Welnerio")
        End Try
    End Sub


    ''' <summary>
    ''' Downloads with the already open sesionSFTP and returns WinSCP's IsSuccess; any exception
    ''' also yields False with no message. Only rutaRemota and rutaLocal reach the transfer.
    ''' </summary>
    Private Function recibirFichero(ByVal host As String, ByVal rutaRemota As String, ByVal rutaLocal As String, ByVal usuario As String, ByVal pass As String, ByVal puerto As String, ByVal RutaCopias As String) As Boolean

        Dim resultado As Boolean = False

        Try

            Dim resultadoTransf As TransferOperationResult

            ' GetFiles takes the remote path, which may be a file or a mask, and the local target,
            ' and reports each file's outcome in the result.
            resultadoTransf = sesionSFTP.GetFiles(rutaRemota, rutaLocal)

            resultado = resultadoTransf.IsSuccess
            If resultado Then
            End If
        Catch ex As Exception
            resultado = False
        End Try

        Return resultado

    End Function
    ''' <summary>
    ''' Uploads one file over the sesionSFTP that must already be open. A failed transfer shows a
    ''' message and returns False. An exception also shows a message and returns False.
    ''' </summary>
    Private Function enviarFichero(ByVal host As String, ByVal rutaRemota As String, ByVal rutaLocal As String, ByVal usuario As String, ByVal pass As String, ByVal puerto As String) As Boolean

        Dim resultado As Boolean = False

        Try

            Dim resultadoTransf As TransferOperationResult


            ' When rutaRemota does not end in a slash, WinSCP uses its last part as the target
            ' file name, which is how the GUID name is applied.
            resultadoTransf = sesionSFTP.PutFiles(rutaLocal, rutaRemota)

            'devolvemos el resultado de la subida
            resultado = resultadoTransf.IsSuccess
            If Not resultado Then
                MessageBox.Show("Error subiendo Ficheros.")
            End If
        Catch ex As Exception
            resultado = False
            MessageBox.Show("Error subiendo Ficheros: " & ex.Message)
        End Try

        Return resultado

    End Function

    ''' <summary>
    ''' Runs on the worker thread. Types 2 and 3 use the formula33 report, 4 and 5 the
    ''' formula33Derechos report, and any other type uses CrearPdf; only 1, 3 and 5 go on to the
    ''' upload.
    ''' </summary>
    Private Sub bg_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bg.DoWork

        Try
            ' Generation always runs before the upload, because SubirFicheros reads the file names
            ' and paths that the PDF routines write to the database.
            If TipoOperacion = 2 Or TipoOperacion = 3 Or TipoOperacion = 4 Or TipoOperacion = 5 Then
                CrearPdfVarios()
            Else
                CrearPdf()
            End If

            If TipoOperacion = 1 Or TipoOperacion = 3 Or TipoOperacion = 5 Then
                SubirFicheros()
            Else
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try


    End Sub

    ''' <summary>
    ''' Runs after DoWork returns, even if it failed, and drops the work table that both PDF
    ''' routines and SubirFicheros read, so it must stay last.
    ''' </summary>
    Private Sub bg_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg.RunWorkerCompleted

        ' Lets pending window messages run before the synchronous DROP and the close.
        Application.DoEvents()

        ' The table name comes from the global TablaPdf; once dropped, the batch cannot be rerun
        ' without rebuilding the table.
        Dim DC As New SqlClient.SqlCommand("drop table " & TablaPdf & "", db)
        DC.ExecuteNonQuery()

        Close()
    End Sub
    ''' <summary>
    ''' Same session setup as DescargarFicheros, but removes RutaRemota on the server; the removal
    ''' result is ignored and only exceptions are reported.
    ''' </summary>
    Private Sub SesionEliminar()
        Try
            Dim Opt As WinSCP.SessionOptions
            Opt = New WinSCP.SessionOptions
            With Opt
                .Protocol = WinSCP.Protocol.Sftp 'sftp
                Dim strProv As String = UrlFTP.Split(":")(0)
                Dim lPort As Integer = 0
                If UrlFTP.Split(":").Length > 1 Then
                    lPort = UrlFTP.Split(":")(1)
                End If
                .PortNumber = lPort
                .HostName = strProv
                .UserName = UsuarioFTP
                .Password = PasswordFTP
            End With


            sesionSFTP = New Session()

            sesionSFTP.DisableVersionCheck = True
            sesionSFTP.Open(Opt)

            ' Only RutaRemota is used by the removal; the other arguments do not reach WinSCP.
            EliminarFichero(UrlFTP, RutaRemota, RutaLocal, UsuarioFTP, PasswordFTP, 0)
            sesionSFTP.Dispose()

        Catch ex As Exception
            MessageBox.Show("Error subiendo ficheros: " & ex.Message, "Welnerio")
        End Try
    End Sub
    ''' <summary>
    ''' Returns WinSCP's IsSuccess for RemoveFiles on the open sesionSFTP; an exception gives False
    ''' with no message.
    ''' </summary>
    Private Function EliminarFichero(ByVal host As String, ByVal rutaRemota As String, ByVal rutaLocal As String, ByVal usuario As String, ByVal pass As String, ByVal puerto As String) As Boolean

        Dim resultado As Boolean = False

        Try

            resultado = sesionSFTP.RemoveFiles(rutaRemota).IsSuccess
        Catch ex As Exception
            resultado = False
        End Try

        Return resultado

    End Function

    ''' <summary>
    ''' Builds one FactPeaje PDF per row of TablaPdf, from a view filtered to that client and
    ''' invoice, and records the file name in ControlclientesCPlanning. Errors do not stop the
    ''' batch; they are collected into a log.
    ''' </summary>
    Public Sub CrearPdf()
        ' Any runtime error jumps to L0, which logs it and resumes at the statement after the one
        ' that failed, so the loop keeps going.
        On Error GoTo L0
        Dim ConErrores As Boolean = False
        Dim ContError As String = ""
        Dim cmd As SqlClient.SqlCommand
        Dim varia As Boolean
        ' The view name joins the company and user codes to a fixed prefix; it is dropped and
        ' rebuilt on every pass.
        Dim VistaUsuario As String = "consultarecibográfico" & CodigoEmpresa.Trim & CodigoUsuario.Trim

        Dim RPT_FILE As String
        RPT_FILE = "FactPeaje"
        ' GLB_RPTRUT is prefixed directly, so it must end with a path separator for the .rpt path
        ' to resolve.
        RPT_FILE = GLB_RPTRUT & RPT_FILE & ".rpt" '

        cmd = New SqlClient.SqlCommand
        cmd.Connection = db
        cmd.Dispose()
        Dim R As ReportDocument = Nothing

        ' Rows are taken in invoice order and then by client, so the PDFs are written in that
        ' order.
        Dim cmdListado As New SqlClient.SqlCommand("SELECT * FROM " & TablaPdf & " order by FacturaNumero,Cliente", db)
        Dim daListado As New SqlClient.SqlDataAdapter(cmdListado)
        Dim cbuilderListado As New SqlClient.SqlCommandBuilder(daListado)
        Dim dtListado As New DataTable
        daListado.Fill(dtListado)

        Dim ReportAnterior As String = ""
        R = New ReportDocument()
        For f As Integer = 0 To dtListado.Rows.Count - 1
            ' RPT_FILE never changes inside the loop, so the report file is loaded only on the
            ' first row and reused for every export.
            If ReportAnterior <> RPT_FILE Then
                ReportAnterior = RPT_FILE
                R = New ReportDocument
                Call R.Load(RPT_FILE)
            End If
            varia = False
            ' Both values are converted to Integer; a null or non-numeric value raises an error,
            ' which goes to L0 and execution resumes at the next statement.
            Dim Fac As Integer = dtListado.Rows(f).Item("FacturaNumero")
            Dim Cliente As Integer = dtListado.Rows(f).Item("Cliente")
            FactuActual = Fac
            ClienteActual = Cliente

            ' The view is dropped and recreated for every invoice because its WHERE clause holds
            ' the invoice values, and SQL Server views cannot take parameters. The view name holds
            ' the company and user codes, so two users' batches do not share it.
            BorrarVista(VistaUsuario)

            Dim TXTQUERYTEXTO As String = "SELECT ReciboGrafico.Empresa, ReciboGrafico.CodAbonado as CodAbonadoGrafico, ReciboGrafico.AñoLectura, ReciboGrafico.bimLectura, ReciboGrafico.NombreAbonado, ReciboGrafico.Nombre2Abonado, " _
                & "ReciboGrafico.CodPostal1, ReciboGrafico.CodPostal2, ReciboGrafico.NumFactura as NumFacturaGrafico, ReciboGrafico.Fecha, ReciboGrafico.Poliza, ReciboGrafico.cnae, ReciboGrafico.periodo, ReciboGrafico.Nif, ReciboGrafico.Nombrecalle, " _
                & "ReciboGrafico.numdomicilio, ReciboGrafico.extnumerodomici1, ReciboGrafico.[texto-ciudad], ReciboGrafico.[texto-ciudad1], " _
                & "ReciboGrafico.nombretarifa, ReciboGrafico.boe, ReciboGrafico.pckw_ab, ReciboGrafico.pckwnoc, ReciboGrafico.textopotencia1, ReciboGrafico.textopotencia2, ReciboGrafico.modo, ReciboGrafico.textodisriminador, " _
                & "ReciboGrafico.textoaltabaja, ReciboGrafico.numaltabaja, ReciboGrafico.fechalectura,ReciboGrafico.FechaLecturaAnt,ReciboGrafico.CodigoBarras,ReciboGrafico.R,ReciboGrafico.contadoractiva, ReciboGrafico.contadorreactiva, ReciboGrafico.textolibre, " _
                & "ReciboGrafico.potenciafacturar, ReciboGrafico.diasfacturar1, ReciboGrafico.ptspotencia, ReciboGrafico.impuesto, ReciboGrafico.simpuesto, ReciboGrafico.coeficiente, ReciboGrafico.totalimpuesto, ReciboGrafico.talqreac, " _
                & "ReciboGrafico.baseimponible as BaseImponibleGrafico, ReciboGrafico.iva as IvaGrafico, ReciboGrafico.importeiva, ReciboGrafico.importe, ReciboGrafico.pormorato, ReciboGrafico.porcarbon, ReciboGrafico.[ban2-nom], " _
                & "ReciboGrafico.dirpago1, ReciboGrafico.dirpago2, ReciboGrafico.numcuenta, ReciboGrafico.plazo1, ReciboGrafico.plazo2, ReciboGrafico.CUPS, Abonados.Corte as Idioma, Abonados.acfactura,   " _
                & "FacturaPeaje.Año, FacturaPeaje.mes, FacturaPeaje.CodAbonado, FacturaPeaje.NumFactura, FacturaPeaje.ConsumoP1, FacturaPeaje.ConsumoP2,  FacturaPeaje.ConsumoP3, FacturaPeaje.ConsumoP4, FacturaPeaje.ConsumoP5, FacturaPeaje.ConsumoP6," _
                & " FacturaPeaje.TotConsumoP1, FacturaPeaje.TotConsumoP2, FacturaPeaje.TotConsumoP3,  FacturaPeaje.TotConsumoP4, FacturaPeaje.TotConsumoP5, FacturaPeaje.TotConsumoP6," _
                & " FacturaPeaje.LecturaMaxP1, FacturaPeaje.LecturaMaxP2, FacturaPeaje.LecturaMaxP3, FacturaPeaje.LecturaMaxP4,  FacturaPeaje.LecturaMaxP5, FacturaPeaje.LecturaMaxP6," _
                & " FacturaPeaje.PotContP1,  FacturaPeaje.PotContP2, FacturaPeaje.PotContP3, FacturaPeaje.PotContP4, FacturaPeaje.PotContP5,  FacturaPeaje.PotContP6," _
                & " FacturaPeaje.TextoPotP1, FacturaPeaje.TextoPotP2, FacturaPeaje.TextoPotP3, FacturaPeaje.TextoPotP4, FacturaPeaje.TextoPotP5, FacturaPeaje.TextoPotP6," _
                & "  FacturaPeaje.ImportePotP1, FacturaPeaje.ImportePotP2, FacturaPeaje.ImportePotP3, FacturaPeaje.ImportePotP4, FacturaPeaje.ImportePotP5," _
                & "  FacturaPeaje.ImportePotP6 , FacturaPeaje.TextoEnerP1, FacturaPeaje.TextoEnerP2, FacturaPeaje.TextoEnerP3, FacturaPeaje.TextoEnerP4, FacturaPeaje.TextoEnerP5," _
                & "  FacturaPeaje.TextoEnerP6, FacturaPeaje.ImporteEnerP1, FacturaPeaje.ImporteEnerP2, FacturaPeaje.ImporteEnerP3, FacturaPeaje.ImporteEnerP4, FacturaPeaje.ImporteEnerP5," _
                & "  FacturaPeaje.ImporteEnerP6, FacturaPeaje.TextP1, FacturaPeaje.TextP2, FacturaPeaje.TextP3, FacturaPeaje.TextP4, FacturaPeaje.TextP5, FacturaPeaje.TextP6," _
                & " FacturaPeaje.TextoMaxP1,  FacturaPeaje.TextoMaxP2, FacturaPeaje.TextoMaxP3, FacturaPeaje.TextoMaxP4, FacturaPeaje.TextoMaxP5, FacturaPeaje.TextoMaxP6," _
                & " FacturaPeaje.ImporteMaxP1, FacturaPeaje.ImporteMaxP2,  FacturaPeaje.ImporteMaxP3, FacturaPeaje.ImporteMaxP4, FacturaPeaje.ImporteMaxP5, FacturaPeaje.ImporteMaxP6," _
                & " FacturaPeaje.[Tension Suministro], FacturaPeaje.NivelTension, FacturaPeaje.TransPropio,  FacturaPeaje.PotTrans, FacturaPeaje.CantRecP1, FacturaPeaje.CantRecP2, FacturaPeaje.CantRecP3, FacturaPeaje.CantRecP4, FacturaPeaje.CantRecP5, FacturaPeaje.CantRecP6 ," _
                & " FacturaPeaje.PerdidasP1,  FacturaPeaje.PerdidasP2, FacturaPeaje.PerdidasP3, FacturaPeaje.PerdidasP4, FacturaPeaje.PerdidasP5, FacturaPeaje.PerdidasP6, FacturaPeaje.TipoPeriodo, FacturaPeaje.AM,  FacturaPeaje.BaseImponible ," _
                & " FacturaPeaje.Iva, FacturaPeaje.CuotaIva, FacturaPeaje.Total, FacturaPeaje.EmpCualificadoPeaje, FacturaPeaje.CliCualificadoPeaje, FacturaPeaje.TextoReacP1, FacturaPeaje.TextoReacP2,  FacturaPeaje.TextoReacP3 ," _
                & " FacturaPeaje.TextoReacP4, FacturaPeaje.TextoReacP5, FacturaPeaje.TextoReacP6, FacturaPeaje.ImporteReacP1, FacturaPeaje.ImporteReacP2, FacturaPeaje.ImporteReacP3, FacturaPeaje.ImporteReacP4,  FacturaPeaje.ImporteReacP5 ," _
                & " FacturaPeaje.ImporteReacP6, FacturaPeaje.CuotaIE,FacturaPeaje.DtoPotencia, FacturaPeaje.DifTarifaAcceso,  " _
                & "FacturaPeaje.LecturaP1Ant, FacturaPeaje.LecturaP2Ant, FacturaPeaje.LecturaP3Ant, FacturaPeaje.LecturaP4Ant, FacturaPeaje.LecturaP5Ant, FacturaPeaje.LecturaP6Ant, FacturaPeaje.LecturaP1Act, FacturaPeaje.LecturaP2Act, FacturaPeaje.LecturaP3Act, FacturaPeaje.LecturaP4Act, FacturaPeaje.LecturaP5Act, FacturaPeaje.LecturaP6Act, FacturaPeaje.LecturaReacP1Ant, FacturaPeaje.LecturaReacP2Ant, FacturaPeaje.LecturaReacP3Ant, FacturaPeaje.LecturaReacP4Ant, FacturaPeaje.LecturaReacP5Ant, FacturaPeaje.LecturaReacP6Ant, FacturaPeaje.LecturaReacP1Act, FacturaPeaje.LecturaReacP2Act, FacturaPeaje.LecturaReacP3Act, FacturaPeaje.LecturaReacP4Act, FacturaPeaje.LecturaReacP5Act, FacturaPeaje.LecturaReacP6Act, " _
                & " FacturaPeaje.ConsumoReacP1, FacturaPeaje.ConsumoReacP2, FacturaPeaje.ConsumoReacP3, FacturaPeaje.ConsumoReacP4, FacturaPeaje.ConsumoReacP5, " _
                & "FacturaPeaje.ConsumoReacP6, FacturaPeaje.TotConsumoReacP1, FacturaPeaje.TotConsumoReacP2, FacturaPeaje.TotConsumoReacP3, FacturaPeaje.TotConsumoReacP4, FacturaPeaje.TotConsumoReacP5, FacturaPeaje.TotConsumoReacP6, " _
                & "isnull(ReciboGrafico.nombreCalle,'') + '  ' + isnull(ReciboGrafico.NumDomicilio,'') + ' ' + isnull(ReciboGrafico.extnumerodomici1,'') + ' ' + isnull(ReciboGrafico.AmpExtension1,'')  AS Ndomicilio1," _
                & " isnull(ReciboGrafico.Domicilio2,'') + '  ' + isnull(ReciboGrafico.Num2Domicilio,'') + ' ' + isnull(ReciboGrafico.extnumerodomici2,'') + ' ' + isnull(ReciboGrafico.AmpExtension2,'')" _
                & " AS Ndomicilio2,Abonados.ReferenciaCatastral, " _
                & " FacturaPeaje.ActExtraP1,FacturaPeaje.ActExtraP2,FacturaPeaje.ActExtraP3,FacturaPeaje.ActExtraP4,FacturaPeaje.ActExtraP5,FacturaPeaje.ActExtraP6,FacturaPeaje.ReacExtraP1,FacturaPeaje.ReacExtraP2,FacturaPeaje.ReacExtraP3,FacturaPeaje.ReacExtraP4,FacturaPeaje.ReacExtraP5,FacturaPeaje.ReacExtraP6,FacturaPeaje.ExtraTotalActiva,FacturaPeaje.ExtraTotalReactiva,FacturaPeaje.TextoExtraActiva,FacturaPeaje.TextoExtraReactiva,Comercializadoras.EnvioNombre,Comercializadoras.EnvioDireccion,Comercializadoras.EnvioExtension,Comercializadoras.EnvioCP,Comercializadoras.EnvioPoblacion,ReciboGrafico.Base1,ReciboGrafico.Base2,ReciboGrafico.Iva1,ReciboGrafico.Iva2,ReciboGrafico.Cuota1,ReciboGrafico.Cuota2,ReciboGrafico.SeñalAnterior,ReciboGrafico.SeñalActual,ReciboGrafico.BOE2012Texto42011,ReciboGrafico.BOE2012Texto12012,ReciboGrafico.BOE2012TextoTotal,ReciboGrafico.BOE2012Consumo42011, ReciboGrafico.BOE2012Consumo12012,ReciboGrafico.BOE2012ConsumoTotal,ReciboGrafico.BOE2012Importe42011,ReciboGrafico.BOE2012Importe12012,ReciboGrafico.BOE2012ImporteTotal,ReciboGrafico.BOE2012TextoAbril,ReciboGrafico.BOE2012ConsumoAbril,ReciboGrafico.BOE2012ImporteAbril,ReciboGrafico.PrecioAlquilerDia,ReciboGrafico.BOE2013TextoPeriodoRegula,ReciboGrafico.BOE2013TextoParametrosFacturacion,ReciboGrafico.BOE2013TextoNumeroFacturas,ReciboGrafico.BOE2013Texto12013,ReciboGrafico.BOE2013Texto42013,ReciboGrafico.BOE2013TextoTotal,ReciboGrafico.BOE2013Importe12013,ReciboGrafico.BOE2013Importe42013,ReciboGrafico.BOE2013ImporteTotal,ReciboGrafico.BOE2013TextoSuplemento,ReciboGrafico.RectificaaFra  " _
                & " ,FacturaPeaje.TextoPotInfAñoP1,FacturaPeaje.TextoPotInfAñoP2,FacturaPeaje.TextoPotInfAñoP3,FacturaPeaje.TextoPotInfAñoP4,FacturaPeaje.TextoPotInfAñoP5,FacturaPeaje.TextoPotInfAñoP6,FacturaPeaje.ImportePotInfAñoP1,FacturaPeaje.ImportePotInfAñoP2,FacturaPeaje.ImportePotInfAñoP3,FacturaPeaje.ImportePotInfAñoP4,FacturaPeaje.ImportePotInfAñoP5,FacturaPeaje.ImportePotInfAñoP6,FacturaPeaje.PrecioPotInfAñoP1,FacturaPeaje.PrecioPotInfAñoP2,FacturaPeaje.PrecioPotInfAñoP3,FacturaPeaje.PrecioPotInfAñoP4,FacturaPeaje.PrecioPotInfAñoP5,FacturaPeaje.PrecioPotInfAñoP6,FacturaPeaje.TextoEnerCapacitivaP6,FacturaPeaje.TotConsumoCapacitivaP6,FacturaPeaje.PrecioEnerCapacitivaP6,FacturaPeaje.ImporteEnerCapacitivaP6,FacturaPeaje.TextoCargoEnerP1,FacturaPeaje.TextoCargoEnerP2,FacturaPeaje.TextoCargoEnerP3,FacturaPeaje.TextoCargoEnerP4,FacturaPeaje.TextoCargoEnerP5,FacturaPeaje.TextoCargoEnerP6,FacturaPeaje.PrecioCargoEnerP1,FacturaPeaje.PrecioCargoEnerP2,FacturaPeaje.PrecioCargoEnerP3,FacturaPeaje.PrecioCargoEnerP4, FacturaPeaje.PrecioCargoEnerP5,FacturaPeaje.PrecioCargoEnerP6,FacturaPeaje.ImporteCargoEnerP1,FacturaPeaje.ImporteCargoEnerP2,FacturaPeaje.ImporteCargoEnerP3,FacturaPeaje.ImporteCargoEnerP4,FacturaPeaje.ImporteCargoEnerP5,FacturaPeaje.ImporteCargoEnerP6,FacturaPeaje.TextoCargoPotP1,FacturaPeaje.TextoCargoPotP2,FacturaPeaje.TextoCargoPotP3,FacturaPeaje.TextoCargoPotP4,FacturaPeaje.TextoCargoPotP5,FacturaPeaje.TextoCargoPotP6,FacturaPeaje.PrecioCargoPotP1,FacturaPeaje.PrecioCargoPotP2,FacturaPeaje.PrecioCargoPotP3,FacturaPeaje.PrecioCargoPotP4,FacturaPeaje.PrecioCargoPotP5,FacturaPeaje.PrecioCargoPotP6,FacturaPeaje.ImporteCargoPotP1,FacturaPeaje.ImporteCargoPotP2,FacturaPeaje.ImporteCargoPotP3,FacturaPeaje.ImporteCargoPotP4,FacturaPeaje.ImporteCargoPotP5,FActuraPeaje.ImporteCargoPotP6,ReciboGrafico.RecargoInfAno ,ReciboGrafico.RecargoInfAnoRegula,FacturaPeaje.TextoPotInfAñoRegulaP1,FacturaPeaje.TextoPotInfAñoRegulaP2,FacturaPeaje.TextoPotInfAñoRegulaP3,FacturaPeaje.TextoPotInfAñoRegulaP4,FacturaPeaje.TextoPotInfAñoRegulaP5,FacturaPeaje.TextoPotInfAñoRegulaP6,FacturaPeaje.PrecioPotInfAñoRegulaP1,FacturaPeaje.PrecioPotInfAñoRegulaP2,FacturaPeaje.PrecioPotInfAñoRegulaP3,FacturaPeaje.PrecioPotInfAñoRegulaP4,FacturaPeaje.PrecioPotInfAñoRegulaP5,FacturaPeaje.PrecioPotInfAñoRegulaP6,FacturaPeaje.ImportePotInfAñoRegulaP1,FacturaPeaje.ImportePotInfAñoRegulaP2,FacturaPeaje.ImportePotInfAñoRegulaP3,FacturaPeaje.ImportePotInfAñoRegulaP4,FacturaPeaje.ImportePotInfAñoRegulaP5,FacturaPeaje.ImportePotInfAñoRegulaP6 ,FacturaPeaje.ImportePagoTDAP1,FacturaPeaje.TextoPagoTDAP1,FacturaPeaje.ImportePagoTDAP2,FacturaPeaje.TextoPagoTDAP2,FacturaPeaje.ImportePagoTDAP3,FacturaPeaje.TextoPagoTDAP3,FacturaPeaje.ImportePagoTDAP4,FacturaPeaje.TextoPagoTDAP4,FacturaPeaje.ImportePagoTDAP5,FacturaPeaje.TextoPagoTDAP5,FacturaPeaje.ImportePagoTDAP6,FacturaPeaje.TextoPagoTDAP6 " _
                & "From ReciboGrafico LEFT Join FacturaPeaje on ReciboGrafico.empresa = FacturaPeaje.empresa and ReciboGrafico.añolectura = FacturaPeaje.año and ReciboGrafico.bimlectura = FacturaPeaje.mes and ReciboGrafico.codAbonado = FacturaPeaje.codabonado and ReciboGrafico.NumFactura = FacturaPeaje.NumFactura " _
                & "LEFT JOIN Abonados on FacturaPeaje.Empresa=Abonados.Empresa and FacturaPeaje.CodAbonado=Abonados.CodAbonado left join Comercializadoras on FacturaPeaje.empresa=Comercializadoras.empresa and FacturaPeaje.EmpCualificadoPeaje=Comercializadoras.Codigo "

            ' The WHERE clause puts the company, client and invoice numbers directly into the view
            ' text, e.g. empresa= 1 and CodAbonado=1502 and NumFactura=88.
            TXTQUERYTEXTO = TXTQUERYTEXTO & " WHERE ReciboGrafico.empresa= " & CodigoEmpresa & " and ReciboGrafico.CodAbonado=" & Cliente & " and ReciboGrafico.NumFactura=" & Fac & " "


            cmd.CommandText = "CREATE VIEW " & VistaUsuario & " AS " & TXTQUERYTEXTO & ""

            ' The shared connection is opened only if closed, before the CREATE VIEW runs on it.
            If db.State = ConnectionState.Open Then
            Else
                db.Open()
            End If
            cmd.CommandTimeout = 0
            cmd.ExecuteNonQuery()
            Dim Ruta As String
            ' Each row names its own output folder, which is created when missing.
            Ruta = dtListado.Rows(f).Item("Ruta")
            If Not System.IO.Directory.Exists(Ruta) Then
                MkDir(Ruta) 'Si no existe la ruta relaizada la creamos.
            End If

            Dim FICHESALIDA As String
            ' The file name is client and invoice joined by an underscore, e.g. client 1502 and
            ' invoice 88 give "1502_88.pdf".
            FICHESALIDA = Ruta & "\" & Cliente & "_" & Fac & ".pdf"

            ' A previous PDF with the same name is deleted first, so the export always writes a
            ' fresh file.
            If Dir(FICHESALIDA) <> "" Then
                Kill(FICHESALIDA)
            End If

            ' The report's main data comes from the per-user view just created, so it contains
            ' only this invoice.
            Dim cmdCuenta As New SqlClient.SqlCommand("SELECT * FROM " & VistaUsuario, db)
            Dim daCuenta As New SqlClient.SqlDataAdapter(cmdCuenta)
            Dim dtCuenta As New DataTable
            daCuenta.Fill(dtCuenta)

            ' Here the EMPRESA and TEXTOFACTURA tables are read without a company filter;
            ' CrearPdfVarios filters both by CodigoEmpresa.
            Dim cmdEmp As New SqlClient.SqlCommand("SELECT * FROM EMPRESA", db)
            Dim daEmp As New SqlClient.SqlDataAdapter(cmdEmp)
            Dim dtEmp As New DataTable
            daEmp.Fill(dtEmp)

            Dim cmdTextoF As New SqlClient.SqlCommand("SELECT * FROM TEXTOFACTURA", db)
            Dim daTextoF As New SqlClient.SqlDataAdapter(cmdTextoF)
            Dim dtTextoF As New DataTable
            daTextoF.Fill(dtTextoF)

            ' The order of the three sources must match the order of tables in the report: view
            ' data, company, invoice texts.
            R.Database.Tables(0).SetDataSource(dtCuenta)
            R.Database.Tables(1).SetDataSource(dtEmp)
            R.Database.Tables(2).SetDataSource(dtTextoF)
            ' Sets the report formulas CON to the literal 'N' and TIPO to empty before exporting.
            R.DataDefinition.FormulaFields.Item("CON").Text = "'N'"
            R.DataDefinition.FormulaFields.Item("TIPO").Text = ""
            R.ExportToDisk(ExportFormatType.PortableDocFormat, FICHESALIDA)



            ' varia is cleared at the top of each pass and set by L0, so the database is updated
            ' only when no statement in this pass raised an error.
            If varia = False Then
                Dim cmdUpdate As New SqlClient.SqlCommand("UPDATE ControlclientesCPlanning SET PDFGeneradoNombre=@NOM,PDFGeneradoDia=@FECHAGEN,PDFGeneradoHora=@HoraGEN, PDFGeneradoGestor=@GESTORGEN WHERE EMPRESA=@EMPRESA AND Cliente=@Cliente and Comercializadora=@Comercializadora and Año=@Año and Periodo=@Periodo and Serie=@Serie ", db)
                ' Date and time are stored as formatted strings in two DateTime parameters: the
                ' day as dd/MM/yyyy and the time as HH:mm.
                cmdUpdate.Parameters.Add("@FECHAGEN", SqlDbType.DateTime).Value = Format(Now, "dd/MM/yyyy")
                cmdUpdate.Parameters.Add("@HORAGEN", SqlDbType.DateTime).Value = Format(Now, "HH:mm")
                cmdUpdate.Parameters.Add("@GESTORGEN", SqlDbType.Int).Value = CodigoUsuario
                cmdUpdate.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmdUpdate.Parameters.Add("@FAC", SqlDbType.Int).Value = Fac
                ' Dir returns just the file name, e.g. "1502_88.pdf"; SubirFicheros later joins it
                ' back to the row's Ruta to find the file.
                cmdUpdate.Parameters.Add("@NOM", SqlDbType.NVarChar).Value = Dir(FICHESALIDA)
                cmdUpdate.Parameters.Add("@Cliente", SqlDbType.Int).Value = Cliente
                cmdUpdate.Parameters.Add("@Comercializadora", SqlDbType.Int).Value = dtListado.Rows(f).Item("Comercializadora")
                cmdUpdate.Parameters.Add("@Año", SqlDbType.Int).Value = dtListado.Rows(f).Item("Año")
                cmdUpdate.Parameters.Add("@Periodo", SqlDbType.Int).Value = dtListado.Rows(f).Item("Periodo")
                cmdUpdate.Parameters.Add("@Serie", SqlDbType.NVarChar).Value = dtListado.Rows(f).Item("Serie")
                If db.State = ConnectionState.Open Then
                Else
                    db.Open()
                End If
                cmdUpdate.ExecuteNonQuery()
            End If

            ' References are released and a collection forced on each pass, so the data of one
            ' invoice is not kept while the next is built.
            cmdCuenta = Nothing
            daCuenta = Nothing
            dtCuenta = Nothing
            cmdEmp = Nothing
            daEmp = Nothing
            dtEmp = Nothing
            cmdTextoF = Nothing
            daTextoF = Nothing
            dtTextoF = Nothing
            GC.Collect()
        Next
        ' The report document is disposed once, after the last row has been exported.
        R.Dispose()
        GC.Collect()


        R = Nothing
        ' The view is dropped again at the end, so it does not stay in the database after the
        ' batch.
        BorrarVista(VistaUsuario)
        ' The log collects one line per failed statement and is written, shown in a message and
        ' opened only if any error occurred.
        If ConErrores = True Then
            Dim nficherolog As New StreamWriter(AppPath(True) & "logExportacionPDF.txt")
            nficherolog.WriteLine(ContError)
            nficherolog.Flush()
            nficherolog.Close()
            MessageBox.Show("Se produjo algún error durante el proceso, puede consultar el log en: " & AppPath(True) & "logExportacionPDF.txt" & "", "Welnerio")
            Process.Start(AppPath(True) & "logExportacionPDF.txt")
        End If


        Exit Sub
' Marks the batch and the current row as failed, adds "Cliente: x, Factura: y." and the error text
' to the log, shows the error and resumes with the next statement.
L0:
        ConErrores = True
        varia = True
        ContError = ContError & "Cliente: " & ClienteActual & ", Factura:" & FactuActual & ". " & Err.Description & vbCrLf
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next

    End Sub

    ''' <summary>
    ''' Same loop as CrearPdf for invoice headers: one PDF per TablaPdf row, with the full output
    ''' path stored back into TablaPdf.RutaPdf. Errors are collected in the same log file.
    ''' </summary>
    Public Sub CrearPdfVarios()
        On Error GoTo L0
        Dim ConErrores As Boolean = False
        Dim ContError As String = ""
        Dim cmd As SqlClient.SqlCommand
        Dim varia As Boolean

        Dim RPT_FILE As String
        ' Types 2 and 3 use formula33 and every other type uses formula33Derechos; DoWork sends
        ' only types 2 to 5 here.
        If TipoOperacion = 2 Or TipoOperacion = 3 Then
            RPT_FILE = "formula33"
        Else
            RPT_FILE = "formula33Derechos"
        End If
        RPT_FILE = GLB_RPTRUT & RPT_FILE & ".rpt" '

        cmd = New SqlClient.SqlCommand
        cmd.Connection = db
        cmd.Dispose()
        Dim R As ReportDocument = Nothing

        ' Rows are processed in invoice number order.
        Dim cmdListado As New SqlClient.SqlCommand("SELECT * FROM " & TablaPdf & " order by fac_numero", db)
        Dim daListado As New SqlClient.SqlDataAdapter(cmdListado)
        Dim cbuilderListado As New SqlClient.SqlCommandBuilder(daListado)
        Dim dtListado As New DataTable
        daListado.Fill(dtListado)

        Dim ReportAnterior As String = ""
        R = New ReportDocument()
        For f As Integer = 0 To dtListado.Rows.Count - 1
            If ReportAnterior <> RPT_FILE Then
                ReportAnterior = RPT_FILE
                R = New ReportDocument
                Call R.Load(RPT_FILE)
            End If
            varia = False
            Dim Fac As Integer = dtListado.Rows(f).Item("fac_numero")
            Dim Cliente As Integer = dtListado.Rows(f).Item("fac_cliente")
            FactuActual = Fac
            ClienteActual = Cliente

            ' Unlike CrearPdf, the view name is fixed, so two batches running at once would
            ' rebuild the same view.
            BorrarVista("impfacturas")
            Dim TXTQUERYTEXTO As String = ""


            TXTQUERYTEXTO = "select Facturas_Cabecera.*,Administradores.[Ad-Nombre],[domenv-nom],[domenv-dir],[domenv-pob] " _
           & " From (facturas_cabecera Left Join Administradores On (Facturas_Cabecera.[FAC_EMPRESA]=Administradores.[Ad-Empresa]) And (Facturas_Cabecera.[FAC_ADMINISTRADOR]=Administradores.[Ad-Codigo])) " _
           & " left join Tabladomenv on Facturas_Cabecera.fac_empresa=Tabladomenv.[domenv-emp] and Facturas_Cabecera.fac_cliente=Tabladomenv.[domenv-cli] and Facturas_CAbecera.[Fac_numdir]=Tabladomenv.[domenv-ord] "

            TXTQUERYTEXTO = TXTQUERYTEXTO & " WHERE Facturas_Cabecera.fac_empresa= " & CodigoEmpresa & " and Facturas_Cabecera.fac_cliente=" & Cliente & " and Facturas_Cabecera.fac_numero=" & Fac & " "


            cmd.CommandText = "CREATE VIEW impfacturas AS " & TXTQUERYTEXTO & ""

            If db.State = ConnectionState.Open Then
            Else
                db.Open()
            End If
            cmd.CommandTimeout = 0
            cmd.ExecuteNonQuery()
            Dim Ruta As String
            ' Output folder and file naming follow the same rules as in CrearPdf:
            ' Ruta\client_invoice.pdf.
            Ruta = dtListado.Rows(f).Item("Ruta")
            If Not System.IO.Directory.Exists(Ruta) Then
                MkDir(Ruta) 'Si no existe la ruta relaizada la creamos.
            End If

            Dim FICHESALIDA As String
            FICHESALIDA = Ruta & "\" & Cliente & "_" & Fac & ".pdf"

            If Dir(FICHESALIDA) <> "" Then
                Kill(FICHESALIDA)
            End If

            Dim cmdCuenta As SqlClient.SqlCommand
            ' The report data comes from ConFacturas for types 2 and 3 and from
            ' ConFacturasDerechos otherwise, filtered by company here rather than read from the
            ' view.
            If TipoOperacion = 2 Or TipoOperacion = 3 Then
                cmdCuenta = New SqlClient.SqlCommand("SELECT * FROM ConFacturas where fac_empresa=@Empresa", db)
            Else
                cmdCuenta = New SqlClient.SqlCommand("SELECT * FROM ConFacturasDerechos where fac_empresa=@Empresa", db)
            End If
            cmdCuenta.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa

            Dim daCuenta As New SqlClient.SqlDataAdapter(cmdCuenta)
            Dim dtCuenta As New DataTable
            daCuenta.Fill(dtCuenta)

            ' Company and invoice text tables are filtered to the current company.
            Dim cmdEmp As New SqlClient.SqlCommand("SELECT * FROM EMPRESA where codigoempresa=@Empresa", db)
            cmdEmp.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim daEmp As New SqlClient.SqlDataAdapter(cmdEmp)
            Dim dtEmp As New DataTable
            daEmp.Fill(dtEmp)

            Dim cmdTextoF As New SqlClient.SqlCommand("SELECT * FROM TEXTOFACTURA where empresa=@Empresa", db)
            cmdTextoF.Parameters.Add("@Empresa", SqlDbType.Int).Value = CodigoEmpresa
            Dim daTextoF As New SqlClient.SqlDataAdapter(cmdTextoF)
            Dim dtTextoF As New DataTable
            daTextoF.Fill(dtTextoF)

            R.Database.Tables(0).SetDataSource(dtCuenta)
            R.Database.Tables(1).SetDataSource(dtEmp)
            R.Database.Tables(2).SetDataSource(dtTextoF)
            ' Only the CON formula is set here; there is no TIPO formula assignment as in
            ' CrearPdf.
            R.DataDefinition.FormulaFields.Item("CON").Text = "'N'"
            R.ExportToDisk(ExportFormatType.PortableDocFormat, FICHESALIDA)



            If varia = False Then
                ' Stores the full output path, not just the file name, in the work table;
                ' SubirFicheros reads it as both PdfGeneradoNombre and RutaPdf for these types.
                Dim cmdUpdate As New SqlClient.SqlCommand("UPDATE " & TablaPdf & " SET rutapdf=@Ruta WHERE EMPRESA=@EMPRESA AND fac_numero=@Fac ", db)
                cmdUpdate.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                cmdUpdate.Parameters.Add("@FAC", SqlDbType.Int).Value = Fac
                cmdUpdate.Parameters.Add("@ruta", SqlDbType.NVarChar).Value = FICHESALIDA
                If db.State = ConnectionState.Open Then
                Else
                    db.Open()
                End If
                cmdUpdate.ExecuteNonQuery()
            End If

            cmdCuenta = Nothing
            daCuenta = Nothing
            dtCuenta = Nothing
            cmdEmp = Nothing
            daEmp = Nothing
            dtEmp = Nothing
            cmdTextoF = Nothing
            daTextoF = Nothing
            dtTextoF = Nothing
            GC.Collect()
        Next
        R.Dispose()
        GC.Collect()


        R = Nothing
        ' Drops the shared impfacturas view once the batch ends.
        BorrarVista("impfacturas")
        If ConErrores = True Then
            Dim nficherolog As New StreamWriter(AppPath(True) & "logExportacionPDF.txt")
            nficherolog.WriteLine(ContError)
            nficherolog.Flush()
            nficherolog.Close()
            MessageBox.Show("Se produjo algún error durante el proceso, puede consultar el log en: " & AppPath(True) & "logExportacionPDF.txt" & "", "Welnerio")
            Process.Start(AppPath(True) & "logExportacionPDF.txt")
        End If


        Exit Sub
' Same error handling as CrearPdf: log the line, set varia so the RutaPdf update for this row is
' skipped, then resume at the next statement.
L0:
        ConErrores = True
        varia = True
        ContError = ContError & "Cliente: " & ClienteActual & ", Factura:" & FactuActual & ". " & Err.Description & vbCrLf
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next


    End Sub
    ''' <summary>
    ''' Uploads the two request CSVs by showing frmFTP twice for each file, first with TipoOperacion
    ''' Borrar and then with Subir. No arguments are passed to frmFTP. Only the globals set just before each
    ''' ShowDialog change between the calls, so each assignment must come before its call.
    ''' </summary>
    Private Sub SubirCSV(ByVal ServidorFtp As String)
        Try
            Dim DireccionServidor As String = ServidorFtp
            ' Dir returns just the file name of the step CSV, so the remote path becomes
            ' /actualizardatos/ficheros/solicitudstepPDF.csv.
            RutaRemota = "/actualizardatos/ficheros/" & Dir(RutaCSVStep)
            Dim Usuario As String = UsuarioFTP
            Dim Password As String = PasswordFTP

            RutaRemota = "/actualizardatos/ficheros/" & Dir(RutaCSVStep)
            RutaLocal = RutaCSVStep
            ' SubirCSV leaves the shared globals changed. TipoOperacion ends as Subir, UrlFTP holds
            ' the SFTP server address, and RutaRemota and RutaLocal point at the last CSV.
            ' Anything that reads them after this call sees these values, not the ones the batch
            ' started with.
            TipoOperacion = TiposOperacion.Borrar
            UrlFTP = ServidorFtp
            Dim Pdf As String = ""
            frmFTP.ShowDialog()
            TipoOperacion = TiposOperacion.Subir
            frmFTP.ShowDialog()

            ' The request CSV follows the same delete-then-upload sequence and goes to
            ' /actualizardatos/ficheros/solicitudPDF.csv.
            RutaRemota = "/actualizardatos/ficheros/" & Dir(RutaCSV)
            RutaLocal = RutaCSV
            TipoOperacion = TiposOperacion.Borrar
            frmFTP.ShowDialog()
            TipoOperacion = TiposOperacion.Subir
            frmFTP.ShowDialog()


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub
End Class
