' Stand-in for the WinSCP .NET assembly (WinSCPnet, namespace WinSCP): only the members the program calls.
' No winscp.exe is needed: Protocol.Sftp goes through SSH.NET and Protocol.Ftp through the framework's FtpWebRequest.
' Paths follow WinSCP's rules: the file name of a source path may be a mask (* and ?), a target path that ends in a
' slash (or "\" locally) or in a mask, or that names an existing folder, receives the files under their own names,
' and any other target path is the new name. A folder is transferred or removed with its contents.
' Open throws SessionRemoteException ("Authentication failed." for a refused user or password); the transfer and
' removal calls report a file that fails in the result's IsSuccess. Port 0 means the protocol's default port.
' With SshHostKeyFingerprint set, the SFTP server's key must match it (MD5 "xx:xx:…" or SHA-256 base64 form);
' left empty, any key is accepted.
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports Renci.SshNet

Namespace WinSCP

    ''' <summary>
    ''' Only SFTP and FTP can be chosen in this stub, with WinSCP's numeric values kept; WinSCP's
    ''' enum also offers Scp, Webdav and S3.
    ''' </summary>
    Public Enum Protocol
        Sftp = 0
        Ftp = 2
    End Enum

    Public Class SessionOptions
        Public Property Protocol As Protocol
        Public Property HostName As String
        Public Property PortNumber As Integer
        Public Property UserName As String
        Public Property Password As String
        Public Property SshHostKeyFingerprint As String
    End Class

    ''' <summary>Passed as Nothing by the callers; it carries no setting here.</summary>
    Public Class TransferOptions
    End Class

    Public Class SessionRemoteException
        Inherits Exception

        Public Sub New(message As String, Optional inner As Exception = Nothing)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>One file transferred: FileName is its source path.</summary>
    Public Class TransferEventArgs
        Public Property FileName As String
    End Class

    Public Class TransferOperationResult
        Friend ReadOnly Failures As New List(Of Exception)
        Public ReadOnly Property Transfers As New List(Of TransferEventArgs)

        Public ReadOnly Property IsSuccess As Boolean
            Get
                Return Failures.Count = 0
            End Get
        End Property

        ''' <summary>Throws the first failure, as a SessionRemoteException.</summary>
        Public Sub Check()
            If IsSuccess Then Return
            If TypeOf Failures(0) Is SessionRemoteException Then Throw Failures(0)
            Throw New SessionRemoteException(Failures(0).Message, Failures(0))
        End Sub
    End Class

    Public Class RemovalOperationResult
        Inherits TransferOperationResult
    End Class

    Public Class Session
        Implements IDisposable

        Private remoto As Remoto

        ''' <summary>
        ''' This stub stores the value but never reads it, since it needs no winscp.exe; in WinSCP
        ''' it turns off the check that winscp.exe and the assembly have matching versions.
        ''' </summary>
        Public Property DisableVersionCheck As Boolean
        Public Property Timeout As TimeSpan = TimeSpan.FromMinutes(1)

        Public Sub Open(sessionOptions As SessionOptions)
            If remoto IsNot Nothing Then Throw New InvalidOperationException("Session is already opened")
            Try
                If sessionOptions.Protocol = Protocol.Ftp Then
                    remoto = New RemotoFtp(sessionOptions, Timeout)
                Else
                    remoto = New RemotoSftp(sessionOptions, Timeout)
                End If
            Catch ex As Renci.SshNet.Common.SshAuthenticationException
                Throw New SessionRemoteException("Authentication failed.", ex)
            Catch ex As WebException When TypeOf ex.Response Is FtpWebResponse AndAlso CType(ex.Response, FtpWebResponse).StatusCode = FtpStatusCode.NotLoggedIn
                Throw New SessionRemoteException("Authentication failed.", ex)
            Catch ex As SessionRemoteException
                Throw
            Catch ex As Exception
                Throw New SessionRemoteException("Connection failed. " & ex.Message, ex)
            End Try
        End Sub

        ''' <summary>
        ''' This stub ignores options, and the same holds in GetFiles, so files arrive with the time
        ''' of the transfer. With no options, WinSCP applies its defaults, which preserve the source
        ''' file's timestamp.
        ''' </summary>
        Public Function PutFiles(localPath As String, remotePath As String, Optional remove As Boolean = False, Optional options As TransferOptions = Nothing) As TransferOperationResult
            Abierta()
            Dim resultado As New TransferOperationResult
            localPath = Local(localPath)
            Dim carpeta As String = Path.GetDirectoryName(localPath)
            Dim nombre As String = Path.GetFileName(localPath)
            Dim origenes As String()
            If EsMascara(nombre) Then
                origenes = If(Directory.Exists(carpeta), Directory.GetFileSystemEntries(carpeta).Where(Function(f) Coincide(nombre, Path.GetFileName(f))).ToArray(), New String() {})
            ElseIf nombre = "" AndAlso Directory.Exists(carpeta) Then
                origenes = New String() {carpeta}
            ElseIf File.Exists(localPath) OrElse Directory.Exists(localPath) Then
                origenes = New String() {localPath}
            Else
                resultado.Failures.Add(New SessionRemoteException("File or folder '" & localPath & "' does not exist."))
                Return resultado
            End If
            For Each origen As String In origenes
                Dim esCarpeta As Boolean = Directory.Exists(origen)
                Dim destino As String = DestinoRemoto(remotePath, Path.GetFileName(origen), esCarpeta, EsMascara(nombre))
                Try
                    Subir(origen, destino, esCarpeta)
                    resultado.Transfers.Add(New TransferEventArgs With {.FileName = origen})
                    If remove Then
                        If esCarpeta Then Directory.Delete(origen, True) Else File.Delete(origen)
                    End If
                Catch ex As Exception
                    resultado.Failures.Add(ex)
                End Try
            Next
            Return resultado
        End Function

        Public Function GetFiles(remotePath As String, localPath As String, Optional remove As Boolean = False, Optional options As TransferOptions = Nothing) As TransferOperationResult
            Abierta()
            Dim resultado As New TransferOperationResult
            localPath = Local(localPath)
            Dim origenes As List(Of Entrada)
            Try
                origenes = Buscar(remotePath)
            Catch ex As Exception
                resultado.Failures.Add(ex)
                Return resultado
            End Try
            Dim variosDestinos As Boolean = EsMascara(Nombre(remotePath))
            For Each origen As Entrada In origenes
                Dim destino As String = localPath
                If localPath.EndsWith(Path.DirectorySeparatorChar.ToString()) OrElse variosDestinos OrElse (Not origen.EsCarpeta AndAlso Directory.Exists(localPath)) Then
                    destino = Path.Combine(localPath, origen.Nombre)
                End If
                Try
                    Bajar(origen.Ruta, destino, origen.EsCarpeta)
                    resultado.Transfers.Add(New TransferEventArgs With {.FileName = origen.Ruta})
                    If remove Then remoto.Borrar(origen.Ruta, origen.EsCarpeta)
                Catch ex As Exception
                    resultado.Failures.Add(ex)
                End Try
            Next
            Return resultado
        End Function

        Public Sub MoveFile(sourcePath As String, targetPath As String)
            Abierta()
            Dim origenes As List(Of Entrada) = Buscar(sourcePath)
            Dim enCarpeta As Boolean = targetPath.EndsWith("/") OrElse (origenes.Count > 0 AndAlso If(remoto.EsCarpeta(targetPath), False))
            For Each origen As Entrada In origenes
                remoto.Renombrar(origen.Ruta, If(enCarpeta, Unir(targetPath, origen.Nombre), targetPath))
            Next
        End Sub

        Public Function RemoveFiles(path As String) As RemovalOperationResult
            Abierta()
            Dim resultado As New RemovalOperationResult
            Try
                For Each origen As Entrada In Buscar(path)
                    Try
                        BorrarRemoto(origen.Ruta, origen.EsCarpeta)
                    Catch ex As Exception
                        resultado.Failures.Add(ex)
                    End Try
                Next
            Catch ex As Exception
                resultado.Failures.Add(ex)
            End Try
            Return resultado
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If remoto IsNot Nothing Then remoto.Cerrar()
            remoto = Nothing
        End Sub

        Private Sub Abierta()
            If remoto Is Nothing Then Throw New InvalidOperationException("Session is not opened")
        End Sub

        ' The remote entries a path names: the matches of a mask in its folder, or the one file or folder.
        Private Function Buscar(ruta As String) As List(Of Entrada)
            Dim nombreRuta As String = Nombre(ruta)
            If EsMascara(nombreRuta) Then
                Dim carpeta As String = Padre(ruta)
                Return remoto.Entradas(carpeta).Where(Function(e) Coincide(nombreRuta, e.Nombre)).Select(Function(e) New Entrada With {.Nombre = e.Nombre, .EsCarpeta = e.EsCarpeta, .Ruta = Unir(carpeta, e.Nombre)}).ToList()
            End If
            Dim esCarpeta As Boolean? = remoto.EsCarpeta(ruta)
            If esCarpeta Is Nothing Then Throw New SessionRemoteException("File or folder '" & ruta & "' does not exist.")
            Return New List(Of Entrada) From {New Entrada With {.Nombre = nombreRuta, .EsCarpeta = esCarpeta.Value, .Ruta = ruta}}
        End Function

        Private Function DestinoRemoto(ruta As String, nombreOrigen As String, esCarpeta As Boolean, varios As Boolean) As String
            If ruta.EndsWith("/") Then Return ruta & nombreOrigen
            If EsMascara(Nombre(ruta)) Then Return Unir(Padre(ruta), nombreOrigen)
            If Not esCarpeta AndAlso (varios OrElse If(remoto.EsCarpeta(ruta), False)) Then Return Unir(ruta, nombreOrigen)
            Return ruta
        End Function

        Private Sub Subir(origen As String, destino As String, esCarpeta As Boolean)
            If Not esCarpeta Then
                remoto.Subir(origen, destino)
                Return
            End If
            If remoto.EsCarpeta(destino) Is Nothing Then remoto.CrearCarpeta(destino)
            For Each hijo As String In Directory.GetFileSystemEntries(origen)
                Subir(hijo, Unir(destino, Path.GetFileName(hijo)), Directory.Exists(hijo))
            Next
        End Sub

        Private Sub Bajar(origen As String, destino As String, esCarpeta As Boolean)
            If Not esCarpeta Then
                remoto.Bajar(origen, destino)
                Return
            End If
            Directory.CreateDirectory(destino)
            For Each hijo As Entrada In remoto.Entradas(origen)
                Bajar(Unir(origen, hijo.Nombre), Path.Combine(destino, hijo.Nombre), hijo.EsCarpeta)
            Next
        End Sub

        Private Sub BorrarRemoto(ruta As String, esCarpeta As Boolean)
            If esCarpeta Then
                For Each hijo As Entrada In remoto.Entradas(ruta)
                    BorrarRemoto(Unir(ruta, hijo.Nombre), hijo.EsCarpeta)
                Next
            End If
            remoto.Borrar(ruta, esCarpeta)
        End Sub

        ' The callers build local paths with "\"; they are taken as separators where the system uses "/".
        Private Shared Function Local(ruta As String) As String
            If Path.DirectorySeparatorChar = "/"c Then ruta = ruta.Replace("\"c, "/"c)
            Return ruta
        End Function

        Friend Shared Function Unir(carpeta As String, nombre As String) As String
            If carpeta = "" Then Return nombre
            Return carpeta.TrimEnd("/"c) & "/" & nombre
        End Function

        Friend Shared Function Padre(ruta As String) As String
            Dim i As Integer = ruta.TrimEnd("/"c).LastIndexOf("/"c)
            If i < 0 Then Return ""
            If i = 0 Then Return "/"
            Return ruta.Substring(0, i)
        End Function

        Private Shared Function Nombre(ruta As String) As String
            Dim r As String = ruta.TrimEnd("/"c)
            Return r.Substring(r.LastIndexOf("/"c) + 1)
        End Function

        Private Shared Function EsMascara(nombre As String) As Boolean
            Return nombre.IndexOfAny(New Char() {"*"c, "?"c}) >= 0
        End Function

        Private Shared Function Coincide(mascara As String, nombre As String) As Boolean
            If mascara = "*.*" Then Return True
            Dim patron As String = "^" & Regex.Escape(mascara).Replace("\*", ".*").Replace("\?", ".") & "$"
            Return Regex.IsMatch(nombre, patron, RegexOptions.IgnoreCase)
        End Function
    End Class

    Friend Class Entrada
        Public Nombre As String
        Public EsCarpeta As Boolean
        Public Ruta As String
    End Class

    ''' <summary>The file operations one protocol offers; remote paths use "/".</summary>
    Friend MustInherit Class Remoto
        Public MustOverride Function Entradas(carpeta As String) As List(Of Entrada)
        ''' <summary>True for a folder, False for a file, Nothing when the path does not exist.</summary>
        Public MustOverride Function EsCarpeta(ruta As String) As Boolean?
        Public MustOverride Sub Subir(local As String, ruta As String)
        Public MustOverride Sub Bajar(ruta As String, local As String)
        Public MustOverride Sub Borrar(ruta As String, esCarpeta As Boolean)
        Public MustOverride Sub Renombrar(origen As String, destino As String)
        Public MustOverride Sub CrearCarpeta(ruta As String)
        Public MustOverride Sub Cerrar()
    End Class

    Friend Class RemotoSftp
        Inherits Remoto
        Private ReadOnly cliente As SftpClient

        Public Sub New(o As SessionOptions, espera As TimeSpan)
            Dim info As New ConnectionInfo(o.HostName, If(o.PortNumber = 0, 22, o.PortNumber), o.UserName, New PasswordAuthenticationMethod(o.UserName, If(o.Password, "")))
            info.Timeout = espera
            cliente = New SftpClient(info)
            cliente.OperationTimeout = espera
            Dim huella As String = o.SshHostKeyFingerprint
            ' With no fingerprint, this stub trusts whatever key the server offers. WinSCP instead
            ' refuses to open an SFTP session without SshHostKeyFingerprint, unless
            ' GiveUpSecurityAndAcceptAnySshHostKey is set.
            AddHandler cliente.HostKeyReceived, Sub(s, e) e.CanTrust = String.IsNullOrEmpty(huella) OrElse HuellaCoincide(huella, e.FingerPrint, e.HostKey)
            Try
                cliente.Connect()
            Catch ex As Renci.SshNet.Common.SshConnectionException When Not String.IsNullOrEmpty(huella) AndAlso ex.Message.Contains("Key exchange negotiation failed")
                Throw New SessionRemoteException("Host key does not match configured key fingerprint """ & huella & """.", ex)
            End Try
        End Sub

        ' WinSCP's forms: "ssh-ed25519 255 xx:xx:…" (MD5) or "ssh-ed25519 255 base64" (SHA-256); several may be given with ";".
        Private Shared Function HuellaCoincide(huellas As String, md5 As Byte(), clave As Byte()) As Boolean
            Dim md5Texto As String = BitConverter.ToString(md5).Replace("-", ":")
            Dim sha256Texto As String
            Using sha As SHA256 = SHA256.Create()
                sha256Texto = Convert.ToBase64String(sha.ComputeHash(clave)).TrimEnd("="c)
            End Using
            For Each huella As String In huellas.Split(";"c)
                Dim valor As String = huella.Trim().Split(" "c).Last()
                If valor.Equals(md5Texto, StringComparison.OrdinalIgnoreCase) OrElse valor.TrimEnd("="c) = sha256Texto Then Return True
            Next
            Return False
        End Function

        Private Shared Function Ruta(r As String) As String
            Return If(r = "", ".", r)
        End Function

        Public Overrides Function Entradas(carpeta As String) As List(Of Entrada)
            Return cliente.ListDirectory(Ruta(carpeta)).Where(Function(f) f.Name <> "." AndAlso f.Name <> "..").Select(Function(f) New Entrada With {.Nombre = f.Name, .EsCarpeta = f.IsDirectory}).ToList()
        End Function

        Public Overrides Function EsCarpeta(r As String) As Boolean?
            If Not cliente.Exists(Ruta(r)) Then Return Nothing
            Return cliente.GetAttributes(Ruta(r)).IsDirectory
        End Function

        Public Overrides Sub Subir(local As String, r As String)
            Using f As FileStream = File.OpenRead(local)
                cliente.UploadFile(f, r, True)
            End Using
        End Sub

        Public Overrides Sub Bajar(r As String, local As String)
            Using f As FileStream = File.Create(local)
                cliente.DownloadFile(r, f)
            End Using
        End Sub

        Public Overrides Sub Borrar(r As String, esCarpeta As Boolean)
            If esCarpeta Then cliente.DeleteDirectory(r) Else cliente.DeleteFile(r)
        End Sub

        Public Overrides Sub Renombrar(origen As String, destino As String)
            cliente.RenameFile(origen, destino)
        End Sub

        Public Overrides Sub CrearCarpeta(r As String)
            cliente.CreateDirectory(r)
        End Sub

        Public Overrides Sub Cerrar()
            cliente.Dispose()
        End Sub
    End Class

    ''' <summary>Each call is one FtpWebRequest (passive, binary); paths are taken from the login folder.</summary>
    Friend Class RemotoFtp
        Inherits Remoto
        Private ReadOnly o As SessionOptions
        Private ReadOnly espera As TimeSpan

        Public Sub New(o As SessionOptions, espera As TimeSpan)
            Me.o = o
            Me.espera = espera
            ' Logs in once, so that a wrong user or password fails in Open.
            Entradas("")
        End Sub

        Private Function Peticion(ruta As String, metodo As String) As FtpWebRequest
            ' FtpWebRequest reads the URI path from the login folder, so "/in/a.xml" names
            ' in/a.xml under that folder. WinSCP reads a path that starts with "/" from the
            ' server's root.
            Dim uri As New UriBuilder("ftp", o.HostName, If(o.PortNumber = 0, 21, o.PortNumber), "/" & ruta.TrimStart("/"c))
            Dim p As FtpWebRequest = CType(WebRequest.Create(uri.Uri), FtpWebRequest)
            p.Method = metodo
            p.Credentials = New NetworkCredential(o.UserName, If(o.Password, ""))
            p.UseBinary = True
            p.UsePassive = True
            p.KeepAlive = False
            p.Timeout = CInt(Math.Min(espera.TotalMilliseconds, Integer.MaxValue))
            Return p
        End Function

        Private Sub Ejecutar(ruta As String, metodo As String, Optional renombrar As String = Nothing)
            Dim p As FtpWebRequest = Peticion(ruta, metodo)
            If renombrar IsNot Nothing Then p.RenameTo = renombrar
            p.GetResponse().Close()
        End Sub

        Public Overrides Function Entradas(carpeta As String) As List(Of Entrada)
            Dim lista As New List(Of Entrada)
            Dim unix As New Regex("^([-dl])\S*\s+\S+\s+\S+\s+\S+\s+\S+\s+\S+\s+\S+\s+\S+\s+(.+)$")
            Dim dos As New Regex("^\S+\s+\S+\s+(<DIR>|\d+)\s+(.+)$", RegexOptions.IgnoreCase)
            Dim ruta As String = If(carpeta = "" OrElse carpeta.EndsWith("/"), carpeta, carpeta & "/")
            Using r As WebResponse = Peticion(ruta, WebRequestMethods.Ftp.ListDirectoryDetails).GetResponse()
                Using lector As New StreamReader(r.GetResponseStream())
                    Dim linea As String = lector.ReadLine()
                    While linea IsNot Nothing
                        Dim m As Match = unix.Match(linea)
                        Dim e As Entrada = Nothing
                        If m.Success Then
                            e = New Entrada With {.EsCarpeta = m.Groups(1).Value = "d", .Nombre = m.Groups(2).Value}
                            If m.Groups(1).Value = "l" AndAlso e.Nombre.Contains(" -> ") Then e.Nombre = e.Nombre.Substring(0, e.Nombre.IndexOf(" -> "))
                        Else
                            m = dos.Match(linea)
                            If m.Success Then e = New Entrada With {.EsCarpeta = m.Groups(1).Value.ToUpper() = "<DIR>", .Nombre = m.Groups(2).Value}
                        End If
                        If e IsNot Nothing AndAlso e.Nombre <> "." AndAlso e.Nombre <> ".." Then lista.Add(e)
                        linea = lector.ReadLine()
                    End While
                End Using
            End Using
            Return lista
        End Function

        Public Overrides Function EsCarpeta(ruta As String) As Boolean?
            Dim limpia As String = ruta.TrimEnd("/"c)
            If limpia = "" OrElse limpia = "." Then Return True
            Dim padre As String = Session.Padre(limpia)
            Dim nombre As String = limpia.Substring(limpia.LastIndexOf("/"c) + 1)
            Dim lista As List(Of Entrada)
            Try
                lista = Entradas(padre)
            Catch ex As WebException
                Return Nothing
            End Try
            Dim e As Entrada = lista.FirstOrDefault(Function(x) x.Nombre = nombre)
            If e Is Nothing Then Return Nothing
            Return e.EsCarpeta
        End Function

        Public Overrides Sub Subir(local As String, ruta As String)
            Dim p As FtpWebRequest = Peticion(ruta, WebRequestMethods.Ftp.UploadFile)
            Using origen As FileStream = File.OpenRead(local)
                p.ContentLength = origen.Length
                Using destino As Stream = p.GetRequestStream()
                    origen.CopyTo(destino)
                End Using
            End Using
            p.GetResponse().Close()
        End Sub

        Public Overrides Sub Bajar(ruta As String, local As String)
            Using r As WebResponse = Peticion(ruta, WebRequestMethods.Ftp.DownloadFile).GetResponse()
                Using origen As Stream = r.GetResponseStream(), destino As FileStream = File.Create(local)
                    origen.CopyTo(destino)
                End Using
            End Using
        End Sub

        Public Overrides Sub Borrar(ruta As String, esCarpeta As Boolean)
            Ejecutar(ruta, If(esCarpeta, WebRequestMethods.Ftp.RemoveDirectory, WebRequestMethods.Ftp.DeleteFile))
        End Sub

        ' The new name is given from the login folder, like every other path here.
        Public Overrides Sub Renombrar(origen As String, destino As String)
            Ejecutar(origen, WebRequestMethods.Ftp.Rename, "/" & destino.TrimStart("/"c))
        End Sub

        Public Overrides Sub CrearCarpeta(ruta As String)
            Ejecutar(ruta, WebRequestMethods.Ftp.MakeDirectory)
        End Sub

        ''' <summary>
        ''' The body is empty because each FtpWebRequest has KeepAlive off, so no connection
        ''' outlives its call. WinSCP instead holds one FTP connection open for the whole session
        ''' and closes it on Dispose.
        ''' </summary>
        Public Overrides Sub Cerrar()
        End Sub
    End Class

End Namespace
