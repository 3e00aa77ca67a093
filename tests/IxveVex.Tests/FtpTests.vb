Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>frmFTP's jobs (Datos.TipoOperacion 1, 2 and 3) against an FTP server on 127.0.0.1, set up as option 71 of Sub Main does.</summary>
Public Class FtpTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own root folder named with a new GUID, so no test sees files
    ''' left behind by another. xUnit builds the class once per test, which means the constructor
    ''' and Dispose run around every test.
    ''' </summary>
    Private ReadOnly raiz As String = Path.Combine(Path.GetTempPath(), "ftp-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Local folder the jobs upload from and download into. Its counterpart on the server is
    ''' raiz\srv.
    ''' </summary>
    Private ReadOnly local As String = Path.Combine(raiz, "local")
    Private ReadOnly servidor As ServidorFtpPrueba

    Public Sub New()
        ' The server's root is raiz\srv, so the remote path "subidas" maps to this folder.
        Directory.CreateDirectory(Path.Combine(raiz, "srv", "subidas"))
        Directory.CreateDirectory(local)
        ' The upload tests expect exactly these two files to reach the server, with their contents
        ' unchanged.
        File.WriteAllText(Path.Combine(local, "a.xml"), "<a/>")
        File.WriteAllText(Path.Combine(local, "b.txt"), "bbb")
        ' The server starts after its folders exist. Its port is chosen by the system and read
        ' through Puerto.
        servidor = New ServidorFtpPrueba(Path.Combine(raiz, "srv"), "usuario", "clave")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The listener stops before the folder tree is deleted.
        servidor.Dispose()
        Directory.Delete(raiz, True)
    End Sub

    ''' <summary>Sets Datos as option 71 does, shows frmFTP until it closes itself, and returns the message boxes shown meanwhile.</summary>
    Private Function Ejecutar(tipo As Long, rutaRemota As String, Optional clave As String = "clave") As List(Of String)
        ' These are shared globals of Datos, and frmFTP reads them when it runs. Each call
        ' overwrites every value, so one test's values do not carry into the next.
        IxveVex.Datos.TipoOperacion = tipo
        IxveVex.Datos.UrlFTP = "127.0.0.1:" & servidor.Puerto
        IxveVex.Datos.UsuarioFTP = "usuario"
        IxveVex.Datos.PasswordFTP = clave
        IxveVex.Datos.RutaLocal = local
        IxveVex.Datos.RutaRemota = rutaRemota
        Dim mensajes As New List(Of String)
        ' WaitOne(100) both paces the polling loop and ends it. It returns False every 100 ms
        ' until fin is set, and True afterwards.
        Dim fin As New ManualResetEvent(False)
        Dim vigilante As New Thread(
            Sub()
                Do
                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                        Dim texto = Lanzador.Describir(f)
                        ' A text is recorded only once, so two message boxes with the same text
                        ' count as one entry.
                        If texto.StartsWith("MSG ") AndAlso Not mensajes.Contains(texto) Then
                            mensajes.Add(texto)
                            ' Close is marshalled to the form's own thread, because this loop runs
                            ' on a background thread.
                            f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                        End If
                    Next
                Loop Until fin.WaitOne(100)
            End Sub) With {.IsBackground = True}
        vigilante.Start()
        Using f As New IxveVex.frmFTP
            ' ShowDialog blocks until the job closes frmFTP. The watcher keeps running meanwhile
            ' and dismisses any message boxes the job shows.
            f.ShowDialog()
        End Using
        ' The watcher is signalled and joined before the list is returned, so its last pass
        ' finishes before the caller reads mensajes.
        fin.Set()
        vigilante.Join()
        Return mensajes
    End Function

    ''' <summary>An FTP session on the test server, handed to the form as the one its job opens.</summary>
    Private Function Abrir(f As IxveVex.frmFTP) As WinSCP.Session
        Dim sesion As New WinSCP.Session
        ' The session logs in with the same user and password the server was built with. The
        ' caller owns it and disposes it.
        sesion.Open(New WinSCP.SessionOptions With {.Protocol = WinSCP.Protocol.Ftp, .HostName = "127.0.0.1", .PortNumber = servidor.Puerto, .UserName = "usuario", .Password = "clave"})
        ' Putting the session into the private field lets recibirFichero be called on its own,
        ' without the form's own connection step.
        Campo(f, "sesionSFTP", sesion)
        Return sesion
    End Function

    ''' <summary>The download job's step for retailer 0007's "peticiones" folder.</summary>
    Private Function RecibirFichero(f As IxveVex.frmFTP) As Boolean
        ' Calls the private recibirFichero through reflection with seven positional arguments,
        ' then converts its result to Boolean.
        Return CBool(GetType(IxveVex.frmFTP).GetMethod("recibirFichero", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {"", "0007/peticiones", local, "", "", "0", ""}))
    End Function

    Private Function EnServidor(carpeta As String) As String()
        ' Lists only files, not subfolders, as "name=content", sorted so the assertions don't
        ' depend on listing order. This is why "tratados" never shows up among the files of
        ' "peticiones".
        Return Directory.GetFiles(Path.Combine(raiz, "srv", carpeta)).Select(Function(f) Path.GetFileName(f) & "=" & File.ReadAllText(f)).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub SubirDejaLaCarpetaLocalEnLaRemota()
        ' An empty list means the job finished without showing any message box.
        Assert.Empty(Ejecutar(IxveVex.TiposOperacion.Subir, "subidas"))
        Assert.Equal({"a.xml=<a/>", "b.txt=bbb"}, EnServidor("subidas"))
    End Sub

    <Fact>
    Public Sub SubirCodificadosDaACadaFicheroUnNombreGuidPdf()
        ' Passes the number 3 directly. The uploaded names are random, so contents are compared
        ' after sorting.
        Assert.Empty(Ejecutar(3, "subidas"))
        Dim subidos = Directory.GetFiles(Path.Combine(raiz, "srv", "subidas"))
        ' 36 characters of hex digits and hyphens matches a GUID in its default hyphenated form,
        ' followed by ".pdf".
        Assert.All(subidos, Sub(f) Assert.Matches("^[0-9a-f-]{36}\.pdf$", Path.GetFileName(f)))
        Assert.Equal({"<a/>", "bbb"}, subidos.Select(Function(f) File.ReadAllText(f)).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub EliminarBorraLosQueCumplenLaMascara()
        File.WriteAllText(Path.Combine(raiz, "srv", "subidas", "x.xml"), "x")
        File.WriteAllText(Path.Combine(raiz, "srv", "subidas", "y.pdf"), "y")
        ' The mask "*.xml" selects x.xml for deletion, and y.pdf is left on the server.
        Assert.Empty(Ejecutar(IxveVex.TiposOperacion.Borrar, "subidas/*.xml"))
        Assert.Equal({"y.pdf=y"}, EnServidor("subidas"))
    End Sub

    ''' <summary>The download job's step for one retailer (its folder list comes from SQL Server): the .xml files come down and move to "tratados".</summary>
    <Fact>
    Public Sub RecibirFicheroBajaLosXmlYLosPasaATratados()
        Dim peticiones = Path.Combine(raiz, "srv", "0007", "peticiones")
        Directory.CreateDirectory(Path.Combine(peticiones, "tratados"))
        File.WriteAllText(Path.Combine(peticiones, "p.xml"), "<p/>")
        File.WriteAllText(Path.Combine(peticiones, "q.txt"), "q")
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Using f As New IxveVex.frmFTP, sesion As New WinSCP.Session
            sesion.Open(New WinSCP.SessionOptions With {.Protocol = WinSCP.Protocol.Ftp, .HostName = "127.0.0.1", .PortNumber = servidor.Puerto, .UserName = "usuario", .Password = "clave"})
            ' Same setup as Abrir, written out in full.
            GetType(IxveVex.frmFTP).GetField("sesionSFTP", flags).SetValue(f, sesion)
            Assert.True(CBool(GetType(IxveVex.frmFTP).GetMethod("recibirFichero", flags).Invoke(f, {"", "0007/peticiones", local, "", "", "0", ""})))
        End Using
        Assert.Equal("<p/>", File.ReadAllText(Path.Combine(local, "p.xml")))
        ' q.txt is not an .xml file, so it is neither downloaded nor moved.
        Assert.Equal({"q.txt=q"}, EnServidor("0007/peticiones"))
        Assert.Equal({"p.xml=<p/>"}, EnServidor("0007/peticiones/tratados"))
    End Sub

    <Fact>
    Public Sub ClaveIncorrectaMuestraElErrorYNoSubeNada()
        ' The server answers a wrong PASS with 530. The expected text is the exact message box
        ' that job 1 shows.
        Assert.Equal({"MSG Error descargando ficheros: Authentication failed."}, Ejecutar(IxveVex.TiposOperacion.Subir, "subidas", "mala"))
        Assert.Empty(EnServidor("subidas"))
    End Sub

    ''' <summary>An .xml that lands in "peticiones" after the others came down is left there for the next run.</summary>
    <Fact>
    Public Sub RecibirFicheroSoloPasaATratadosLosQueHaBajado()
        Dim peticiones = Path.Combine(raiz, "srv", "0007", "peticiones")
        Directory.CreateDirectory(Path.Combine(peticiones, "tratados"))
        File.WriteAllText(Path.Combine(peticiones, "p.xml"), "<p/>")
        ' r.xml reaches the server as soon as p.xml appears in the local folder.
        Dim llegada As New Thread(
            Sub()
                ' Busy-waits until the download has written p.xml locally, so r.xml arrives after
                ' the listing but before the move to "tratados".
                Do Until File.Exists(Path.Combine(local, "p.xml"))
                    Thread.SpinWait(100)
                Loop
                ' If the move step listed the folder again, r.xml would be moved too. The
                ' assertions below expect it to stay in "peticiones".
                File.WriteAllText(Path.Combine(peticiones, "r.xml"), "<r/>")
            End Sub) With {.IsBackground = True}
        llegada.Start()
        Using f As New IxveVex.frmFTP, sesion = Abrir(f)
            Assert.True(RecibirFichero(f))
        End Using
        ' Join with a timeout proves the helper thread actually saw p.xml locally and wrote r.xml,
        ' rather than the test passing without the race happening.
        Assert.True(llegada.Join(10000))
        Assert.Equal({"r.xml=<r/>"}, EnServidor("0007/peticiones"))
        Assert.Equal({"p.xml=<p/>"}, EnServidor("0007/peticiones/tratados"))
    End Sub

    <Fact>
    Public Sub RecibirFicheroAvisaSiNoPuedeBajarNiPasarATratados()
        Dim peticiones = Path.Combine(raiz, "srv", "0007", "peticiones")
        Using f As New IxveVex.frmFTP, sesion = Abrir(f)
            Dim recibir As Action = Sub() RecibirFichero(f)
            ' No "peticiones" folder on the server.
            Assert.Equal({"MSG Error descargando ficheros."}, Lanzador.Mensajes(recibir))
            ' A "peticiones" folder without "tratados": the file comes down but cannot be moved.
            Directory.CreateDirectory(peticiones)
            File.WriteAllText(Path.Combine(peticiones, "p.xml"), "<p/>")
            Dim textos = Lanzador.Mensajes(recibir)
            Assert.Single(textos)
            Assert.StartsWith("MSG Error moviendo ficheros: ", textos(0))
        End Using
        Assert.Equal({"p.xml=<p/>"}, EnServidor("0007/peticiones"))
    End Sub

End Class

''' <summary>
''' A small FTP server on 127.0.0.1 for the tests: one user, passive mode, files under a folder. It answers
''' the commands an FTP client sends to list, upload, download, delete and rename.
''' </summary>
Public Class ServidorFtpPrueba
    Implements IDisposable

    ''' <summary>
    ''' Port 0 lets the system pick a free port. Puerto reads it back from LocalEndpoint once the
    ''' listener has started.
    ''' </summary>
    Private ReadOnly escucha As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly raiz, usuario, clave As String

    Public Sub New(raiz As String, usuario As String, clave As String)
        Me.raiz = raiz
        Me.usuario = usuario
        Me.clave = clave
        escucha.Start()
        ' The accept loop runs on a background thread so it cannot keep the test process alive.
        Dim hilo As New Thread(AddressOf Aceptar) With {.IsBackground = True}
        hilo.Start()
    End Sub

    Public ReadOnly Property Puerto As Integer
        Get
            Return CType(escucha.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Aceptar()
        Try
            Do
                Dim cliente As TcpClient = escucha.AcceptTcpClient()
                ' Each connection gets its own thread. All session state lives in locals inside
                ' Atender, so clients do not share a current folder or a login.
                Dim hilo As New Thread(Sub() Atender(cliente)) With {.IsBackground = True}
                hilo.Start()
            Loop
        Catch ex As Exception
            ' The listener was stopped.
        End Try
    End Sub

    Private Sub Atender(cliente As TcpClient)
        Using cliente
            Dim red As NetworkStream = cliente.GetStream()
            ' The replies are UTF-8 without a byte-order mark, so the first reply starts directly
            ' with "220". AutoFlush sends each reply at once, and lines end in CRLF as FTP
            ' requires.
            Dim lector As New StreamReader(red, Encoding.UTF8)
            Dim escritor As New StreamWriter(red, New UTF8Encoding(False)) With {.AutoFlush = True, .NewLine = vbCrLf}
            ' Per-session state: the passive listener from the last PASV, the current remote
            ' folder, the USER name, the logged-in flag and the RNFR source.
            Dim dato As TcpListener = Nothing
            Dim actual As String = "/"
            Dim nombre As String = ""
            Dim dentro As Boolean = False
            Dim renombrar As String = Nothing
            escritor.WriteLine("220 Prueba")
            Try
                Do
                    Dim linea As String = lector.ReadLine()
                    If linea Is Nothing Then Exit Do
                    ' The command word is upper-cased and the argument is everything after the
                    ' first space. For example, "CWD /0007/peticiones" gives orden "CWD" and arg
                    ' "/0007/peticiones", while "PWD" gives an empty arg.
                    Dim orden As String = linea.Split(" "c)(0).ToUpperInvariant()
                    Dim arg As String = If(linea.Length > orden.Length, linea.Substring(orden.Length + 1), "")
                    ' Before a successful PASS, only USER, PASS and QUIT are answered. Everything
                    ' else gets 530.
                    If Not dentro AndAlso orden <> "USER" AndAlso orden <> "PASS" AndAlso orden <> "QUIT" Then
                        escritor.WriteLine("530 Not logged in.")
                        Continue Do
                    End If
                    ' Computed for every command. An empty argument resolves to the current
                    ' folder.
                    Dim ruta As String = Local(actual, arg)
                    Select Case orden
                        Case "USER" : nombre = arg : escritor.WriteLine("331 Password required.")
                        Case "PASS"
                            ' PASS checks the name from the most recent USER command. A failed
                            ' attempt sets dentro back to False.
                            dentro = (nombre = usuario AndAlso arg = clave)
                            escritor.WriteLine(If(dentro, "230 Logged in.", "530 Login incorrect."))
                        Case "SYST" : escritor.WriteLine("215 UNIX Type: L8")
                        Case "PWD" : escritor.WriteLine("257 """ & actual & """")
                        Case "CWD"
                            ' The target is checked on disk first. Only then does actual move to
                            ' the normalised remote path.
                            If Directory.Exists(ruta) Then actual = Remota(actual, arg) : escritor.WriteLine("250 OK.") Else escritor.WriteLine("550 No such folder.")
                        Case "TYPE", "OPTS", "MODE", "STRU" : escritor.WriteLine("200 OK.")
                        Case "PASV"
                            dato = New TcpListener(IPAddress.Loopback, 0)
                            dato.Start()
                            Dim p As Integer = CType(dato.LocalEndpoint, IPEndPoint).Port
                            ' The port is sent as two bytes, high then low. For example, 50000
                            ' becomes 195,80, since 195*256+80 = 50000.
                            escritor.WriteLine("227 Entering Passive Mode (127,0,0,1," & (p \ 256) & "," & (p Mod 256) & ").")
                        Case "LIST", "NLST"
                            ' An argument starting with "-", such as "-a", is taken as listing
                            ' options, and the current folder is listed instead.
                            If arg.StartsWith("-") Then ruta = Local(actual, "")
                            If Directory.Exists(ruta) Then
                                Dim texto As New StringBuilder
                                For Each d As String In Directory.GetDirectories(ruta)
                                    ' Folders come before files. LIST writes Unix-style lines with
                                    ' a fixed date, while NLST writes bare names.
                                    texto.Append(If(orden = "LIST", "drwxr-xr-x 1 ftp ftp 0 Jan 01 00:00 ", "") & Path.GetFileName(d) & vbCrLf)
                                Next
                                For Each f As String In Directory.GetFiles(ruta)
                                    texto.Append(If(orden = "LIST", "-rw-r--r-- 1 ftp ftp " & New FileInfo(f).Length & " Jan 01 00:00 ", "") & Path.GetFileName(f) & vbCrLf)
                                Next
                                Enviar(escritor, dato, Encoding.UTF8.GetBytes(texto.ToString()))
                            Else
                                escritor.WriteLine("550 No such folder.")
                            End If
                        Case "RETR"
                            ' RETR, like LIST and STOR, uses the listener from a previous PASV.
                            If File.Exists(ruta) Then Enviar(escritor, dato, File.ReadAllBytes(ruta)) Else escritor.WriteLine("550 No such file.")
                        Case "STOR"
                            ' The 150 reply goes out before accepting the data connection. CopyTo
                            ' then reads until the client closes it, and File.Create overwrites
                            ' any existing file.
                            escritor.WriteLine("150 Ready.")
                            Using conexion As TcpClient = dato.AcceptTcpClient(), destino As FileStream = File.Create(ruta)
                                conexion.GetStream().CopyTo(destino)
                            End Using
                            ' Stopping the data listener after each transfer means every transfer
                            ' needs a fresh PASV.
                            dato.Stop()
                            escritor.WriteLine("226 Done.")
                        Case "DELE"
                            If File.Exists(ruta) Then File.Delete(ruta) : escritor.WriteLine("250 Deleted.") Else escritor.WriteLine("550 No such file.")
                        ' CreateDirectory does not fail if the folder already exists, so MKD
                        ' always answers 257.
                        Case "MKD" : Directory.CreateDirectory(ruta) : escritor.WriteLine("257 Created.")
                        Case "RMD"
                            ' Directory.Delete here is not recursive. A non-empty folder throws,
                            ' and the connection ends.
                            If Directory.Exists(ruta) Then Directory.Delete(ruta) : escritor.WriteLine("250 Removed.") Else escritor.WriteLine("550 No such folder.")
                        Case "RNFR"
                            ' The source is remembered even when it does not exist. RNTO then uses
                            ' it whatever the 350/550 reply was.
                            renombrar = ruta
                            escritor.WriteLine(If(File.Exists(ruta) OrElse Directory.Exists(ruta), "350 Ready.", "550 No such file."))
                        Case "RNTO"
                            ' A folder is moved if one exists at the source, otherwise a file. If
                            ' File.Move throws, for example because the target folder is missing,
                            ' the catch below ends the session with no reply.
                            If Directory.Exists(renombrar) Then Directory.Move(renombrar, ruta) Else File.Move(renombrar, ruta)
                            escritor.WriteLine("250 Renamed.")
                        Case "QUIT"
                            escritor.WriteLine("221 Bye.")
                            Exit Do
                        Case Else : escritor.WriteLine("502 Not implemented.")
                    End Select
                Loop
            Catch ex As Exception
                ' The client went away or a file operation failed: the connection ends.
            End Try
        End Using
    End Sub

    Private Shared Sub Enviar(escritor As StreamWriter, dato As TcpListener, bytes As Byte())
        ' The data is written in one piece, and closing the data connection marks its end. Only
        ' then does the 226 reply go out on the control connection.
        escritor.WriteLine("150 Sending.")
        Using conexion As TcpClient = dato.AcceptTcpClient()
            conexion.GetStream().Write(bytes, 0, bytes.Length)
        End Using
        dato.Stop()
        escritor.WriteLine("226 Done.")
    End Sub

    ' A client path, absolute or from the current folder, made absolute with no "." or "..".
    Private Shared Function Remota(actual As String, arg As String) As String
        Dim partes As New List(Of String)
        For Each p As String In If(arg.StartsWith("/"), arg, actual & "/" & arg).Split("/"c)
            If p = ".." Then
                ' A ".." at the top is dropped, so the result never goes above "/", which maps to
                ' raiz.
                If partes.Count > 0 Then partes.RemoveAt(partes.Count - 1)
            ElseIf p <> "" AndAlso p <> "." Then
                partes.Add(p)
            End If
        Next
        Return "/" & String.Join("/", partes)
    End Function

    Private Function Local(actual As String, arg As String) As String
        ' The leading "/" is trimmed so Path.Combine keeps raiz instead of treating the path as
        ' rooted. "/" itself maps to raiz.
        Return Path.Combine(raiz, Remota(actual, arg).TrimStart("/"c))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes the blocked AcceptTcpClient throw, which ends Aceptar.
        ' Session threads are background threads and do not hold the process open.
        escucha.Stop()
    End Sub
End Class
