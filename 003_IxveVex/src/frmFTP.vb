' Runs one FTP job per form load on a background worker, chosen by Datos.TipoOperacion: download
' request XML files for each row of the comercializadoras table, upload a local path, upload each
' local file under a random GUID name, or remove remote files. Each job method builds WinSCP
' session options from Datos, opens the shared sesionSFTP field, and passes control to a helper
' that does the transfer. It then disposes the session in a Finally block. Helpers assume the
' session is already open and report failures through message boxes and Boolean results rather
' than exceptions. When the worker finishes, the form closes itself.
Imports System.IO
Imports WinSCP

Public Class frmFTP

    ''' <summary>
    ''' Shared by every job and its helpers. The job method sets and opens it, and its Finally block
    ''' disposes it, so helpers must run only between those two points.
    ''' </summary>
    Private sesionSFTP As Session
    Friend WithEvents bg As System.ComponentModel.BackgroundWorker

    Private Sub frmDescargaFTP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Created here rather than at declaration. Because the field is WithEvents, assigning
            ' it attaches the DoWork and RunWorkerCompleted handlers before RunWorkerAsync, so the
            ' job starts as soon as the form loads.
            Me.bg = New System.ComponentModel.BackgroundWorker

            Me.bg.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show("Error : " + ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub SubirFicheros()
        Try

            ' Setup session options
            Dim sessionOptions = New SessionOptions
            With sessionOptions
                .Protocol = Protocol.Ftp
                ' UrlFTP may carry a port after a colon: "host:2121" gives host "host" and port
                ' 2121, while "host" alone leaves port 0, which WinSCP treats as the protocol's
                ' default port. A non-numeric port makes CInt throw, which lands in the Catch
                ' below.
                Dim Url As String = Datos.UrlFTP.Split(":")(0)
                Dim Puerto As Integer = 0
                If Datos.UrlFTP.Split(":").Length > 1 Then
                    Puerto = CInt(Datos.UrlFTP.Split(":")(1))
                End If
                .PortNumber = Puerto
                .HostName = Url
                .UserName = Datos.UsuarioFTP
                .Password = Datos.PasswordFTP
            End With

            sesionSFTP = New Session
            sesionSFTP.DisableVersionCheck = True
            ' Connect
            sesionSFTP.Open(sessionOptions)

            ' RutaLocal is handed to PutFiles as it stands, so it may name a single file, a folder
            ' or a mask.
            enviarFichero(Datos.UrlFTP, Datos.RutaRemota, Datos.RutaLocal, Datos.UsuarioFTP, Datos.PasswordFTP, 0)

        Catch ex As Exception
            MessageBox.Show("Error descargando ficheros: " + ex.Message, "Welnerio")
        Finally
            ' Runs on success and on failure, so the connection is closed once the job ends.
            If sesionSFTP IsNot Nothing Then sesionSFTP.Dispose()
        End Try
    End Sub

    Private Sub SubirFicherosCodif()
        Try

            ' Setup session options
            Dim sessionOptions = New SessionOptions
            With sessionOptions
                .Protocol = Protocol.Ftp
                ' Same host and port parsing as in SubirFicheros.
                Dim Url As String = Datos.UrlFTP.Split(":")(0)
                Dim Puerto As Integer = 0
                If Datos.UrlFTP.Split(":").Length > 1 Then
                    Puerto = CInt(Datos.UrlFTP.Split(":")(1))
                End If
                .PortNumber = Puerto
                .HostName = Url
                .UserName = Datos.UsuarioFTP
                .Password = Datos.PasswordFTP
            End With

            sesionSFTP = New Session
            sesionSFTP.DisableVersionCheck = True
            ' Connect
            sesionSFTP.Open(sessionOptions)

            ' Each file in the local folder is uploaded on its own under a fresh name,
            ' RutaRemota/<new GUID>.pdf, whatever its original name or extension, so uploads never
            ' overwrite each other remotely.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles(Datos.RutaLocal)
                Dim filename As Guid = Guid.NewGuid
                enviarFichero(Datos.UrlFTP, Datos.RutaRemota & "/" & filename.ToString + ".pdf", foundFile, Datos.UsuarioFTP, Datos.PasswordFTP, 0)
            Next

        Catch ex As Exception
            MessageBox.Show("Error descargando ficheros: " + ex.Message, "Welnerio")
        Finally
            If sesionSFTP IsNot Nothing Then sesionSFTP.Dispose()
        End Try
    End Sub

    Private Sub DescargarFicheros()
        Try

            ' Setup session options
            Dim sessionOptions = New SessionOptions
            With sessionOptions
                .Protocol = Protocol.Ftp
                Dim Url As String = Datos.UrlFTP.Split(":")(0)
                Dim Puerto As Integer = 0
                If Datos.UrlFTP.Split(":").Length > 1 Then
                    Puerto = CInt(Datos.UrlFTP.Split(":")(1))
                End If
                .PortNumber = Puerto
                .HostName = Url
                .UserName = Datos.UsuarioFTP
                .Password = Datos.PasswordFTP
            End With

            sesionSFTP = New Session
            sesionSFTP.DisableVersionCheck = True
            ' Connect
            sesionSFTP.Open(sessionOptions)


            'FICHEROS PETICIONES
            Dim cm As New SqlClient.SqlCommand("Select codigo from comercializadoras where empresa=@Empresa order by codigo", Datos.db)
            cm.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim
            ' A timeout of 0 lets the query run without a time limit.
            cm.CommandTimeout = 0
            Dim da As New SqlClient.SqlDataAdapter(cm)
            Dim dt As New DataTable

            da.Fill(dt)

            Dim RutaRecibidos As String

            For i As Integer = 0 To dt.Rows.Count - 1
                'Recibidos
                RutaRecibidos = Datos.RutaRemota & "/" & Format(dt.Rows(i)("Codigo"), "0000") & "/peticiones"
                If Not Directory.Exists(RutaRecibidos) Then
                    ' recibirFichero catches its own errors, so a failure for one code shows a
                    ' message and the loop goes on to the next code.
                    recibirFichero(Datos.UrlFTP, RutaRecibidos, Datos.RutaLocal, Datos.UsuarioFTP, Datos.PasswordFTP, 0, Datos.RutaCopias)
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Error descargando ficheros: " + ex.Message, "Welnerio")
        Finally
            If sesionSFTP IsNot Nothing Then sesionSFTP.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Downloads one remote folder's XML files and archives them on the server. It returns the
    ''' batch's IsSuccess, and failed moves do not change that result.
    ''' </summary>
    Private Function recibirFichero(host As String, rutaRemota As String, rutaLocal As String, usuario As String, pass As String, puerto As String, RutaCopias As String) As Boolean

        Dim resultado As Boolean = False

        Try
            ' The mask fetches only .xml files. The trailing backslash makes WinSCP treat the
            ' local path as a target folder and keep the remote file names.
            Dim remoto As String = rutaRemota & "/*.xml"
            Dim local As String = rutaLocal & "\"
            Dim transferResult As TransferOperationResult = sesionSFTP.GetFiles(remoto, local)

            'Si el resultado es satisfactorio, movemos el fichero remoto a la carpeta tratados
            resultado = transferResult.IsSuccess

            ' Files are moved into tratados only after the whole batch succeeds, so a partly
            ' failed download leaves every remote file in place.
            If resultado Then
                For Each transfer As TransferEventArgs In transferResult.Transfers
                    ' transfer.FileName is the remote source path, from which MoverFichero builds
                    ' the destination folder.
                    MoverFichero(host, transfer.FileName, rutaLocal, usuario, pass, puerto, RutaCopias)
                Next
            Else
                MessageBox.Show("Error descargando ficheros.")
            End If
        Catch ex As Exception
            resultado = False
            MessageBox.Show("Error descargando ficheros: " + ex.Message, "Welnerio")
        End Try

        Return resultado
    End Function

    Private Function MoverFichero(host As String, rutaRemota As String, rutaLocal As String, usuario As String, pass As String, puerto As String, RutaCopias As String) As Boolean

        Dim resultado As Boolean = False

        Try

            ' Keeps the directory part up to and including the last slash and appends tratados/:
            ' /r/0007/peticiones/a.xml gives /r/0007/peticiones/tratados/, and the trailing slash
            ' makes MoveFile keep the file name. A path with no slash gives just tratados/.
            Dim destino As String = rutaRemota.Substring(0, rutaRemota.LastIndexOf("/"c) + 1) & "tratados/"

            sesionSFTP.MoveFile(rutaRemota, destino)
            resultado = True

        Catch ex As Exception
            resultado = False
            MessageBox.Show("Error moviendo ficheros: " + ex.Message, "Welnerio")
        End Try

        Return resultado
    End Function

    Private Function enviarFichero(host As String, rutaRemota As String, rutaLocal As String, usuario As String, pass As String, puerto As String) As Boolean

        Dim resultado As Boolean = False

        Try

            ' Upload files
            Dim uploadResult As TransferOperationResult =
            sesionSFTP.PutFiles(rutaLocal, rutaRemota, False, Nothing)

            ' PutFiles was called with remove False, so the local source stays, and with Nothing
            ' for default transfer options. Failures of individual files show up here as IsSuccess
            ' False rather than as exceptions.
            resultado = uploadResult.IsSuccess
            If Not resultado Then
                MessageBox.Show("Error subiendo Ficheros.")
            End If

        Catch ex As Exception
            resultado = False
            MessageBox.Show("Error subiendo Ficheros: " + ex.Message, "Welnerio")
        End Try

        Return resultado
    End Function

    Private Sub bg_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bg.DoWork
        Try
            ' Values 0 and 3 are compared as plain numbers, while the other two cases use
            ' TiposOperacion members. Any other value runs no job, and the form simply closes.
            If Datos.TipoOperacion = 0 Then
                DescargarFicheros()
            ElseIf Datos.TipoOperacion = TiposOperacion.Subir Then
                SubirFicheros()
            ElseIf Datos.TipoOperacion = TiposOperacion.Borrar Then
                SesionEliminar()
            ElseIf Datos.TipoOperacion = 3 Then
                SubirFicherosCodif()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try
    End Sub

    Private Sub bg_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg.RunWorkerCompleted
        Application.DoEvents()
        ' The worker was started from Load on the UI thread, so this event is raised back on that
        ' thread and closing the form here is allowed. The form therefore lasts for exactly one
        ' job.
        Me.Close()
    End Sub

    Private Sub SesionEliminar()
        Try

            ' Setup session options
            Dim sessionOptions = New SessionOptions
            With sessionOptions
                .Protocol = Protocol.Ftp
                Dim Url As String = Datos.UrlFTP.Split(":")(0)
                Dim Puerto As Integer = 0
                If Datos.UrlFTP.Split(":").Length > 1 Then
                    Puerto = CInt(Datos.UrlFTP.Split(":")(1))
                End If
                .PortNumber = Puerto
                .HostName = Url
                .UserName = Datos.UsuarioFTP
                .Password = Datos.PasswordFTP
            End With

            sesionSFTP = New Session
            sesionSFTP.DisableVersionCheck = True
            ' Connect
            sesionSFTP.Open(sessionOptions)

            ' RutaRemota goes straight to RemoveFiles, so it may name one file or a mask.
            EliminarFichero(Datos.UrlFTP, Datos.RutaRemota, Datos.RutaLocal, Datos.UsuarioFTP, Datos.PasswordFTP, 0)

        Catch ex As Exception
            MessageBox.Show("Error descargando ficheros: " + ex.Message, "Welnerio")
        Finally
            If sesionSFTP IsNot Nothing Then sesionSFTP.Dispose()
        End Try
    End Sub

    Private Function EliminarFichero(host As String, rutaRemota As String, rutaLocal As String, usuario As String, pass As String, puerto As String) As Boolean

        Dim resultado As Boolean = False

        Try
            ' Per-file removal failures show up only in IsSuccess and produce no message, unlike
            ' the transfer helpers, which show one.
            Dim removeResult As RemovalOperationResult = sesionSFTP.RemoveFiles(rutaRemota)
            resultado = removeResult.IsSuccess

        Catch ex As Exception
            resultado = False
            MessageBox.Show("Error borrando ficheros: " + ex.Message, "Welnerio")
        End Try

        Return resultado
    End Function

End Class
