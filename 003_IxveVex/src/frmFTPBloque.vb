' Moves files between local paths and an FTP or SFTP server through one shared WinSCP session, on
' a small form that closes itself when the work ends. On load a BackgroundWorker runs
' SubirFicheros. It reads transfer rows from a SQL table named in Datos, opens an FTP session with
' the first row's credentials, and uploads each row when the operation is Subir. It then may call
' the company's update script over HTTPS and drops the table. DescargarFicheros and SesionEliminar
' take host and credentials from Datos and open the session themselves, then download or delete
' one remote path; every helper relies on sesionSFTP being opened first.
Imports System.Data.SqlClient
Public Class frmFTPBloque

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Every routine assigns a new session here before calling a helper, and the helpers only read
    ''' it.
    ''' </summary>
    Private sesionSFTP As WinSCP.Session


    Friend WithEvents bg As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' The label only reflects TipoOperacion; the worker always runs SubirFicheros, and its
    ''' completion closes the form.
    ''' </summary>
    Private Sub frmDescargaFTP_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            If Datos.TipoOperacion <> TiposOperacion.Borrar Then lblDescargando.Text = "Subiendo ficheros..." Else lblDescargando.Text = "Borrando ficheros..."
            bg = New System.ComponentModel.BackgroundWorker
            bg.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show("Error : " & ex.Message, "Welnerio")
        End Try


    End Sub
    Private Sub SubirFicheros()

        Try
            Dim Sentencia As String
            ' The table name is spliced into the SQL text, since a name cannot be a parameter; the
            ' same name is dropped at the end.
            Sentencia = "Select * from " & Datos.TablaXML
            Dim cmd As SqlClient.SqlCommand
            cmd = New SqlClient.SqlCommand(Sentencia, Datos.db)
            Dim adapter As SqlDataAdapter

            adapter = New SqlDataAdapter(cmd)
            Dim tabla As New DataTable
            adapter.Fill(tabla)

            If tabla.Rows.Count > 0 Then
                Dim sessionOptions As New WinSCP.SessionOptions
                With sessionOptions
                    .Protocol = WinSCP.Protocol.Ftp
                    ' UrlFTP is split on the colon: "srv:2121" gives host "srv" and port 2121,
                    ' while "srv" leaves port 0, which WinSCP treats as the protocol's default. A
                    ' non-numeric port fails the implicit Integer conversion and lands in the
                    ' Catch.
                    Dim host As String = tabla.Rows(0)("UrlFTP").Split(":"c)(0)
                    Dim puerto As Integer = 0
                    If tabla.Rows(0)("UrlFTP").Split(":"c).Length > 1 Then puerto = tabla.Rows(0)("UrlFTP").Split(":"c)(1)
                    .PortNumber = puerto
                    .HostName = host
                    .UserName = tabla.Rows(0)("UsuarioFTP")
                    .Password = tabla.Rows(0)("PasswordFTP")
                End With

                ' Only row 0's server and credentials open the session, and every row is later
                ' sent over it.
                sesionSFTP = New WinSCP.Session
                sesionSFTP.DisableVersionCheck = True
                sesionSFTP.Open(sessionOptions)


                Dim cmdEmpresa As SqlClient.SqlCommand
                cmdEmpresa = New SqlClient.SqlCommand("Select urlFtp from empresa where codigoempresa=@Empresa", Datos.db)

                ' The trimmed code string is converted to Int when the command runs;
                ' CommandTimeout 0 below means no time limit.
                cmdEmpresa.Parameters.Add("@Empresa", SqlDbType.Int).Value = Datos.CodigoEmpresa.Trim

                cmdEmpresa.CommandTimeout = 0
                Dim adapter2 As SqlDataAdapter
                Dim dyt As DataTable
                adapter2 = New SqlDataAdapter(cmdEmpresa)
                dyt = New DataTable
                adapter2.Fill(dyt)
                Dim Url As String
                ' A missing company row or a null urlFtp leaves Url empty, which skips the HTTP
                ' call.
                If dyt.Rows.Count <> 0 Then
                    If dyt.Rows(0)("UrlFtp") IsNot DBNull.Value Then

                        Url = dyt.Rows(0)("UrlFtp")
                        Url = Url + "/actualizardatos/actualizar.php"

                    Else
                        Url = ""
                    End If
                Else
                    ' With an empty Url the update script is not called.
                    Url = ""
                End If
                If Datos.TipoOperacion = TiposOperacion.Subir Then

                    For Fila = 0 To tabla.Rows.Count - 1

                        ' enviarFichero uses only the two paths and the shared session; a failed
                        ' row shows a message and the loop moves on to the next row.
                        enviarFichero(tabla.Rows(Fila)("UrlFTP"), tabla.Rows(Fila)("RutaRemota"), tabla.Rows(Fila)("RutaLocal"), tabla.Rows(Fila)("UsuarioFTP"), tabla.Rows(Fila)("PasswordFTP"), 0)


                    Next

                End If

                ' The script is requested whenever the table had rows, whether or not the
                ' operation was Subir, and only after all uploads are done.
                If Url <> "" Then
                    Dim request As System.Net.HttpWebRequest

                    ' This sets TLS 1.2 for the whole process, not just for this request.
                    System.Net.ServicePointManager.SecurityProtocol =
                   System.Net.SecurityProtocolType.Tls12

                    request = DirectCast(System.Net.WebRequest.Create(Url), System.Net.HttpWebRequest)
                    ' Timeout is in milliseconds, so 80,000,000 ms is about 22 hours. The response
                    ' is closed at once and its body is not read; a non-success status throws a
                    ' WebException, which skips the drop below.
                    request.Timeout = 80000000
                    request.GetResponse().Close()
                End If

            End If
            adapter.Dispose()
            tabla.Dispose()

            ' Reached whether or not the table had rows; any earlier exception skips it and leaves
            ' the table in place.
            cmd = New SqlClient.SqlCommand("drop table " & Datos.TablaXML, Datos.db)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show("Error subiendo ficheros: " & ex.Message, "Welnerio")

        Finally
            ' Disposing here also runs when an error occurred, and it closes the session.
            If sesionSFTP IsNot Nothing Then sesionSFTP.Dispose()
        End Try


    End Sub
    Private Sub DescargarFicheros()

        Try
            Dim sessionOptions As New WinSCP.SessionOptions
            With sessionOptions
                ' Downloads use SFTP, unlike the other routines; the host:port split works as in
                ' SubirFicheros.
                .Protocol = WinSCP.Protocol.Sftp

                Dim host As String = Datos.UrlFTP.Split(":")(0)
                Dim puerto As Integer = 0
                If Datos.UrlFTP.Split(":").Length > 1 Then puerto = Datos.UrlFTP.Split(":")(1)
                .PortNumber = puerto
                .HostName = host
                .UserName = Datos.UsuarioFTP
                .Password = Datos.PasswordFTP
            End With

            sesionSFTP = New WinSCP.Session
            sesionSFTP.DisableVersionCheck = True
            sesionSFTP.Open(sessionOptions)
            ' Downloads Datos.RutaRemota into Datos.RutaLocal; the returned success flag is not
            ' checked here.
            recibirFichero(Datos.UrlFTP, Datos.RutaRemota, Datos.RutaLocal, Datos.UsuarioFTP, Datos.PasswordFTP, 0, Datos.RutaCopias)
            sesionSFTP.Dispose()


        Catch ex As Exception
            MessageBox.Show("Error subiendo ficheros: " & ex.Message, "Welnerio")

        End Try


    End Sub


    ''' <summary>
    ''' Only the session and the two paths are used; the other arguments are ignored. Any exception
    ''' shows a message and returns False.
    ''' </summary>
    Private Function recibirFichero(ByVal host As String, ByVal rutaRemota As String, ByVal rutaLocal As String, ByVal usuario As String, ByVal pass As String, ByVal puerto As String, ByVal RutaCopias As String) As Boolean

        recibirFichero = False
        Try

            ' GetFiles takes the remote path first and then the local target, the reverse order of
            ' PutFiles below.
            Dim resultadoDescarga As WinSCP.TransferOperationResult = sesionSFTP.GetFiles(rutaRemota, rutaLocal)
            recibirFichero = resultadoDescarga.IsSuccess

            If recibirFichero Then

            End If

        Catch ex As Exception
            MessageBox.Show("Error descargando ficheros: " & ex.Message, "Welnerio")
            recibirFichero = False
        End Try
    End Function

    Private Function enviarFichero(ByVal host As String, ByVal rutaRemota As String, ByVal rutaLocal As String, ByVal usuario As String, ByVal pass As String, ByVal puerto As String) As Boolean

        enviarFichero = False
        Try

            ' A failed transfer or an exception shows a message.
            Dim resultadoSubida As WinSCP.TransferOperationResult = sesionSFTP.PutFiles(rutaLocal, rutaRemota)

            ' IsSuccess is False when a file in the batch failed, without an exception being
            ' thrown.
            enviarFichero = resultadoSubida.IsSuccess

            If enviarFichero = False Then
                MessageBox.Show("Error subiendo Ficheros.")
            End If


        Catch ex As Exception
            MessageBox.Show("Error subiendo Ficheros: " & ex.Message, "Welnerio")
            enviarFichero = False
        End Try
    End Function

    ''' <summary>
    ''' Runs on a worker thread; SubirFicheros catches its own errors, so this Catch only sees what
    ''' escapes it.
    ''' </summary>
    Private Sub bg_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles bg.DoWork
        Try
            SubirFicheros()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

    End Sub

    Private Sub bg_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bg.RunWorkerCompleted
        ' Raised once the worker ends, closing the form whatever the outcome.
        Application.DoEvents()
        Me.Close()


    End Sub

    Private Sub SesionEliminar()

        Try
            Dim sessionOptions As New WinSCP.SessionOptions
            With sessionOptions
                ' Uses FTP, like SubirFicheros; the session is opened before EliminarFichero,
                ' which depends on it.
                .Protocol = WinSCP.Protocol.Ftp

                Dim host As String = Datos.UrlFTP.Split(":")(0)

                Dim puerto As Integer = 0
                If Datos.UrlFTP.Split(":").Length > 1 Then puerto = Datos.UrlFTP.Split(":")(1)
                .PortNumber = puerto
                .HostName = host
                .UserName = Datos.UsuarioFTP
                .Password = Datos.PasswordFTP
            End With

            sesionSFTP = New WinSCP.Session
            sesionSFTP.DisableVersionCheck = True
            sesionSFTP.Open(sessionOptions)
            EliminarFichero(Datos.UrlFTP, Datos.RutaRemota, Datos.RutaLocal, Datos.UsuarioFTP, Datos.PasswordFTP, 0)
            sesionSFTP.Dispose()


        Catch ex As Exception
            MessageBox.Show("Error subiendo ficheros: " & ex.Message, "Welnerio")

        End Try


    End Sub
    ''' <summary>
    ''' RemoveFiles deletes the remote files matching rutaRemota over the shared session; the other
    ''' arguments are unused.
    ''' </summary>
    Private Function EliminarFichero(ByVal host As String, ByVal rutaRemota As String, ByVal rutaLocal As String, ByVal usuario As String, ByVal pass As String, ByVal puerto As String) As Boolean


        Dim Resultado As Boolean
        Try
            ' Any exception shows a message and returns False.
            Resultado = sesionSFTP.RemoveFiles(rutaRemota).IsSuccess


        Catch ex As Exception
            MessageBox.Show("Error borrando ficheros: " & ex.Message, "Welnerio")
            Resultado = False

        End Try

        Return Resultado
    End Function

End Class
