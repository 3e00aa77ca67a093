' Launches one screen or batch task picked by a numeric code on the command line. Main splits the
' command line on "----" into company, user, form number, an extra value and optional
' ';'-separated fields. It then loads the INI settings, connects, and copies the company row into
' shared module fields. A Select Case on the form number opens a modal form, fills shared fields
' from the extra fields before opening one, or runs a task directly, some on BackgroundWorkers.
' For background tasks it sets activo and waits in a loop until that flag is cleared. All errors
' go to one handler that either ends the program or shows the message and resumes.
Imports C1.Win.C1TrueDBGrid
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO
Imports WinSCP
Imports Ionic.Zip
Imports System.Security.Cryptography
Imports CrystalDecisions.Shared
Imports System.Net
Imports System.Data.Odbc
Imports System.Security.Cryptography.X509Certificates


Partial Module Datos

    ''' <summary>
    ''' Entry point. Everything it sets (CodigoEmpresa, cliente, TipoOperacion and the rest) goes
    ''' into module-level fields that the opened forms and workers read after it returns control to
    ''' them, so those fields must be assigned before the matching ShowDialog or RunWorkerAsync
    ''' call.
    ''' </summary>
    Sub Main()

        ' From here on any runtime error jumps to the salir handler at the end, which either ends
        ' the program or shows the message and resumes at the next statement. So a failing step,
        ' such as a bad CLng, can leave later fields unset without stopping the run.
        On Error GoTo salir
        ' Stays Nothing when a debugger is attached, because the command line is not read then.
        ' For that reason cases 58 and 73 check EsDebug and use ParametrosManuales or a fixed
        ' order instead of param(4).
        Dim param() As String = Nothing
        Dim EsDebug As Boolean = False
        If System.Diagnostics.Debugger.IsAttached Then
            ' Under the debugger a launcher dialog runs first and is expected to fill the shared
            ' fields that the command line would otherwise provide.
            frmArrancadorDepurando.ShowDialog()
            EsDebug = True
        Else

            ' For example, "7----3----10----0----42;A;B;9" gives param(0)="7" (company),
            ' param(2)="10" (form number) and param(4)="42;A;B;9". With fewer than four "----"
            ' parts, param(3) or an earlier index raises an index-out-of-range error, which the
            ' handler turns into its fatal message.
            param = Split(Command, "----")

            CodigoEmpresa = param(0)
            CodigoUsuario = param(1)
            numeroformulario = param(2)
            CoD = param(3)


        End If

        ' The INI settings are loaded before conectar, which opens db, the shared connection that
        ' every query below uses.
        Call cargarDatosINI()
        Call conectar()

        ' This creates the FicherosSEPA folder under the application path. If the folder already
        ' exists, CreateDirectory does nothing.
        System.IO.Directory.CreateDirectory(AppPath(True) & "FicherosSEPA")

        Dim dtEmpresa As New DataTable
        Dim cmdEmpresa As New SqlCommand("SELECT * FROM EMPRESA WHERE codigoempresa = @codigoempresa", db)
        cmdEmpresa.Parameters.Add("@codigoempresa", SqlDbType.Int).Value = CodigoEmpresa
        Dim adaEmpresa As New SqlDataAdapter(cmdEmpresa)
        ' If no EMPRESA row matches the code, Rows(0) below raises an index-out-of-range error.
        ' That error gets the same fatal handling as a malformed command line.
        adaEmpresa.Fill(dtEmpresa)


        NombreEmpresa = dtEmpresa.Rows(0).Item("NombreEmpresa").ToString
        TelefonoEmpresa = dtEmpresa.Rows(0).Item("Tel").ToString

        ' This is a case-insensitive substring test on the company name, so any name containing
        ' "ceuta" switches OrigenF5D to "TCurvas". Other names leave OrigenF5D at whatever value
        ' it already had.
        If NombreEmpresa.ToLower.Contains("ceuta") Then OrigenF5D = "TCurvas"
        ' Visual styles are enabled here, before any form in the Select below is shown, so those
        ' forms draw with them.
        Application.EnableVisualStyles()

        Select Case numeroformulario
            Case Is = 1

                frmDiscoBanco.ShowDialog()

            Case Is = 2

                frmCapturaDiscoBanco.ShowDialog()

            Case Is = 3

                frmDiscoDevoluciones34.ShowDialog()

            Case Is = 4

                frmDiscoBanco34.ShowDialog()

            Case Is = 5

                frmDiscoBancoB2B.ShowDialog()

            Case Is = 6

                frmModifCobrosCaja.ShowDialog()

            Case Is = 7

                frmExportarLecturasXML.ShowDialog()

            Case Is = 8

                frmImportarIVAExterno.ShowDialog()

            Case Is = 9

                frmTraspasoInformacion.ShowDialog()

            Case Is = 10

                ' This case expects four ';'-separated values in param(4): client, year, month and
                ' distributor code, in that order. Fewer values raise an index error.
                Dim temp() As String = Strings.Split(param(4), ";")
                cliente = temp(0)
                año = temp(1)
                mes = temp(2)
                codigoEmpresaDistribuidora = temp(3)

                frmCNMC.ShowDialog()

            Case Is = 11
                ' The first test picks the legacy form when NuevosFormatosXML returns 0. Otherwise
                ' NuevasTarifasTD chooses between the 2017 form (result 0) and the V3 form (any
                ' other result).
                Dim TieneEmailFacturacion = NuevosFormatosXML()
                If TieneEmailFacturacion = 0 Then
                    FacturasXml.ShowDialog()
                Else
                    If NuevasTarifasTD() = 0 Then
                        FacturasXml2017.ShowDialog()
                    Else
                        FacturasXmlV3.ShowDialog()

                    End If
                End If

            Case Is = 12

                ' Val returns 0 for text that does not start with a number, so a missing option
                ' value gives 0 instead of an error. A missing param(5), however, still raises an
                ' index error.
                opcionXMLBOE = Val(param(5))
                XmlBOE.ShowDialog()

            Case Is = 13

                frmGenerar42014.ShowDialog()

            Case Is = 14

                frmGenerarFicherosSIPS_V2.ShowDialog()


            Case Is = 15

                frmTarificador.ShowDialog()

            Case Is = 16

                frmSincronizacionGIS_SIGE.ShowDialog()

            Case Is = 17

                frmMantPagosCapacidadTarifas.ShowDialog()

            Case Is = 18

                frmMantDistribuidorasCriteriosFechas.ShowDialog()

            Case Is = 19

                frmControlFactuWeb.ShowDialog()

            Case Is = 20

                FrmConceptosFactuCompra.ShowDialog()

            Case Is = 21

                FrmFactuCompraPool.ShowDialog()

            Case Is = 22

                FrmConsulFactuCompraEnergia.ShowDialog()

            Case Is = 23

                FrmConsulFactuConceptos.ShowDialog()

            Case Is = 24
                frmMantRelacionProvCli.ShowDialog()
            Case Is = 25
                frmCrearMoviEco.ShowDialog()
            Case Is = 26
                frmVerMoviEco.ShowDialog()
            Case Is = 27
                frmExportacionRENNETIA.ShowDialog()
            Case Is = 28
                frmMantComunidades.ShowDialog()
            Case Is = 29
                frmMantProvincias.ShowDialog()
            Case Is = 30
                frmMantActividades.ShowDialog()
            Case Is = 31
                frmMantExenciones.ShowDialog()
            Case Is = 32
                frmMantCodificaciones.ShowDialog()
            Case Is = 33
                frmTraspasoFacturasIE.ShowDialog()

            Case Is = 34
                frmConsulFacturasIE.ShowDialog()
            Case Is = 35
                frmInformeLiqui.ShowDialog()
            Case Is = 36
                frmCalendarioHoras.ShowDialog()
            Case Is = 37
                frmImportarPerfilesREE.ShowDialog()
            Case Is = 38
                frmMantPerfilesREE.ShowDialog()
            Case Is = 39
                frmPerfiladoVentasReal.ShowDialog()
            Case Is = 40
                frmGenerarD1.ShowDialog()
            Case Is = 41
                frmControlFactuWeb.ShowDialog()
            Case Is = 42
                frmMantComunidades.ShowDialog()
            Case Is = 43
                frmMantActividades.ShowDialog()
            Case Is = 44
                frmMantCodificaciones.ShowDialog()
            Case Is = 45
                frmMantExenciones.ShowDialog()
            Case Is = 46
                frmConsulFacturasIE.ShowDialog()
            Case Is = 47
                frmMantTarifaPlanaTipos.ShowDialog()
            Case Is = 48
                frmMantTarifaPlanaClientes.ShowDialog()
            Case Is = 49
                frmTPApliTarifaPlanaFacturas.ShowDialog()
            Case Is = 50
                frmTPTraspasoFacturasTarifaPlana.ShowDialog()
            Case Is = 51
                frmTPConsulTarifaPlanaDetallada.ShowDialog()
            Case Is = 52
                frmTPConsulTarifaPlanaResumida.ShowDialog()
            Case Is = 53
                frmTPLiquiDesvios.ShowDialog()
            Case Is = 54
                frmTPConsulFacturaBaseILiqui.ShowDialog()
            Case Is = 55
                frmTPConsulReciboLiqui.ShowDialog()
            Case Is = 56
                frmTPConsulLiquiFacturas.ShowDialog()
            Case Is = 57
                frmControlFactuTelsaNorMulti.ShowDialog()
            Case Is = 58
                Dim temp() As String
                If EsDebug Then
                    temp = Strings.Split(ParametrosManuales, ";")
                Else
                    temp = Strings.Split(param(4), ";")
                End If
                cliente = temp(0)
                año = temp(1)
                mes = temp(2)
                FacturaLiqui = temp(3)
                ' The fifth value is optional. With exactly four values CierreLiqui is reset to an
                ' empty string, so a value from an earlier assignment cannot carry over.
                If temp.Count = 5 Then
                    CierreLiqui = temp(4)
                Else
                    CierreLiqui = ""
                End If
                ' The export object is built from the parsed client, year and month.
                ' RunWorkerAsync hands it to the worker's DoWork handler as e.Argument, so the
                ' work runs off the main thread.
                Dim liquidacion As New LiquidacionExportar(cliente, año, mes)

                ' activo is set before the worker starts so that the wait loop after the Select
                ' keeps Main, and with it the process, alive while the worker runs.
                activo = True
                bgExportaLiqui = New System.ComponentModel.BackgroundWorker
                bgExportaLiqui.RunWorkerAsync(liquidacion)

            Case Is = 59
                frmExportaExcelLiquidacion.ShowDialog()

            Case Is = 60
                Dim TieneEmailFacturacion = NuevosFormatosXML()
                If TieneEmailFacturacion = 0 Then
                    FacturasXml_GAS.ShowDialog()
                Else
                    FacturasXml_2017_GAS.ShowDialog()
                End If
            Case Is = 61
                frmConsutalFacturasMLPerfiladasNuevo.ShowDialog()
            Case Is = 62
                frmConsultaFacturasMLPerfiladosPorPeriodos.ShowDialog()
            Case Is = 63
                frmConsultaFacturasMLSinPerfilar.ShowDialog()
            Case Is = 64
                frmMantCalendario.ShowDialog()
            Case Is = 65
                frmCalendarioHoras.ShowDialog()
            Case Is = 66
                ' This case needs seven ';'-separated values. Values 3 to 5 go through CLng, so
                ' non-numeric text raises an error. The handler then shows the message and
                ' resumes, skipping that assignment and leaving the field at its previous value.
                Dim temp() As String = Strings.Split(param(4), ";")
                tipoFichero = temp(0)
                fechaIni = temp(1)
                fechaFin = temp(2)
                AltaDirecta = CLng(temp(3))
                CambiosSuministros = CLng(temp(4))
                CrearDistribuidora = CLng(temp(5))
                TablaPropia = temp(6)
                frmFormulariosOCSUM.ShowDialog()
            Case Is = 67
                frmGenerar42015.ShowDialog()
            Case Is = 68
                FrmCrearGirosTarifaPlana.ShowDialog()
            Case Is = 69
                FrmControlReciboSinFactu.ShowDialog()
            Case Is = 70
                frmImportarInventarioManual.ShowDialog()
            Case Is = 71
                ' This case needs seven ';'-separated values in a fixed order: operation type, FTP
                ' address, user, password, local path, remote path and copies path. frmFTP reads
                ' them from the shared fields.
                Dim temp() As String = Strings.Split(param(4), ";")
                TipoOperacion = CLng(temp(0))
                UrlFTP = temp(1)
                UsuarioFTP = temp(2)
                PasswordFTP = temp(3)
                RutaLocal = temp(4)
                RutaRemota = temp(5)
                RutaCopias = temp(6)
                frmFTP.ShowDialog()
            Case Is = 72
                frmImportacionHistoricoPreciosREE.ShowDialog()
            Case Is = 73
                Dim Orden As Integer
                If EsDebug Then
                    Orden = 1
                Else
                    ' param(4) is converted implicitly from text to Integer here. A non-numeric
                    ' value raises a conversion error before the query runs.
                    Orden = param(4)
                End If
                Dim listadoClientes As New List(Of DatosF5D)

                ' The query selects every pending F5D order for this company and order number.
                ' Each row becomes one DatosF5D, and the whole list goes to the worker as its
                ' argument. An order with no rows still starts the worker, with an empty list.
                Dim cmd As New SqlCommand("SELECT * FROM OrdenesFicherosF5DTG where empresa=@empresa and Orden=@Orden", db)
                cmd.Parameters.Add("@Empresa", SqlDbType.Int)
                cmd.Parameters.Add("@Orden", SqlDbType.Int)
                cmd.Parameters("@Empresa").Value = CodigoEmpresa
                cmd.Parameters("@Orden").Value = Orden
                Dim dt As New DataTable()
                Dim ada As New SqlDataAdapter(cmd)
                ada.Fill(dt)
                For Each row In dt.Rows
                    ' row is an Object here, so row("Cliente") resolves through late binding to the
                    ' DataRow default indexer.
                    Dim kk As New DatosF5D(row("Cliente"), row("FechaFactura"), row("NumeroFactura"), row("Comercializadora"))
                    listadoClientes.Add(kk)
                Next
                activo = True
                bgGeneraF5D = New System.ComponentModel.BackgroundWorker
                bgGeneraF5D.RunWorkerAsync(listadoClientes)

            Case Is = 74
                Dim temp() As String = Strings.Split(param(4), ";")
                ' This case needs two values: the XML table name, then a numeric operation type.
                TablaXML = temp(0)
                TipoOperacion = CLng(temp(1))
                frmFTPBloque.ShowDialog()
            Case Is = 75
                frmConsulFactuMeffFecha.ShowDialog()
            Case Is = 76
                frmConsultaFacturasOmieFecha.ShowDialog()
            Case Is = 77
                frmConsultaFactuOmieUP.ShowDialog()
            Case Is = 78
                frmConsulFactuMeffUP.ShowDialog()
            Case Is = 79
                frmConsultaLineasAdiFactu.ShowDialog()
            Case Is = 80
                frmRealacionProductoLinea.ShowDialog()
            Case Is = 81
                frmTPApliTarifaPlanaRecibos.ShowDialog()
            Case Is = 82

            ' This case has no parameters. The worker takes no argument, and activo keeps Main
            ' waiting until the worker side clears it.
            Case Is = 83
                activo = True
                bgGeneraInventario = New System.ComponentModel.BackgroundWorker
                bgGeneraInventario.RunWorkerAsync()
            Case Is = 84
                frmTPApliTarifaPlanaSemanal.ShowDialog()
            Case Is = 85
                frmGenerarFicherosSIPS_V2.ShowDialog()
            Case Is = 86
                frmImportaLecturasSSMWeb.ShowDialog()
            Case Is = 87
                frmMantConceptosPreciosREE.ShowDialog()
            Case Is = 88
                frmExportacionZenviTor.ShowDialog()
            Case Is = 89
                frmControlFactuWebVarios.ShowDialog()
            Case Is = 90
                frmConsutalFacturasMLPerfiladasNuevo.ShowDialog()
            Case Is = 91
                frmTPApliTarifaPlanaFacturasControl.ShowDialog()
            Case Is = 92
                frmTPConsulTarifaPlanaDetalladaControl.ShowDialog()
            Case Is = 93
                frmTPConsulTarifaPlanaResumidaControl.ShowDialog()
            Case Is = 94
                frmTPLiquiDesviosControl.ShowDialog()
            Case Is = 95
                Dim temp() As String = Strings.Split(param(4), ";")
                ' Like case 74, but it sets TablaPdf for the PDF batch form.
                TablaPdf = temp(0)
                TipoOperacion = CLng(temp(1))
                FrmPDFBloque.ShowDialog()

            Case Is = 96
                frmCambiosGIS.ShowDialog()
            Case Is = 97
                frmCalculoRentabilidad.ShowDialog()
            Case Is = 98
                frmControlFactuTelsaNorVarios.ShowDialog()
            Case Is = 99
                activo = True
                ' This case needs four values: claim number and client number (both converted with
                ' CLng), client name, and claim date as text. The worker reads them from the
                ' shared fields.
                Dim temp() As String = Strings.Split(param(4), ";")
                Reclamacion = CLng(temp(0))
                ClienteReclamacion = CLng(temp(1))
                NombreClienteReclamacion = temp(2)
                FechaReclamacion = temp(3)
                bgReclamacion = New BackgroundWorker
                bgReclamacion.RunWorkerAsync()
            Case Is = 100
                frmVisuLogReclama.ShowDialog()
            Case Is = 101
                activo = True
                bgEnviarEmail = New System.ComponentModel.BackgroundWorker
                bgEnviarEmail.RunWorkerAsync()
            Case Is = 102
                frmCCH_ResumenTarifario.ShowDialog()
            Case Is = 103
                frmImportarCierres.ShowDialog()
            Case Is = 104
                frmAnexoImpactoCOVID.ShowDialog()
            Case Is = 105
                frmImportacionMedidas.ShowDialog()
            Case Is = 106
                Dim temp() As String = Strings.Split(param(4), ";")
                ' Only the first ';'-separated value is used, as the path of the file to compress.
                ' The compression runs directly, with no form and no wait loop.
                Dim QueFichero As String = temp(0)
                ComprimeFicheroBZ2(QueFichero, False)
            Case Is = 107
                Dim temp() As String = Strings.Split(param(4), ";")
                ' This case needs four values: three are converted with CInt and the last with
                ' CBool. CBool accepts "True"/"False" text or a number, where 0 means False.
                Dim lectura As New PerfiladorEnVuelo.Lectura2021(CInt(temp(0)), CInt(temp(1)), CInt(temp(2)), CBool(temp(3)))
                PerfiladorEnVuelo.PerfilarLectura2021(lectura)
            Case Is = 108
                ' Forzar TLS 1.2 para las llamadas HTTPS
                System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
                ' The gas price download runs first so that the following step has the data it
                ' fills the table from.
                EfectoReductorBoe2022.DescargaPrecioGAS()
                EfectoReductorBoe2022.RellenaTablaEfectoReductor()

            Case Is = 109
                frmGenerar82022.ShowDialog()
            Case Is = 110
                Dim temp() As String = Strings.Split(param(4), ";")
                Dim ficheroXML As String = temp(0)
                Dim rutaP12 As String = temp(1)
                ' This case needs two values: the path of the XML to sign and the path of the .p12
                ' file passed to FirmarF1.
                FirmarF1(ficheroXML, rutaP12)
            Case Is = 666
                frmMigraImagina.ShowDialog()
            Case Is = 777

                ' Returning here skips the wait loop, so Main ends and the process closes without
                ' opening anything.
                Exit Sub

            Case Is = 888   'Comprobación ficheros
                frmTestFicherosPlanos.ShowDialog()
            Case Is = 999
                frmApañaMadrid.ShowDialog()

            Case Is = 1000  ' Autoconsumo con compensaciones TEST ASeme 361

                ' This case needs twelve ';'-separated values in a fixed order, ending with the
                ' service user and password. Power is converted with CInt and the three flags with
                ' CBool, so malformed values raise errors handled by salir.
                Dim temp() As String = Strings.Split(param(4), ";")

                Dim cau As String = temp(0)

                Dim cau_antiguo = temp(1)
                ' An empty previous CAU is stored as Nothing rather than an empty string before it
                ' is put into the request object.
                If cau_antiguo = "" Then cau_antiguo = Nothing

                Dim tipoAutoconsumo As String = temp(2)
                Dim seccion As String = temp(3)
                Dim subSeccion As String = temp(4)

                Dim potenciaInstGeneracion As String = temp(5)


                Dim Colectivo As String = temp(6)
                Dim InstalacionProximaRed As String = temp(7)
                Dim NoDisponeUnicoContratoSuministro As String = temp(8)
                Dim Tecnologia As String = temp(9)


                Dim USER As String = temp(10)

                Dim pass As String = temp(11)

                Dim DataDis As New DatadisConsole.DataDisInterface(USER, pass, UrlDatadis)

                Dim AutoConsumo As New DatadisConsole.ClasesPeticion.EnvioAutoconsumo With {
                    .cau = cau,
                    .cau_Antiguo = cau_antiguo,
                    .tipoAutoConsumo = tipoAutoconsumo,
                    .seccion = seccion,
                    .subseccion = subSeccion,
                    .potenciaInstaladaGeneracion = CInt(potenciaInstGeneracion),
                    .Colectivo = CBool(Colectivo),
                    .InstalacionProximaRed = CBool(InstalacionProximaRed),
                    .NoDisponeUnicoContratoSuministro = CBool(NoDisponeUnicoContratoSuministro),
                    .Tecnologia = Tecnologia
                }
                Dim RESPUESTAS As New DatadisConsole.ClasesPeticion.RespuestasOK
                RESPUESTAS = DataDis.EnviarAutoconsumo(AutoConsumo)
                ' A row is logged only when the response carries a guid. VB string comparison
                ' treats Nothing as equal to "", so a missing guid also skips the insert. The
                ' stored guid and timestamp are the values case 1001 later takes on its command
                ' line.
                If Not RESPUESTAS.guid = "" Then
                    Dim CMDAseme As New SqlCommand("insert into RespuestasAseme(Empresa,Fecha,Cau,Mensaje,RespuestaGuid,RespuestaTime) " &
                                  "values (@EMPRESA,@Fecha,@Cau,@Mensaje,@RespuestaGuid,@RespuestaTime) ", db)
                    CMDAseme.Parameters.Add("@EMPRESA", SqlDbType.Int).Value = CodigoEmpresa
                    CMDAseme.Parameters.Add("@Fecha", SqlDbType.DateTime).Value = Now()
                    CMDAseme.Parameters.Add("@Cau", SqlDbType.NVarChar).Value = cau
                    CMDAseme.Parameters.Add("@Mensaje", SqlDbType.NVarChar).Value = ""
                    CMDAseme.Parameters.Add("@RespuestaGuid", SqlDbType.NVarChar).Value = RESPUESTAS.guid
                    CMDAseme.Parameters.Add("@RespuestaTime", SqlDbType.NVarChar).Value = RESPUESTAS.timestamp
                    ' The connection is opened only if it is not already open.
                    If db.State <> ConnectionState.Open Then db.Open()

                    CMDAseme.ExecuteNonQuery()
                End If

            Case Is = 1001  'Estado ASeme 361

                ' This case needs four values: the guid and timestamp from an earlier submission,
                ' then user and password.
                Dim temp() As String = Strings.Split(param(4), ";")

                Dim guid As String = temp(0)
                Dim tiempoEpocUnix As String = temp(1)


                Dim USER As String = temp(2)

                Dim pass As String = temp(3)

                Dim DataDis As New DatadisConsole.DataDisInterface(USER, pass, UrlDatadis)

                Dim peticionEstado As New DatadisConsole.ClasesPeticion.GetEstado With {
                    .guid = guid,
                    .timestamp = tiempoEpocUnix
                }

                Dim RespEstado As New DatadisConsole.ClasesPeticion.RespuestaEstados

                RespEstado = DataDis.GetEstado(peticionEstado)

                ' The whole status response is serialized with Newtonsoft.Json and shown as raw
                ' JSON in a message box. Nothing is stored.
                Dim JsonSerializado = Newtonsoft.Json.JsonConvert.SerializeObject(RespEstado)

                MessageBox.Show(JsonSerializado)
            Case Is = 1002  'VeriFactu (Software Presentador) ID=280

                Dim temp() As String = Strings.Split(param(4), ";")

                ' Only the first value is used: the text to hash, kept in a shared field.
                TextoHuellaVeriFactu = temp(0)

                If Not db.State = ConnectionState.Open Then db.Open()

                ' Convertir la cadena en bytes usando UTF-8
                Dim inputBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(TextoHuellaVeriFactu)

                ' Calcular el hash
                Dim hashCadena As String = CalculateHash(inputBytes, "SHA256")

                ' The hash string is stored in the company row's hast column. Its text form
                ' depends on what CalculateHash returns for "SHA256".
                Dim CMDAseme As New SqlCommand("update empresa set hast=@hast where codigoempresa=@codigoempresa", db)
                CMDAseme.Parameters.Add("@hast", SqlDbType.NVarChar).Value = hashCadena
                CMDAseme.Parameters.Add("@codigoempresa", SqlDbType.Int).Value = CodigoEmpresa
                If Not db.State = ConnectionState.Open Then db.Open()

                CMDAseme.ExecuteNonQuery()

            Case Is = 1003  'Envío VeriFactu (Software Presentador) ID=280

                Dim temp() As String = Strings.Split(param(4), ";")

                ' This case needs three values: XML file path, certificate path and environment,
                ' passed as they are.
                Dim rutaficheroXML As String = temp(0)
                Dim rutacertificado As String = temp(1)
                Dim entorno As String = temp(2)

                EnvioVeriFactu(rutaficheroXML, rutacertificado, entorno)

            Case Is = 1004  ' Instalar certificado SOFTWARE PRESENTADOR

                Dim ruta As String = "C:\Programas\Ficheros Varios\Veri-Factu\Certificado\certificados\Certificado_RPJ_A39200019_CERTIFICADO_ENTIDAD_PRUEBAS_5_Pre.p12"

                Dim pw As String = "<password>"
                ' PersistKeySet keeps the private key stored after this process ends, so the
                ' certificate stays usable from the current user's store.
                Dim certificate As New X509Certificate2(ruta, pw, X509KeyStorageFlags.PersistKeySet)
                Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
                store.Open(OpenFlags.ReadWrite)

                ' Verifica si ya está instalado
                Dim instalados = store.Certificates.Find(X509FindType.FindByThumbprint, certificate.Thumbprint, False)

                ' Certificates are matched by thumbprint. The add runs only when no match exists,
                ' so repeated runs do not create duplicates.
                If instalados.Count = 0 Then
                    store.Add(certificate)
                    Console.WriteLine("✅ Certificado instalado correctamente en el usuario actual.")
                Else
                    Console.WriteLine("ℹ️ El certificado ya está instalado.")
                End If

                store.Close()

            Case Is = 1005  'Desinstalar certificado SOFTWARE PRESENTADOR

                Dim ruta As String = "C:\Programas\Ficheros Varios\Veri-Factu\Certificado\Certificado_RPJ_A39200019_CERTIFICADO_ENTIDAD_PRUEBAS_4_Pre.p12"
                Dim pw As String = "<password>"
                ' The file is loaded only to get its thumbprint, which then identifies the entry
                ' to remove from the store.
                Dim certificate As New X509Certificate2(ruta, pw, X509KeyStorageFlags.PersistKeySet)

                Dim thumbprint As String = certificate.Thumbprint

                Dim store As New X509Store(StoreName.My, StoreLocation.CurrentUser)
                store.Open(OpenFlags.ReadWrite)

                Dim instalados = store.Certificates.Find(X509FindType.FindByThumbprint, thumbprint, False)

                If instalados.Count > 0 Then
                    ' Only the first certificate with that thumbprint is removed.
                    store.Remove(instalados(0))
                    Console.WriteLine("🗑️ Certificado eliminado correctamente.")
                Else
                    Console.WriteLine("⚠️ No se encontró el certificado en el almacén.")
                End If

                store.Close()
                store.Close()
            ' Unknown form numbers open nothing and fall through to the wait loop.
            Case Else

        End Select


        ' BackgroundWorker threads do not keep the process running by themselves. This loop holds
        ' Main open for as long as activo is True and never changes the flag itself, so something
        ' else has to set activo to False before Main can return.
        While activo

        End While
        Exit Sub
salir:
        ' This compares against the Spanish runtime text for an array index outside its bounds.
        ' Such an error usually comes from a short command line or a missing company row, and it
        ' shows a fixed message and ends the process.
        If Err.Description = "Índice fuera de los límites de la matriz." Then
            MessageBox.Show("Aplicación ejecutable solo desde Energía", "Welnerio", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        Else

            ' Any other error shows its description and, through Resume Next, continues with the
            ' statement after the one that failed.
            MessageBox.Show(Err.Description, "Welnerio")


        End If

        Resume Next
    End Sub


End Module
