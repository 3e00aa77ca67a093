''' <summary>Sub Main as its users start it: the command line, the INI file it picks, the screen of each option.</summary>
Public Class ArranqueTests

    <Fact>
    Public Sub OpcionConDatosLeeSusCamposYAbreSuPantalla()
        ' The line has pieces joined by ----: the third is the option, 10, and the fourth is C.
        ' The last piece holds semicolon-separated values, which the expected text below reports
        ' as customer, year, month and distributor.
        Dim salida = Arrancar("1----usuario----10----C----4711;2024;3;0021")
        Assert.Contains("FORM frmCNMC", salida)
        ' Traced from the line: 10 from the third piece, C from the fourth, then 4711, 2024, 3 and
        ' 0021 from the semicolon parts. These are kept as typed, so the leading zeros of 0021
        ' survive.
        Assert.Contains("opcion=10;CoD=C;cliente=4711;año=2024;mes=3;distribuidora=0021", salida)
    End Sub

    <Fact>
    Public Sub UnaLineaSinCamposAcabaEnElMensajeDeParametros()
        ' Only three pieces are given, so no data fields follow the option, and Main treats that
        ' as bad start parameters.
        Dim salida = Arrancar("1----usuario----10")
        Assert.Contains("MSG Hay un error en los parámetros de inicio, la aplicación se cerrará ahora", salida)
        ' The run has to stop at that message, so no FIN entry may appear after it in the output.
        Assert.DoesNotContain("FIN", salida)
    End Sub

    Public Shared ReadOnly Property Pantallas As IEnumerable(Of Object())
        Get
            ' Each entry is the option number, one space, then the screen's type name, and entries
            ' are separated by |. An option can appear more than once, as 11 does with three
            ' screens and 60 with two. Numbers such as 26 or 41 to 46 have no entry.
            Dim tabla = "1 frmDiscoBanco|2 frmCapturaDiscoBanco|3 frmDiscoDevoluciones34|4 frmDiscoBanco34|5 frmDiscoBancoB2B|6 frmModifCobrosCaja|" &
                "7 frmExportarLecturasXML|8 frmImportarIVAExterno|9 frmTraspasoInformacion|10 frmCNMC|11 FacturasXml|11 FacturasXml2017|11 FacturasXmlV3|" &
                "12 XmlBOE|13 frmGenerar42014|14 frmGenerarFicherosSIPS_V2|15 frmTarificador|16 frmSincronizacionGIS_SIGE|17 frmMantPagosCapacidadTarifas|" &
                "18 frmMantDistribuidorasCriteriosFechas|19 frmControlFactuWeb|20 FrmConceptosFactuCompra|21 FrmFactuCompraPool|22 FrmConsulFactuCompraEnergia|" &
                "23 FrmConsulFactuConceptos|24 frmMantRelacionProvCli|25 frmCrearMoviEco|27 frmExportacionRENNETIA|28 frmMantComunidades|" &
                "29 frmMantProvincias|30 frmMantActividades|31 frmMantExenciones|32 frmMantCodificaciones|33 frmTraspasoFacturasIE|34 frmConsulFacturasIE|" &
                "35 frmInformeLiqui|36 frmCalendarioHoras|37 frmImportarPerfilesREE|38 frmMantPerfilesREE|39 frmPerfiladoVentasReal|40 frmGenerarD1|" &
                "47 frmMantTarifaPlanaTipos|48 frmMantTarifaPlanaClientes|49 frmTPApliTarifaPlanaFacturas|50 frmTPTraspasoFacturasTarifaPlana|" &
                "51 frmTPConsulTarifaPlanaDetallada|52 frmTPConsulTarifaPlanaResumida|53 frmTPLiquiDesvios|54 frmTPConsulFacturaBaseILiqui|" &
                "55 frmTPConsulReciboLiqui|56 frmTPConsulLiquiFacturas|57 frmControlFactuTelsaNorMulti|59 frmExportaExcelLiquidacion|60 FacturasXml_GAS|" &
                "60 FacturasXml_2017_GAS|61 frmConsutalFacturasMLPerfiladasNuevo|62 frmConsultaFacturasMLPerfiladosPorPeriodos|63 frmConsultaFacturasMLSinPerfilar|" &
                "64 frmMantCalendario|66 frmFormulariosOCSUM|67 frmGenerar42015|68 FrmCrearGirosTarifaPlana|69 FrmControlReciboSinFactu|" &
                "70 frmImportarInventarioManual|71 frmFTP|72 frmImportacionHistoricoPreciosREE|74 frmFTPBloque|75 frmConsulFactuMeffFecha|" &
                "76 frmConsultaFacturasOmieFecha|77 frmConsultaFactuOmieUP|78 frmConsulFactuMeffUP|79 frmConsultaLineasAdiFactu|80 frmRealacionProductoLinea|" &
                "81 frmTPApliTarifaPlanaRecibos|84 frmTPApliTarifaPlanaSemanal|86 frmImportaLecturasSSMWeb|87 frmMantConceptosPreciosREE|" &
                "88 frmExportacionZenviTor|89 frmControlFactuWebVarios|91 frmTPApliTarifaPlanaFacturasControl|92 frmTPConsulTarifaPlanaDetalladaControl|" &
                "93 frmTPConsulTarifaPlanaResumidaControl|94 frmTPLiquiDesviosControl|95 FrmPDFBloque|96 frmCambiosGIS|97 frmCalculoRentabilidad|" &
                "98 frmControlFactuTelsaNorVarios|100 frmVisuLogReclama|102 frmCCH_ResumenTarifario|103 frmImportarCierres|104 frmAnexoImpactoCOVID|" &
                "105 frmImportacionMedidas|109 frmGenerar82022|666 frmMigraImagina|888 frmTestFicherosPlanos|999 frmApañaMadrid"
            ' Splitting on the space gives the two values each theory case receives: the option,
            ' then the type name. A type name containing a space would add an extra argument, and
            ' that case would not bind to the two parameters.
            Return tabla.Split("|"c).Select(Function(p) CType(p.Split(" "c), Object()))
        End Get
    End Property

    ''' <summary>Each option's screen is built as Main builds it (its default instance): its resources load and nothing throws.</summary>
    <Theory, MemberData(NameOf(Pantallas))>
    Public Sub CadaOpcionConstruyeSuPantalla(opcion As String, formulario As String)
        ' Passing True makes GetType throw when the named type is not in the assembly, so a wrong
        ' name fails its own case instead of leaving tipo as Nothing.
        Dim tipo = GetType(IxveVex.Datos).Assembly.GetType("IxveVex." & formulario, True)
        Dim f As Form = Nothing
        ' The screen is created inside Mensajes, so any message boxes raised while it is built are
        ' collected instead of waiting for a click.
        Mensajes(Sub() f = CType(Activator.CreateInstance(tipo), Form))
        Using f
            ' The option number is the assertion message, which identifies the table entry that
            ' broke.
            Assert.False(f.IsDisposed, opcion)
        End Using
    End Sub

End Class
