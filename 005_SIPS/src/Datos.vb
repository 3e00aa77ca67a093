' Reads connection settings from an INI file beside the executable, opens a shared connection to
' the SIGE database and prepares the working folders, all through public module-level state.
' cargarDatosINI must run first, since conectarSIGE builds its connection string from serverSIGE
' and nombreBDSIGE, and comprobarCarpetas branches on RutaPropia. strToDate turns compact date
' text into the current culture's date-time string.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports C1.Win.C1TrueDBGrid
Imports System.IO
Module Datos


    'Parametros conexion bbdd
    Public CodigoEmpresa As String
    Public NombreEmpresa As String
    Public CodigoUsuario As String
    Public NombreUsuario As String

    Public RutaIni As String
    Public server As String
    Public nombreBD As String
    Public serverSIGE As String
    Public nombreBDSIGE As String

    Public versionSIPS As String

    'Variables de la conexión
    Public db As SqlConnection
    Public dbTraspaso As SqlConnection
    ''' <summary>
    ''' Opened once by conectarSIGE and then reused by every later call.
    ''' </summary>
    Public dbSIGE As SqlConnection


    ''' <summary>
    ''' Set by comprobarCarpetas, so it is empty until that routine has run.
    ''' </summary>
    Public carpetaWelnerio As String

    Public ServidoresSeparados As Boolean
    Public RutaPropia As Boolean

    Public ruta As String



    Public Sub cargarDatosINI()

        'Variables de la aplicacion

        On Error GoTo errores

        Dim tieneSIGE As Object
        Dim IniFile As New cIniArray

        ' AppPath(True) appends the separator, so the file name joins directly onto the folder.
        RutaIni = AppPath(True) & "ENERGIAComercializadora.ini"

        If Dir(RutaIni) = "" Then
            MessageBox.Show("No se ha encontrado el fichero INI, la aplicación se cerrará ahora")
            End
        End If

        server = IniFile.IniGet(RutaIni, "BaseDatosSIPS", "Ubicacion", "")
        nombreBD = IniFile.IniGet(RutaIni, "BaseDatosSIPS", "Nombre", "")

        If tieneSIGE = False Then
            serverSIGE = IniFile.IniGet(RutaIni, "BaseDatos", "Ubicacion", "")
            nombreBDSIGE = IniFile.IniGet(RutaIni, "BaseDatos", "Nombre", "")
        End If

        versionSIPS = IniFile.IniGet(RutaIni, "SIPS", "Version", "")

        RutaPropia = False 'False <=> ruta = carpeta aplicacion.  True <=> ruta = ruta Welnerio

        ' Without this exit, the normal path would fall into the error handler and show its
        ' message.
        Exit Sub
errores:
        MessageBox.Show("Error leyendo fichero INI: " & Err.Description, "Welnerio")
        ' Resumes at the statement after the one that failed, so the remaining keys are still
        ' read.
        Resume Next
    End Sub

    Public Sub conectarSIGE()
        Try
            ' A connection that already exists is never reopened or checked again.
            If dbSIGE Is Nothing Then
                dbSIGE = New SqlClient.SqlConnection("Data Source=" + serverSIGE + ";Initial Catalog=" + nombreBDSIGE + ";Integrated Security=SSPI;Connection Timeout=30;MultipleActiveResultSets=True")
                dbSIGE.Open()
            End If
        Catch ex As Exception
            MessageBox.Show("Error durante la conexión a la base de datos SIGE (" & ex.Message & ")", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End
        End Try
    End Sub

    Public Function AppPath(Optional ByVal backSlash As Boolean = False) As String

        ' BaseDirectory ends with a separator, so GetDirectoryName returns the folder itself
        ' without a trailing backslash.
        AppPath = System.IO.Path.GetDirectoryName(System.AppDomain.CurrentDomain.BaseDirectory)

        If backSlash Then
            AppPath = AppPath & "\"
        End If

    End Function


    Public Sub comprobarCarpetas(ByVal carpeta As String)

        ruta = carpeta

        If Not RutaPropia Then

            ' CreateDirectory does nothing for folders that already exist and also builds any
            ' missing parent folders.
            Directory.CreateDirectory(ruta & "\CNMC")
            Directory.CreateDirectory(ruta & "\CNMC\Procesados")
            carpetaWelnerio = ruta & "\Welnerio"
            Directory.CreateDirectory(carpetaWelnerio & "\Procesados")

        Else
            Directory.CreateDirectory(ruta & "\CNMC")
            Directory.CreateDirectory(ruta & "\CNMC\Procesados")
            carpetaWelnerio = ruta & "\WELNERIO"
            ' Procesados is only created here when WELNERIO itself is missing.
            If Not Directory.Exists(carpetaWelnerio) Then
                Directory.CreateDirectory(carpetaWelnerio)
                Directory.CreateDirectory(carpetaWelnerio & "\Procesados")
            End If
        End If


    End Sub

    Public Function strToDate(ByVal fecha As String) As String

        Try
            Dim fechaSalida As Date = New Date

            Dim dia As String
            Dim mes As String
            Dim anyo As String

            ' Single-character or empty input returns "" without parsing.
            If fecha.Count > 1 Then
                fecha = fecha.Replace("-", "")
                ' The first character is converted to a number, so a non-digit there throws and
                ' the Catch returns "".
                If fecha.Substring(0, 1) <> 0 Then
                    ' After the dashes are removed, the text is read as four year digits, then two
                    ' month digits, then two day digits.
                    anyo = fecha.Substring(0, 4)
                    mes = fecha.Substring(4, 2)
                    dia = fecha.Substring(6, 2)
                    fechaSalida = CDate(dia & "-" & mes & "-" & anyo)
                    strToDate = fechaSalida.ToString
                    Exit Function
                Else
                    strToDate = ""
                    Exit Function
                End If
            Else
                strToDate = ""
                Exit Function
            End If
        Catch ex As Exception
            strToDate = ""
            Exit Function
        End Try
    End Function
End Module
