Imports System.IO

''' <summary>
''' Options 11 and 60: what the F1 invoice screens read from a file before ProcesarFicherosF1 stores
''' it (the storing itself needs SQL Server).
''' </summary>
Public Class F1ImportTests

    Private Shared Function Fichero(nombre As String) As String
        Return File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(F1ImportTests).Assembly.Location), "F1", nombre))
    End Function

    ''' <summary>Each electricity screen reads the invoice number it stores in FacturasXML and both IVA rates.</summary>
    <Theory>
    <InlineData("FacturasXml", "F1_2014.xml", "2014-000123")>
    <InlineData("FacturasXml2017", "F1_2017.xml", "FE24-2017-000123")>
    <InlineData("FacturasXmlTD", "F1_TD.xml", "FE24-TD-000123")>
    <InlineData("FacturasXmlV3", "F1_V3.xml", "FE24-V3-000123")>
    Public Sub CadaPantallaLeeSuNumeroDeFacturaYSuIva(pantalla As String, nombre As String, numero As String)
        Dim leer = GetType(IxveVex.Datos).Assembly.GetType("IxveVex." & pantalla, True).GetMethod("LeerFacturaF1")
        Dim l As IxveVex.ProcesoFicherosF1.LecturaFicheroF1 = leer.Invoke(Nothing, New Object() {Fichero(nombre), "", ""})
        Assert.Equal(numero, l.NumFactura)
        Assert.Equal(21, l.Iva)
        Assert.Equal(10, l.Iva2)
    End Sub

    ''' <summary>Gas (option 60): two consecutive meters are merged and each meter's first numerator is read.</summary>
    <Fact>
    Public Sub GasUneDosContadoresSeguidosConSuPrimerNumerador()
        Dim l = IxveVex.ProcesoFicherosF1.LeerLecturaGas(Fichero("F1_gas.xml"), "GAS24-0001", "")
        Assert.Equal(New Date(2024, 1, 1), l.FechaDesde)
        Assert.Equal(New Date(2024, 2, 29), l.FechaHasta)
        Assert.Equal(1000.0, l.ActivaAnterior(1))
        Assert.Equal(150.0, l.ActivaActual(1))
        Assert.Equal(200.0, l.ActivaConsumo(1))
        Assert.Equal("2", l.TipoLectura)
        Assert.Equal(150.0, l.ConsumoAdicional)
        Assert.Equal(11.4, l.FactorConversionAdicional)
        Assert.Equal(7.0, l.Ajuste)
        Assert.Equal("000888", l.SegundoAparato)
        Assert.Equal(21, l.Iva)
    End Sub

    ''' <summary>
    ''' Options 11 and 60: a customer code that is not a number is refused with a warning by the
    ''' code button, before any query, instead of an unhandled cast exception.
    ''' </summary>
    <Theory>
    <InlineData("FacturasXml")>
    <InlineData("FacturasXml_GAS")>
    <InlineData("FacturasXml_2017_GAS")>
    Public Sub ElBotonDeCodigoAvisaDeUnCodigoQueNoEsNumero(pantalla As String)
        Using f As Form = Activator.CreateInstance(GetType(IxveVex.Datos).Assembly.GetType("IxveVex." & pantalla, True))
            Dim campos = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
            Dim codigo As TextBox = f.GetType().GetProperty("tbCodigo", campos).GetValue(f)
            Dim boton As Button = f.GetType().GetProperty("btnCodigo", campos).GetValue(f)
            codigo.Text = "abc"
            Dim clic = GetType(Button).GetMethod("OnClick", campos)
            Assert.Equal({"MSG Introduce un código de cliente."}, Mensajes(Sub() clic.Invoke(boton, {EventArgs.Empty})))
        End Using
    End Sub

    ''' <summary>
    ''' Option 11: the F1 reader keeps every period of a capacitive energy term, as it does for the
    ''' other energy terms.
    ''' </summary>
    <Theory>
    <InlineData("FacturacionTD")>
    <InlineData("FacturacionV3")>
    Public Sub ElTerminoDeEnergiaCapacitivaGuardaTodosSusPeriodos(espacio As String)
        Dim xml = "<MensajeFacturacion xmlns=""http://localhost/elegibilidad""><Facturas><FacturaATR><EnergiaCapacitiva><TerminoEnergiaCapacitiva>" &
            "<Periodo><ValorEnergiaCapacitiva>5</ValorEnergiaCapacitiva></Periodo><Periodo><ValorEnergiaCapacitiva>7</ValorEnergiaCapacitiva></Periodo>" &
            "</TerminoEnergiaCapacitiva></EnergiaCapacitiva></FacturaATR></Facturas></MensajeFacturacion>"
        Dim tipo = GetType(IxveVex.Datos).Assembly.GetType("IxveVex." & espacio & ".MensajeFacturacion", True)
        Dim m = New Global.Utilidades.Cadenas.XmlUtiles.XmlHelper().Deserialize(New Xml.Serialization.XmlSerializer(tipo), xml)
        Dim periodos As IEnumerable(Of Object) = m.Facturas.FacturaATR(0).EnergiaCapacitiva.TerminoEnergiaCapacitiva(0).Periodo
        Assert.Equal({5D, 7D}, periodos.Select(Function(p) CDec(p.ValorEnergiaCapacitiva)))
    End Sub

End Class
