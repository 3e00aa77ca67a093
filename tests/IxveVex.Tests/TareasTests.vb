Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports ICSharpCode.SharpZipLib.BZip2

''' <summary>Sub Main's jobs that run here without a database, started through the launcher as their callers start them.</summary>
Public Class TareasTests

    ''' <summary>Starts 003 with linea while [Datadis] URL= points at a local platform, and returns the requests it received.</summary>
    Private Function PeticionesALaPlataforma(linea As String) As List(Of String)
        ' Binding to port 0 makes the system pick a free port; the listener is stopped at once so
        ' HttpListener can take that port for the local platform.
        Dim libre As New TcpListener(IPAddress.Loopback, 0)
        libre.Start()
        Dim url = "http://127.0.0.1:" & CType(libre.LocalEndpoint, IPEndPoint).Port
        libre.Stop()
        Dim peticiones As New List(Of String)
        Dim servidor As New HttpListener
        servidor.Prefixes.Add(url & "/")
        servidor.Start()
        ' The server loop runs in the background and handles one request per pass; once
        ' servidor.Close is called in the Finally, GetContext throws and the Return ends the loop.
        Task.Run(
            Sub()
                Do
                    Dim ctx As HttpListenerContext
                    Try
                        ctx = servidor.GetContext()
                    Catch
                        Return
                    End Try
                    Dim ruta = ctx.Request.HttpMethod & " " & ctx.Request.Url.AbsolutePath
                    SyncLock peticiones
                        ' Each request is stored as method, path, Authorization header and body,
                        ' joined by single spaces. The login request has no header, which is why
                        ' the expected login strings hold two spaces in a row.
                        peticiones.Add(ruta & " " & ctx.Request.Headers("Authorization") & " " & New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd())
                    End SyncLock
                    ' The login path gets token tok1; every other request gets timestamp
                    ' 1700000000000 and guid g-1, answered with status 202.
                    Dim datos = Encoding.UTF8.GetBytes(If(ruta = "POST /autenticar", "{""usuario"":""u"",""token"":""tok1""}", "{""timestamp"":1700000000000,""guid"":""g-1""}"))
                    ctx.Response.StatusCode = If(ruta = "POST /autenticar", 200, 202)
                    ctx.Response.KeepAlive = False
                    ctx.Response.OutputStream.Write(datos, 0, datos.Length)
                    ctx.Response.Close()
                Loop
            End Sub)
        ' The ini beside the launcher assembly is edited in place. Replace changes every "URL=" in
        ' it, so the empty URL= key now names the local server.
        Dim ini = Path.Combine(Path.GetDirectoryName(GetType(Lanzador).Assembly.Location), "EnergiaComercializadora.ini")
        Dim original = File.ReadAllText(ini)
        Try
            File.WriteAllText(ini, original.Replace("URL=", "URL=" & url))
            Arrancar(linea)
        Finally
            File.WriteAllText(ini, original)
            servidor.Close()
        End Try
        Return peticiones
    End Function

    ''' <summary>Option 1000: logs in to the platform named by [Datadis] URL= and posts the command line's self-consumption fields.</summary>
    <Fact>
    Public Sub Opcion1000EnviaElAutoconsumoDeLaLineaAlaPlataforma()
        ' The fields split on ";" run cau, empty old code, "12", "a", "a0", "5", "True", "False",
        ' "1", "b11", user, password. The empty old code is sent as null, "5" as 5, and the
        ' numeric "1" as true through CBool.
        Assert.Equal({"POST /autenticar  {""usuario"":""usu"",""contraseña"":""clave""}",
                      "POST /autoconsumo Bearer tok1 {""cau"":""ES0021000000000001AA1FA000"",""cau_Antiguo"":null,""tipoAutoConsumo"":""12"",""seccion"":""a"",""subseccion"":""a0""," &
                      """potenciaInstaladaGeneracion"":5,""Colectivo"":true,""InstalacionProximaRed"":false,""NoDisponeUnicoContratoSuministro"":true,""Tecnologia"":""b11""}"},
                     PeticionesALaPlataforma("1----usuario----1000----C----ES0021000000000001AA1FA000;;12;a;a0;5;True;False;1;b11;usu;clave"))
    End Sub

    ''' <summary>Option 1001: logs in with the command line's credentials and asks the state of the request it names.</summary>
    <Fact>
    Public Sub Opcion1001PideElEstadoDeLaPeticionDeLaLinea()
        ' The request's timestamp and guid are placed in the path as /estado/1700000000000/g-1,
        ' and the GET has no body, so the stored line ends with a space.
        Assert.Equal({"POST /autenticar  {""usuario"":""usu"",""contraseña"":""clave""}",
                      "GET /estado/1700000000000/g-1 Bearer tok1 "},
                     PeticionesALaPlataforma("1----usuario----1001----C----g-1;1700000000000;usu;clave"))
    End Sub

    ''' <summary>Option 106: the file named on the command line is written beside it as .bz2, which decompresses to the same bytes.</summary>
    <Fact>
    Public Sub Opcion106ComprimeElFicheroEnBz2()
        ' A new Guid in the name keeps parallel or repeated runs from sharing a file.
        Dim fichero = Path.Combine(Path.GetTempPath(), "curvas-" & Guid.NewGuid().ToString("N") & ".txt")
        Dim bytes = Encoding.UTF8.GetBytes(String.Join(vbCrLf, Enumerable.Range(1, 500).Select(Function(i) "ES0021000000000001AA;2024/01/01;" & i & ";0,125")))
        File.WriteAllBytes(fichero, bytes)
        Try
            ' Main splits param(4) on ";" and uses only the first field, so the path must not
            ' contain ";".
            Arrancar("1----usuario----106----C----" & fichero)
            Dim leido As New MemoryStream
            Using bz2 = File.OpenRead(fichero & ".bz2")
                ' With False the streams stay open, so leido can still be read by ToArray; Using
                ' closes bz2.
                BZip2.Decompress(bz2, leido, False)
            End Using
            Assert.Equal(bytes, leido.ToArray())
            ' Compression must leave the source file in place.
            Assert.True(File.Exists(fichero))
        Finally
            ' File.Delete does not throw for a missing file, so cleanup also works when no .bz2
            ' was written.
            File.Delete(fichero)
            File.Delete(fichero & ".bz2")
        End Try
    End Sub

    ''' <summary>frmVisuLogCurvas: leaving the upper date filters the log at once, and that day's last second stays in.</summary>
    <Fact>
    Public Sub VisuLogCurvas_LaFechaHastaFiltraAlSalirYAbarcaTodoSuDia()
        ' The culture and company code are global, so both are saved here and restored in the
        ' Finally.
        Dim cultura = Threading.Thread.CurrentThread.CurrentCulture
        Dim empresa As String = IxveVex.Datos.CodigoEmpresa
        Try
            ' es-ES makes "31/12/2024" read as day/month/year.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
            IxveVex.Datos.CodigoEmpresa = "1"
            Using f As New IxveVex.frmVisuLogCurvas
                Dim log As New DataTable
                log.Columns.Add("Empresa", GetType(Integer))
                log.Columns.Add("Fecha", GetType(Date))
                ' Of these four times the expected view keeps the first three: the bound covers
                ' the whole day, 23:59:59.500 included, and leaves out the next midnight.
                For Each fecha In {New Date(2024, 12, 31, 10, 0, 0), New Date(2024, 12, 31, 23, 59, 30), New Date(2024, 12, 31, 23, 59, 59, 500), New Date(2025, 1, 1)}
                    log.Rows.Add(1, fecha)
                Next
                Dim vista As New DataView(log)
                ' The view goes into the form's dvDatos field, so any filter the form sets shows
                ' up in vista.
                Campo(f, "dvDatos", vista)
                f.txtFechaHasta.Text = "31/12/2024"
                ' OnLostFocus is protected, so it is called through reflection; an empty result
                ' from Mensajes means leaving the box raises no message.
                Assert.Empty(Mensajes(Sub() f.txtFechaHasta.GetType().GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.txtFechaHasta, {EventArgs.Empty})))
                Assert.Equal({New Date(2024, 12, 31, 10, 0, 0), New Date(2024, 12, 31, 23, 59, 30), New Date(2024, 12, 31, 23, 59, 59, 500)}, vista.Cast(Of DataRowView)().Select(Function(r) CDate(r("Fecha"))))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = cultura
            IxveVex.Datos.CodigoEmpresa = empresa
        End Try
    End Sub

    ''' <summary>frmImportarCierres: an S04 file whose database steps fail is reported as not processed and is not filed under Procesados.</summary>
    <Fact>
    Public Sub ImportarCierres_UnS04QueFallaSeAvisaYNoPasaAProcesados()
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "CierresS04_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(carpeta)
        Dim fichero = Path.Combine(carpeta, "cierres_S04_0001.xml")
        File.WriteAllText(fichero, "<Report IdRpt=""S04"" IdPet=""0"" Version=""3.1.c""><Cnc Id=""CIR0000000001""><Cnt Id=""CIR0000000002"">" &
                          "<S04 Ctr=""1"" Pt=""0"" Fhi=""20240301000000000W"" Fhf=""20240401000000000W"" Mx=""1200"" Fx=""20240315120000000W"">" &
                          "<Value AIa=""1500"" AIi=""100"" AEa=""0"" AEi=""0"" R1a=""10"" R1i=""1"" R4a=""0"" R4i=""0""/></S04></Cnt></Cnc></Report>")
        Dim errores = Path.Combine(IxveVex.Datos.AppPath(False), "FicherosS04")
        ' Remember whether FicherosS04 already existed, so the Finally removes it only if this run
        ' created it.
        Dim habiaErrores = Directory.Exists(errores)
        Try
            Using f As New IxveVex.frmImportarCierres
                Campo(f, "rutaImportarManual", carpeta)
                ' No database here: the company's settings and the meters cannot be read.
                Dim avisos = Mensajes(Sub() f.ProcesarS04(fichero))
                Assert.Contains(avisos, Function(m) m.StartsWith("MSG El fichero") AndAlso m.EndsWith("no se pudo procesar"))
                ' A file that failed must not be moved to Procesados\S04.
                Assert.False(File.Exists(Path.Combine(carpeta, "Procesados", "S04", "cierres_S04_0001.xml")))
            End Using
        Finally
            ' Recursive delete also removes any subfolders the form made inside the temporary
            ' folder.
            Directory.Delete(carpeta, True)
            If Not habiaErrores AndAlso Directory.Exists(errores) Then Directory.Delete(errores, True)
        End Try
    End Sub

End Class
