' Loads the application's connection and path settings from an INI file into shared globals, and
' extracts the digits from a string as a number. Datos is a module, so every field here is one
' process-wide value that other code reads and writes directly. cargarDatosINI must run after CoD
' is set, because CoD selects which INI file is read. It must also run before anything uses
' server, nombreBD or the other settings it fills. DevuelveParteNumerica stands alone and touches
' no shared state.
Imports System.Data.SqlClient
Imports C1.Win.C1TrueDBGrid
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net.Mail
Imports WinSCP
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports MySql.Data.MySqlClient
Imports System.Xml
Imports System.Net.WebRequestMethods
Imports Newtonsoft.Json

Partial Module Datos
    Public activo As Boolean = False
    Public universal As String = "U"
    Public logErroresExportaLiqui As String
    Public GLB_RPTRUT As String
    Public rutaPDFV2 As String
    Public rutaCIR As String
    Public Regularizacion As Boolean = False
    Public m_Excel As Excel.Application 'Para exportar Diario de Venta
    ''' <summary>
    ''' These four MensajesF1 objects are created once when the module loads, so every caller shares
    ''' the same command, adapter, builder and table.
    ''' </summary>
    Public cmdMensajesF1 As New SqlCommand
    Public daMensajesF1 As New SqlDataAdapter
    Public cdMensajesF1 As New SqlCommandBuilder
    Public dtMensajesF1 As New DataTable
    Public objTransfer As New TransferenciaDTO
    Public CoD As String
    Public cliente As String
    Public año As String
    Public mes As String
    Public mesBim As String
    Public codigoEmpresaDistribuidora As String
    Public fechaIni As String
    Public fechaFin As String
    Public tipoFichero As String
    Public TipoOperacion As Long
    Public UrlFTP As String
    Public UsuarioFTP As String
    Public PasswordFTP As String
    Public RutaLocal As String
    Public RutaRemota As String
    Public RutaCopias As String
    Public FacturaLiqui As String
    Public CierreLiqui As String
    Public CodigoEmpresa As String
    Public NombreEmpresa As String
    Public TelefonoEmpresa As String
    Public CodigoUsuario As String
    Public NombreUsuario As String
    Public PasswordUsuario As String
    Public db As SqlConnection
    Public dbNew As SqlConnection
    Public dbTM As SqlConnection
    Public dbComer As SqlConnection
    Public dbWeb As MySqlConnection
    Public DatabaseWebXML As String
    Public ServerWebXML As String
    Public passwordWebXML As String
    Public UserWebXML As String
    Public dbD As SqlConnection
    Public dbTMD As SqlConnection
    ''' <summary>
    ''' Declaring the workers WithEvents lets Handles clauses elsewhere in this partial module
    ''' attach to their events.
    ''' </summary>
    Private WithEvents bgEnviarEmail As System.ComponentModel.BackgroundWorker
    Private WithEvents bgExportaLiqui As System.ComponentModel.BackgroundWorker
    Private WithEvents bgGeneraF5D As System.ComponentModel.BackgroundWorker
    Private WithEvents bgGeneraInventario As System.ComponentModel.BackgroundWorker
    Private WithEvents bgReclamacion As System.ComponentModel.BackgroundWorker
    Public Reclamacion As Long
    Public ClienteReclamacion As Long
    Public NombreClienteReclamacion As String
    Public FechaReclamacion As String
    'VARIABLES GLOBALES PARA ACCEDER A LAS BBDD
    Public DistribuidoraPropia As Boolean
    Public CodigoDistribuidoraPropia As Integer
    Public RutaInformes As String
    Public RutaIni As String
    Public server As String
    Public nombreBD As String
    Public serverNew As String
    Public nombreBDNew As String
    Public Entorno As String
    Public Grupo As String
    Public serverTM As String
    Public nombreBDTM As String
    Public serverDTM As String
    Public nombreBDDTM As String
    Public serverComer As String
    Public nombreBDComer As String
    Public OrigenF5D As String

    'Se inicia junto con los parametros
    Public numClientesPerfilado As Integer

    'Para descargar el XML del SIPS de un solo punto
    Public opcionXMLBOE As Integer


    Public dvRemuneraciones As DataView
    Public dtRemuneraciones As DataTable
    Public ParametrosManuales As String

    Public numeroformulario As Integer


    Public dvPerfiles As DataView


    Public AltaDirecta As Long
    Public CambiosSuministros As Long
    Public CrearDistribuidora As Long

    Public TablaPropia As String
    Public TablaXML As String
    Public TablaPdf As String
    Public RutaAutoFacturaE As String
    Public UrlDatadis As String

    ''' <summary>
    ''' Picks the INI file from CoD, stops the process if the file cannot be found, then copies each
    ''' key into its global. Each read passes "" as the last argument, so a missing key is expected
    ''' to leave its global empty rather than fail.
    ''' </summary>
    Public Sub cargarDatosINI()
        ' With Resume Next in the handler, a failing step shows its error and execution carries on
        ' with the following line. Globals whose reads failed therefore keep whatever value they
        ' had before.
        On Error GoTo error_handler
        Dim objIni As New cIniArray
        'Obtenemos el fichero INI para acceder a la BBDD
        If CoD = "C" Then
            RutaIni = AppPath(True) + "EnergiaComercializadora.ini"
        ElseIf CoD = "D" Then
            RutaIni = AppPath(True) + "EnergiaDistribucion.ini"
        ElseIf CoD = "G" Then
            RutaIni = AppPath(True) + "EnergiaGas.ini"
        Else
            MessageBox.Show("Hay un error en los parámetros de inicio, la aplicación se cerrará ahora")
            End
        End If


        ' Dir returns an empty string when the path does not exist. End then terminates the
        ' process without returning to the caller.
        If Dir(RutaIni) = "" Then
            MsgBox("No se ha encontrado el fichero INI, la aplicación se cerrará ahora")
            End
        End If

        server = objIni.IniGet(RutaIni, "BaseDatos", "Ubicacion", "")
        nombreBD = objIni.IniGet(RutaIni, "BaseDatos", "Nombre", "")
        serverNew = objIni.IniGet(RutaIni, "BaseDatosNew", "Ubicacion", "")
        nombreBDNew = objIni.IniGet(RutaIni, "BaseDatosNew", "Nombre", "")
        Entorno = objIni.IniGet(RutaIni, "BaseDatosNew", "Entorno", "")
        Grupo = objIni.IniGet(RutaIni, "BaseDatosNew", "Grupo", "")
        serverComer = objIni.IniGet(RutaIni, "BaseDatosComercializadora", "Ubicacion", "")
        nombreBDComer = objIni.IniGet(RutaIni, "BaseDatosComercializadora", "Nombre", "")
        serverTM = objIni.IniGet(RutaIni, "BaseDatosTM", "Ubicacion", "")
        nombreBDTM = objIni.IniGet(RutaIni, "BaseDatosTM", "Nombre", "")
        GLB_RPTRUT = objIni.IniGet(RutaIni, "Informes", "Ruta", "")

        rutaPDFV2 = objIni.IniGet(RutaIni, "SIPSV2", "Ruta", "")
        rutaCIR = objIni.IniGet(RutaIni, "SIPSCIR", "Ruta", "")

        RutaAutoFacturaE = objIni.IniGet(RutaIni, "FacturaE", "RutaServidor", "")
        UrlDatadis = objIni.IniGet(RutaIni, "Datadis", "URL", "")

        ' Only the exact value "S" turns Regularizacion on. A missing key, "N" or any other text
        ' leaves it False.
        Regularizacion = IIf(objIni.IniGet(RutaIni, "Parametros", "Regularizacion", "") = "S", True, False)

        DatabaseWebXML = objIni.IniGet(RutaIni, "WEBXML", "Database", "")
        ServerWebXML = objIni.IniGet(RutaIni, "WEBXML", "server", "")
        passwordWebXML = objIni.IniGet(RutaIni, "WEBXML", "password", "")
        UserWebXML = objIni.IniGet(RutaIni, "WEBXML", "USER", "")
        Exit Sub

error_handler:
        MessageBox.Show(Err.Description, "Welnerio")
        Resume Next
    End Sub

    ''' <summary>
    ''' Keeps each character that IsNumeric accepts on its own, in order, and parses the first nine
    ''' of them. For example, "AB12-34C5" gives "12345", which becomes 12345. "9876543210123" is cut
    ''' to "987654321".
    ''' </summary>
    Public Function DevuelveParteNumerica(ByVal cadena As String) As Double
        Dim numeros As Long = 0
        Dim cadenaNumerica As String = ""

        Try


            ' If cadena is Nothing, reading Length throws. The Catch below shows the message, and
            ' the function then returns 0.
            For x As Integer = 0 To cadena.Length - 1
                If IsNumeric(cadena.Substring(x, 1)) = True Then
                    cadenaNumerica = cadenaNumerica + cadena.Substring(x, 1)
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Welnerio")
        End Try

        ' When no digits are found, numeros keeps its starting value of 0, so 0 is returned.
        If cadenaNumerica.Length > 0 Then
            ' Capping the text at nine digits keeps Long.Parse well inside the range of Long.
            If cadenaNumerica.Length > 9 Then
                cadenaNumerica = cadenaNumerica.Substring(0, 9)
            End If
            ' The Long result is widened to Double on return, so callers always get a whole
            ' number.
            numeros = Long.Parse(cadenaNumerica)
        End If



        Return numeros
    End Function

    Private TextoHuellaVeriFactu As String


    Public OcultarMensajesF1 As Boolean


End Module
