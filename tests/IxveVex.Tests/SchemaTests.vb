Imports System.IO
Imports System.Xml.Serialization
Imports Utilidades.Cadenas.XmlUtiles

''' <summary>
''' The schema classes as the screens use them. The screens read their data from SQL Server before they
''' build a file, so each test fills the classes the way the screen's routine does and checks the XML.
''' </summary>
Public Class SchemaTests

    Private Shared Function Escribir(obj As Object) As XDocument
        Dim w As New StringWriter
        Dim s As New XmlSerializer(obj.GetType)
        s.Serialize(w, obj)
        Return XDocument.Parse(w.ToString)
    End Function

    ''' <summary>frmDiscoBanco (option 1): a recurring block with one receipt, its charges added to the amount, and
    ''' the debit array one slot longer than the receipts, as the routine sizes it.</summary>
    <Fact>
    Public Sub RemesaSepaSeEscribeComoPain008()
        Dim ini As New Global.IxveVex.CstmrDrctDbInitn
        ini.GrpHdr = New Global.IxveVex.GroupHeader39 With {.MsgId = "77-101010141226", .CreDtTm = Now, .NbOfTxs = 1, .CtrlSumSpecified = True, .CtrlSum = Format(45.3 + 2.5, "F")}
        ini.GrpHdr.InitgPty = New Global.IxveVex.PartyIdentification32 With {.Nm = "EMPRESA", .Id = New Global.IxveVex.Party6Choice}
        Dim org As New Global.IxveVex.OrganisationIdentification4
        ReDim org.Othr(0)
        org.Othr(0) = New Global.IxveVex.GenericOrganisationIdentification1 With {.Id = "ES12000B12345678"}
        ini.GrpHdr.InitgPty.Id.Item = org
        Dim pmt(0) As Global.IxveVex.PaymentInstructionInformation4
        pmt(0) = New Global.IxveVex.PaymentInstructionInformation4 With {.PmtInfId = "77", .PmtMtd = Global.IxveVex.PaymentMethod2Code.DD, .NbOfTxs = 1, .ReqdColltnDt = #12/20/2026#}
        pmt(0).PmtTpInf = New Global.IxveVex.PaymentTypeInformation20 With {.SeqTpSpecified = True, .SeqTp = Global.IxveVex.SequenceType1Code.RCUR}
        pmt(0).PmtTpInf.SvcLvl = New Global.IxveVex.ServiceLevel8Choice With {.ItemElementName = Global.IxveVex.ItemChoiceType4.Cd, .Item = "SEPA"}
        pmt(0).PmtTpInf.LclInstrm = New Global.IxveVex.LocalInstrument2Choice With {.ItemElementName = Global.IxveVex.ItemChoiceType5.Cd, .Item = "CORE"}
        pmt(0).ChrgBr = Global.IxveVex.ChargeBearerType1Code.SLEV
        Dim txs(1) As Global.IxveVex.DirectDebitTransactionInformation9
        txs(0) = New Global.IxveVex.DirectDebitTransactionInformation9
        txs(0).PmtId = New Global.IxveVex.PaymentIdentification1 With {.EndToEndId = "R-0001"}
        txs(0).InstdAmt = New Global.IxveVex.ActiveOrHistoricCurrencyAndAmount With {.Ccy = "EUR", .Value = Format(45.3 + 2.5, "F")}
        txs(0).ChrgBr = Global.IxveVex.ChargeBearerType1Code.SLEV
        txs(0).DrctDbtTx = New Global.IxveVex.DirectDebitTransaction6
        txs(0).DrctDbtTx.MndtRltdInf = New Global.IxveVex.MandateRelatedInformation6 With {.MndtId = "000000012301072009", .DtOfSgntrSpecified = True, .DtOfSgntr = #7/1/2009#}
        txs(0).Dbtr = New Global.IxveVex.PartyIdentification32 With {.Nm = "ANA PEREZ"}
        txs(0).DbtrAcct = New Global.IxveVex.CashAccount16 With {.Id = New Global.IxveVex.AccountIdentification4Choice With {.Item = "ES9121000418450200051332"}}
        pmt(0).DrctDbtTxInf = txs
        ini.PmtInf = pmt
        Dim doc As New Global.IxveVex.Document With {.CstmrDrctDbtInitn = ini}

        Dim x = Escribir(doc)
        Dim ns As XNamespace = "urn:iso:std:iso:20022:tech:xsd:pain.008.001.02"
        Dim inf = x.Root.Element(ns + "CstmrDrctDbtInitn").Element(ns + "PmtInf")
        Assert.Equal("RCUR", inf.Element(ns + "PmtTpInf").Element(ns + "SeqTp").Value)
        Assert.Equal("CORE", inf.Element(ns + "PmtTpInf").Element(ns + "LclInstrm").Element(ns + "Cd").Value)
        Dim tx = inf.Elements(ns + "DrctDbtTxInf").Single()
        Assert.Equal("ANA PEREZ", tx.Element(ns + "Dbtr").Element(ns + "Nm").Value)
        Assert.Equal("EUR", tx.Element(ns + "InstdAmt").Attribute("Ccy").Value)
        Assert.Equal(47.8D, Xml.XmlConvert.ToDecimal(tx.Element(ns + "InstdAmt").Value))
        Assert.Equal("ES9121000418450200051332", tx.Element(ns + "DbtrAcct").Element(ns + "Id").Element(ns + "IBAN").Value)
        Assert.Equal({"PmtId", "InstdAmt", "ChrgBr", "DrctDbtTx", "Dbtr", "DbtrAcct"}, tx.Elements().Select(Function(e) e.Name.LocalName))
    End Sub

    ''' <summary>frmDiscoBanco34 (option 3): a transfer's amount goes under Amt/InstdAmt of a pain.001.001.03 file.</summary>
    <Fact>
    Public Sub TransferenciaSeEscribeComoPain001()
        Dim tx As New Global.IxveVex.norma34.CreditTransferTransactionInformation10
        tx.PmtId = New Global.IxveVex.norma34.PaymentIdentification1 With {.EndToEndId = "F-9"}
        tx.Amt = New Global.IxveVex.norma34.AmountType3Choice With {.Item = New Global.IxveVex.norma34.ActiveOrHistoricCurrencyAndAmount With {.Ccy = "EUR", .Value = 120.5D}}
        tx.Cdtr = New Global.IxveVex.norma34.PartyIdentification32 With {.Nm = "PROVEEDOR SA"}
        Dim pmt As New Global.IxveVex.norma34.PaymentInstructionInformation3 With {.PmtMtd = Global.IxveVex.norma34.PaymentMethod3Code.TRF, .CdtTrfTxInf = {tx, Nothing}}
        Dim doc As New Global.IxveVex.norma34.Document With {.CstmrCdtTrfInitn = New Global.IxveVex.norma34.CstmrCdtTrfInitn With {.PmtInf = {pmt}}}

        Dim ns As XNamespace = "urn:iso:std:iso:20022:tech:xsd:pain.001.001.03"
        Dim inf = Escribir(doc).Root.Element(ns + "CstmrCdtTrfInitn").Element(ns + "PmtInf")
        Assert.Equal("TRF", inf.Element(ns + "PmtMtd").Value)
        Dim t = inf.Elements(ns + "CdtTrfTxInf").Single()
        Assert.Equal("120.5", t.Element(ns + "Amt").Element(ns + "InstdAmt").Value)
        Assert.Equal("PROVEEDOR SA", t.Element(ns + "Cdtr").Element(ns + "Nm").Value)
    End Sub

    ''' <summary>Options 11/60: a distributor's F1 (v3) read with XmlHelper as FacturasXmlV3 reads each file.</summary>
    <Fact>
    Public Sub FicheroF1SeLeeEnSusClases()
        Dim f1 = "<?xml version=""1.0"" encoding=""UTF-8""?>" &
            "<MensajeFacturacion xmlns=""http://localhost/elegibilidad""><Cabecera><CodigoREEEmpresaEmisora>0021</CodigoREEEmpresaEmisora>" &
            "<CodigoREEEmpresaDestino>1234</CodigoREEEmpresaDestino><CodigoDelProceso>F1</CodigoDelProceso><CodigoDePaso>01</CodigoDePaso>" &
            "<CodigoDeSolicitud>202401150001</CodigoDeSolicitud><SecuencialDeSolicitud>00</SecuencialDeSolicitud><FechaSolicitud>2024-01-15T10:00:00</FechaSolicitud>" &
            "<CUPS>ES0021000000000001AB</CUPS></Cabecera><Facturas><FacturaATR><DatosGeneralesFacturaATR><DatosGeneralesFactura>" &
            "<CodigoFiscalFactura>FE24-000123</CodigoFiscalFactura><TipoFactura>N</TipoFactura><MotivoFacturacion>01</MotivoFacturacion>" &
            "<FechaFactura>2024-01-15</FechaFactura><ImporteTotalFactura>61.05</ImporteTotalFactura><TipoMoneda>02</TipoMoneda></DatosGeneralesFactura>" &
            "<DatosFacturaATR><TipoAutoconsumo>00</TipoAutoconsumo><TarifaATRFact>018</TarifaATRFact><ModoControlPotencia>1</ModoControlPotencia></DatosFacturaATR></DatosGeneralesFacturaATR>" &
            "<EnergiaActiva><TerminoEnergiaActiva><FechaDesde>2023-12-01</FechaDesde><FechaHasta>2023-12-31</FechaHasta>" &
            "<Periodo><ValorEnergiaActiva>120.5</ValorEnergiaActiva><PrecioEnergia>0.032</PrecioEnergia></Periodo></TerminoEnergiaActiva>" &
            "<ImporteTotalEnergiaActiva>3.86</ImporteTotalEnergiaActiva></EnergiaActiva>" &
            "<IVA><BaseImponible>50.45</BaseImponible><Porcentaje>21</Porcentaje><Importe>10.6</Importe></IVA>" &
            "<Medidas><CodPM>ES0021000000000001AB0F</CodPM><ModeloAparato><TipoAparato>CG</TipoAparato><Integrador><Magnitud>AE</Magnitud>" &
            "<LecturaDesde><FechaHora>2023-12-01T00:00:00</FechaHora><Procedencia>30</Procedencia><Lectura>1000</Lectura></LecturaDesde>" &
            "</Integrador></ModeloAparato></Medidas></FacturaATR></Facturas></MensajeFacturacion>"

        Dim m As Global.IxveVex.FacturacionV3.MensajeFacturacion = New XmlHelper().Deserialize(New XmlSerializer(GetType(Global.IxveVex.FacturacionV3.MensajeFacturacion)), f1)

        Assert.Equal("0021", m.Cabecera.CodigoREEEmpresaEmisora)
        Dim fac = m.Facturas.FacturaATR(0)
        Assert.Equal("FE24-000123", fac.DatosGeneralesFacturaATR.DatosGeneralesFactura.CodigoFiscalFactura)
        Assert.Equal(Global.IxveVex.FacturacionV3.TipoFactura.N, fac.DatosGeneralesFacturaATR.DatosGeneralesFactura.TipoFactura)
        Assert.Equal("Item01", fac.DatosGeneralesFacturaATR.DatosGeneralesFactura.MotivoFacturacion.ToString)
        Assert.Equal("Item018", fac.DatosGeneralesFacturaATR.DatosFacturaATR.TarifaATRFact.ToString)
        Assert.Equal(120.5D, fac.EnergiaActiva.TerminoEnergiaActiva(0).Periodo(0).ValorEnergiaActiva)
        Assert.Equal(10.6D, fac.IVA(0).Importe)
        Dim lectura = fac.Medidas(0).ModeloAparato(0).Integrador(0).LecturaDesde
        Assert.Equal(1000D, lectura.Lectura)
        Assert.Equal("Item30", lectura.Procedencia.ToString)
    End Sub

    ''' <summary>XmlBOE (option 12): the domestic report as CreaConsumidoresDomesticosML fills it, a band picked as
    ''' Object and set by name; every band is written, the filled one with its figures.</summary>
    <Fact>
    Public Sub InformeBoeSeEscribeConSusBandas()
        Dim Info As New Global.IxveVex.BOEXML.InformacionD
        Info.EMPRESA.PAIS = "ES"
        Info.EMPRESA.CIF = "B12345678"
        Info.EMPRESA.VAT = "R2-0157"
        Dim bandaml As Object = Info.BANDASML.Banda_DE
        bandaml.NCLIENTES = 12
        bandaml.ENERGIAML = "1500,25"
        Info.NOTIFICACION.MUNICIPIO = "Madrid"

        Dim x = Escribir(Info).Root
        Assert.Equal("InformacionD", x.Name.LocalName)
        Assert.Equal("R2-0157", x.Element("EMPRESA").Element("VAT").Value)
        Assert.Equal({"Banda_DA", "Banda_DB", "Banda_DC", "Banda_DD1", "Banda_DD2", "Banda_DE"}, x.Element("BANDASML").Elements().Select(Function(e) e.Name.LocalName))
        Assert.Equal("12", x.Element("BANDASML").Element("Banda_DE").Element("NCLIENTES").Value)
        Assert.Equal("1500,25", x.Element("BANDASML").Element("Banda_DE").Element("ENERGIAML").Value)
        Assert.Equal("Madrid", x.Element("NOTIFICACION").Element("MUNICIPIO").Value)
    End Sub

    ''' <summary>FrmFactuCompraPool (option 21): a signed-off Facturae 3.2.1 purchase invoice read as the import reads
    ''' it: buyer trade name, tax lines with their type code, and the instalment.</summary>
    <Fact>
    Public Sub FacturaeSeLeeEnSusClases()
        Dim xml = "<fe:Facturae xmlns:fe=""http://www.facturae.es/Facturae/2014/v3.2.1/Facturae""><FileHeader><SchemaVersion>3.2.1</SchemaVersion></FileHeader>" &
            "<Parties><SellerParty><LegalEntity><CorporateName>OMIE</CorporateName></LegalEntity></SellerParty>" &
            "<BuyerParty><LegalEntity><CorporateName>Comer SL</CorporateName><TradeName>COMER</TradeName></LegalEntity></BuyerParty></Parties>" &
            "<Invoices><Invoice><InvoiceHeader><InvoiceNumber>123</InvoiceNumber><InvoiceSeriesCode>A2024X</InvoiceSeriesCode></InvoiceHeader>" &
            "<InvoiceIssueData><IssueDate>2024-02-01</IssueDate><InvoicingPeriod><StartDate>2024-01-01</StartDate><EndDate>2024-01-31</EndDate></InvoicingPeriod></InvoiceIssueData>" &
            "<TaxesOutputs><Tax><TaxTypeCode>07</TaxTypeCode><TaxRate>5.11</TaxRate><TaxableBase><TotalAmount>100.00</TotalAmount></TaxableBase><TaxAmount><TotalAmount>5.11</TotalAmount></TaxAmount></Tax>" &
            "<Tax><TaxTypeCode>01</TaxTypeCode><TaxRate>21.00</TaxRate><TaxableBase><TotalAmount>105.11</TotalAmount></TaxableBase><TaxAmount><TotalAmount>22.07</TotalAmount></TaxAmount></Tax></TaxesOutputs>" &
            "<Items><InvoiceLine><ItemDescription>Energia</ItemDescription><Quantity>2.0</Quantity><UnitPriceWithoutTax>50.0</UnitPriceWithoutTax><TotalCost>100.0</TotalCost><ArticleCode>EN</ArticleCode></InvoiceLine></Items>" &
            "<PaymentDetails><Installment><InstallmentDueDate>2024-02-20</InstallmentDueDate><InstallmentAmount>127.18</InstallmentAmount></Installment></PaymentDetails></Invoice></Invoices></fe:Facturae>"

        Dim f2 = CType(New XmlHelper().Deserialize(New XmlSerializer(GetType(Global.IxveVex.EFacturaEs.Facturae)), xml), Global.IxveVex.EFacturaEs.Facturae)

        Assert.Equal("COMER", CType(f2.Parties.BuyerParty.Item, Global.IxveVex.EFacturaEs.LegalEntityType).TradeName)
        Dim inv = f2.Invoices(0)
        Assert.Equal(2, Enumerable.Count(inv.TaxesOutputs))
        Assert.Equal(Global.IxveVex.EFacturaEs.TaxTypeCodeType.Item07, inv.TaxesOutputs(0).TaxTypeCode)
        Assert.Equal(105.11, inv.TaxesOutputs(1).TaxableBase.TotalAmount)
        Assert.Equal(New Date(2024, 1, 1), inv.InvoiceIssueData.InvoicingPeriod.StartDate)
        Assert.Equal(127.18, inv.PaymentDetails(0).InstallmentAmount)
        Assert.Equal("EN", inv.Items(0).ArticleCode)
    End Sub

End Class
